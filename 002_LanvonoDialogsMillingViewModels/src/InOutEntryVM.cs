/*
 * Holds the entry settings: an entry type, an entry radius and the tangential-corners checkbox
 * that InOutExitVM also reuses. Changing the type keeps the radius consistent with it and
 * refreshes the bindings that depend on both.
 */
using Lanvono.Dialogs.Common.Attributes;
using Lanvono.Dialogs.Common.Helpers;
using Lanvono.Dialogs.Common.ViewModels;

namespace Lanvono.Dialogs.Milling.ViewModels
{
    /// <summary>
    ///     suffix entry
    /// </summary>
    public class InOutEntryVM : InOutEntryExitVM
    {
        #region private members

        private int _EntryType;

        private string _EntryRadius;

        #endregion

        #region Properties

        public CheckBoxData TangentialCornersEntry { get; set; }

        public int EntryType
        {
            get
            {
                return _EntryType;
            }
            set
            {
                _EntryType = value;

                // Type 0 always forces the radius to "0". Any other type only fills in a default
                // when the radius is empty or "0", so a radius the user already entered survives.
                if ( _EntryType == 0 )
                {
                    // Tangential
                    EntryRadius = "0";
                }
                else if ( string.IsNullOrEmpty(EntryRadius) || EntryRadius == "0" )
                {
                    // SetRadius receives the current radius as its fallback, so without a tool
                    // diameter the value stays as it was.
                    EntryRadius = SetRadius(_EntryRadius);
                }

                OnPropertyChanged("EntryType");
                OnPropertyChanged("EntryRadius");
                // Raised here because the enabled state depends on EntryType.
                OnPropertyChanged("EntryRadiusIsEnabled");
            }
        }

        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string EntryRadius
        {
            get
            {
                return _EntryRadius;
            }
            set
            {
                _EntryRadius = value;
                OnPropertyChanged("EntryRadius");
            }
        }

        public bool EntryRadiusIsEnabled
        {
            get
            {
                // The radius field is editable only with tangential corners unchecked and type 1.
                return ( TangentialCornersEntry.NotChecked && EntryType == 1 );
            }
        }

        #endregion



        #region Ctor

        public InOutEntryVM(ViewmodelBase parent)
            : base(parent)
        {
            // InOutExitVM's constructor takes this same instance, so both view models share one
            // checkbox.
            TangentialCornersEntry = new CheckBoxData("TangentialCornersEntry", "", "");
        }
        #endregion


    }
}
