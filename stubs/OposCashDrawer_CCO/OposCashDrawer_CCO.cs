// Stand-in for the interop of the OPOS cash drawer control (OposCashDrawer_CCO), an outside COM
// type library that can't be had here: the members that AxOPOSCashDrawer and TestWindow call.
namespace OposCashDrawer_CCO
{
    public interface IOPOSCashDrawer
    {
        int OpenResult { get; }
        string CheckHealthText { get; }
        bool Claimed { get; }
        bool DeviceEnabled { get; set; }
        bool FreezeEvents { get; set; }
        int ResultCode { get; }
        int ResultCodeExtended { get; }
        int State { get; }
        string ControlObjectDescription { get; }
        int ControlObjectVersion { get; }
        string ServiceObjectDescription { get; }
        int ServiceObjectVersion { get; }
        string DeviceDescription { get; }
        string DeviceName { get; }
        bool CapStatus { get; }
        bool DrawerOpened { get; }
        int BinaryConversion { get; set; }
        int CapPowerReporting { get; }
        int PowerNotify { get; set; }
        int PowerState { get; }
        bool CapStatusMultiDrawerDetect { get; }
        bool CapStatisticsReporting { get; }
        bool CapUpdateStatistics { get; }
        bool CapCompareFirmwareVersion { get; }
        bool CapUpdateFirmware { get; }

        void SODataDummy(int status);
        void SODirectIO(int eventNumber, ref int pData, ref string pString);
        void SOErrorDummy(int resultCode, int resultCodeExtended, int errorLocus, ref int pErrorResponse);
        void SOOutputCompleteDummy(int outputID);
        void SOStatusUpdate(int data);
        int SOProcessID();
        int CheckHealth(int level);
        int ClaimDevice(int timeout);
        int Close();
        int DirectIO(int command, ref int pData, ref string pString);
        int Open(string deviceName);
        int ReleaseDevice();
        int OpenDrawer();
        int WaitForDrawerClose(int beepTimeout, int beepFrequency, int beepDuration, int beepDelay);
        int ResetStatistics(string statisticsBuffer);
        int RetrieveStatistics(ref string pStatisticsBuffer);
        int UpdateStatistics(string statisticsBuffer);
        int CompareFirmwareVersion(string firmwareFileName, out int pResult);
        int UpdateFirmware(string firmwareFileName);
    }

    public interface _IOPOSCashDrawerEvents
    {
        void DirectIOEvent(int eventNumber, ref int pData, ref string pString);
        void StatusUpdateEvent(int data);
    }

    public delegate void _IOPOSCashDrawerEvents_DirectIOEventEventHandler(int EventNumber, ref int pData, ref string pString);

    public delegate void _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler(int Data);

    /// <summary>
    /// The control's class interface: its properties and methods plus its events.
    /// </summary>
    public interface OPOSCashDrawer : IOPOSCashDrawer
    {
        /// <summary>
        /// The events are declared directly here. A type-library import instead gives the class
        /// interface ComImport and CoClass attributes and takes its events from a separate
        /// _IOPOSCashDrawerEvents_Event interface.
        /// </summary>
        event _IOPOSCashDrawerEvents_DirectIOEventEventHandler DirectIOEvent;
        event _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler StatusUpdateEvent;
    }
}
