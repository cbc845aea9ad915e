// Stand-in for the CodeMeter .NET API's value types: only the members the licence manager calls.
using System;

namespace CodeMeter
{
    /// <summary>An open handle on the runtime (Server set), on a container (Box set) or on a product item (Item set).</summary>
    public class HCMSysEntry
    {
        static int _next;
        internal readonly int Id = ++_next;
        internal string Server;
        internal CmData.Box Box;
        internal CmData.Item Item;
        internal bool Released;
        public override string ToString() => Id.ToString();
    }

    public enum CmAccessOption { Local, Lan, LocalLan }
    public enum CmGetBoxesOption { AllPorts, Usb }
    public enum CmGetBoxContentsOption { Licenses }
    public enum CmGetServersOption { CmAllServers }
    public enum CmGetInfoOption { System, LocalFirmCodeListExt, LicenseTransferCheck, BoxEntryExt, LicenseInfo, LimAccount, ClusterList, UserListExt }
    public enum CmLtTransferOptions { None }
    public enum CmError { NoError, InvalidHandle, ServerNotFound, BoxNotFound, EntryNotFound }

    public class CmAccess
    {
        [Flags]
        public enum Option : uint { None = 0, Force = 1, NoUserLimit = 2, RefreshInfo = 4 }
    }

    public class CmAccess2
    {
        public CmAccess.Option Ctrl;
        public string Servername;
        public ushort BoxMask;
        public uint SerialNumber;
        public uint FirmCode;
        public uint ProductCode;
        public uint ProductItemReference;
    }

    public class CmBoxInfo
    {
        public ushort BoxMask;
        public uint SerialNumber;
    }

    /// <summary>Answer for the runtime itself (CmGetInfoOption.System).</summary>
    public class CmSystem
    {
        public bool LanServer;
    }

    /// <summary>The firm code a CmAct licence is bound to.</summary>
    public class CmActLicenseInfo2
    {
        public uint FirmCode;
    }

    public class CmBoxEntry2
    {
        public enum Status { None, Executable }
        public uint FirmCode;
        public uint ProductCode;
        public uint ProductItemRef;
        public uint ModuleRef;
        public uint FeatureMap;
        public uint LicenseQuantity;
        public CmTime ExpirationTime = new CmTime();
        public CmTime MaintenancePeriodEnd = new CmTime();
        public Status TransferStatus;
    }

    /// <summary>One entry of a product item's data; Data holds UTF-16 text of DataLen characters.</summary>
    public class CmEntryData
    {
        public uint Ctrl;
        public byte[] Data;
        public uint DataLen;
    }

    public static class CmConvert
    {
        public static CmGetInfoOption ToGlobalEntryOption(uint ctrl) => (CmGetInfoOption)ctrl;
    }

    public class CmNetInfoCluster
    {
        public uint FirmCode;
        public uint ProductItemRef;
        public ushort Mask;
        public uint Serial;
        public uint UsedLicenses;
    }

    public class CmNetInfoUserExt
    {
        public class CmCredential
        {
            public string Domain;
            public string Username;
        }
        public uint FirmCode;
        public uint ProductItemRef;
        public ushort Mask;
        public uint Serial;
        public string ClientAddress;
        public CmCredential Credential = new CmCredential();
    }

    /// <summary>A UTC point in time, also counted in seconds since 2000-01-01; 0 means "none".</summary>
    public class CmTime
    {
        static readonly DateTime Start = new DateTime(2000, 1, 1, 0, 0, 0, DateTimeKind.Utc);
        public ushort Year, Month, Day, Hours, Minutes, Seconds;
        public uint SecondsSince01_01_2000;

        public CmTime() { SetTime(0); }
        public CmTime(uint seconds) { SetTime(seconds); }
        public CmTime(CmTime other) { SetTime(other.GetTime()); }

        public DateTime GetDateTime() => new DateTime(Year, Month, Day, Hours, Minutes, Seconds, DateTimeKind.Utc);
        public uint GetTime() => (uint)(GetDateTime() - Start).TotalSeconds;

        public void SetTime(uint seconds)
        {
            DateTime t = Start.AddSeconds(seconds);
            SecondsSince01_01_2000 = seconds;
            Year = (ushort)t.Year; Month = (ushort)t.Month; Day = (ushort)t.Day;
            Hours = (ushort)t.Hour; Minutes = (ushort)t.Minute; Seconds = (ushort)t.Second;
        }
    }
}
