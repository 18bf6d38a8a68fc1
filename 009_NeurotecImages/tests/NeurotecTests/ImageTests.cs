using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using System.Runtime.InteropServices;
using Neurotec.Images;
using Xunit;

public class ImageTests : IDisposable
{
	private readonly string folder = Path.Combine(Path.GetTempPath(), "NeurotecTests-" + Guid.NewGuid().ToString("N"));

	public ImageTests()
	{
		Directory.CreateDirectory(folder);
	}

	public void Dispose()
	{
		Directory.Delete(folder, true);
	}

	internal static byte[] Row(NImage image, uint y)
	{
		byte[] row = new byte[(image.Width * (image.PixelFormat == NPixelFormat.Rgb ? 24 : image.PixelFormat == NPixelFormat.Grayscale ? 8 : 1) + 7) / 8];
		Marshal.Copy(new IntPtr(image.Pixels.ToInt64() + y * image.Stride), row, 0, row.Length);
		return row;
	}

	private static void AssertSamePixels(NImage expected, NImage actual)
	{
		Assert.Equal(expected.GetType(), actual.GetType());
		Assert.Equal(expected.Width, actual.Width);
		Assert.Equal(expected.Height, actual.Height);
		for (uint y = 0; y < expected.Height; y++) Assert.Equal(Row(expected, y), Row(actual, y));
	}

	private static Color Source(int x, int y)
	{
		return Color.FromArgb(x * 6, y * 8, 100);
	}

	// Load a file, convert to grayscale, flip, crop, save, read back, to and from Bitmap and HBITMAP.
	[Fact]
	public void LoadConvertFlipCropSaveAndReload()
	{
		string input = Path.Combine(folder, "input.png");
		using (Bitmap bitmap = new Bitmap(40, 30, PixelFormat.Format24bppRgb))
		{
			for (int y = 0; y < 30; y++) for (int x = 0; x < 40; x++) bitmap.SetPixel(x, y, Source(x, y));
			bitmap.Save(input, ImageFormat.Png);
		}

		using (NImage image = NImage.FromFile(input))
		using (NImage gray = NImage.FromImage(NPixelFormat.Grayscale, 0, image))
		{
			Assert.IsType<NRgbImage>(image);
			gray.FlipHorizontally();
			using (NImage cropped = gray.Crop(10, 5, 20, 10))
			{
				Assert.IsType<NGrayscaleImage>(cropped);
				for (uint y = 0; y < 10; y++)
				{
					byte[] row = Row(cropped, y);
					for (int x = 0; x < 20; x++)
					{
						Color c = Source(39 - 10 - x, 5 + (int)y);
						Assert.Equal((299 * c.R + 587 * c.G + 114 * c.B + 500) / 1000, row[x]);
					}
				}

				foreach (string name in new[] { "cropped.png", "cropped.bmp", "cropped.pgm" })
				{
					cropped.Save(Path.Combine(folder, name));
					using (NImage reloaded = NImage.FromFile(Path.Combine(folder, name)))
					{
						AssertSamePixels(cropped, reloaded);
					}
				}
				using (Bitmap bitmap = cropped.ToBitmap())
				using (NImage fromBitmap = NImage.FromBitmap(bitmap))
				{
					AssertSamePixels(cropped, fromBitmap);
				}
				using (NImage fromHBitmap = NImage.FromHBitmap(cropped.ToHBitmap()))
				{
					AssertSamePixels(cropped, fromHBitmap);
				}
			}
		}
	}

	[Fact]
	public void RotateAndFlipsMoveEveryPixelToItsPlace()
	{
		byte[] pixels = { 1, 2, 3, 4, 5, 6 }; // 3x2: 1 2 3 / 4 5 6
		using (NImage image = NImage.FromData(NPixelFormat.Grayscale, 3, 2, 0, 72, 72, 3, pixels))
		{
			using (NImage rotated = image.RotateFlip(NImageRotateFlipType.Rotate90FlipNone))
			{
				Assert.Equal(new byte[] { 4, 1 }, Row(rotated, 0));
				Assert.Equal(new byte[] { 5, 2 }, Row(rotated, 1));
				Assert.Equal(new byte[] { 6, 3 }, Row(rotated, 2));
			}
			image.FlipVertically();
			Assert.Equal(new byte[] { 4, 5, 6 }, Row(image, 0));
			image.FlipDiagonally();
			Assert.Equal(2u, image.Width);
			Assert.Equal(new byte[] { 4, 1 }, Row(image, 0));
			Assert.Equal(new byte[] { 6, 3 }, Row(image, 2));
		}
	}

	[Fact]
	public void MonochromeKeepsWhiteAndBlackThroughFilesAndBitmaps()
	{
		using (NImage gray = NImage.FromData(NPixelFormat.Grayscale, 10, 1, 0, 72, 72, 10, new byte[] { 0, 255, 127, 128, 0, 0, 0, 0, 200, 255 }))
		using (NImage mono = NImage.FromImage(NPixelFormat.Monochrome, 0, gray))
		{
			Assert.IsType<NMonochromeImage>(mono);
			Assert.Equal(new byte[] { 0x50, 0xC0 }, Row(mono, 0));
			foreach (string name in new[] { "mono.png", "mono.pbm" })
			{
				mono.Save(Path.Combine(folder, name));
				using (NImage reloaded = NImage.FromFile(Path.Combine(folder, name)))
				{
					AssertSamePixels(mono, reloaded);
				}
			}
		}
	}

	[Fact]
	public void WrapperSharesPixelsAndKeepsItsSourceUntilDisposed()
	{
		byte[] pixels = new byte[4 * 4];
		using (NImage image = NImage.GetWrapper(NPixelFormat.Grayscale, 4, 4, 4, 72, 72, pixels))
		{
			NImage part = NImage.GetWrapper(image, 2, 2, 2, 2);
			using (NImage white = NImage.FromData(NPixelFormat.Grayscale, 1, 1, 0, 72, 72, 1, new byte[] { 255 }))
			{
				NImage.Copy(white, 0, 0, 1, 1, part, 1, 0);
			}
			Assert.Equal(255, pixels[2 * 4 + 3]);
			NImage.GetWrapper(image, 0, 0, 2, 2).Dispose();
			Assert.Throws<InvalidOperationException>(() => image.Dispose());
			part.Dispose();
		}
		Assert.Throws<ArgumentException>(() => NImage.GetWrapper(NPixelFormat.Grayscale, 4, 4, 4, 72, 72, new byte[15]));
	}

	[Fact]
	public void FailingNativeCallsAndDisposedImagesThrow()
	{
		NImage image = NImage.Create(NPixelFormat.Rgb, 8, 8, 0, 72, 72);
		Assert.Throws<ArgumentOutOfRangeException>(() => image.Crop(4, 4, 5, 4));
		Assert.Throws<ArgumentException>(() => NImage.Create(NPixelFormat.Rgb, 8, 8, 23, 72, 72));
		Assert.Throws<NotSupportedException>(() => image.Save(Path.Combine(folder, "image.unknown")));
		image.Dispose();
		Assert.Throws<ObjectDisposedException>(() => image.Width);
	}
}
