using Lanvono.Dialogs.Common.ViewModels;

namespace Lanvono.Dialogs.Tools.ViewModels
{
    /// <summary>
    /// The tool page of a dialog.
    /// </summary>
    public class ToolGlobalDataVM : ViewmodelBase
    {
        public ToolGlobalDataVM(ViewmodelBase parent)
            : base(parent)
        {
            Measurement = new ToolMeasurementVM(this);
        }

        public ToolMeasurementVM Measurement { get; set; }
    }

    /// <summary>
    /// The tool page of an expert dialog.
    /// </summary>
    public class ExpertToolGlobalDataVM : ViewmodelBase
    {
        public ExpertToolGlobalDataVM(ViewmodelBase parent)
            : base(parent)
        {
            Measurement = new ToolMeasurementVM(this);
        }

        public ToolMeasurementVM Measurement { get; set; }
    }

    /// <summary>
    /// A tool's measures, as the user writes them.
    /// </summary>
    public class ToolMeasurementVM : ViewmodelBase
    {
        private string _DiameterD;

        public ToolMeasurementVM(ViewmodelBase parent)
            : base(parent)
        {
        }

        public string DiameterD
        {
            get
            {
                return _DiameterD;
            }
            set
            {
                _DiameterD = value;
                OnPropertyChanged("DiameterD");
            }
        }
    }

    /// <summary>
    /// The In/Out page of an expert dialog.
    /// </summary>
    public class ExpertInOutVM : ViewmodelBase
    {
        public ExpertInOutVM(ViewmodelBase parent)
            : base(parent)
        {
        }
    }
}
