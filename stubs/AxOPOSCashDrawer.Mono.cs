// Stand-in for the part of Windows' ActiveX container that Mono's AxHost lacks: compiled into
// AxOposCashDrawer_CCO only where the build is not on Windows. When the wrapper's handle is
// created it creates the stand-in control once, attaches it as ocx and hands its events to the
// event multicaster. It makes no native window and constructs no ConnectionPointCookie.
namespace AxOposCashDrawer_CCO
{
    public partial class AxOPOSCashDrawer
    {
        protected override void CreateHandle()
        {
            if (this.ocx != null)
            {
                return;
            }
            OposCashDrawer_CCO.OPOSCashDrawerClass control = new OposCashDrawer_CCO.OPOSCashDrawerClass();
            this.ocx = control;
            this.eventMulticaster = new AxOPOSCashDrawerEventMulticaster(this);
            control.DirectIOEvent += this.eventMulticaster.DirectIOEvent;
            control.StatusUpdateEvent += this.eventMulticaster.StatusUpdateEvent;
        }

        protected override void SetVisibleCore(bool value)
        {
        }

        protected override bool ProcessMnemonic(char charCode)
        {
            return false;
        }
    }
}
