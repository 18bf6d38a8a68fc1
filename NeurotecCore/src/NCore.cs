using System;
using System.Runtime.InteropServices;

namespace Neurotec
{
	public static class NCore
	{
		/// <summary>
		/// Frees memory that a native library allocated and handed over. The native stand-ins
		/// allocate with malloc, which is what Marshal.FreeHGlobal releases under Mono on Linux.
		/// </summary>
		public static void Free(IntPtr ptr)
		{
			if (ptr != IntPtr.Zero) Marshal.FreeHGlobal(ptr);
		}

		/// <summary>Copies count contiguous native structures of elementType into a new array.</summary>
		public static Array PtrToStructureArray(IntPtr ptr, uint count, Type elementType)
		{
			Array result = Array.CreateInstance(elementType, (int)count);
			int size = Marshal.SizeOf(elementType);
			for (int i = 0; i < result.Length; i++)
			{
				result.SetValue(Marshal.PtrToStructure(new IntPtr(ptr.ToInt64() + (long)i * size), elementType), i);
			}
			return result;
		}
	}
}
