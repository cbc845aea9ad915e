namespace Lanvono.Dialogs.Common.ViewModels
{
    /// <summary>
    /// The dialog window as the view models see it; the host's dialog implements it and hands it in.
    /// </summary>
    public interface IDialogControl
    {
        void Hide();

        void Show();

        IHelpImage HelpImage { get; }
    }

    /// <summary>
    /// The dialog's help picture.
    /// </summary>
    public interface IHelpImage
    {
        void SetImage(string image);
    }
}
