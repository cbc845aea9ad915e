/*
 * Wraps a native expert parameter section that is created for one operation type and freed on
 * Dispose. For the 2D high-speed roughing type, the constructor also fills the section with
 * standard values read through a GeolibWrapper, writing only keys the section already holds.
 */
using System;
using System.Runtime.InteropServices;
using PepsApi;

namespace MillingParamsDotNet
{
    public partial class ExpertParameter : IExpertDialogData, IDisposable
    {
        /// <summary>
        /// Native section owned by this object; Dispose_ frees it and sets the field to null.
        /// </summary>
        private unsafe PepsApi.ExpertParameterSection* dict;

        /// <summary>
        /// The operation type is cast to the native enum by numeric value, so both enums must keep
        /// the same values. Because SetHS2DStandard is virtual, an override in a derived class runs
        /// here, before that class's constructor body.
        /// </summary>
        public unsafe ExpertParameter(OperationType dictType)
        {
            dict = PepsApi.ExpertParameterSectionMethods.CreateExpertParameterSection((PepsApi.MillDrillOperationType)dictType);
            if (dictType == OperationType.OT2DHIGHSPEEDROUGH)
            {
                SetHS2DStandard();
            }
        }

        unsafe private void Dispose_()
        {
            PepsApi.ExpertParameterSection* lDict = dict;
            if (lDict != null)
            {
                PepsApi.ExpertParameterSectionMethods.DFExpertParameterSection(lDict);
                PepsObject.op_Delete(lDict);
                dict = null;
            }
            GC.KeepAlive(this);
        }

        public virtual void SaveChanges()
        {
        }

        /// <summary>
        /// Opens the standard data first, then copies each value into the section only where
        /// ExistsKey finds its key, so a section without a key is left untouched. Doubles are
        /// turned into strings with the current culture, and the machine type is stored as its
        /// integer value. The finally block frees the native GeolibWrapper even if a call throws.
        /// </summary>
        public virtual void SetHS2DStandard()
        {
            GeolibWrapper geolibWrapper = new GeolibWrapper();
            try
            {
                geolibWrapper.OpenStandardBin();
                if (ExistsKey("w_start_height")) 
                {
                    SetString("w_start_height", "" + geolibWrapper.StartHeight);
                }
                if (ExistsKey("w_depth")) 
                {
                    SetString("w_depth", "" + geolibWrapper.EndHeight);
                }
                if (ExistsKey("w_infeed"))
                {
                    SetString("w_infeed", "" + geolibWrapper.Infeed);
                }
                if (ExistsKey("w_allowance"))
                {
                    SetString("w_allowance", "" + geolibWrapper.StockRemain);
                }
                if (ExistsKey("i_cur_mach_type")) 
                {
                    SetInt("i_cur_mach_type", (int)geolibWrapper.CurMachType);
                }
                if (ExistsKey("w_max_stepover_distance"))
                {
                    SetString("w_max_stepover_distance", "" + geolibWrapper.MaxStepoverDistance);
                }
                if (ExistsKey("w_ramp_length_percent"))
                {
                    SetString("w_ramp_length_percent", "" + geolibWrapper.RampLengthPercent);
                }
                if (ExistsKey("w_ramp_angle"))
                {
                    SetString("w_ramp_angle", "" + geolibWrapper.RampAngle);
                }
                if (ExistsKey("w_adaptive_roughing_link_clearance_height"))
                {
                    SetString("w_adaptive_roughing_link_clearance_height", "" + geolibWrapper.AdaptiveRoughingLinkClearanceHeight);
                }
                if (ExistsKey("w_adaptive_roughing_link_threshold_factor"))
                {
                    SetString("w_adaptive_roughing_link_threshold_factor", "" + geolibWrapper.AdaptiveRoughingLinkLengthThresholdFactor);
                }
            }
            finally
            {
                geolibWrapper.Dispose();
            }
            GC.KeepAlive(this);
        }

        /// <summary>
        /// Only disposing true reaches Dispose_; a call with false releases nothing.
        /// </summary>
        protected virtual void Dispose([MarshalAs(UnmanagedType.U1)] bool disposing)
        {
            if (disposing)
            {
                Dispose_();
            }
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
            GC.KeepAlive(this);
        }
    }
}
