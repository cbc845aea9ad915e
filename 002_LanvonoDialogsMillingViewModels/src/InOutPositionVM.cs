/*
 * Holds four optional positions (start, entry, exit and end) as pairs of X and Y text values. It
 * also holds the checkbox that decides whether InOutVM writes these positions to the parameter
 * set. Each coordinate setter stores the text and raises its own change notification.
 * PickCoordinateCommand hides the main control during an interactive pick and writes the picked X
 * and Y into the pair named by the command parameter.
 */
using System.Windows;

using Lanvono.Dialogs.Common.Attributes;
using Lanvono.Dialogs.Common.Helpers;
using Lanvono.Dialogs.Common.ViewModels;
using Lanvono.Peps.PepsSettings;

namespace Lanvono.Dialogs.Milling.ViewModels
{
    /// <summary>
    ///     suffix position
    /// </summary>
    public class InOutPositionVM : ViewmodelBase
    {
        #region private members


        private string _StartX;

        private string _StartY;

        private string _EntryX;

        private string _EntryY;

        private string _ExitX;

        private string _ExitY;

        private string _EndX;

        private string _EndY;


        #endregion

        #region Ctor

        public InOutPositionVM(ViewmodelBase parent)
            : base(parent)
        {
            // The command can always execute; its parameter chooses which pair is filled.
            PickCoordinateCommand = new RelayCommand(PickCoordinate, o => { return true; });
            // Identified by the parameter key; InOutVM reads and writes "o_inout_position_checked"
            // through this checkbox.
            InOutPositionIsChecked = new CheckBoxData("o_inout_position_checked","","");
        }

        #endregion

        #region Properties

        public CheckBoxData InOutPositionIsChecked { get; set; }

        /// <summary>
        /// Set by InOutVM from whether the parameter set contains "w_xs"; the start pair is loaded
        /// only in that case.
        /// </summary>
        public bool StartVisible { get; set; }

        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string StartX
        {
            get
            {
                return _StartX;
            }
            set
            {
                _StartX = value;
                OnPropertyChanged("StartX");
            }
        }

        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string StartY
        {
            get
            {
                return _StartY;
            }
            set
            {
                _StartY = value;
                OnPropertyChanged("StartY");
            }
        }


        /// <summary>
        /// Set from the presence of "w_xentry"; this one flag governs the entry, exit and end pairs
        /// together.
        /// </summary>
        public bool EntryExitEndVisible { get; set; }

        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string EntryX
        {
            get
            {
                return _EntryX;
            }
            set
            {
                _EntryX = value;
                OnPropertyChanged("EntryX");
            }
        }
        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string EntryY
        {
            get
            {
                return _EntryY;
            }
            set
            {
                _EntryY = value;
                OnPropertyChanged("EntryY");
            }
        }
        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string ExitX
        {
            get
            {
                return _ExitX;
            }
            set
            {
                _ExitX = value;
                OnPropertyChanged("ExitX");
            }
        }
        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string ExitY
        {
            get
            {
                return _ExitY;
            }
            set
            {
                _ExitY = value;
                OnPropertyChanged("ExitY");
            }
        }
        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string EndX
        {
            get
            {
                return _EndX;
            }
            set
            {
                _EndX = value;
                OnPropertyChanged("EndX");
            }
        }
        [Range(typeof(double),double.MinValue,double.MaxValue)]
        public string EndY
        {
            get
            {
                return _EndY;
            }
            set
            {
                _EndY = value;
                OnPropertyChanged("EndY");
            }
        }

        public RelayCommand PickCoordinateCommand { get; set; }

        #endregion

        #region IRelayCommand
        /// <summary>
        /// Wählt einen Punkt aus.
        /// </summary>
        private void PickCoordinate(object param)
        {

            // The main control is hidden for the duration of the pick and shown again afterwards.
            MainCtrl.Hide();

            double x;
            double y;
            double z;
            // When the pick returns false, nothing is assigned. Z is read but not stored; only X
            // and Y are kept.
            if (PickingCSharp.Picking.PickCoordinate(out x, out y, out z))
            {
                // The parameter must be "Start", "Entry", "Exit" or "End"; any other text matches
                // no case and leaves all coordinates unchanged. For example, "Exit" with a pick at
                // (12, -3) sets ExitX to "12" and ExitY to "-3".
                switch ((string)param)
                {
                    case "Start":
                        StartX = x.ToString();
                        StartY = y.ToString();
                        break;
                    case "Entry":
                        EntryX = x.ToString();
                        EntryY = y.ToString();
                        break;
                    case "Exit":
                        ExitX = x.ToString();
                        ExitY = y.ToString();
                        break;
                    case "End":
                        EndX = x.ToString();
                        EndY = y.ToString();
                        break;
                }
            }

            MainCtrl.Show();
        }
        #endregion
    }
}
