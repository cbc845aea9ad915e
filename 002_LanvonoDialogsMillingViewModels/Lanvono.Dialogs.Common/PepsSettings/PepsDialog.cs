namespace Lanvono.Peps.PepsSettings
{
    /// <summary>
    /// What the host tells a dialog about itself: its kind and its help image.
    /// </summary>
    public class PepsDialog
    {
        public LanvonoControlType Type { get; set; }

        public string Image { get; set; }
    }
}
