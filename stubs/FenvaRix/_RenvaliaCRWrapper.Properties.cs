// Stand-in for the 31 properties of the interop interface FenvaRix._RenvaliaCRWrapper (and its coclass
// RenvaliaCRWrapperClass) that tlbimp would generate from the type library of the ActiveX control
// {9C3131FB-8B72-11D5-BB8B-CC4DE7D0DE76}. Written from the callers in AxFenvaRix (names, types and
// DispIds as AxInterop.FenvaRix.cs forwards them; AxRenvaliaCRWrapper.CtlBottom reads Bottom). Plain: the
// control is not here, so nothing behind these declarations runs; they only let AxFenvaRix and FenvaRix compile.
namespace FenvaRix
{
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    public partial interface _RenvaliaCRWrapper
    {
        [DispId(1745027146)] int Events { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027145)] int EventIndex { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027144)] int SerialNumber { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027143)] short Id { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027142)] short TreeId { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027141)] short AsstId { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027140)] short Bottom { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027139)] short BottomDiaOb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027138)] short MidDiaOb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027137)] short TopDiaOb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027136)] short TestDiaOb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027135)] short BrhDiaOb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027134)] short BottomDiaIb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027133)] short MidDiaIb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027132)] short TopDiaIb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027131)] short TestDiaIb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027130)] short BrhDiaIb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027129)] short RealLength { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027128)] short EstimatedLength { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027127)] short SellLength { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027126)] int VolMidRed { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027125)] short MidRedLen { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027124)] short PriceType { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027123)] short Price { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027122)] short LosNr { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027121)] short Quality { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027120)] short BrkCode { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027119)] short LenClass { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027118)] short DiaClass { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027117)] short Color { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027116)] int LogTime { [MethodImpl(MethodImplOptions.InternalCall)] get; }
    }

    public partial class RenvaliaCRWrapperClass
    {
        [DispId(1745027146)] public virtual extern int Events { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027145)] public virtual extern int EventIndex { [MethodImpl(MethodImplOptions.InternalCall)] get; [MethodImpl(MethodImplOptions.InternalCall)] set; }
        [DispId(1745027144)] public virtual extern int SerialNumber { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027143)] public virtual extern short Id { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027142)] public virtual extern short TreeId { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027141)] public virtual extern short AsstId { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027140)] public virtual extern short Bottom { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027139)] public virtual extern short BottomDiaOb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027138)] public virtual extern short MidDiaOb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027137)] public virtual extern short TopDiaOb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027136)] public virtual extern short TestDiaOb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027135)] public virtual extern short BrhDiaOb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027134)] public virtual extern short BottomDiaIb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027133)] public virtual extern short MidDiaIb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027132)] public virtual extern short TopDiaIb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027131)] public virtual extern short TestDiaIb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027130)] public virtual extern short BrhDiaIb { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027129)] public virtual extern short RealLength { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027128)] public virtual extern short EstimatedLength { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027127)] public virtual extern short SellLength { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027126)] public virtual extern int VolMidRed { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027125)] public virtual extern short MidRedLen { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027124)] public virtual extern short PriceType { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027123)] public virtual extern short Price { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027122)] public virtual extern short LosNr { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027121)] public virtual extern short Quality { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027120)] public virtual extern short BrkCode { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027119)] public virtual extern short LenClass { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027118)] public virtual extern short DiaClass { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027117)] public virtual extern short Color { [MethodImpl(MethodImplOptions.InternalCall)] get; }
        [DispId(1745027116)] public virtual extern int LogTime { [MethodImpl(MethodImplOptions.InternalCall)] get; }
    }
}
