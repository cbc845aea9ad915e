/*
 * Holds the start and end extension of the in/out path as the text the user typed, notifying the
 * view on each change; Refresh makes the view re-read both.
 */
using Lanvono.Dialogs.Common.Attributes;
using Lanvono.Dialogs.Common.ViewModels;

namespace Lanvono.Dialogs.Milling.ViewModels
{
    /// <summary>
    ///     suffix extend: lengthening at the start and end of the path
    /// </summary>
    public class InOutExtendVM : ViewmodelBase
    {
        #region private members

        private string _ExtendStart;

        private string _ExtendEnd;

        #endregion

        #region Ctor

        public InOutExtendVM(ViewmodelBase parent)
            : base(parent)
        {
        }

        #endregion

        #region Properties

        /// <summary>
        /// The range spans every double, so the field takes any number, negative ones too; the text
        /// itself is kept unparsed here.
        /// </summary>
        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string ExtendStart
        {
            get
            {
                return _ExtendStart;
            }
            set
            {
                _ExtendStart = value;
                OnPropertyChanged("ExtendStart");
            }
        }

        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string ExtendEnd
        {
            get
            {
                return _ExtendEnd;
            }
            set
            {
                _ExtendEnd = value;
                OnPropertyChanged("ExtendEnd");
            }
        }

        #endregion

        /// <summary>
        /// Tells the view that every property may have changed.
        /// </summary>
        public void Refresh()
        {
            // An empty property name is the INotifyPropertyChanged signal that all properties
            // changed, so bound fields re-read both values at once.
            OnPropertyChanged(string.Empty);
        }
    }
}
