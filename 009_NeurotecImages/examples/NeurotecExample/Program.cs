using System;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using Neurotec.Cameras;
using Neurotec.Images;

// Uses the wrappers 005-009 the way a program would:
//   images <image file> [output folder]   load, convert to grayscale, flip, crop, save, reload, Bitmap round trip
//   cameras [output folder]               list the cameras, capture, grab a frame of each, save it
static class Program
{
	static int Main(string[] args)
	{
		if (args.Length >= 2 && args[0] == "images") return Images(args[1], args.Length > 2 ? args[2] : ".");
		if (args.Length >= 1 && args[0] == "cameras") return Cameras(args.Length > 1 ? args[1] : ".");
		Console.Error.WriteLine("usage: NeurotecExample.exe images <image file> [output folder]\n       NeurotecExample.exe cameras [output folder]");
		return 2;
	}

	static int Images(string fileName, string outputFolder)
	{
		Directory.CreateDirectory(outputFolder);
		using (NImage image = NImage.FromFile(fileName))
		using (NImage gray = NImage.FromImage(NPixelFormat.Grayscale, 0, image))
		{
			Console.WriteLine("{0}: {1} {2}x{3}, {4} dpi", fileName, image.GetType().Name, image.Width, image.Height, image.HorzResolution);
			gray.FlipHorizontally();
			using (NImage cropped = gray.Crop(gray.Width / 4, gray.Height / 4, gray.Width / 2, gray.Height / 2))
			{
				Console.WriteLine("grayscale, flipped, cropped: {0} {1}x{2}", cropped.GetType().Name, cropped.Width, cropped.Height);
				foreach (string name in new[] { "cropped.png", "cropped.pgm" })
				{
					string path = Path.Combine(outputFolder, name);
					cropped.Save(path);
					using (NImage reloaded = NImage.FromFile(path))
					{
						Console.WriteLine("saved {0} and read it back: {1} {2}x{3}, same pixels: {4}", path, reloaded.GetType().Name,
							reloaded.Width, reloaded.Height, SamePixels(cropped, reloaded));
					}
				}
				using (Bitmap bitmap = cropped.ToBitmap())
				using (NImage fromBitmap = NImage.FromBitmap(bitmap))
				{
					Console.WriteLine("to Bitmap: {0} {1}x{2}; and back: {3}, same pixels: {4}", bitmap.PixelFormat, bitmap.Width, bitmap.Height,
						fromBitmap.GetType().Name, SamePixels(cropped, fromBitmap));
				}
			}
		}
		return 0;
	}

	static int Cameras(string outputFolder)
	{
		Directory.CreateDirectory(outputFolder);
		using (CameraMan cameraMan = new CameraMan(null))
		{
			Console.WriteLine("{0} camera(s)", cameraMan.Cameras.Count);
			foreach (Camera camera in cameraMan.Cameras)
			{
				Console.WriteLine("{0}: formats {1}", camera.ID, string.Join(", ", Array.ConvertAll(camera.GetAvailableVideoFormats(),
					f => string.Format("{0}x{1}@{2}", f.FrameWidth, f.FrameHeight, f.FrameRate))));
				camera.StartCapturing();
				using (NImage frame = camera.GetCurrentFrame())
				{
					string path = Path.Combine(outputFolder, camera.ID.Replace(' ', '_') + ".png");
					frame.Save(path);
					Console.WriteLine("  grabbed a {0}x{1} frame, saved {2}", frame.Width, frame.Height, path);
				}
				camera.StopCapturing();
			}
		}
		return 0;
	}

	static bool SamePixels(NImage a, NImage b)
	{
		if (a.PixelFormat != b.PixelFormat || a.Width != b.Width || a.Height != b.Height) return false;
		byte[] rowA = new byte[Math.Min(a.Stride, b.Stride)], rowB = new byte[rowA.Length];
		for (uint y = 0; y < a.Height; y++)
		{
			Marshal.Copy(new IntPtr(a.Pixels.ToInt64() + y * a.Stride), rowA, 0, rowA.Length);
			Marshal.Copy(new IntPtr(b.Pixels.ToInt64() + y * b.Stride), rowB, 0, rowB.Length);
			for (int i = 0; i < rowA.Length; i++) if (rowA[i] != rowB[i]) return false;
		}
		return true;
	}
}
