using System;
using System.Drawing;
using System.IO;
using DrawingImageFormat = System.Drawing.Imaging.ImageFormat;

namespace Neurotec.Images
{
	/// <summary>
	/// An image file format. Select picks one by the file's extension; a name that none matches
	/// is left to the native library (NImageCreateFromFile, NImageSaveToFile).
	/// </summary>
	public abstract class NImageFormat
	{
		public static readonly NImageFormat Bmp = new NDotNetImageFormat("BMP", DrawingImageFormat.Bmp, ".bmp");
		public static readonly NImageFormat Png = new NDotNetImageFormat("PNG", DrawingImageFormat.Png, ".png");
		public static readonly NImageFormat Jpeg = new NDotNetImageFormat("JPEG", DrawingImageFormat.Jpeg, ".jpg", ".jpeg");
		public static readonly NImageFormat Gif = new NDotNetImageFormat("GIF", DrawingImageFormat.Gif, ".gif");
		public static readonly NImageFormat Tiff = new NDotNetImageFormat("TIFF", DrawingImageFormat.Tiff, ".tif", ".tiff");

		private static readonly NImageFormat[] formats = { Bmp, Png, Jpeg, Gif, Tiff };

		private readonly string name;
		private readonly string[] extensions;

		protected NImageFormat(string name, params string[] extensions)
		{
			this.name = name;
			this.extensions = extensions;
		}

		public string Name
		{
			get { return name; }
		}

		/// <summary>
		/// The native format object. The formats here are handled in managed code and have none
		/// (zero), which lets the native library choose by the file's extension.
		/// </summary>
		public virtual IntPtr Handle
		{
			get { return IntPtr.Zero; }
		}

		public abstract bool CanRead { get; }

		public abstract bool CanWrite { get; }

		public abstract NImage LoadImage(string fileName);

		public abstract void SaveImage(NImage image, string fileName);

		/// <summary>The format whose extension the file name has and that can do access, or null.</summary>
		public static NImageFormat Select(string fileName, FileAccess access)
		{
			if (fileName == null) throw new ArgumentNullException("fileName");
			string extension = Path.GetExtension(fileName);
			foreach (NImageFormat format in formats)
			{
				if (Array.IndexOf(format.extensions, extension.ToLowerInvariant()) < 0) continue;
				if (((access & FileAccess.Read) == 0 || format.CanRead) && ((access & FileAccess.Write) == 0 || format.CanWrite))
				{
					return format;
				}
			}
			return null;
		}

		public override string ToString()
		{
			return name;
		}
	}

	/// <summary>A format that is written through System.Drawing (GDI+ encoders).</summary>
	public abstract class NDotNetSaveImageFormat : NImageFormat
	{
		private readonly DrawingImageFormat drawingFormat;

		protected NDotNetSaveImageFormat(string name, DrawingImageFormat drawingFormat, params string[] extensions)
			: base(name, extensions)
		{
			this.drawingFormat = drawingFormat;
		}

		public override bool CanWrite
		{
			get { return true; }
		}

		public override void SaveImage(NImage image, string fileName)
		{
			using (Bitmap bitmap = global::Neurotec.Images.Bmp.SaveImageToBitmap(image))
			{
				bitmap.Save(fileName, drawingFormat);
			}
		}
	}

	/// <summary>A format that is read and written through System.Drawing.</summary>
	public sealed class NDotNetImageFormat : NDotNetSaveImageFormat
	{
		internal NDotNetImageFormat(string name, DrawingImageFormat drawingFormat, params string[] extensions)
			: base(name, drawingFormat, extensions)
		{
		}

		public override bool CanRead
		{
			get { return true; }
		}

		public override NImage LoadImage(string fileName)
		{
			using (Bitmap bitmap = new Bitmap(fileName))
			{
				return global::Neurotec.Images.Bmp.LoadImageFromBitmap(bitmap);
			}
		}
	}
}
