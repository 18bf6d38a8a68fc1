using System;
using System.Runtime.InteropServices;

namespace Neurotec
{
	public delegate int NGetParameter(IntPtr handle, uint parameterId, IntPtr pValue);
	public delegate int NSetParameter(IntPtr handle, uint parameterId, IntPtr pValue);
	public delegate int NGetParameterWithPart(IntPtr handle, ushort partId, uint parameterId, IntPtr pValue);
	public delegate int NSetParameterWithPart(IntPtr handle, ushort partId, uint parameterId, IntPtr pValue);

	/// <summary>
	/// Reads and writes native parameters through a library's get/set entry points. A getter
	/// called with a null pValue returns the parameter's type code (TypeByte ... TypeBoolean, see
	/// stubs/native/NCore.h), so values are boxed as, and converted to, the parameter's own type.
	/// A handle of zero addresses the library-wide parameters.
	/// </summary>
	public static class NParameters
	{
		private const int TypeByte = 1;
		private const int TypeInt32 = 2;
		private const int TypeUInt32 = 3;
		private const int TypeDouble = 4;
		private const int TypeBoolean = 5;

		public static object GetValue(IntPtr handle, ushort parameterId, NGetParameter getParameter)
		{
			return GetValue(getParameter(handle, parameterId, IntPtr.Zero), p => getParameter(handle, parameterId, p));
		}

		public static object GetValue(IntPtr handle, ushort partId, ushort parameterId, NGetParameterWithPart getParameter)
		{
			return GetValue(getParameter(handle, partId, parameterId, IntPtr.Zero), p => getParameter(handle, partId, parameterId, p));
		}

		public static void SetValue(IntPtr handle, ushort parameterId, object value, NGetParameter getParameter, NSetParameter setParameter)
		{
			SetValue(getParameter(handle, parameterId, IntPtr.Zero), value, p => setParameter(handle, parameterId, p));
		}

		public static void SetValue(IntPtr handle, ushort partId, ushort parameterId, object value, NGetParameterWithPart getParameter, NSetParameterWithPart setParameter)
		{
			SetValue(getParameter(handle, partId, parameterId, IntPtr.Zero), value, p => setParameter(handle, partId, parameterId, p));
		}

		private static object GetValue(int typeCode, Func<IntPtr, int> get)
		{
			NResult.Check(typeCode);
			IntPtr p = Marshal.AllocHGlobal(8);
			try
			{
				NResult.Check(get(p));
				switch (typeCode)
				{
					case TypeByte: return Marshal.ReadByte(p);
					case TypeInt32: return Marshal.ReadInt32(p);
					case TypeUInt32: return (uint)Marshal.ReadInt32(p);
					case TypeDouble: return BitConverter.Int64BitsToDouble(Marshal.ReadInt64(p));
					case TypeBoolean: return Marshal.ReadInt32(p) != 0;
					default: throw new NotSupportedException("Parameter type " + typeCode + " is not supported");
				}
			}
			finally
			{
				Marshal.FreeHGlobal(p);
			}
		}

		private static void SetValue(int typeCode, object value, Func<IntPtr, int> set)
		{
			NResult.Check(typeCode);
			IntPtr p = Marshal.AllocHGlobal(8);
			try
			{
				switch (typeCode)
				{
					case TypeByte: Marshal.WriteByte(p, Convert.ToByte(value)); break;
					case TypeInt32: Marshal.WriteInt32(p, Convert.ToInt32(value)); break;
					case TypeUInt32: Marshal.WriteInt32(p, (int)Convert.ToUInt32(value)); break;
					case TypeDouble: Marshal.WriteInt64(p, BitConverter.DoubleToInt64Bits(Convert.ToDouble(value))); break;
					case TypeBoolean: Marshal.WriteInt32(p, Convert.ToBoolean(value) ? 1 : 0); break;
					default: throw new NotSupportedException("Parameter type " + typeCode + " is not supported");
				}
				NResult.Check(set(p));
			}
			finally
			{
				Marshal.FreeHGlobal(p);
			}
		}
	}
}
