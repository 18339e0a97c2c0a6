/*
 * Wraps a COM cash drawer control in a Windows Forms AxHost so .NET code can host it on a form,
 * call its methods and properties, and receive its events. AxHost creates the COM object from the
 * CLSID. AttachInterfaces then casts it to IOPOSCashDrawer and stores it in ocx, which every
 * property and method forwards to after a null check. CreateSink registers an
 * AxOPOSCashDrawerEventMulticaster as the control's event sink. When the control fires an event,
 * the multicaster wraps the arguments in an event-args object and calls back into this wrapper's
 * RaiseOn methods, which invoke the attached .NET handlers. For DirectIO events, changes the
 * handlers make to the args object are copied back to the control through ref parameters.
 */
namespace AxOposCashDrawer_CCO
{
    using System;
    using System.Runtime.InteropServices;
    using System.ComponentModel;
    using System.Windows.Forms;
    
    
    [System.ComponentModel.DesignTimeVisible(true)]
    [System.Windows.Forms.AxHost.ClsidAttribute("{ccb90042-b81e-11d2-ab74-0040054c3719}")]
    public partial class AxOPOSCashDrawer : System.Windows.Forms.AxHost
    {
        /// <summary>
        /// Typed COM interface of the hosted control. It stays null until AttachInterfaces
        /// succeeds, and while it is null every member below throws InvalidActiveXStateException
        /// instead of forwarding.
        /// </summary>
        private OposCashDrawer_CCO.IOPOSCashDrawer ocx;

        /// <summary>
        /// Sink object handed to the control in CreateSink. It holds a back reference to this
        /// wrapper so that incoming COM events reach the .NET handlers.
        /// </summary>
        private AxOPOSCashDrawerEventMulticaster eventMulticaster;

        /// <summary>
        /// Connection made in CreateSink and broken in DetachSink. It stays null if CreateSink
        /// failed before assigning it.
        /// </summary>
        private System.Windows.Forms.AxHost.ConnectionPointCookie cookie;

        /// <summary>
        /// Backing delegate for DirectIOEvent. It is written only through the compare-and-swap
        /// loops in the event accessors and is read in RaiseOnDirectIOEvent. It is null when no
        /// handler is attached.
        /// </summary>
        private _IOPOSCashDrawerEvents_DirectIOEventEventHandler DirectIOEventEvent;

        /// <summary>
        /// Backing delegate for StatusUpdateEvent, handled the same way as DirectIOEventEvent.
        /// </summary>
        private _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler StatusUpdateEventEvent;

        /// <summary>
        /// Passes the same CLSID as the ClsidAttribute to AxHost, which uses it to create the COM
        /// object. Nothing is connected here: ocx and the sink are set later by AttachInterfaces
        /// and CreateSink.
        /// </summary>
        public AxOPOSCashDrawer() : 
                base("ccb90042-b81e-11d2-ab74-0040054c3719")
        {
        }

        /// <summary>
        /// DispId matches the dispatch id of the control's property. Hidden keeps the designer from
        /// writing the value into form code, so these values are only read or set at run time once
        /// the control exists.
        /// </summary>
        [System.Runtime.InteropServices.DispIdAttribute(49)]
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int OpenResult
        {
            get
            {
                // Guard repeated in every member. If the control has not been created, or
                // AttachInterfaces could not cast it, the call fails with an exception naming the
                // member and the kind of access rather than a NullReferenceException.
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("OpenResult", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                // Read through on each access with nothing cached, so the value always comes from
                // the control at that moment.
                return this.ocx.OpenResult;
            }
        }

        [System.Runtime.InteropServices.DispIdAttribute(13)]
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string CheckHealthText
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CheckHealthText", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CheckHealthText;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(14)]
        public virtual bool Claimed
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Claimed", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.Claimed;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(17)]
        public virtual bool DeviceEnabled
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeviceEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DeviceEnabled;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeviceEnabled", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.DeviceEnabled = value;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(18)]
        public virtual bool FreezeEvents
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FreezeEvents", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.FreezeEvents;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("FreezeEvents", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                this.ocx.FreezeEvents = value;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(22)]
        public virtual int ResultCode
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ResultCode", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ResultCode;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(23)]
        public virtual int ResultCodeExtended
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ResultCodeExtended", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ResultCodeExtended;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(24)]
        public virtual int CtlState
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CtlState", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.State;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(25)]
        public virtual string ControlObjectDescription
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ControlObjectDescription", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ControlObjectDescription;
            }
        }

        [System.Runtime.InteropServices.DispIdAttribute(26)]
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int ControlObjectVersion
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ControlObjectVersion", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ControlObjectVersion;
            }
        }

        [System.Runtime.InteropServices.DispIdAttribute(27)]
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string ServiceObjectDescription
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ServiceObjectDescription", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ServiceObjectDescription;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(28)]
        public virtual int ServiceObjectVersion
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ServiceObjectVersion", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.ServiceObjectVersion;
            }
        }

        [System.Runtime.InteropServices.DispIdAttribute(29)]
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual string DeviceDescription
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeviceDescription", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DeviceDescription;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(30)]
        public virtual string DeviceName
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DeviceName", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DeviceName;
            }
        }

        [System.Runtime.InteropServices.DispIdAttribute(50)]
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool CapStatus
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CapStatus", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CapStatus;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(51)]
        public virtual bool DrawerOpened
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DrawerOpened", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.DrawerOpened;
            }
        }

        [System.Runtime.InteropServices.DispIdAttribute(11)]
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int BinaryConversion
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BinaryConversion", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.BinaryConversion;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("BinaryConversion", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // Forwarded unchanged. The wrapper does not validate or range-check the integer,
                // so any value reaches the control.
                this.ocx.BinaryConversion = value;
            }
        }

        [System.Runtime.InteropServices.DispIdAttribute(12)]
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual int CapPowerReporting
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CapPowerReporting", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CapPowerReporting;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(20)]
        public virtual int PowerNotify
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PowerNotify", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PowerNotify;
            }
            set
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PowerNotify", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertySet);
                }
                // As with the other setters, the value is passed through without checks.
                this.ocx.PowerNotify = value;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(21)]
        public virtual int PowerState
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("PowerState", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.PowerState;
            }
        }

        [System.Runtime.InteropServices.DispIdAttribute(52)]
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool CapStatusMultiDrawerDetect
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CapStatusMultiDrawerDetect", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CapStatusMultiDrawerDetect;
            }
        }

        [System.Runtime.InteropServices.DispIdAttribute(39)]
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool CapStatisticsReporting
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CapStatisticsReporting", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CapStatisticsReporting;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(40)]
        public virtual bool CapUpdateStatistics
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CapUpdateStatistics", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CapUpdateStatistics;
            }
        }

        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        [System.Runtime.InteropServices.DispIdAttribute(44)]
        public virtual bool CapCompareFirmwareVersion
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CapCompareFirmwareVersion", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CapCompareFirmwareVersion;
            }
        }

        [System.Runtime.InteropServices.DispIdAttribute(45)]
        [System.ComponentModel.DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public virtual bool CapUpdateFirmware
        {
            get
            {
                if ((this.ocx == null))
                {
                    throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CapUpdateFirmware", System.Windows.Forms.AxHost.ActiveXInvokeKind.PropertyGet);
                }
                return this.ocx.CapUpdateFirmware;
            }
        }

        public event _IOPOSCashDrawerEvents_DirectIOEventEventHandler DirectIOEvent
        {
            add
            {
                // Lock-free add: take a snapshot of the current delegate, build a combined one,
                // and publish it only if the field still holds the snapshot.
                _IOPOSCashDrawerEvents_DirectIOEventEventHandler handler = this.DirectIOEventEvent;
                _IOPOSCashDrawerEvents_DirectIOEventEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IOPOSCashDrawerEvents_DirectIOEventEventHandler newValue = ((_IOPOSCashDrawerEvents_DirectIOEventEventHandler)(System.Delegate.Combine(prevHandler, value)));
                    // CompareExchange returns what the field held. If another thread changed the
                    // field in between, that value differs from prevHandler and the loop retries
                    // with it. Example: threads A and B both read null and B's swap succeeds
                    // first. A's swap then returns B's delegate, so A loops and combines onto it,
                    // and both handlers are kept.
                    handler = System.Threading.Interlocked.CompareExchange(ref this.DirectIOEventEvent, newValue, prevHandler);
                }
                while (((object)handler != (object)prevHandler));
            }
            remove
            {
                // Same retry loop for removal. Removing a handler that was never added leaves the
                // list unchanged. Removing the last one sets the field to null, which
                // RaiseOnDirectIOEvent treats as having no subscribers.
                _IOPOSCashDrawerEvents_DirectIOEventEventHandler handler = this.DirectIOEventEvent;
                _IOPOSCashDrawerEvents_DirectIOEventEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    // Delegate.Remove takes out the last matching occurrence, so a handler added
                    // twice must be removed twice.
                    _IOPOSCashDrawerEvents_DirectIOEventEventHandler newValue = ((_IOPOSCashDrawerEvents_DirectIOEventEventHandler)(System.Delegate.Remove(prevHandler, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.DirectIOEventEvent, newValue, prevHandler);
                }
                while (((object)handler != (object)prevHandler));
            }
        }

        public event _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler StatusUpdateEvent
        {
            // Same lock-free add and remove accessors as DirectIOEvent, working on
            // StatusUpdateEventEvent.
            add
            {
                _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler handler = this.StatusUpdateEventEvent;
                _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler newValue = ((_IOPOSCashDrawerEvents_StatusUpdateEventEventHandler)(System.Delegate.Combine(prevHandler, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.StatusUpdateEventEvent, newValue, prevHandler);
                }
                while (((object)handler != (object)prevHandler));
            }
            remove
            {
                _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler handler = this.StatusUpdateEventEvent;
                _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler prevHandler;
                do
                {
                    prevHandler = handler;
                    _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler newValue = ((_IOPOSCashDrawerEvents_StatusUpdateEventEventHandler)(System.Delegate.Remove(prevHandler, value)));
                    handler = System.Threading.Interlocked.CompareExchange(ref this.StatusUpdateEventEvent, newValue, prevHandler);
                }
                while (((object)handler != (object)prevHandler));
            }
        }

        /// <summary>
        /// The SO-prefixed methods are forwarded to the control like any other call; the wrapper
        /// adds nothing beyond the null guard.
        /// </summary>
        public virtual void SODataDummy(int status)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SODataDummy", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SODataDummy(status);
        }

        /// <summary>
        /// pData and pString are passed by reference, so values the control writes back are visible
        /// to the caller after the call returns.
        /// </summary>
        public virtual void SODirectIO(int eventNumber, ref int pData, ref string pString)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SODirectIO", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SODirectIO(eventNumber, ref pData, ref pString);
        }

        /// <summary>
        /// pErrorResponse is ref: the caller's value goes in and the control may overwrite it.
        /// </summary>
        public virtual void SOErrorDummy(int resultCode, int resultCodeExtended, int errorLocus, ref int pErrorResponse)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SOErrorDummy", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SOErrorDummy(resultCode, resultCodeExtended, errorLocus, ref pErrorResponse);
        }

        public virtual void SOOutputCompleteDummy(int outputID)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SOOutputCompleteDummy", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SOOutputCompleteDummy(outputID);
        }

        public virtual void SOStatusUpdate(int data)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SOStatusUpdate", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            this.ocx.SOStatusUpdate(data);
        }

        /// <summary>
        /// Returns the control's integer result unchanged.
        /// </summary>
        public virtual int SOProcessID()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("SOProcessID", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.SOProcessID();
        }

        /// <summary>
        /// The control's integer result is returned as is. The wrapper does not throw on a failure
        /// code, so callers have to inspect the return value, or ResultCode, themselves.
        /// </summary>
        public virtual int CheckHealth(int level)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CheckHealth", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CheckHealth(level);
        }

        /// <summary>
        /// timeout is passed through untouched. The call is synchronous, so the calling thread
        /// waits until the control returns.
        /// </summary>
        public virtual int ClaimDevice(int timeout)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ClaimDevice", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ClaimDevice(timeout);
        }

        /// <summary>
        /// Closes through the control only. It does not touch cookie, eventMulticaster or ocx, so
        /// the wrapper's sink connection stays in place.
        /// </summary>
        public virtual int Close()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Close", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Close();
        }

        /// <summary>
        /// pData and pString are in-out: the caller's values are sent and then replaced by whatever
        /// the control returns.
        /// </summary>
        public virtual int DirectIO(int command, ref int pData, ref string pString)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("DirectIO", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.DirectIO(command, ref pData, ref pString);
        }

        /// <summary>
        /// deviceName is passed as given. A null or empty name is not checked here and is left to
        /// the control. The hosted control must already exist, otherwise the guard throws.
        /// </summary>
        public virtual int Open(string deviceName)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("Open", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.Open(deviceName);
        }

        public virtual int ReleaseDevice()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ReleaseDevice", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ReleaseDevice();
        }

        /// <summary>
        /// Returns the control's result code. The drawer state is not tracked here; read
        /// DrawerOpened to see it.
        /// </summary>
        public virtual int OpenDrawer()
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("OpenDrawer", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.OpenDrawer();
        }

        /// <summary>
        /// The four beep values are forwarded unchanged, and the calling thread waits until the
        /// control returns.
        /// </summary>
        public virtual int WaitForDrawerClose(int beepTimeout, int beepFrequency, int beepDuration, int beepDelay)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("WaitForDrawerClose", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.WaitForDrawerClose(beepTimeout, beepFrequency, beepDuration, beepDelay);
        }

        /// <summary>
        /// The buffer string is forwarded unchanged; the result is the control's return code.
        /// </summary>
        public virtual int ResetStatistics(string statisticsBuffer)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("ResetStatistics", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.ResetStatistics(statisticsBuffer);
        }

        /// <summary>
        /// pStatisticsBuffer is ref, so the caller's string is sent in and replaced by the
        /// control's result.
        /// </summary>
        public virtual int RetrieveStatistics(ref string pStatisticsBuffer)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("RetrieveStatistics", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.RetrieveStatistics(ref pStatisticsBuffer);
        }

        /// <summary>
        /// Forwarded like ResetStatistics; the wrapper does not parse or check the buffer.
        /// </summary>
        public virtual int UpdateStatistics(string statisticsBuffer)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UpdateStatistics", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.UpdateStatistics(statisticsBuffer);
        }

        /// <summary>
        /// pResult is out and is assigned by the call. When the guard throws, the caller never
        /// receives a value for it.
        /// </summary>
        public virtual int CompareFirmwareVersion(string firmwareFileName, out int pResult)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("CompareFirmwareVersion", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.CompareFirmwareVersion(firmwareFileName, out pResult);
        }

        /// <summary>
        /// The file name is forwarded unchanged. The wrapper neither checks the path nor waits for
        /// anything beyond the control's return.
        /// </summary>
        public virtual int UpdateFirmware(string firmwareFileName)
        {
            if ((this.ocx == null))
            {
                throw new System.Windows.Forms.AxHost.InvalidActiveXStateException("UpdateFirmware", System.Windows.Forms.AxHost.ActiveXInvokeKind.MethodInvoke);
            }
            return this.ocx.UpdateFirmware(firmwareFileName);
        }

        protected override void CreateSink()
        {
            // Create a new instance of our event sink class and hook it
            // up to the ActiveX control.
            try
            {
                // The multicaster receives this wrapper as its parent, so its COM callbacks can
                // reach the RaiseOn methods.
                this.eventMulticaster = new AxOPOSCashDrawerEventMulticaster(this);
                // Uses ocx as the connection point source, so AttachInterfaces must have set it
                // first. If anything here throws, the exception is swallowed: calls still work,
                // but no events arrive and cookie may stay null.
                this.cookie = new System.Windows.Forms.AxHost.ConnectionPointCookie(this.ocx, this.eventMulticaster, typeof(OposCashDrawer_CCO._IOPOSCashDrawerEvents));
            }
            catch (System.Exception)
            {
            }
        }

        protected override void DetachSink()
        {
            // Disconnect our event sink from the ActiveX control.
            try
            {
                // If CreateSink never assigned cookie, this throws NullReferenceException. The
                // catch absorbs that, as it does any failure to disconnect, so teardown continues.
                this.cookie.Disconnect();
            }
            catch (System.Exception)
            {
            }
        }

        protected override void AttachInterfaces()
        {
            try
            {
                // GetOcx returns the created COM object. The cast fails if the object does not
                // implement IOPOSCashDrawer, and the swallowed exception leaves ocx null, so every
                // member then throws InvalidActiveXStateException.
                this.ocx = ((OposCashDrawer_CCO.IOPOSCashDrawer)(this.GetOcx()));
            }
            catch (System.Exception)
            {
            }
        }

        /// <summary>
        /// Called synchronously by the multicaster. With no subscribers the event is dropped, and e
        /// goes back to the control unchanged.
        /// </summary>
        internal void RaiseOnDirectIOEvent(object sender, _IOPOSCashDrawerEvents_DirectIOEventEvent e)
        {
            if ((this.DirectIOEventEvent != null))
            {
                // All handlers run in turn on the same e, so a later handler sees any changes to
                // pData or pString made by an earlier one.
                this.DirectIOEventEvent(sender, e);
            }
        }

        /// <summary>
        /// Same pattern for status updates, except that nothing is returned to the control.
        /// </summary>
        internal void RaiseOnStatusUpdateEvent(object sender, _IOPOSCashDrawerEvents_StatusUpdateEventEvent e)
        {
            if ((this.StatusUpdateEventEvent != null))
            {
                this.StatusUpdateEventEvent(sender, e);
            }
        }
    }

    /// <summary>
    /// Handler signature for DirectIOEvent. sender is the AxOPOSCashDrawer, not the sink.
    /// </summary>
    public delegate void _IOPOSCashDrawerEvents_DirectIOEventEventHandler(object sender, _IOPOSCashDrawerEvents_DirectIOEventEvent e);

    /// <summary>
    /// Mutable argument bag. Its fields are public and writable, which is how handlers send pData
    /// and pString back to the control.
    /// </summary>
    public class _IOPOSCashDrawerEvents_DirectIOEventEvent
    {
        public int eventNumber;

        public int pData;

        public string pString;

        /// <summary>
        /// Copies in the values the control sent; pData and pString start as the control's inputs.
        /// </summary>
        public _IOPOSCashDrawerEvents_DirectIOEventEvent(int eventNumber, int pData, string pString)
        {
            this.eventNumber = eventNumber;
            this.pData = pData;
            this.pString = pString;
        }
    }

    /// <summary>
    /// Handler signature for StatusUpdateEvent; sender is the wrapper.
    /// </summary>
    public delegate void _IOPOSCashDrawerEvents_StatusUpdateEventEventHandler(object sender, _IOPOSCashDrawerEvents_StatusUpdateEventEvent e);

    /// <summary>
    /// Carries the single status value. Changes to data are not sent back to the control.
    /// </summary>
    public class _IOPOSCashDrawerEvents_StatusUpdateEventEvent
    {
        public int data;

        public _IOPOSCashDrawerEvents_StatusUpdateEventEvent(int data)
        {
            this.data = data;
        }
    }

    /// <summary>
    /// ClassInterfaceType.None exposes to COM only the implemented _IOPOSCashDrawerEvents
    /// interface, which is the type passed to the ConnectionPointCookie.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxOPOSCashDrawerEventMulticaster : OposCashDrawer_CCO._IOPOSCashDrawerEvents
    {

        /// <summary>
        /// Set once in the constructor and used by both callbacks to reach the wrapper's handlers.
        /// </summary>
        AxOPOSCashDrawer parent;

        public AxOPOSCashDrawerEventMulticaster(AxOPOSCashDrawer parent)
        {
            this.parent = parent;
        }

        /// <summary>
        /// The control calls this for each DirectIO event. Example: the control sends pData 3 and
        /// pString "A", and a handler sets e.pData = 7. After RaiseOnDirectIOEvent, pData becomes 7
        /// and pString stays "A", and those are the values the control reads back.
        /// </summary>
        public virtual void DirectIOEvent(int eventNumber, ref int pData, ref string pString)
        {
            _IOPOSCashDrawerEvents_DirectIOEventEvent e = new _IOPOSCashDrawerEvents_DirectIOEventEvent(eventNumber, pData, pString);
            this.parent.RaiseOnDirectIOEvent(this.parent, e);
            // The copy-back must come after the raise. If a handler throws, these lines are
            // skipped, the exception leaves this method, and the ref values stay as the control
            // sent them.
            pData = e.pData;
            pString = e.pString;
        }

        /// <summary>
        /// Passes data through. There is no ref parameter, so nothing flows back to the control.
        /// </summary>
        public virtual void StatusUpdateEvent(int data)
        {
            _IOPOSCashDrawerEvents_StatusUpdateEventEvent e = new _IOPOSCashDrawerEvents_StatusUpdateEventEvent(data);
            this.parent.RaiseOnStatusUpdateEvent(this.parent, e);
        }
    }
}
