namespace MillingParamsDotNet
{
    /// <summary>The engine's milling and drilling operation types; the values equal PepsApi.MillDrillOperationType's.</summary>
    public enum OperationType
    {
        OTDRILL = PepsApi.MillDrillOperationType.OTDRILL,
        OT2DCONTOUR = PepsApi.MillDrillOperationType.OT2DCONTOUR,
        OT2DPOCKET = PepsApi.MillDrillOperationType.OT2DPOCKET,
        OT2DHIGHSPEEDROUGH = PepsApi.MillDrillOperationType.OT2DHIGHSPEEDROUGH
    }

    /// <summary>The engine's machine types; the values equal PepsApi.MachType's.</summary>
    public enum MachType
    {
        MILL = PepsApi.MachType.MILL,
        TURNMILL = PepsApi.MachType.TURNMILL,
        MILLTURN = PepsApi.MachType.MILLTURN
    }
}
