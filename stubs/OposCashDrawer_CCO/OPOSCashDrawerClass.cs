// Stand-in for the OPOS cash drawer control object, the USBPro service object behind it and the
// drawer itself: outside code and a device that can't be had here. It looks the logical device up
// where Drawer.Save registers it and keeps the device's state, result codes, events and
// statistics as the control would.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Runtime.InteropServices;
using System.Xml.Linq;
using Microsoft.Win32;

namespace OposCashDrawer_CCO
{
    [Guid("CCB90042-B81E-11D2-AB74-0040054C3719")]
    public class OPOSCashDrawerClass : OPOSCashDrawer
    {
        const string RegKey_CashDrawer = @"SOFTWARE\OLEforRetail\ServiceOPOS\CashDrawer\";

        // UnifiedPOS result codes
        const int OPOS_SUCCESS = 0;
        const int OPOS_E_CLOSED = 101;
        const int OPOS_E_NOTCLAIMED = 103;
        const int OPOS_E_DISABLED = 105;
        const int OPOS_E_ILLEGAL = 106;
        const int OPOS_E_NOEXIST = 109;

        const int OPOS_S_CLOSED = 1;
        const int OPOS_S_IDLE = 2;
        const int OPOS_PS_UNKNOWN = 2000;
        const int OPOS_PS_ONLINE = 2001;

        readonly Queue<Action> heldEvents = new Queue<Action>();
        bool freezeEvents;
        bool deviceEnabled;
        int powerNotify;
        string installDate;
        int goodOpenCount;
        int failedOpenCount;
        int failedCallCount;

        public event _IOPOSCashDrawerEvents_DirectIOEventEventHandler DirectIOEvent;
        public event _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler StatusUpdateEvent;

        public int OpenResult { get; private set; }
        public string CheckHealthText { get; private set; } = "";
        public bool Claimed { get; private set; }
        public int ResultCode { get; private set; }
        public int ResultCodeExtended { get { return 0; } }
        public int State { get; private set; } = OPOS_S_CLOSED;
        public string ControlObjectDescription { get { return "OPOS CashDrawer Control (stand-in)"; } }
        public int ControlObjectVersion { get { return 1014000; } }
        public string ServiceObjectDescription { get; private set; } = "";
        public int ServiceObjectVersion { get; private set; }
        public string DeviceDescription { get; private set; } = "";
        public string DeviceName { get; private set; } = "";
        public bool CapStatus { get { return true; } }
        public bool DrawerOpened { get; private set; }
        public int BinaryConversion { get; set; }
        public int CapPowerReporting { get { return 1; } }
        public int PowerState { get { return powerNotify == 1 && deviceEnabled ? OPOS_PS_ONLINE : OPOS_PS_UNKNOWN; } }
        public bool CapStatusMultiDrawerDetect { get { return false; } }
        public bool CapStatisticsReporting { get { return true; } }
        public bool CapUpdateStatistics { get { return false; } }
        public bool CapCompareFirmwareVersion { get { return false; } }
        public bool CapUpdateFirmware { get { return false; } }

        public bool DeviceEnabled
        {
            get { return deviceEnabled; }
            set
            {
                if (Result(Check(true, false)) != OPOS_SUCCESS || value == deviceEnabled)
                    return;
                deviceEnabled = value;
                if (value && powerNotify == 1)
                    SOStatusUpdate(OPOS_PS_ONLINE);
            }
        }

        /// <summary>
        /// While true, events are held back; clearing it delivers the held ones in order.
        /// </summary>
        public bool FreezeEvents
        {
            get { return freezeEvents; }
            set
            {
                freezeEvents = value;
                Result(OPOS_SUCCESS);
                while (!freezeEvents && heldEvents.Count > 0)
                    heldEvents.Dequeue()();
            }
        }

        public int PowerNotify
        {
            get { return powerNotify; }
            set
            {
                if (Result(State == OPOS_S_CLOSED ? OPOS_E_CLOSED : deviceEnabled ? OPOS_E_ILLEGAL : OPOS_SUCCESS) == OPOS_SUCCESS)
                    powerNotify = value;
            }
        }

        public int Open(string deviceName)
        {
            if (State != OPOS_S_CLOSED)
                return OpenResult = Result(OPOS_E_ILLEGAL);
            using (RegistryKey key = Registry.LocalMachine.OpenSubKey(RegKey_CashDrawer + deviceName))
            {
                if (key == null)
                    return OpenResult = Result(OPOS_E_NOEXIST);
                DeviceName = key.GetValue("DeviceName") as string ?? deviceName;
                DeviceDescription = key.GetValue("Description") as string ?? "";
                // Uses the entry's default value as ServiceObjectDescription and loads nothing. A
                // real OPOS control treats that value as the service object's ProgID and loads it.
                ServiceObjectDescription = key.GetValue("") as string ?? "";
                ServiceObjectVersion = UposVersion(key.GetValue("ServiceVersion") as string);
                installDate = key.GetValue("InstallDate") as string ?? "";
            }
            State = OPOS_S_IDLE;
            return OpenResult = Result(OPOS_SUCCESS);
        }

        public int Close()
        {
            if (Result(Check(false, false)) != OPOS_SUCCESS)
                return ResultCode;
            deviceEnabled = false;
            Claimed = false;
            State = OPOS_S_CLOSED;
            return Result(OPOS_SUCCESS);
        }

        /// <summary>
        /// The timeout is ignored and the claim never waits. A real control waits up to timeout
        /// milliseconds for a claim held elsewhere.
        /// </summary>
        public int ClaimDevice(int timeout)
        {
            if (Result(Check(false, false)) == OPOS_SUCCESS)
                Claimed = true;
            return ResultCode;
        }

        public int ReleaseDevice()
        {
            if (Result(Check(true, false)) == OPOS_SUCCESS)
                deviceEnabled = Claimed = false;
            return ResultCode;
        }

        public int OpenDrawer()
        {
            if (Result(Check(true, true)) != OPOS_SUCCESS)
            {
                failedOpenCount++;
                return ResultCode;
            }
            goodOpenCount++;
            DrawerOpened = true;
            SOStatusUpdate(1);
            return ResultCode;
        }

        /// <summary>
        /// The stand-in's clerk pushes an open drawer shut, so the call returns once it is closed.
        /// </summary>
        public int WaitForDrawerClose(int beepTimeout, int beepFrequency, int beepDuration, int beepDelay)
        {
            // The beep arguments are ignored and nothing waits. The real call blocks until the
            // drawer is shut and starts beeping after beepTimeout.
            if (Result(Check(true, true)) == OPOS_SUCCESS && DrawerOpened)
            {
                DrawerOpened = false;
                SOStatusUpdate(0);
            }
            return ResultCode;
        }

        /// <summary>
        /// The device answers a command with a DirectIOEvent of the same number, data and string;
        /// what the handlers leave comes back through pData and pString.
        /// </summary>
        public int DirectIO(int command, ref int pData, ref string pString)
        {
            if (Result(Check(true, true)) == OPOS_SUCCESS)
                SODirectIO(command, ref pData, ref pString);
            return ResultCode;
        }

        public int CheckHealth(int level)
        {
            string[] names = { "Internal", "External", "Interactive" };
            int result = Check(true, true);
            if (result == OPOS_SUCCESS && (level < 1 || level > 3))
                result = OPOS_E_ILLEGAL;
            if (result == OPOS_SUCCESS)
                CheckHealthText = names[level - 1] + " HCheck: Successful";
            return Result(result);
        }

        public int RetrieveStatistics(ref string pStatisticsBuffer)
        {
            if (Result(Check(true, true)) != OPOS_SUCCESS)
                return ResultCode;
            // The incoming buffer, which in UnifiedPOS names the statistics to retrieve, is
            // ignored, and all three counters are always returned.
            XDocument statistics = new XDocument(new XDeclaration("1.0", "UTF-8", null),
                new XElement("UPOSStat", new XAttribute("version", "1.14.0"),
                    new XElement("Event", Parameter("RequestedStatistic", "")),
                    new XElement("Equipment",
                        new XElement("UnifiedPOSVersion", "1.14"),
                        new XElement("DeviceCategory", new XAttribute("UPOS", "CashDrawer")),
                        new XElement("ManufacturerName", ServiceObjectDescription),
                        new XElement("ModelName", DeviceName),
                        new XElement("InstallationDate", installDate)),
                    Parameter("DrawerGoodOpenCount", goodOpenCount),
                    Parameter("DrawerFailedOpenCount", failedOpenCount),
                    Parameter("FailedCallCount", failedCallCount)));
            pStatisticsBuffer = statistics.Declaration + Environment.NewLine + statistics;
            return ResultCode;
        }

        public int ResetStatistics(string statisticsBuffer)
        {
            return Result(OPOS_E_ILLEGAL);
        }

        public int UpdateStatistics(string statisticsBuffer)
        {
            return Result(OPOS_E_ILLEGAL);
        }

        public int CompareFirmwareVersion(string firmwareFileName, out int pResult)
        {
            pResult = 0;
            return Result(OPOS_E_ILLEGAL);
        }

        public int UpdateFirmware(string firmwareFileName)
        {
            return Result(OPOS_E_ILLEGAL);
        }

        // A service object hands its events to the control through the SO members.
        public void SOStatusUpdate(int data)
        {
            Raise(() => StatusUpdateEvent?.Invoke(data));
        }

        public void SODirectIO(int eventNumber, ref int pData, ref string pString)
        {
            if (freezeEvents)
            {
                int data = pData;
                string text = pString;
                heldEvents.Enqueue(() => DirectIOEvent?.Invoke(eventNumber, ref data, ref text));
                return;
            }
            DirectIOEvent?.Invoke(eventNumber, ref pData, ref pString);
        }

        public void SODataDummy(int status)
        {
        }

        public void SOErrorDummy(int resultCode, int resultCodeExtended, int errorLocus, ref int pErrorResponse)
        {
        }

        public void SOOutputCompleteDummy(int outputID)
        {
        }

        public int SOProcessID()
        {
            return Process.GetCurrentProcess().Id;
        }

        void Raise(Action raise)
        {
            if (freezeEvents)
                heldEvents.Enqueue(raise);
            else
                raise();
        }

        int Check(bool claim, bool enable)
        {
            if (State == OPOS_S_CLOSED)
                return OPOS_E_CLOSED;
            if (claim && !Claimed)
                return OPOS_E_NOTCLAIMED;
            if (enable && !deviceEnabled)
                return OPOS_E_DISABLED;
            return OPOS_SUCCESS;
        }

        int Result(int result)
        {
            if (result != OPOS_SUCCESS)
                failedCallCount++;
            return ResultCode = result;
        }

        static XElement Parameter(string name, object value)
        {
            return new XElement("Parameter", new XElement("Name", name), new XElement("Value", value));
        }

        /// <summary>
        /// "1.2.3" becomes 1002003, the UnifiedPOS form of a version.
        /// </summary>
        static int UposVersion(string version)
        {
            Version parsed;
            if (!Version.TryParse(version, out parsed))
                return 0;
            return parsed.Major * 1000000 + parsed.Minor * 1000 + Math.Max(parsed.Build, 0);
        }
    }
}
