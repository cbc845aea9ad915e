/*
 * Owns one native geolib object and exposes its values as properties, each getter and setter
 * passing straight through to a native call on the held pointer. OpenStandardBin loads the native
 * object's standard data, after which the getters return it; ExpertParameter reads them this way.
 * ToString joins the values into one space-separated line. Dispose destroys the native object and
 * sets the pointer to null, while the properties and ToString still pass the field on as it
 * stands.
 */
using System;
using System.Runtime.InteropServices;
using PepsApi;

namespace MillingParamsDotNet
{
    public class GeolibWrapper : IDisposable
    {
        /// <summary>
        /// Native object created in the constructor and owned by this wrapper until Dispose_ frees
        /// it and sets the field to null.
        /// </summary>
        private unsafe PepsApi.GeolibWrapper* geolib;

        public unsafe GeolibWrapper()
        {
            // GC.KeepAlive here and after every native call keeps this wrapper reachable until the
            // native call before it has returned.
            geolib = PepsApi.GeolibWrapperMethods.CreateGeolibWrapper();
            GC.KeepAlive(this);
        }

        unsafe private void Dispose_()
        {
            // The pointer is copied to a local and checked against null before it is destroyed.
            // The field is cleared, so a second Dispose does not pass the same pointer to the
            // engine again.
            PepsApi.GeolibWrapper* lGeolib = geolib;
            if (lGeolib != null)
            {
                PepsApi.GeolibWrapperMethods.DFGeolibWrapper(lGeolib);
                PepsObject.op_Delete(lGeolib);
                geolib = null;
            }
            GC.KeepAlive(this);
        }

        /// <summary>
        /// A plain double read from and written to the native object on every access; nothing is
        /// cached on the managed side, and the same holds for every property below.
        /// </summary>
        public unsafe double RampAngle
        {
            get
            {
                double tDouble = PepsApi.GeolibWrapperMethods.GetRampAngle(this.geolib);
                GC.KeepAlive(this);
                return tDouble;
            }
            set
            {
                PepsApi.GeolibWrapperMethods.SetRampAngle(this.geolib, value);
                GC.KeepAlive(this);
            }
        }

        public unsafe double RampLengthPercent
        {
            get
            {
                double tDouble = PepsApi.GeolibWrapperMethods.GetRampLengthPercent(this.geolib);
                GC.KeepAlive(this);
                return tDouble;
            }
            set
            {
                PepsApi.GeolibWrapperMethods.SetRampLengthPercent(this.geolib, value);
                GC.KeepAlive(this);
            }
        }

        /// <summary>
        /// The adaptive roughing link clearance height and link length threshold factor are both
        /// copied by ExpertParameter and printed by ToString as the ninth and tenth fields.
        /// </summary>
        unsafe public double AdaptiveRoughingLinkClearanceHeight
        {
            get 
            {
                double tDouble = PepsApi.GeolibWrapperMethods.GetAdaptiveRoughingLinkClearanceHeight(this.geolib);
                GC.KeepAlive(this);
                return tDouble;
            }
            set 
            {
                PepsApi.GeolibWrapperMethods.SetAdaptiveRoughingLinkClearanceHeight(this.geolib, value);
                GC.KeepAlive(this);
            }
        }
        unsafe public double AdaptiveRoughingLinkLengthThresholdFactor
        {
            get
            {
                double tDouble = PepsApi.GeolibWrapperMethods.GetAdaptiveRoughingLinkLengthThresholdFactor(this.geolib);
                GC.KeepAlive(this);
                return tDouble;
            }
            set
            {
                PepsApi.GeolibWrapperMethods.SetAdaptiveRoughingLinkLengthThresholdFactor(this.geolib, value);
                GC.KeepAlive(this);
            }
        }

        /// <summary>
        /// DepthStep and NumberOfSlices4DepthStep are neither printed by ToString nor copied by
        /// ExpertParameter.SetHS2DStandard.
        /// </summary>
        unsafe public double DepthStep
        {
            get
            {
                double tDouble = PepsApi.GeolibWrapperMethods.GetDepthStep(this.geolib);
                GC.KeepAlive(this);
                return tDouble;
            } 
            set 
            {
                PepsApi.GeolibWrapperMethods.SetDepthStep(this.geolib, value);
                GC.KeepAlive(this);
            }
        }
        
        unsafe public int NumberOfSlices4DepthStep
        {
            get
            {
                int tInteger = PepsApi.GeolibWrapperMethods.GetNumberOfSlices4DepthStep(this.geolib);
                GC.KeepAlive(this);
                return tInteger;
            } 
            set 
            {
                PepsApi.GeolibWrapperMethods.SetNumberOfSlices4DepthStep(this.geolib, value);
                GC.KeepAlive(this);
            }
        }
        
        unsafe public double StartHeight
        {
            get
            {
                double tDouble = PepsApi.GeolibWrapperMethods.GetStartHeight(this.geolib);
                GC.KeepAlive(this);
                return tDouble;
            } 
            set 
            {
                PepsApi.GeolibWrapperMethods.SetStartHeight(this.geolib, value);
                GC.KeepAlive(this);
            }
        }
        
        unsafe public double EndHeight
        {
            get
            {
                double tDouble = PepsApi.GeolibWrapperMethods.GetEndHeight(this.geolib);
                GC.KeepAlive(this);
                return tDouble;
            } 
            set 
            {
                PepsApi.GeolibWrapperMethods.SetEndHeight(this.geolib, value);
                GC.KeepAlive(this);
            }
        }
        
        unsafe public double Infeed
        {
            get
            {
                double tDouble = PepsApi.GeolibWrapperMethods.GetInfeed(this.geolib);
                GC.KeepAlive(this);
                return tDouble;
            } 
            set 
            {
                PepsApi.GeolibWrapperMethods.SetInfeed(this.geolib, value);
                GC.KeepAlive(this);
            }
        }
        
        unsafe public double MaxStepoverDistance
        {
            get
            {
                double tDouble = PepsApi.GeolibWrapperMethods.GetMaxStepoverDistance(this.geolib);
                GC.KeepAlive(this);
                return tDouble;
            } 
            set 
            {
                PepsApi.GeolibWrapperMethods.SetMaxStepoverDistance(this.geolib, value);
                GC.KeepAlive(this);
            }
        }
        
        unsafe public double StockRemain
        {
            get
            {
                double tDouble = PepsApi.GeolibWrapperMethods.GetStockRemain(this.geolib);
                GC.KeepAlive(this);
                return tDouble;
            } 
            set 
            {
                PepsApi.GeolibWrapperMethods.SetStockRemain(this.geolib, value);
                GC.KeepAlive(this);
            }
        }
        
        /// <summary>
        /// The machine type is converted between the managed and native enums by numeric value, so
        /// both must keep matching members.
        /// </summary>
        unsafe public MachType CurMachType
        {
            get
            {
                PepsApi.MachType tEnum = PepsApi.GeolibWrapperMethods.GetCurMachType(this.geolib);
                GC.KeepAlive(this);
                return (MachType)tEnum;
            } 
            set 
            {
                PepsApi.GeolibWrapperMethods.SetCurMachType(this.geolib, (PepsApi.MachType)value);
                GC.KeepAlive(this);
            }
        }
        
        /// <summary>
        /// Fills the native object with its standard values; ExpertParameter calls this before
        /// reading any property.
        /// </summary>
        unsafe public void OpenStandardBin()
        {
            PepsApi.GeolibWrapperMethods.OpenStandardBin(this.geolib);
            GC.KeepAlive(this);
        }

        /// <summary>
        /// Reads ten values straight from the native object in a fixed order: start height, end
        /// height, infeed, stock remain, machine type as an integer, max stepover, ramp length
        /// percent, ramp angle, link clearance height and link threshold factor.
        /// </summary>
        unsafe public override string ToString()
        {
            object[] args = new object[11];
            double gStartHeight = PepsApi.GeolibWrapperMethods.GetStartHeight(this.geolib);
            GC.KeepAlive(this);
            args[0] = gStartHeight;
            double gEndHeight = PepsApi.GeolibWrapperMethods.GetEndHeight(this.geolib);
            GC.KeepAlive(this);
            args[1] = gEndHeight;
            double gInfeed = PepsApi.GeolibWrapperMethods.GetInfeed(this.geolib);
            GC.KeepAlive(this);
            args[2] = gInfeed;
            double gStockRemain = PepsApi.GeolibWrapperMethods.GetStockRemain(this.geolib);
            GC.KeepAlive(this);
            args[3] = gStockRemain;
            PepsApi.MachType machType = PepsApi.GeolibWrapperMethods.GetCurMachType(this.geolib);
            GC.KeepAlive(this);
            args[4] = (int)machType;
            double gMaxStepoverDistance = PepsApi.GeolibWrapperMethods.GetMaxStepoverDistance(this.geolib);
            GC.KeepAlive(this);
            args[5] = gMaxStepoverDistance;
            double gRampLengthPercent = PepsApi.GeolibWrapperMethods.GetRampLengthPercent(this.geolib);
            GC.KeepAlive(this);
            args[6] = gRampLengthPercent;
            double gRampAngle = PepsApi.GeolibWrapperMethods.GetRampAngle(this.geolib);
            GC.KeepAlive(this);
            args[7] = gRampAngle;
            double gAdaptiveRoughingLinkClearanceHeight = PepsApi.GeolibWrapperMethods.GetAdaptiveRoughingLinkClearanceHeight(this.geolib);
            GC.KeepAlive(this);
            args[8] = gAdaptiveRoughingLinkClearanceHeight;
            double gAdaptiveRoughingLinkLengthThresholdFactor = PepsApi.GeolibWrapperMethods.GetAdaptiveRoughingLinkLengthThresholdFactor(this.geolib);
            GC.KeepAlive(this);
            args[9] = gAdaptiveRoughingLinkLengthThresholdFactor;
            // The eleventh field is always 0, so a reader of this string always sees eleven
            // space-separated values.
            args[10] = 0;

            // Example: values 10, 0, 2.5, 0.1, machine type 1, 3, 50, 2, 5 and 1.5 give "10 0 2.5
            // 0.1 1 3 50 2 5 1.5 0".
            String tRes = String.Format("{0} {1} {2} {3} {4} {5} {6} {7} {8} {9} {10}", args);
            // Doubles are formatted with the current culture, so in one that uses a comma as the
            // decimal mark 2.5 first appears as "2,5"; replacing every comma gives dot decimals
            // whatever the culture.
            tRes = tRes.Replace(",", ".");
            GC.KeepAlive(this);
            return tRes;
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

        /// <summary>
        /// Frees the native object and suppresses finalization; a second call finds the field null
        /// and does nothing more.
        /// </summary>
        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
            GC.KeepAlive(this);
        }
    }


}
