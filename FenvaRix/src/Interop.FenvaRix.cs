/*
 * Declares the managed side of a COM component: a coclass whose extern methods are run by the
 * runtime's COM interop rather than by C# bodies, an interface with the same method slots, and a
 * hidden helper that implements the event interface. Callers reach the native object through the
 * class or the interface, and every argument is passed by reference in both directions, so the
 * native side may rewrite what the caller passed.
 */
namespace FenvaRix
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    /// <summary>
    /// FHidden keeps the helper out of type library browsers, and ClassInterfaceType.None exposes
    /// only the interfaces it implements to COM clients.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class __RenvaliaCRWrapper_SinkHelper : __RenvaliaCRWrapper
    {
        /// <summary>
        /// Public so code outside the class can store and read it; it holds 0 until assigned.
        /// </summary>
        public int m_dwCookie;
        /// <summary>
        /// Internal, so only this assembly can create the helper.
        /// </summary>
        internal __RenvaliaCRWrapper_SinkHelper()
        {
            this.m_dwCookie = 0;
        }
    }
    [ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType((short)32), Guid("9C3131FB-8B72-11D5-BB8B-CC4DE7D0DE76"), ComSourceInterfaces("FenvaRix.__RenvaliaCRWrapper\0\0")]
    public partial class RenvaliaCRWrapperClass : _RenvaliaCRWrapper, RenvaliaCRWrapper, __RenvaliaCRWrapper_Event
    {
        // Methods
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004d)]
        public virtual extern bool OpenFile([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);
        /// <summary>
        /// EventMask is a 16-bit short and, being ref, may come back changed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004e)]
        public virtual extern int EventsInAFile([In, Out] ref short EventMask);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030050)]
        public virtual extern int GetLogVolumes([In, Out] ref short Index);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030051)]
        public virtual extern short GetCalDiams([In, Out] ref short Index);
        /// <summary>
        /// vParam is marshaled as a COM VARIANT, so any value the native side accepts can be boxed
        /// into it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030052)]
        public virtual extern void SetParameters([In, Out] ref short ParamIndex, [In, Out] ref short nPointer, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object vParam, [In, Out, Optional] ref short nPointer2);
        /// <summary>
        /// The BStr file name is ref, so the native call may replace the caller's string; the bool
        /// result crosses as a COM boolean.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030053)]
        public virtual extern bool WriteGermanAscii([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sFileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030054)]
        public virtual extern bool WriteFinnAscii([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sFileName);
    }

    /// <summary>
    /// DispIds here match those on RenvaliaCRWrapperClass member for member; changing one side
    /// alone breaks late-bound dispatch to the native component.
    /// </summary>
    [ComImport, Guid("9C3131FA-8B72-11D5-BB8B-CC4DE7D0DE76"), TypeLibType((short)4304)]
    public partial interface _RenvaliaCRWrapper
    {
        /// <summary>
        /// Same signature as the class's OpenFile; calls through this interface reach the same
        /// native method.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004d)]
        bool OpenFile([In, Out, MarshalAs(UnmanagedType.BStr)] ref string FileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x6003004e)]
        int EventsInAFile([In, Out] ref short EventMask);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030050)]
        int GetLogVolumes([In, Out] ref short Index);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030051)]
        short GetCalDiams([In, Out] ref short Index);
        /// <summary>
        /// Parameter order and marshaling must stay identical to the class's SetParameters.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030052)]
        void SetParameters([In, Out] ref short ParamIndex, [In, Out] ref short nPointer, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object vParam, [In, Out, Optional] ref short nPointer2);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030053)]
        bool WriteGermanAscii([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sFileName);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030054)]
        bool WriteFinnAscii([In, Out, MarshalAs(UnmanagedType.BStr)] ref string sFileName);
    }
}
