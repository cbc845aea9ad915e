/*
 * Supplies the entry and exit view models with a default arc radius derived from the current tool
 * diameter. SetRadius chooses where to look up the tool data from the type of its parent view
 * model. It returns 55 percent of the diameter as text, or the caller's current value when no
 * diameter is available.
 */
using Lanvono.Dialogs.Common.Attributes;
using Lanvono.Dialogs.Common.Helpers;
using Lanvono.Dialogs.Common.ViewModels;
using Lanvono.Dialogs.Tools.ViewModels;
using Lanvono.Peps.PepsSettings;

using MillingParamsDotNet;

namespace Lanvono.Dialogs.Milling.ViewModels
{
    /// <summary>
    /// base class for entry and exit
    /// </summary>
    public class InOutEntryExitVM : ViewmodelBase
    {
        #region Ctor
        public InOutEntryExitVM(ViewmodelBase parent)
            : base(parent)
        {
        }
        #endregion

        #region Methodes

        /// <summary>
        /// Setzt den Radius in abhängigkeit zum Werkzeugdurchmesser
        /// </summary>
        public string SetRadius(string aktuell)
        {
            // The tool data sits at a different depth depending on the parent. It is two "../"
            // segments up under InOutVM or ExpertInOutVM, and three segments up for any other
            // parent.
            if (Parent is InOutVM)
            {
                ToolGlobalDataVM tooldata = FindViewModel("../../ToolGlobalData") as ToolGlobalDataVM;
                if (tooldata != null && !string.IsNullOrEmpty(tooldata.Measurement.DiameterD))
                {
                    // Example: a diameter of "10" gives 10 / 100 * 55 = 5.5, returned as "5.5".
                    return ( tooldata.Measurement.DiameterD.ToDouble() / 100.0
                             * 55 ).ToString();
                }
            }
            //Expert
            else if (Parent is ExpertInOutVM)
            {
                ExpertToolGlobalDataVM tooldata = FindViewModel("../../ToolGlobalData") as ExpertToolGlobalDataVM;
                if (tooldata != null && !string.IsNullOrEmpty(tooldata.Measurement.DiameterD))
                {
                    return ( tooldata.Measurement.DiameterD.ToDouble() / 100.0
                             * 55 ).ToString();
                }
            }
            else
            {
                ToolGlobalDataVM tooldata = FindViewModel("../../../ToolGlobalData") as ToolGlobalDataVM;
                if (tooldata != null && !string.IsNullOrEmpty(tooldata.Measurement.DiameterD))
                {
                    return ( tooldata.Measurement.DiameterD.ToDouble() / 100.0
                             * 55 ).ToString();
                }
            }

            // Reached when the lookup fails or the diameter is empty, so the caller keeps its
            // existing radius.
            return aktuell;
        }

        #endregion
    }
}
