using System;

namespace Neurotec.Images
{
	/// <summary>
	/// Pixel format as the native library passes it: 4 bytes, byte 0 bits per pixel, byte 1 channel
	/// count, byte 2 flags (1 = indexed, pixels are palette indices).
	/// </summary>
	[Serializable]
	public struct NPixelFormat
	{
		private uint value;

		private NPixelFormat(uint value)
		{
			this.value = value;
		}

		/// <summary>1 bit per pixel, 8 pixels a byte with the first in the high bit; 1 is white.</summary>
		public static readonly NPixelFormat Monochrome = new NPixelFormat(0x0101);
		/// <summary>8 bits per pixel, 0 is black.</summary>
		public static readonly NPixelFormat Grayscale = new NPixelFormat(0x0108);
		/// <summary>24 bits per pixel, red, green and blue bytes in that order.</summary>
		public static readonly NPixelFormat Rgb = new NPixelFormat(0x0318);

		public bool IsIndexed
		{
			get { return (value & 0x10000) != 0; }
		}

		public static bool operator ==(NPixelFormat a, NPixelFormat b)
		{
			return a.value == b.value;
		}

		public static bool operator !=(NPixelFormat a, NPixelFormat b)
		{
			return a.value != b.value;
		}

		public override bool Equals(object obj)
		{
			return obj is NPixelFormat && ((NPixelFormat)obj).value == value;
		}

		public override int GetHashCode()
		{
			return (int)value;
		}
	}

	/// <summary>Rotation (clockwise) followed by a horizontal flip; the values of System.Drawing.RotateFlipType.</summary>
	public enum NImageRotateFlipType
	{
		RotateNoneFlipNone = 0,
		Rotate90FlipNone = 1,
		Rotate180FlipNone = 2,
		Rotate270FlipNone = 3,
		RotateNoneFlipX = 4,
		Rotate90FlipX = 5,
		Rotate180FlipX = 6,
		Rotate270FlipX = 7
	}

	public sealed class NMonochromeImage : NImage
	{
		internal NMonochromeImage(IntPtr handle, bool ownsHandle, NImage wrappedImage, object wrappedPixels)
			: base(handle, ownsHandle, wrappedImage, wrappedPixels)
		{
		}
	}

	public sealed class NGrayscaleImage : NImage
	{
		internal NGrayscaleImage(IntPtr handle, bool ownsHandle, NImage wrappedImage, object wrappedPixels)
			: base(handle, ownsHandle, wrappedImage, wrappedPixels)
		{
		}
	}

	public sealed class NRgbImage : NImage
	{
		internal NRgbImage(IntPtr handle, bool ownsHandle, NImage wrappedImage, object wrappedPixels)
			: base(handle, ownsHandle, wrappedImage, wrappedPixels)
		{
		}
	}
}
