/*
 * Loads the WinIo library that matches the process bitness, initializes it, and writes the value 1
 * as a 32-bit word to a fixed physical address through its SetPhysLong export. It then shuts WinIo
 * down and unloads the library. Each native entry point is looked up by name with GetProcAddress
 * and called through a StdCall delegate. Failures throw exceptions, and the library is freed on
 * every throwing path after it has loaded.
 */
using System;
using System.Runtime.InteropServices;
using System.Globalization;

namespace GpsPowerControl
{
	public class GpsPowerControl
	{
		/// <summary>
		/// Handle returned by LoadLibrary, passed to every GetProcAddress and FreeLibrary call in
		/// TurnGpsOn.
		/// </summary>
		static IntPtr hMod;
		
		[UnmanagedFunctionPointer(System.Runtime.InteropServices.CallingConvention.StdCall)]
		delegate bool GetPhysLongType(UIntPtr PhysAddr, out uint PhysVal);
		[UnmanagedFunctionPointer(System.Runtime.InteropServices.CallingConvention.StdCall)]
		delegate bool InitializeWinIoType();
		[UnmanagedFunctionPointer(System.Runtime.InteropServices.CallingConvention.StdCall)]
		delegate bool SetPhysLongType(UIntPtr PhysAddr, uint PhysVal);
		[UnmanagedFunctionPointer(System.Runtime.InteropServices.CallingConvention.StdCall)]
		delegate bool ShutdownWinIoType();
		
		[DllImport("kernel32.dll")]
		static extern IntPtr LoadLibrary(string DllName);
		[DllImport("kernel32.dll")]
		static extern IntPtr GetProcAddress(IntPtr hModule, string ProcName);
		[DllImport("kernel32")]
		static extern bool FreeLibrary(IntPtr hModule);

		static string physicalAddress;
		
		public static void TurnGpsOn()
		{
			IntPtr procAddress;
			
			// Pointer size selects the DLL: 4 bytes means a 32-bit process and 8 a 64-bit one.
			if(IntPtr.Size == 4)
			{
				// If we are running as a 32bit process
				hMod = LoadLibrary("WinIo32.dll");
				physicalAddress = "FED0D048";
				
			} else if(IntPtr.Size == 8)
			{
				// If we are running as a 64bit process
				hMod = LoadLibrary("WinIo64.dll");
				physicalAddress = "0000000000000000";
			}
			
			if(hMod == IntPtr.Zero)
				throw new Exception("Can't find WinIo dll.\nMake sure the WinIo library files are located in the same directory as your executable file.");
			
			procAddress = GetProcAddress(hMod, "InitializeWinIo");
			// Because || short-circuits, the delegate is called only when the export was found; a
			// false return means WinIo did not initialize.
			if(procAddress == IntPtr.Zero || !((InitializeWinIoType)Marshal.GetDelegateForFunctionPointer(procAddress, typeof(InitializeWinIoType)))())
			{
			    FreeLibrary(hMod);
				throw new Exception("Error returned from InitializeWinIo.\nMake sure you are running with administrative privileges and that the WinIo library files are located in the same directory as your executable file.");
			}
			
			// This assignment sets the address for both bitnesses, replacing the value chosen
			// above.
			physicalAddress = "FED0D048";
			try
			{
			procAddress = GetProcAddress(hMod, "SetPhysLong");
			if(procAddress != IntPtr.Zero)
			{
				// The hex string is parsed as an unsigned 64-bit number and then converted to a
				// pointer-sized value.
				UIntPtr addr = (UIntPtr)ulong.Parse(physicalAddress, NumberStyles.HexNumber);
				SetPhysLongType setValue = (SetPhysLongType)Marshal.GetDelegateForFunctionPointer(procAddress, typeof(SetPhysLongType));
				
				uint val = 1;
				
				if(!setValue(addr, val))
					throw new Exception("Error returned from SetPhysLong");
				
			} else
				throw new Exception("Unable to find SetPhysLong");
			}
			finally
			{
				// Runs whether or not the write succeeded, so WinIo is shut down and the library
				// released after any exception in the try block.
				IntPtr shutdown = GetProcAddress(hMod, "ShutdownWinIo");
				if(shutdown != IntPtr.Zero)
					((ShutdownWinIoType)Marshal.GetDelegateForFunctionPointer(shutdown, typeof(ShutdownWinIoType)))();
				FreeLibrary(hMod);
			}
		}
	}
}
