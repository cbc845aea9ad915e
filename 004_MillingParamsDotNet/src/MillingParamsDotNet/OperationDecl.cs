/*
 * Wraps a native mill/drill operation declaration built from vdmName, number and mode, and exposes
 * its values as read-only properties. Every getter queries the native declaration on each access,
 * so the values are whatever the native side holds. Dispose destroys the declaration and clears
 * the pointer.
 */
using System;
using System.Runtime.InteropServices;
using PepsApi;

namespace MillingParamsDotNet
{
    public class OperationDecl : IDisposable
    {
        /// <summary>
        /// Owned native declaration; it is null once Dispose_ has run, and the getters still pass
        /// the field on as it is.
        /// </summary>
        private unsafe PepsApi.MillDrillOperationDecl* decl;

        public unsafe string Description
        {
            get
            {
                // The native description is converted to a managed string by Helper.toString
                // before it is returned.
                string tString = Helper.toString(PepsApi.MillDrillOperationDeclMethods.GetDescription(this.decl));
                GC.KeepAlive(this);
                return tString;
            }
        }

        public unsafe int Number
        {
            get 
            {
                int tInteger = PepsApi.MillDrillOperationDeclMethods.GetNumber(this.decl);
                GC.KeepAlive(this);
                return tInteger;
            }
        }

        public unsafe int VdmName
        {
            get 
            {
                int tInteger = PepsApi.MillDrillOperationDeclMethods.GetVdmName(this.decl);
                GC.KeepAlive(this);
                return tInteger;
            }
        }

        public unsafe int Mode
        {
            get 
            {
                int tInteger = PepsApi.MillDrillOperationDeclMethods.GetMode(this.decl);
                GC.KeepAlive(this);
                return tInteger;
            }
        }

        /// <summary>
        /// The native operation type is cast to OperationType by numeric value, the same mapping
        /// ExpertParameter uses in the other direction.
        /// </summary>
        public unsafe OperationType Type
        {
            get
            {
                PepsApi.MillDrillOperationType tEnum = PepsApi.MillDrillOperationDeclMethods.GetMillDrillOperationType(this.decl);
                GC.KeepAlive(this);
                return (OperationType)tEnum;
            }
        }

        /// <summary>
        /// The arguments go to the native constructor unchanged; the managed side keeps no copy of
        /// them.
        /// </summary>
        public unsafe OperationDecl(int vdmName, int number, int mode)
        {
            decl = PepsApi.MillDrillOperationDeclMethods.CreateMillDrillOperationDecl(vdmName, number, mode);
            GC.KeepAlive(this);
        }

        unsafe private void Dispose_()
        {
            // The pointer is checked against null and reset afterwards, so calling Dispose
            // twice does not reach the engine with the same pointer.
            PepsApi.MillDrillOperationDecl* lDecl = decl;
            if (lDecl != null)
            {
                PepsApi.MillDrillOperationDeclMethods.DFMillDrillOperationDecl(lDecl);
                PepsObject.op_Delete(lDecl);
                decl = null;
            }
            GC.KeepAlive(this);
        }

        /// <summary>
        /// Only disposing true frees the native declaration.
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
