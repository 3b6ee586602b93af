// Stand-in for part of the wcl Common library (wclCommon): the messages and the message receiver
// that wclCommon's wclMessageBroadcaster.cs and wclPowerEventsMonitor.cs use. Written from those callers.
// The receiver subscribes to wclMessageBroadcaster (wclCommon's own code) and hands each posted message
// to OnMessage, through the SynchronizationContext of the thread that opened it when there is one.

using System;
using System.Threading;

namespace wclCommon
{
    public enum wclMessageCategory
    {
        mcHardwareChange = 1,
        mcPowerChange = 2
    }

    public enum wclMessageKind
    {
        hcHardwareChange = 1,
        pcPowerStateChange = 2
    }

    public enum wclPowerState
    {
        psUnknown = 0,
        psSuspend = 1,
        psResume = 2,
        psResumeAutomatic = 3
    }

    public enum wclMessageSynchronizationKind
    {
        skMessages = 0,
        skThread = 1,
        skApc = 2
    }

    public delegate void wclPowerStateChangedEvent(object Sender, wclPowerState State);

    public delegate void wclMessageEvent(wclMessage Message);

    public class wclMessage
    {
        protected wclMessage(wclMessageCategory Category, wclMessageKind Id)
        {
            this.Category = Category;
            this.Id = Id;
        }

        public wclMessageCategory Category { get; private set; }
        public wclMessageKind Id { get; private set; }

        /// <summary>Messages are managed objects here: nothing to free.</summary>
        public void Release()
        {
        }
    }

    public class wclPowerStateChangeMessage : wclMessage
    {
        public wclPowerStateChangeMessage(UInt32 State)
            : base(wclMessageCategory.mcPowerChange, wclMessageKind.pcPowerStateChange)
        {
            this.State = State;
        }

        /// <summary>The power event type (PBT_*).</summary>
        public UInt32 State { get; private set; }
    }

    public class wclHardwareChangeMessage : wclMessage
    {
        public wclHardwareChangeMessage(Guid InterfaceClass, Guid DeviceClass, string DeviceName, bool Arrived)
            : base(wclMessageCategory.mcHardwareChange, wclMessageKind.hcHardwareChange)
        {
            this.InterfaceClass = InterfaceClass;
            this.DeviceClass = DeviceClass;
            this.DeviceName = DeviceName;
            this.Arrived = Arrived;
        }

        public Guid InterfaceClass { get; private set; }
        public Guid DeviceClass { get; private set; }
        public string DeviceName { get; private set; }
        public bool Arrived { get; private set; }
    }

    public class wclMessageReceiver
    {
        internal int FThreadId;
        internal IntPtr FWnd = IntPtr.Zero;   // no message window here
        private SynchronizationContext FContext;

        public event wclMessageEvent OnMessage;

        public bool Listening { get; private set; }

        public int Open()
        {
            if (Listening)
                return wclErrors.WCL_E_RECEIVER_ALREADY_LISTENING;
            FThreadId = Thread.CurrentThread.ManagedThreadId;
            FContext = SynchronizationContext.Current;
            int Res = wclMessageBroadcaster.Subscribe(this);
            Listening = Res == 0;
            return Res;
        }

        public int Close()
        {
            if (!Listening)
                return wclErrors.WCL_E_RECEIVER_NOT_LISTENING;
            Listening = false;
            return wclMessageBroadcaster.Unsubscribe(this);
        }

        internal void Post(wclMessage Message, bool Wait)
        {
            SynchronizationContext context = FContext;
            if (context == null)
                DoMessage(Message);
            else if (Wait)
                context.Send(delegate { DoMessage(Message); }, null);
            else
                context.Post(delegate { DoMessage(Message); }, null);
        }

        private void DoMessage(wclMessage Message)
        {
            wclMessageEvent handler = OnMessage;
            if (handler != null)
                handler(Message);
        }
    }
}
