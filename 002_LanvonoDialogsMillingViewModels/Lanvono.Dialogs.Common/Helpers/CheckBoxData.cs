/*
 * Holds one dialog check box for binding: Name is its key, Text and ToolTip are shown, and Checked
 * is its state, with NotChecked as the inverse for bindings that need the opposite.
 */
using System.ComponentModel;

namespace Lanvono.Dialogs.Common.Helpers
{
    /// <summary>
    /// A check box of a dialog: its key name, text, tooltip and state.
    /// </summary>
    public class CheckBoxData : INotifyPropertyChanged
    {
        private bool _Checked;

        public CheckBoxData(string name, string text, string tooltip)
        {
            Name = name;
            Text = text;
            ToolTip = tooltip;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        public string Name { get; set; }

        public string Text { get; set; }

        public string ToolTip { get; set; }

        public bool Checked
        {
            get
            {
                return _Checked;
            }
            set
            {
                // Both names are raised because NotChecked has no field of its own and is read
                // from _Checked; the events go out even when the value is unchanged.
                _Checked = value;
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("Checked"));
                PropertyChanged?.Invoke(this, new PropertyChangedEventArgs("NotChecked"));
            }
        }

        public bool NotChecked
        {
            get
            {
                return !_Checked;
            }
        }
    }
}
