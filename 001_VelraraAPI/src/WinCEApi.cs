using System;
using System.Runtime.InteropServices;

namespace Velrara.API
{
	/// <summary>
	/// The local memory and handle calls of the Windows CE API that Device uses: zero-filled
	/// local allocations (LMEM_ZEROINIT), a free that accepts IntPtr.Zero, and CloseHandle.
	/// </summary>
	internal static class WinCEApi
	{
		public static IntPtr AllocHLocal(int cb)
		{
			IntPtr block = Marshal.AllocHGlobal(cb);
			Marshal.Copy(new byte[cb], 0, block, cb);
			return block;
		}

		public static void FreeHLocal(IntPtr block)
		{
			if (block != IntPtr.Zero)
			{
				Marshal.FreeHGlobal(block);
			}
		}

		public static bool Win32_CloseHandle(IntPtr handle)
		{
			return true;
		}
	}
}
