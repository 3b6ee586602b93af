// Stand-in for the interop interfaces that tlbimp would generate for the ActiveX control
// {9C3131FB-8B72-11D5-BB8B-CC4DE7D0DE76} and that FenvaRix lacks: the source dispinterface
// __RenvaliaCRWrapper, its event interface __RenvaliaCRWrapper_Event and the coclass interface
// RenvaliaCRWrapper. Written from the callers in AxFenvaRix and FenvaRix. Plain: the source
// interface has no events (AxFenvaRix's multicaster and FenvaRix's sink helper implement none); the control is not here.
namespace FenvaRix
{
    using System.Runtime.InteropServices;

    // IID from the bytes in __RenvaliaCRWrapper_EventProvider.Init (__RenvaliaCRWrapper_EventProvider.cs).
    [ComImport, Guid("9C3131FC-8B72-11D5-BB8B-CC4DE7D0DE76"), InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType((short)4240)]
    public interface __RenvaliaCRWrapper
    {
    }

    [ComVisible(false), ComEventInterface(typeof(__RenvaliaCRWrapper), typeof(__RenvaliaCRWrapper_EventProvider)), TypeLibType((short)16)]
    public interface __RenvaliaCRWrapper_Event
    {
    }

    [ComImport, Guid("9C3131FA-8B72-11D5-BB8B-CC4DE7D0DE76"), CoClass(typeof(RenvaliaCRWrapperClass))]
    public interface RenvaliaCRWrapper : _RenvaliaCRWrapper, __RenvaliaCRWrapper_Event
    {
    }
}
