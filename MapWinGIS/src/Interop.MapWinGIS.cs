/*
 * Wraps a COM vector object; each extern method has no managed body, and the runtime forwards
 * every call to the registered COM class.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace MapWinGIS
{
	// Define une classe Vector implementant l'interface managée
	[ComImport]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("D226C4B1-C97C-469D-8CBC-8E3DF2139612")]
	public class VectorClass : IVector, Vector
	{
		//
		// Méthodes de l'interface :
		//

		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(4)]
		public virtual extern void Normalize();

		/// <summary>
		/// The argument is passed to the COM object as an interface pointer.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(5)]
		public virtual extern double Dot([In, MarshalAs(UnmanagedType.Interface)] Vector V);

		/// <summary>
		/// Both the argument and the returned Vector are passed as COM interface pointers.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(6)]
		[return: MarshalAs(UnmanagedType.Interface)]
		public virtual extern Vector CrossProduct([In, MarshalAs(UnmanagedType.Interface)] Vector V);
	}
}
