using System;

namespace wclCommon
{
  /// <summary>
  /// Turns broadcast power messages into a typed OnPowerStateChanged event, through a receiver that
  /// is opened and closed on demand.
  /// </summary>
  public class wclPowerEventsMonitor
  {
    #region Constants

    // PBT_APMSUSPEND
    private const UInt32 PBT_APMSUSPEND = 0x0004;
    // PBT_APMRESUMESUSPEND
    //  NOTE: this event is broadcast due to a resume operation initiated by a user.
    private const UInt32 PBT_APMRESUMESUSPEND = 0x0007;
    // PBT_APMRESUMEAUTOMATIC
    //  NOTE:
    //   * This event is broadcast after the system resumes operation due to an event (such as a timer event)
    //     that does not require user interaction.
    //   * When this event is sent, the system also sends PBT_APMRESUMESUSPEND. Applications should use PBT_APMRESUMESUSPEND
    //     to perform operations required for a user-initiated resume event, such as notify the user that the system has
    //     resumed operation.
    //   * <b>PBT_APMRESUMEAUTOMATIC has no requirements on operating system versions.</b>
    private const UInt32 PBT_APMRESUMEAUTOMATIC = 0x0012;

    #endregion

    #region Fields

    private wclMessageReceiver FReceiver;

    #endregion

    #region Handler

    protected virtual void MessageReceived(wclMessage Message)
    {
      // Power State Notification
      if ((Message.Category == wclMessageCategory.mcPowerChange) && (Message.Id == wclMessageKind.pcPowerStateChange))
      {
        // The category and id checked above guarantee this cast.
        wclPowerStateChangeMessage msg = (wclPowerStateChangeMessage)Message;
        wclPowerState State;

        switch (msg.State)
        {
          case PBT_APMSUSPEND:
            State = wclPowerState.psSuspend;
            break;
          case PBT_APMRESUMESUSPEND:
            State = wclPowerState.psResume;
            break;
          // Automatic resume is reported on its own; a user resume may follow as psResume.
          case PBT_APMRESUMEAUTOMATIC:
            State = wclPowerState.psResumeAutomatic;
            break;
          // Any other power event type is still raised, as psUnknown.
          default:
            State = wclPowerState.psUnknown;
            break;
        }
        DoPowerStateChanged(State);
      }
    } // MessageReceived

    #endregion

    #region Events

    protected virtual void DoPowerStateChanged(wclPowerState State)
    {
      if (OnPowerStateChanged != null)
        OnPowerStateChanged(this, State);
    }
    
    public event wclPowerStateChangedEvent OnPowerStateChanged;

    #endregion

    #region Constructor

    public wclPowerEventsMonitor()
    {
      FReceiver = new wclMessageReceiver();
      FReceiver.OnMessage += this.MessageReceived;
      OnPowerStateChanged = null;
    } // wclPowerEventsMonitor

    #endregion

    public int Close()
    {
      if (FReceiver.Listening)
        return FReceiver.Close();

      return wclErrors.WCL_E_POWERMONITOR_NOT_ACTIVE;
    }

    public int Open()
    {
      if (FReceiver.Listening)
        return wclErrors.WCL_E_POWERMONITOR_ACTIVE;

      // Open is refused on systems older than Windows 2000.
      if (wclOsVersion.OsVersion >= wclOsVersion.OS_VERSION_2K)
        return FReceiver.Open();

      return wclErrors.WCL_E_POWERMONITOR_OS_NOTSUPPORT;
    }

    #region Properties

    public bool Active
    {
      get { return FReceiver.Listening; }
    }

    #endregion
  }
}
