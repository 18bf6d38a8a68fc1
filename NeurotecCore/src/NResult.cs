using System;
using System.IO;
using System.Runtime.InteropServices;

namespace Neurotec
{
	/// <summary>
	/// Result codes of the native libraries: zero or positive (a length, a count) is success,
	/// negative is an error. The codes are listed in stubs/native/NCore.h.
	/// </summary>
	public static class NResult
	{
		public const int Ok = 0;
		public const int Failed = -1;
		public const int OutOfMemory = -2;
		public const int ArgumentNull = -3;
		public const int Argument = -4;
		public const int ArgumentOutOfRange = -5;
		public const int InvalidOperation = -6;
		public const int NotSupported = -7;
		public const int IO = -8;
		public const int Format = -9;

		public static void Check(int result)
		{
			if (result >= 0) return;
			string message = "Native call failed with code " + result;
			switch (result)
			{
				case OutOfMemory: throw new OutOfMemoryException(message);
				case ArgumentNull: throw new ArgumentNullException(null, message);
				case Argument: throw new ArgumentException(message);
				case ArgumentOutOfRange: throw new ArgumentOutOfRangeException(null, message);
				case InvalidOperation: throw new InvalidOperationException(message);
				case NotSupported: throw new NotSupportedException(message);
				case IO: throw new IOException(message);
				case Format: throw new FormatException(message);
				default: throw new ExternalException(message, result);
			}
		}
	}
}
