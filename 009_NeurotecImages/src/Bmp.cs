using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;

namespace Neurotec.Images
{
	/// <summary>
	/// Conversion between NImage and System.Drawing bitmaps: grayscale is an 8-bit indexed bitmap
	/// with a gray palette, monochrome a 1-bit indexed one, RGB a 24-bit one (stored blue first).
	/// Other bitmaps load as RGB. An HBITMAP goes through Bitmap (GetHbitmap, Image.FromHbitmap).
	/// </summary>
	public static class Bmp
	{
		public static NImage LoadImageFromHBitmap(IntPtr hBitmap)
		{
			using (Bitmap bitmap = Image.FromHbitmap(hBitmap))
			{
				return LoadImageFromBitmap(bitmap);
			}
		}

		public static IntPtr SaveImageToHBitmap(NImage image)
		{
			using (Bitmap bitmap = SaveImageToBitmap(image))
			{
				return bitmap.GetHbitmap();
			}
		}

		public static NImage LoadImageFromBitmap(Bitmap bitmap)
		{
			if (bitmap == null) throw new ArgumentNullException("bitmap");
			NPixelFormat pixelFormat;
			PixelFormat bitmapFormat;
			Color[] palette = bitmap.Palette.Entries;
			if (bitmap.PixelFormat == PixelFormat.Format1bppIndexed)
			{
				pixelFormat = NPixelFormat.Monochrome;
				bitmapFormat = PixelFormat.Format1bppIndexed;
			}
			else if (bitmap.PixelFormat == PixelFormat.Format8bppIndexed && Array.TrueForAll(palette, c => c.R == c.G && c.G == c.B))
			{
				pixelFormat = NPixelFormat.Grayscale;
				bitmapFormat = PixelFormat.Format8bppIndexed;
			}
			else
			{
				pixelFormat = NPixelFormat.Rgb;
				bitmapFormat = PixelFormat.Format24bppRgb;
			}

			int width = bitmap.Width, height = bitmap.Height;
			NImage image = NImage.Create(pixelFormat, (uint)width, (uint)height, 0, bitmap.HorizontalResolution, bitmap.VerticalResolution);
			BitmapData data = bitmap.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.ReadOnly, bitmapFormat);
			try
			{
				int rowSize = RowSize(bitmapFormat, width);
				byte[] row = new byte[rowSize];
				for (int y = 0; y < height; y++)
				{
					Marshal.Copy(new IntPtr(data.Scan0.ToInt64() + (long)y * data.Stride), row, 0, rowSize);
					if (pixelFormat == NPixelFormat.Rgb)
					{
						SwapRedBlue(row);
					}
					else if (pixelFormat == NPixelFormat.Grayscale)
					{
						for (int x = 0; x < width; x++) row[x] = palette[row[x]].R;
					}
					else
					{
						if (palette.Length > 1 && palette[0].GetBrightness() > palette[1].GetBrightness())
						{
							for (int i = 0; i < rowSize; i++) row[i] = (byte)~row[i];
						}
						// The bits past the last pixel are left 0.
						if (width % 8 != 0) row[rowSize - 1] &= (byte)(0xFF00 >> (width % 8));
					}
					Marshal.Copy(row, 0, new IntPtr(image.Pixels.ToInt64() + (long)y * image.Stride), rowSize);
				}
			}
			finally
			{
				bitmap.UnlockBits(data);
			}
			return image;
		}

		public static Bitmap SaveImageToBitmap(NImage image)
		{
			if (image == null) throw new ArgumentNullException("image");
			NPixelFormat pixelFormat = image.PixelFormat;
			if (pixelFormat != NPixelFormat.Monochrome && pixelFormat != NPixelFormat.Grayscale && pixelFormat != NPixelFormat.Rgb)
			{
				using (NImage rgbImage = NImage.FromImage(NPixelFormat.Rgb, 0, image))
				{
					return SaveImageToBitmap(rgbImage);
				}
			}

			int width = (int)image.Width, height = (int)image.Height;
			PixelFormat bitmapFormat = pixelFormat == NPixelFormat.Monochrome ? PixelFormat.Format1bppIndexed
				: pixelFormat == NPixelFormat.Grayscale ? PixelFormat.Format8bppIndexed : PixelFormat.Format24bppRgb;
			Bitmap bitmap = new Bitmap(width, height, bitmapFormat);
			if (image.HorzResolution > 0 && image.VertResolution > 0) bitmap.SetResolution(image.HorzResolution, image.VertResolution);
			if (bitmapFormat != PixelFormat.Format24bppRgb)
			{
				ColorPalette palette = bitmap.Palette;
				for (int i = 0; i < palette.Entries.Length; i++)
				{
					int level = bitmapFormat == PixelFormat.Format1bppIndexed ? i * 255 : i;
					palette.Entries[i] = Color.FromArgb(level, level, level);
				}
				bitmap.Palette = palette;
			}

			BitmapData data = bitmap.LockBits(new Rectangle(0, 0, width, height), ImageLockMode.WriteOnly, bitmapFormat);
			try
			{
				int rowSize = RowSize(bitmapFormat, width);
				byte[] row = new byte[rowSize];
				for (int y = 0; y < height; y++)
				{
					Marshal.Copy(new IntPtr(image.Pixels.ToInt64() + (long)y * image.Stride), row, 0, rowSize);
					if (bitmapFormat == PixelFormat.Format24bppRgb) SwapRedBlue(row);
					Marshal.Copy(row, 0, new IntPtr(data.Scan0.ToInt64() + (long)y * data.Stride), rowSize);
				}
			}
			finally
			{
				bitmap.UnlockBits(data);
			}
			GC.KeepAlive(image);
			return bitmap;
		}

		private static int RowSize(PixelFormat bitmapFormat, int width)
		{
			return (width * Image.GetPixelFormatSize(bitmapFormat) + 7) / 8;
		}

		private static void SwapRedBlue(byte[] row)
		{
			for (int i = 0; i + 2 < row.Length; i += 3)
			{
				byte t = row[i];
				row[i] = row[i + 2];
				row[i + 2] = t;
			}
		}
	}
}
