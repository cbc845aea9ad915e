namespace Lanvono.Peps.PepsSettings
{
    /// <summary>
    /// The kinds of milling dialog.
    /// </summary>
    public enum LanvonoControlType
    {
        contour_mill,
        pocket_mill,
        oval_hole,
        thread_mill,
        thread_oval_hole_mill
    }
}
