/*
 * Holds the exit settings: exit type and radius, overtravel length and a flag that makes the exit
 * mirror the entry. It shares the entry's tangential-corners checkbox and finds the sibling entry
 * view model through its parent to copy its values. For this reason the entry view model must
 * exist before this one is constructed. The enable flags combine that shared checkbox, the mirror
 * flag and the exit type.
 */
using System.ComponentModel;

using Lanvono.Dialogs.Common.Attributes;
using Lanvono.Dialogs.Common.Helpers;
using Lanvono.Dialogs.Common.ViewModels;
using Lanvono.Peps.PepsSettings;

namespace Lanvono.Dialogs.Milling.ViewModels
{
    /// <summary>
    ///     suffix exit
    /// </summary>
    public class InOutExitVM : InOutEntryExitVM
    {
        #region private members

        private int _ExitType;

        private string _ExitRadius;

        private string _OverCutLength;

        #endregion

        #region Ctor

        public InOutExitVM(ViewmodelBase parent)
            : base(parent)
        {
            // Shares the same CheckBoxData instance rather than creating a new one. If the entry
            // view model cannot be found, the as-cast yields null and this line throws.
            TangentialCornersEntry = ( FindViewModel("../InOutEntry") as InOutEntryVM ).TangentialCornersEntry;
            ExitEqualEntry = new CheckBoxData("ExitEqualEntry", "", "");
            // The handler runs on every property change of the checkbox, not only when it becomes
            // checked.
            ExitEqualEntry.PropertyChanged += ExitEqualEntry_PropertyChanged;
        }

        void ExitEqualEntry_PropertyChanged(object sender,PropertyChangedEventArgs e)
        {
            if (ExitEqualEntry.Checked)
            {
                // Any exception from the lookup or the copy is swallowed, leaving the exit values
                // as they were.
                try
                {
                    // The radius is copied before the type so that the ExitType setter sees the
                    // entry radius. For example, entry type 1 with radius "4" leaves the exit at
                    // type 1 and "4".
                    ExitRadius = (FindViewModel("../InOutEntry") as InOutEntryVM ).EntryRadius;
                    ExitType = (FindViewModel("../InOutEntry") as InOutEntryVM).EntryType;
                }
                catch
                {
                }


            }

            // The enable flags are refreshed in both cases, since unchecking the mirror flag
            // re-enables the exit fields.
            OnPropertyChanged("ExitRadiusIsEnabled");
            OnPropertyChanged("ExitTypeIsEnabled");
        }

        #endregion

        #region Properties


        public CheckBoxData TangentialCornersEntry { get; set; }
        public CheckBoxData ExitEqualEntry { get; set; }


        public int ExitType
        {
            get
            {
                return _ExitType;
            }
            set
            {
                _ExitType = value;

                // Same rule as the entry: type 0 forces "0", and other types fill in a tool-based
                // default only when the radius is empty or "0".
                if ( _ExitType == 0 )
                {
                    // Tangential
                    ExitRadius = "0";
                }
                else if ( string.IsNullOrEmpty(ExitRadius) || ExitRadius == "0" )
                {
                    ExitRadius = SetRadius(_ExitRadius);
                }

                OnPropertyChanged("ExitType");
                OnPropertyChanged("ExitRadius");
                OnPropertyChanged("ExitRadiusIsEnabled");
            }
        }

        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string ExitRadius
        {
            get
            {
                return _ExitRadius;
            }
            set
            {
                _ExitRadius = value;
                OnPropertyChanged("ExitRadius");
            }
        }

        public bool ExitRadiusIsEnabled
        {
            get
            {
                // Editable only when tangential corners and the mirror flag are both unchecked and
                // the type is 1.
                return ( TangentialCornersEntry.NotChecked && ExitEqualEntry.NotChecked && ExitType == 1 );
            }
        }
        public bool ExitTypeIsEnabled
        {
            get
            {
                return ( TangentialCornersEntry.NotChecked && ExitEqualEntry.NotChecked );
            }
        }




        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string OverCutLength
        {
            get
            {
                return _OverCutLength;
            }
            set
            {
                _OverCutLength = value;
                OnPropertyChanged("OverCutLength");
            }
        }

        public bool OverCutLengthIsEnabled
        {
            get
            {
                return true;
            }
        }
        /// <summary>
        /// Set by InOutVM from whether the parameter set contains "w_overtravel". It is a plain
        /// auto-property, so it raises no change notification.
        /// </summary>
        public bool OverCutLengthVisible { get; set; }


        #endregion



    }
}
