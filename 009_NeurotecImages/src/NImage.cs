using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Runtime.InteropServices;
using System.IO;

namespace Neurotec.Images
{
	public class NImage : NObject, System.ICloneable
	{
		private bool isWrapped;

		private int wrapperCount;

		private NImage wrappedImage;

		private object wrappedPixels;

		private NImage.ImagePalette palette;

		[DllImport("NImages.dll", EntryPoint = "NImageCopy")]
		private static extern int NImageCopy(IntPtr hSrcImage, uint left, uint top, uint width, uint height, IntPtr hDstImage, uint dstLeft, uint dstTop);

		[DllImport("NImages.dll", EntryPoint = "NImageCreateWrapper")]
		private static extern int NImageCreateWrapper(global::Neurotec.Images.NPixelFormat pixelFormat, uint width, uint height, UIntPtr stride, float horzResolution, float vertResolution, IntPtr pixels, bool ownsPixels, out IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageCreateWrapperForPart")]
		private static extern int NImageCreateWrapperForPart(global::Neurotec.Images.NPixelFormat pixelFormat, uint width, uint height, UIntPtr stride, float horzResolution, float vertResolution, IntPtr pixels, uint left, uint top, out IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageCreateWrapperForImagePart")]
		private static extern int NImageCreateWrapperForImagePart(IntPtr hSrcImage, uint left, uint top, uint width, uint height, out IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageCreateWrapperForImagePartEx")]
		private static extern int NImageCreateWrapperForImagePartEx(IntPtr hSrcImage, uint left, uint top, uint width, uint height, float horzResolution, float vertResolution, out IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageCreate")]
		private static extern int NImageCreate(global::Neurotec.Images.NPixelFormat pixelFormat, uint width, uint height, UIntPtr stride, float horzResolution, float vertResolution, out IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageCreateFromData")]
		private static extern int NImageCreateFromData(global::Neurotec.Images.NPixelFormat pixelFormat, uint width, uint height, UIntPtr stride, float horzResolution, float vertResolution, UIntPtr srcStride, IntPtr srcPixels, out IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageCreateFromDataPart")]
		private static extern int NImageCreateFromDataPart(global::Neurotec.Images.NPixelFormat pixelFormat, uint width, uint height, UIntPtr stride, float horzResolution, float vertResolution, UIntPtr srcStride, IntPtr srcPixels, uint left, uint top, out IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageCreateFromImage")]
		private static extern int NImageCreateFromImage(global::Neurotec.Images.NPixelFormat pixelFormat, UIntPtr stride, IntPtr hSrcImage, out IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageCreateFromImageEx")]
		private static extern int NImageCreateFromImageEx(global::Neurotec.Images.NPixelFormat pixelFormat, UIntPtr stride, float horzResolution, float vertResolution, IntPtr hSrcImage, out IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageCreateFromImagePart")]
		private static extern int NImageCreateFromImagePart(global::Neurotec.Images.NPixelFormat pixelFormat, UIntPtr stride, IntPtr hSrcImage, uint left, uint top, uint width, uint height, out IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageCreateFromImagePartEx")]
		private static extern int NImageCreateFromImagePartEx(global::Neurotec.Images.NPixelFormat pixelFormat, UIntPtr stride, float horzResolution, float vertResolution, IntPtr hSrcImage, uint left, uint top, uint width, uint height, out IntPtr hImage);

		[DllImport("NImages.dll", CharSet = CharSet.Unicode, EntryPoint = "NImageCreateFromFile")]
		private static extern int NImageCreateFromFile(string fileName, IntPtr hImageFormat, out IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageFree")]
		private static extern void NImageFree(IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageClone")]
		private static extern int NImageClone(IntPtr hImage, out IntPtr hClonedImage);

		[DllImport("NImages.dll", CharSet = CharSet.Unicode, EntryPoint = "NImageSaveToFile")]
		private static extern int NImageSaveToFile(IntPtr hImage, string fileName, IntPtr hImageFormat);

		[DllImport("NImages.dll", EntryPoint = "NImageFlipHorizontally")]
		private static extern int NImageFlipHorizontally(IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageFlipVertically")]
		private static extern int NImageFlipVertically(IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageFlipDiagonally")]
		private static extern int NImageFlipDiagonally(IntPtr hImage);

		[DllImport("NImages.dll", EntryPoint = "NImageRotateFlip")]
		private static extern int NImageRotateFlip(IntPtr hImage, global::Neurotec.Images.NImageRotateFlipType rotateFlipType, out IntPtr hResultImage);

		[DllImport("NImages.dll", EntryPoint = "NImageCrop")]
		private static extern int NImageCrop(IntPtr hImage, uint left, uint top, uint width, uint height, out IntPtr hResultImage);

		[DllImport("NImages.dll", EntryPoint = "NImageGetPixelFormat")]
		private static extern int NImageGetPixelFormat(IntPtr hImage, out global::Neurotec.Images.NPixelFormat value);

		[DllImport("NImages.dll", EntryPoint = "NImageGetWidth")]
		private static extern int NImageGetWidth(IntPtr hImage, out uint value);

		[DllImport("NImages.dll", EntryPoint = "NImageGetHeight")]
		private static extern int NImageGetHeight(IntPtr hImage, out uint value);

		[DllImport("NImages.dll", EntryPoint = "NImageGetStride")]
		private static extern int NImageGetStride(IntPtr hImage, out UIntPtr value);

		[DllImport("NImages.dll", EntryPoint = "NImageGetSize")]
		private static extern int NImageGetSize(IntPtr hImage, out UIntPtr value);

		[DllImport("NImages.dll", EntryPoint = "NImageGetHorzResolution")]
		private static extern int NImageGetHorzResolution(IntPtr hImage, out float value);

		[DllImport("NImages.dll", EntryPoint = "NImageGetVertResolution")]
		private static extern int NImageGetVertResolution(IntPtr hImage, out float value);

		[DllImport("NImages.dll", EntryPoint = "NImageGetPixels")]
		private static extern int NImageGetPixels(IntPtr hImage, out IntPtr value);

		/// <summary>
		/// This overload is for images that own their native handle. Use the overload that takes
		/// ownsHandle when the handle belongs to someone else.
		/// </summary>
		public static global::Neurotec.Images.NImage FromHandle(IntPtr handle, global::Neurotec.Images.NImage wrappedImage, object wrappedPixels)
		{
			return FromHandle(handle, true, wrappedImage, wrappedPixels);
		}

		/// <summary>
		/// This picks the managed type from the native pixel format, so callers can downcast the
		/// result to NMonochromeImage, NGrayscaleImage or NRgbImage. Any other format gets a plain
		/// NImage. A zero handle is rejected before any native call.
		/// </summary>
		public static global::Neurotec.Images.NImage FromHandle(IntPtr handle, bool ownsHandle, global::Neurotec.Images.NImage wrappedImage, object wrappedPixels)
		{
			#region Argument Check

			if (handle == IntPtr.Zero)
			{
				throw new ArgumentException("handle is zero", "handle");
			}

			#endregion

			NPixelFormat pixelFormat;
			// The format is read straight from the handle because no managed object exists yet. A
			// failing native result throws here, before any wrapper is built.
			NResult.Check(NImageGetPixelFormat(handle, out pixelFormat));
			if (pixelFormat == NPixelFormat.Monochrome)
			{
				return new NMonochromeImage(handle, ownsHandle, wrappedImage, wrappedPixels);
			}

			if (pixelFormat == NPixelFormat.Grayscale)
			{
				return new NGrayscaleImage(handle, ownsHandle, wrappedImage, wrappedPixels);
			}

			if (pixelFormat == NPixelFormat.Rgb)
			{
				return new NRgbImage(handle, ownsHandle, wrappedImage, wrappedPixels);
			}

			// Formats without a dedicated subclass, including indexed ones, end up here. Their
			// palette is set up in the constructor.
			return new NImage(handle, ownsHandle, wrappedImage, wrappedPixels);
		}

		/// <overloads>Copies pixels from source image into the destination image.</overloads>
		/// <summary>Copies pixels from source image into the destination image.</summary>
		/// <param name="srcImage">The source image.</param>
		/// <param name="left">The left part position of source image.</param>
		/// <param name="top">The top part position of source image.</param>
		/// <param name="width">The width of the part in source image.</param>
		/// <param name="height">The height of the part in source image.</param>
		/// <param name="dstImage">The destination image.</param>
		/// <param name="dstLeft">The left part position of destination image.</param>
		/// <param name="dstTop">The top part position of destination image.</param>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcImage"/> is <see langword="null"/>.</exception>
		/// <exception cref="System.ArgumentNullException"><paramref name="dstImage"/> is <see langword="null"/>.</exception>
		public static void Copy(NImage srcImage, uint left, uint top, uint width, uint height, NImage dstImage, uint dstLeft, uint dstTop)
		{
			#region Argument Check

			if (srcImage == null)
			{
				throw new ArgumentNullException("srcImage");
			}
			if (dstImage == null)
			{
				throw new ArgumentNullException("dstImage");
			}

			#endregion

			// Pixels are written into dstImage in place, and no new image is created. Rectangle
			// bounds are checked only by the native call, and a failure is raised through
			// NResult.Check.
			NResult.Check(NImageCopy(srcImage.Handle, left, top, width, height, dstImage.Handle, dstLeft, dstTop));

			// Both images must stay reachable until the native copy returns. Otherwise a finalizer
			// could free a handle that is still in use.
			GC.KeepAlive(srcImage);
			GC.KeepAlive(dstImage);
		}

		/// <summary>
		/// The returned object takes ownership of the handle and frees it when disposed or
		/// finalized.
		/// </summary>
		public static NImage FromHandle(IntPtr handle)
		{
			return FromHandle(handle, true);
		}

		/// <summary>
		/// Pass false for ownsHandle when the handle belongs to someone else and must not be freed
		/// by this object.
		/// </summary>
		public static NImage FromHandle(IntPtr handle, bool ownsHandle)
		{
			return FromHandle(handle, ownsHandle, null, null);
		}

		#region GetWrapper

		/// <overloads>
		/// Creates an image that shares pixels with a data and has specified configuration.
		/// </overloads>
		/// <summary>
		/// Creates an image that shares pixels with a data and has specified configuration.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcPixels">The source pixel data.</param>
		/// <returns>The wrapped image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcPixels"/> is <see langword="null"/>.</exception>
		/// <remarks>Creates an image that wraps a specified data instead of creating an new data buffer.
		/// Changing data in the image will also change the specified pixel data and vice versa.
		/// The image may be also flipped when using this method.</remarks>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcPixels"/> is <see langword="null"/>.</exception>
		public static NImage GetWrapper(NPixelFormat pixelFormat, uint width, uint height, int stride, float horzResolution, float vertResolution, byte[] srcPixels)
		{
			// A null array is passed on unchanged so that the full overload throws
			// ArgumentNullException for it. The whole array is used, so its length must equal
			// height times stride.
			return GetWrapper(pixelFormat, width, height, stride, horzResolution, vertResolution, srcPixels, 0, (srcPixels == null) ? 0 : srcPixels.Length);
		}

		/// <summary>
		/// Creates an image that shares pixels with a data and has specified configuration.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="pixels">The source pixel data.</param>
		/// <param name="pixelsIndex">The index in the pixels where data starts.</param>
		/// <param name="pixelsCount">The count of the pixels used for the image.</param>
		/// <returns>The wrapped image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="pixels"/> is <see langword="null"/>.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="stride"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="pixelsIndex"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="pixelsCount"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentException"><paramref name="pixelsIndex"/> plus count is greater than <paramref name="pixels"/> length.</exception>
		/// <exception cref="System.ArgumentException"><paramref name="height"/> multiplied by <paramref name="stride"/> is not equal to <paramref name="pixelsCount"/>.</exception>
		/// <remarks>Creates an image that wraps a specified data instead of creating an new data buffer.
		/// Changing data in the image will also change the specified pixel data and vice versa.
		/// The image may be also flipped when using this method.</remarks>
		public static NImage GetWrapper(NPixelFormat pixelFormat, uint width, uint height, int stride, float horzResolution, float vertResolution, byte[] pixels, int pixelsIndex, int pixelsCount)
		{
			#region Argument Check

			if (pixels == null)
			{
				throw new ArgumentNullException("pixels");
			}
			if (stride < 0)
			{
				throw new ArgumentOutOfRangeException("stride", "stride is less than zero");
			}
			if (pixelsIndex < 0)
			{
				throw new ArgumentOutOfRangeException("pixelsIndex", "pixelsIndex is less than zero");
			}
			if (pixelsCount < 0)
			{
				throw new ArgumentOutOfRangeException("pixelsCount", "pixelsCount is less than zero");
			}
			// This keeps the slice inside the array. For example, a length of 1000 with index 200
			// allows a count of at most 800.
			if (pixelsIndex + pixelsCount > pixels.Length)
			{
				throw new ArgumentException("pixelsIndex plus pixelsCount is greater than pixels length");
			}
			// height is uint and stride is int, so the product is computed as long and cannot
			// overflow. The buffer slice must be exactly full rows. For example, height 480 with
			// stride 640 needs pixelsCount to be 307200.
			if (height * stride != pixelsCount)
			{
				throw new ArgumentException("height multiplied by stride is not equal to pixelsCount");
			}

			#endregion

			// The array is pinned because the native image keeps pointing into it after this call
			// returns. ownsPixels is false, so the native side does not release the memory. The
			// pin is handed to the new image as wrappedPixels, and that image frees it in Dispose.
			GCHandle gcHandle = GCHandle.Alloc(pixels, GCHandleType.Pinned);
			try
			{
				IntPtr handle;
				// The byte offset is added to a 64-bit address so that pixelsIndex is applied in
				// bytes on both 32-bit and 64-bit processes. The cast of stride to uint is safe
				// because negative values were rejected above.
				NResult.Check(NImageCreateWrapper(pixelFormat, width, height, (UIntPtr)(uint)stride, horzResolution, vertResolution, (IntPtr)(gcHandle.AddrOfPinnedObject().ToInt64() + pixelsIndex), false, out handle));

				// A null wrappedImage means this image depends on the pinned array and on no other
				// image.
				return FromHandle(handle, null, gcHandle);
			}
			catch
			{
				gcHandle.Free();
				throw;
			}
		}

		/// <overloads>
		/// Creates an image that shares part of pixels with a data and has specified configuration.
		/// </overloads>
		/// <summary>
		/// Creates an image that shares part of pixels with a data and has specified configuration.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcPixels">The source pixel data.</param>
		/// <param name="left">The left part position.</param>
		/// <param name="top">The top part position.</param>
		/// <returns>The wrapped image.</returns>
		/// <remarks>This overload expects that <paramref name="srcPixels"/> has width*height*(pixel size in bytes) size.
		/// If your data is larger, use <see cref="NImage.GetWrapper(NPixelFormat, uint, uint, int, float, float, byte[], int, int, uint, uint)"/> overload.
		/// Creates an image that wraps a specified data instead of creating an new data buffer.
		/// Changing data in the image will also change the specified pixel data and vice versa.
		/// The image may be also flipped when using this method.</remarks>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcPixels"/> is <see langword="null"/>.</exception>
		public static NImage GetWrapper(NPixelFormat pixelFormat, uint width, uint height, int stride, float horzResolution, float vertResolution, byte[] srcPixels, uint left, uint top)
		{
			// The whole array is used as the source rows, so its length must equal height times
			// stride. A null array still throws in the full overload.
			return GetWrapper(pixelFormat, width, height, stride, horzResolution, vertResolution, srcPixels, 0, (srcPixels == null) ? 0 : srcPixels.Length, left, top);
		}

		/// <summary>Creates an image that shares part of pixels with a data and has specified configuration.</summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="pixels">The source pixel data.</param>
		/// <param name="pixelsIndex">The index in the pixels where data starts.</param>
		/// <param name="pixelsCount">The count of the pixels used for the image.</param>
		/// <param name="left">The left part position.</param>
		/// <param name="top">The top part position.</param>
		/// <returns>The wrapped image.</returns>
		/// <remarks>Creates an image that wraps a specified data instead of creating an new data buffer.
		/// Changing data in the image will also change the specified pixel data and vice versa.
		/// The image may be also flipped when using this method.</remarks>
		/// <exception cref="System.ArgumentNullException"><paramref name="pixels"/> is <see langword="null"/>.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="stride"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="pixelsIndex"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="pixelsCount"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentException"><paramref name="pixelsIndex"/> plus count is greater than <paramref name="pixels"/> length.</exception>
		/// <exception cref="System.ArgumentException"><paramref name="height"/> multiplied by <paramref name="stride"/> is not equal to <paramref name="pixelsCount"/>.</exception>
		public static NImage GetWrapper(NPixelFormat pixelFormat, uint width, uint height, int stride, float horzResolution, float vertResolution, byte[] pixels, int pixelsIndex, int pixelsCount, uint left, uint top)
		{
			#region Argument Check

			if (pixels == null)
			{
				throw new ArgumentNullException("pixels");
			}
			if (stride < 0)
			{
				throw new ArgumentOutOfRangeException("stride", "stride is less than zero");
			}
			if (pixelsIndex < 0)
			{
				throw new ArgumentOutOfRangeException("pixelsIndex", "pixelsIndex is less than zero");
			}
			if (pixelsCount < 0)
			{
				throw new ArgumentOutOfRangeException("pixelsCount", "pixelsCount is less than zero");
			}
			if (pixelsIndex + pixelsCount > pixels.Length)
			{
				throw new ArgumentException("pixelsIndex plus pixelsCount is greater than pixels length");
			}
			// As in the whole-buffer overload, the product is a long. The check is on the full
			// source rows, not on the part's width and height.
			if (height * stride != pixelsCount)
			{
				throw new ArgumentException("height multiplied by stride is not equal to pixelsCount");
			}

			#endregion

			// The pin is held for the life of the returned image, because the native part wrapper
			// reads directly from the array. See the matching overload above.
			GCHandle gcHandle = GCHandle.Alloc(pixels, GCHandleType.Pinned);
			try
			{
				IntPtr handle;
				// left and top pick the start of the part inside the pinned slice. The slice
				// itself still has to satisfy the height-times-stride rule.
				NResult.Check(NImageCreateWrapperForPart(pixelFormat, width, height, (UIntPtr)(uint)stride, horzResolution, vertResolution, (IntPtr)(gcHandle.AddrOfPinnedObject().ToInt64() + pixelsIndex), left, top, out handle));

				return FromHandle(handle, null, gcHandle);
			}
			catch
			{
				gcHandle.Free();
				throw;
			}
		}

		/// <summary>
		/// Creates an image that shares pixels with a data and has specified configuration.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="pixels">The source pixel data.</param>
		/// <param name="ownsPixels">Indicates if source pixels should be disposed with the image during image dispose.</param>
		/// <returns>The wrapped image.</returns>
		/// <remarks>Creates an image that wraps a specified data instead of creating an new data buffer.
		/// Changing data in the image will also change the specified pixel data and vice versa.
		/// The image may be also flipped when using this method.</remarks>
		public static NImage GetWrapper(NPixelFormat pixelFormat, uint width, uint height, uint stride, float horzResolution, float vertResolution, IntPtr pixels, bool ownsPixels)
		{
			IntPtr hImage;
			// With ownsPixels set, the native image takes responsibility for the memory at pixels.
			// With it clear, the caller must keep that memory valid for as long as the image
			// exists. No managed pin is recorded here.
			NResult.Check(NImageCreateWrapper(pixelFormat, width, height, (UIntPtr)stride, horzResolution, vertResolution, pixels, ownsPixels, out hImage));

			return FromHandle(hImage);
		}

		/// <summary>
		/// Creates an image that shares pixels with a data and has specified configuration.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="pixels">The source pixel data.</param>
		/// <param name="ownsPixels">Indicates if source pixels should be disposed with the image during image dispose.</param>
		/// <returns>The wrapped image.</returns>
		/// <remarks>Creates an image that wraps a specified data instead of creating an new data buffer.
		/// Changing data in the image will also change the specified pixel data and vice versa.
		/// The image may be also flipped when using this method.</remarks>
		public static NImage GetWrapper(NPixelFormat pixelFormat, uint width, uint height, ulong stride, float horzResolution, float vertResolution, IntPtr pixels, bool ownsPixels)
		{
			IntPtr hImage;
			// On a 32-bit process, converting a ulong stride to UIntPtr throws OverflowException
			// when the value does not fit.
			NResult.Check(NImageCreateWrapper(pixelFormat, width, height, (UIntPtr)stride, horzResolution, vertResolution, pixels, ownsPixels, out hImage));

			return FromHandle(hImage);
		}

		/// <summary>
		/// Creates an image that shares part of pixels with a data and has specified configuration.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="pixels">The source pixel data.</param>
		/// <param name="left">The left part position.</param>
		/// <param name="top">The top part position.</param>
		/// <returns>The wrapped image.</returns>
		/// <remarks>This overload expects that <paramref name="pixels"/> has width*height*(pixel size in bytes) size.
		/// Creates an image that wraps a specified data instead of creating an new data buffer.
		/// Changing data in the image will also change the specified pixel data and vice versa.
		/// The image may be also flipped when using this method.</remarks>
		public static NImage GetWrapper(NPixelFormat pixelFormat, uint width, uint height, uint stride, float horzResolution, float vertResolution, IntPtr pixels, uint left, uint top)
		{
			IntPtr hImage;
			// The caller's memory must stay valid for the life of the image, because this is a
			// wrapper and not a copy.
			NResult.Check(NImageCreateWrapperForPart(pixelFormat, width, height, (UIntPtr)stride, horzResolution, vertResolution, pixels, left, top, out hImage));

			return FromHandle(hImage);
		}

		/// <summary>
		/// Creates an image that shares part of pixels with a data and has specified configuration.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="pixels">The source pixel data.</param>
		/// <param name="left">The left part position.</param>
		/// <param name="top">The top part position.</param>
		/// <returns>The wrapped image.</returns>
		/// <remarks>This overload expects that <paramref name="pixels"/> has width*height*(pixel size in bytes) size.
		/// Creates an image that wraps a specified data instead of creating an new data buffer.
		/// Changing data in the image will also change the specified pixel data and vice versa.
		/// The image may be also flipped when using this method.</remarks>
		public static NImage GetWrapper(NPixelFormat pixelFormat, uint width, uint height, ulong stride, float horzResolution, float vertResolution, IntPtr pixels, uint left, uint top)
		{
			IntPtr hImage;
			// On a 32-bit process, converting the ulong stride to UIntPtr throws OverflowException
			// if it exceeds 32 bits.
			NResult.Check(NImageCreateWrapperForPart(pixelFormat, width, height, (UIntPtr)stride, horzResolution, vertResolution, pixels, left, top, out hImage));

			return FromHandle(hImage);
		}

		/// <overloads>
		/// Creates an image that is a part of another image.
		/// </overloads>
		/// <summary>
		/// Creates an image that is a part of another image.
		/// </summary>
		/// <param name="srcImage">The source image.</param>
		/// <param name="left">The left part position.</param>
		/// <param name="top">The top part position.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <returns>The wrapped image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcImage"/> is <see langword="null"/>.</exception>
		public static NImage GetWrapper(NImage srcImage, uint left, uint top, uint width, uint height)
		{
			#region Argument Check

			if (srcImage == null)
			{
				throw new ArgumentNullException("srcImage");
			}
			
			#endregion
			
			IntPtr hImage;
			// The result shares pixels with srcImage, so srcImage is passed on as wrappedImage.
			// That keeps it referenced and marks it as wrapped for as long as this view exists.
			NResult.Check(NImageCreateWrapperForImagePart(srcImage.Handle, left, top, width, height, out hImage));

			// This keeps srcImage reachable until the native call has finished, so its finalizer
			// cannot free the handle while the call is still using it.
			GC.KeepAlive(srcImage);

			// Passing srcImage here sets its isWrapped flag through the constructor.
			return FromHandle(hImage, srcImage, null);
		}

		/// <summary>
		/// Creates an image that is a part of another image.
		/// </summary>
		/// <param name="srcImage">The source image.</param>
		/// <param name="left">The left part position.</param>
		/// <param name="top">The top part position.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <returns>The wrapped image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcImage"/> is <see langword="null"/>.</exception>
		public static NImage GetWrapper(NImage srcImage, uint left, uint top, uint width, uint height, float horzResolution, float vertResolution)
		{
			#region Argument Check

			if (srcImage == null)
			{
				throw new ArgumentNullException("srcImage");
			}
			
			#endregion
			
			IntPtr hImage;
			// Same as the overload above, but the view carries its own resolution values. The
			// pixel memory still belongs to srcImage.
			NResult.Check(NImageCreateWrapperForImagePartEx(srcImage.Handle, left, top, width, height, horzResolution, vertResolution, out hImage));

			GC.KeepAlive(srcImage);

			return FromHandle(hImage, srcImage, null);
		}

		#endregion

		#region Create

		/// <summary>
		/// Creates an image of specified size and format.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <returns>The created image.</returns>
		public static NImage Create(NPixelFormat pixelFormat, uint width, uint height, uint stride, float horzResolution, float vertResolution)
		{
			IntPtr hImage;
			// The native library allocates and owns the pixel memory, so no managed buffer stays
			// tied to the result.
			NResult.Check(NImageCreate(pixelFormat, width, height, (UIntPtr)stride, horzResolution, vertResolution, out hImage));

			return FromHandle(hImage);
		}

		/// <summary>
		/// Creates an image of specified size and format.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <returns>The created image.</returns>
		public static NImage Create(NPixelFormat pixelFormat, uint width, uint height, ulong stride, float horzResolution, float vertResolution)
		{
			IntPtr hImage;
			// On a 32-bit process, converting a stride larger than 32 bits to UIntPtr throws
			// OverflowException before the native call is made.
			NResult.Check(NImageCreate(pixelFormat, width, height, (UIntPtr)stride, horzResolution, vertResolution, out hImage));

			return FromHandle(hImage);
		}

		/// <overloads>
		/// Copies data into a new image of specified size.
		/// </overloads>
		/// <summary>
		/// Copies data into a new image of specified size.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcStride">The stride of specified data per pixel row in bytes.</param>
		/// <param name="srcPixels">The source pixel data.</param>
		/// <returns>The created image.</returns>
		/// <remarks>This overload expects that <paramref name="srcPixels"/> has width*height*(pixel size in bytes) size.
		/// If your data is larger, use <see cref="NImage.FromData(NPixelFormat, uint, uint, uint, float, float, int, byte[], int, int)"/> overload.</remarks>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcPixels"/> is <see langword="null"/>.</exception>
		public static NImage FromData(NPixelFormat pixelFormat, uint width, uint height, uint stride, float horzResolution, float vertResolution, int srcStride, byte[] srcPixels)
		{
			// A null array passes through so that the full overload can report it. Using the whole
			// array means its length must be height times srcStride.
			return FromData(pixelFormat, width, height, stride, horzResolution, vertResolution, srcStride, srcPixels, 0, (srcPixels == null) ? 0 : srcPixels.Length);
		}

		/// <summary>
		/// Copies data into a new image of specified size.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcStride">The stride of specified data per pixel row in bytes.</param>
		/// <param name="srcPixels">The source pixel data.</param>
		/// <param name="srcPixelsIndex">The index in the <paramref name="srcPixels"/> from where to start copying pixel data.</param>
		/// <param name="srcPixelsCount">The count of pixels to copy from <paramref name="srcPixels"/>.</param>
		/// <returns>The created image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcPixels"/> is <see langword="null"/>.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="srcStride"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="srcPixelsIndex"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="srcPixelsCount"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentException"><paramref name="srcPixelsIndex"/> plus count is greater than <paramref name="srcPixels"/> length.</exception>
		/// <exception cref="System.ArgumentException"><paramref name="height"/> multiplied by <paramref name="srcStride"/> is not equal to <paramref name="srcPixelCount"/>.</exception>
		public static NImage FromData(NPixelFormat pixelFormat, uint width, uint height, uint stride, float horzResolution, float vertResolution, int srcStride, byte[] srcPixels, int srcPixelsIndex, int srcPixelsCount)
		{
			#region Argument Check

			if (srcPixels == null)
			{
				throw new ArgumentNullException("srcPixels");
			}
			if (srcStride < 0)
			{
				throw new ArgumentOutOfRangeException("srcStride", "srcStride is less than zero");
			}
			if (srcPixelsIndex < 0)
			{
				throw new ArgumentOutOfRangeException("srcPixelsIndex", "srcPixelsIndex is less than zero");
			}
			if (srcPixelsCount < 0)
			{
				throw new ArgumentOutOfRangeException("srcPixelsCount", "srcPixelsCount is less than zero");
			}
			if (srcPixelsIndex + srcPixelsCount > srcPixels.Length)
			{
				throw new ArgumentException("srcPixelsIndex plus srcPixelsCount is greater than srcPixels length");
			}
			// Rows in the source are srcStride bytes apart, so the source slice must hold exactly
			// height rows. For example, height 100 with srcStride 300 needs srcPixelsCount to be
			// 30000. The new image's own stride may differ from srcStride.
			if (height * srcStride != srcPixelsCount)
			{
				throw new ArgumentException("height multiplied by srcStride is not equal to srcPixelCount");
			}

			#endregion

			// Unlike GetWrapper, the pixels are copied into a new native image, so the array only
			// needs to stay pinned during the call. The finally block unpins it on success and on
			// failure alike.
			GCHandle gcHandle = GCHandle.Alloc(srcPixels, GCHandleType.Pinned);
			try
			{
				// srcStride was checked to be non-negative above, so the cast to uint keeps its
				// value.
				return FromData(pixelFormat, width, height, stride, horzResolution, vertResolution, (uint)srcStride, (IntPtr)(gcHandle.AddrOfPinnedObject().ToInt64() + srcPixelsIndex));
			}
			finally
			{
				gcHandle.Free();
			}
		}

		/// <summary>
		/// Copies data into a new image of specified size.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcStride">The stride of specified data per pixel row in bytes.</param>
		/// <param name="srcPixels">The source pixel data.</param>
		/// <param name="left">The left part position in source image.</param>
		/// <param name="top">The top part position in source image.</param>
		/// <returns>The created image.</returns>
		/// <remarks>This overload expects that <paramref name="srcPixels"/> has width*height*(pixel size in bytes) size.
		/// If your data is larger, then use <see cref="NImage.FromData(NPixelFormat, uint, uint, uint, float, float, int, byte[], int, int, uint, uint)"/> overload.</remarks>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcPixels"/> is <see langword="null"/>.</exception>
		public static NImage FromData(NPixelFormat pixelFormat, uint width, uint height, uint stride, float horzResolution, float vertResolution, int srcStride, byte[] srcPixels, uint left, uint top)
		{
			// The whole array is used, so its length must be height times srcStride. left and top
			// then select where copying starts.
			return FromData(pixelFormat, width, height, stride, horzResolution, vertResolution, srcStride, srcPixels, 0, (srcPixels == null) ? 0 : srcPixels.Length, left, top);
		}

		/// <summary>
		/// Copies data into a new image of specified size.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcStride">The stride of specified data per pixel row in bytes.</param>
		/// <param name="srcPixels">The source pixel data.</param>
		/// <param name="srcPixelsIndex">The index in the <paramref name="srcPixels"/> from where to start copying pixel data.</param>
		/// <param name="srcPixelsCount">The count of pixels to copy from <paramref name="srcPixels"/>.</param>
		/// <param name="left">The left part position in source image.</param>
		/// <param name="top">The top part position in source image.</param>
		/// <returns>The created image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcPixels"/> is <see langword="null"/>.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="srcStride"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="srcPixelsIndex"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentOutOfRangeException"><paramref name="srcPixelsCount"/> is less than zero.</exception>
		/// <exception cref="System.ArgumentException"><paramref name="srcPixelsIndex"/> plus count is greater than <paramref name="srcPixels"/> length.</exception>
		/// <exception cref="System.ArgumentException"><paramref name="height"/> multiplied by <paramref name="srcStride"/> is not equal to <paramref name="srcPixelCount"/>.</exception>
		public static NImage FromData(NPixelFormat pixelFormat, uint width, uint height, uint stride, float horzResolution, float vertResolution, int srcStride, byte[] srcPixels, int srcPixelsIndex, int srcPixelsCount, uint left, uint top)
		{
			#region Argument Check

			if (srcPixels == null)
			{
				throw new ArgumentNullException("srcPixels");
			}
			if (srcStride < 0)
			{
				throw new ArgumentOutOfRangeException("srcStride", "srcStride is less than zero");
			}
			if (srcPixelsIndex < 0)
			{
				throw new ArgumentOutOfRangeException("srcPixelsIndex", "srcPixelsIndex is less than zero");
			}
			if (srcPixelsCount < 0)
			{
				throw new ArgumentOutOfRangeException("srcPixelsCount", "srcPixelsCount is less than zero");
			}
			if (srcPixelsIndex + srcPixelsCount > srcPixels.Length)
			{
				throw new ArgumentException("srcPixelsIndex plus srcPixelsCount is greater than srcPixels length");
			}
			// The product is a long because height is uint and srcStride is int. The check applies
			// to the whole source rows, not to the copied part.
			if (height * srcStride != srcPixelsCount)
			{
				throw new ArgumentException("height multiplied by srcStride is not equal to srcPixelCount");
			}

			#endregion

			// The pin is only needed while the native call copies from the slice, so it is
			// released as soon as FromData returns or throws.
			GCHandle gcHandle = GCHandle.Alloc(srcPixels, GCHandleType.Pinned);
			try
			{
				return FromData(pixelFormat, width, height, stride, horzResolution, vertResolution, (uint)srcStride, (IntPtr)(gcHandle.AddrOfPinnedObject().ToInt64() + srcPixelsIndex), left, top);
			}
			finally
			{
				gcHandle.Free();
			}
		}

		/// <summary>
		/// Copies data into a new image of specified size.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcStride">The stride of specified data per pixel row in bytes.</param>
		/// <param name="srcPixels">The source pixel data.</param>
		/// <returns>The created image.</returns>
		public static NImage FromData(NPixelFormat pixelFormat, uint width, uint height, uint stride, float horzResolution, float vertResolution, uint srcStride, IntPtr srcPixels)
		{
			IntPtr hImage;
			// The pixels are copied, so srcPixels only has to stay valid for the duration of this
			// call.
			NResult.Check(NImageCreateFromData(pixelFormat, width, height, (UIntPtr)stride, horzResolution, vertResolution, (UIntPtr)srcStride, srcPixels, out hImage));

			return FromHandle(hImage);
		}

		/// <summary>
		/// Copies data into a new image of specified size.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcStride">The stride of specified data per pixel row in bytes.</param>
		/// <param name="srcPixels">The source pixel data.</param>
		/// <returns>The created image.</returns>
		public static NImage FromData(NPixelFormat pixelFormat, uint width, uint height, ulong stride, float horzResolution, float vertResolution, ulong srcStride, IntPtr srcPixels)
		{
			IntPtr hImage;
			// On a 32-bit process, ulong values that do not fit in UIntPtr throw OverflowException
			// during conversion.
			NResult.Check(NImageCreateFromData(pixelFormat, width, height, (UIntPtr)stride, horzResolution, vertResolution, (UIntPtr)srcStride, srcPixels, out hImage));

			return FromHandle(hImage);
		}

		/// <summary>
		/// Copies data into a new image of specified size.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcStride">The stride of specified data per pixel row in bytes.</param>
		/// <param name="srcPixels">The source pixel data.</param>
		/// <param name="left">The left part position in source image.</param>
		/// <param name="top">The top part position in source image.</param>
		/// <returns>The created image.</returns>
		/// <remarks>This overload expects that <paramref name="srcPixels"/> has width*height*(pixel size in bytes) size.</remarks>
		public static NImage FromData(NPixelFormat pixelFormat, uint width, uint height, uint stride, float horzResolution, float vertResolution, uint srcStride, IntPtr srcPixels, uint left, uint top)
		{
			IntPtr hImage;
			// This copies a width-by-height part that starts at left and top in the source rows.
			// The source pointer only needs to be valid during the call.
			NResult.Check(NImageCreateFromDataPart(pixelFormat, width, height, (UIntPtr)stride, horzResolution, vertResolution, (UIntPtr)srcStride, srcPixels, left, top, out hImage));

			return FromHandle(hImage);
		}

		/// <summary>
		/// Copies data into a new image of specified size.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcStride">The stride of specified data per pixel row in bytes.</param>
		/// <param name="srcPixels">The source pixel data.</param>
		/// <param name="left">The left part position in source image.</param>
		/// <param name="top">The top part position in source image.</param>
		/// <returns>The created image.</returns>
		/// <remarks>This overload expects that <paramref name="srcPixels"/> has width*height*(pixel size in bytes) size.</remarks>
		public static NImage FromData(NPixelFormat pixelFormat, uint width, uint height, ulong stride, float horzResolution, float vertResolution, ulong srcStride, IntPtr srcPixels, uint left, uint top)
		{
			IntPtr hImage;
			NResult.Check(NImageCreateFromDataPart(pixelFormat, width, height, (UIntPtr)stride, horzResolution, vertResolution, (UIntPtr)srcStride, srcPixels, left, top, out hImage));

			return FromHandle(hImage);
		}

		/// <overloads>Copies an image.</overloads>
		/// <summary>
		/// Copies an image.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="stride">The stride in bytes.</param>
		/// <param name="srcImage">The image to copy.</param>
		/// <returns>The copied image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcImage"/> is <see langword="null"/>.</exception>
		public static NImage FromImage(NPixelFormat pixelFormat, uint stride, NImage srcImage)
		{
			#region Argument Check

			if (srcImage == null)
			{
				throw new ArgumentNullException("srcImage");
			}
			
			#endregion

			IntPtr hImage;
			// The result is an independent copy in the requested pixel format and stride. Nothing
			// keeps srcImage tied to it after this call.
			NResult.Check(NImageCreateFromImage(pixelFormat, (UIntPtr)stride, srcImage.Handle, out hImage));

			// srcImage must stay alive until the native copy has read its pixels.
			GC.KeepAlive(srcImage);

			return FromHandle(hImage);
		}

		/// <summary>
		/// Copies an image.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="stride">The stride in bytes.</param>
		/// <param name="srcImage">The image to copy.</param>
		/// <returns>The copied image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcImage"/> is <see langword="null"/>.</exception>
		public static NImage FromImage(NPixelFormat pixelFormat, ulong stride, NImage srcImage)
		{
			#region Argument Check

			if (srcImage == null)
			{
				throw new ArgumentNullException("srcImage");
			}
			
			#endregion

			IntPtr hImage;
			NResult.Check(NImageCreateFromImage(pixelFormat, (UIntPtr)stride, srcImage.Handle, out hImage));

			GC.KeepAlive(srcImage);

			return FromHandle(hImage);
		}

		/// <summary>
		/// Copies an image.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="stride">The stride in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcImage">The image to copy.</param>
		/// <returns>The copied image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcImage"/> is <see langword="null"/>.</exception>
		public static NImage FromImage(NPixelFormat pixelFormat, uint stride, float horzResolution, float vertResolution, NImage srcImage)
		{
			#region Argument Check

			if (srcImage == null)
			{
				throw new ArgumentNullException("srcImage");
			}
			
			#endregion

			IntPtr hImage;
			// This works like the copy above, but it also sets new resolution values on the
			// result.
			NResult.Check(NImageCreateFromImageEx(pixelFormat, (UIntPtr)stride, horzResolution, vertResolution, srcImage.Handle, out hImage));

			GC.KeepAlive(srcImage);

			return FromHandle(hImage);
		}

		/// <summary>
		/// Copies an image.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="stride">The stride in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcImage">The image to copy.</param>
		/// <returns>The copied image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcImage"/> is <see langword="null"/>.</exception>
		public static NImage FromImage(NPixelFormat pixelFormat, ulong stride, float horzResolution, float vertResolution, NImage srcImage)
		{
			#region Argument Check

			if (srcImage == null)
			{
				throw new ArgumentNullException("srcImage");
			}
			
			#endregion

			IntPtr hImage;
			NResult.Check(NImageCreateFromImageEx(pixelFormat, (UIntPtr)stride, horzResolution, vertResolution, srcImage.Handle, out hImage));

			GC.KeepAlive(srcImage);

			return FromHandle(hImage);
		}

		/// <summary>
		/// Creates an image of specified size and pixel data from another image.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="srcImage">The source image.</param>
		/// <param name="left">The left part position.</param>
		/// <param name="top">The top part position.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <returns>The created image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcImage"/> is <see langword="null"/>.</exception>
		public static NImage FromImage(NPixelFormat pixelFormat, uint stride, NImage srcImage, uint left, uint top, uint width, uint height)
		{
			#region Argument Check

			if (srcImage == null)
			{
				throw new ArgumentNullException("srcImage");
			}
			
			#endregion

			IntPtr hImage;
			// Only the given rectangle is copied. The bounds are validated by the native call.
			NResult.Check(NImageCreateFromImagePart(pixelFormat, (UIntPtr)stride, srcImage.Handle, left, top, width, height, out hImage));

			GC.KeepAlive(srcImage);

			return FromHandle(hImage);
		}

		/// <summary>
		/// Creates an image of specified size and pixel data from another image.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="srcImage">The source image.</param>
		/// <param name="left">The left part position.</param>
		/// <param name="top">The top part position.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <returns>The created image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcImage"/> is <see langword="null"/>.</exception>
		public static NImage FromImage(NPixelFormat pixelFormat, ulong stride, NImage srcImage, uint left, uint top, uint width, uint height)
		{
			#region Argument Check

			if (srcImage == null)
			{
				throw new ArgumentNullException("srcImage");
			}
			
			#endregion

			IntPtr hImage;
			NResult.Check(NImageCreateFromImagePart(pixelFormat, (UIntPtr)stride, srcImage.Handle, left, top, width, height, out hImage));

			GC.KeepAlive(srcImage);

			return FromHandle(hImage);
		}

		/// <summary>
		/// Creates an image of specified size and pixel data from another image.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcImage">The source image.</param>
		/// <param name="left">The left part position.</param>
		/// <param name="top">The top part position.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <returns>The created image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcImage"/> is <see langword="null"/>.</exception>
		public static NImage FromImage(NPixelFormat pixelFormat, uint stride, float horzResolution, float vertResolution, NImage srcImage, uint left, uint top, uint width, uint height)
		{
			#region Argument Check

			if (srcImage == null)
			{
				throw new ArgumentNullException("srcImage");
			}
			
			#endregion

			IntPtr hImage;
			// This copies a rectangle and sets the result's resolution in one native call.
			NResult.Check(NImageCreateFromImagePartEx(pixelFormat, (UIntPtr)stride, horzResolution, vertResolution, srcImage.Handle, left, top, width, height, out hImage));

			GC.KeepAlive(srcImage);

			return FromHandle(hImage);
		}

		/// <summary>
		/// Creates an image of specified size and pixel data from another image.
		/// </summary>
		/// <param name="pixelFormat">The pixel format.</param>
		/// <param name="stride">The stride of the created image per pixel row in bytes.</param>
		/// <param name="horzResolution">The horizontal resolution.</param>
		/// <param name="vertResolution">The vertical resolution.</param>
		/// <param name="srcImage">The source image.</param>
		/// <param name="left">The left part position.</param>
		/// <param name="top">The top part position.</param>
		/// <param name="width">The width of the created image in pixels.</param>
		/// <param name="height">The height of the created image in pixels.</param>
		/// <returns>The created image.</returns>
		/// <exception cref="System.ArgumentNullException"><paramref name="srcImage"/> is <see langword="null"/>.</exception>
		public static NImage FromImage(NPixelFormat pixelFormat, ulong stride, float horzResolution, float vertResolution, NImage srcImage, uint left, uint top, uint width, uint height)
		{
			#region Argument Check

			if (srcImage == null)
			{
				throw new ArgumentNullException("srcImage");
			}
			
			#endregion

			IntPtr hImage;
			NResult.Check(NImageCreateFromImagePartEx(pixelFormat, (UIntPtr)stride, horzResolution, vertResolution, srcImage.Handle, left, top, width, height, out hImage));

			GC.KeepAlive(srcImage);

			return FromHandle(hImage);
		}

		/// <summary>
		/// Load an image from file or embedded resource.
		/// </summary>
		/// <param name="fileName">The path to file or full embedded resource name.</param>
		public static NImage FromFile(string fileName)
		{
			// A null format lets the selection below, or the native loader, decide based on the
			// file.
			return FromFile(fileName, null);
		}

		/// <summary>
		/// Load an image from file or embedded resource.
		/// </summary>
		/// <param name="fileName">The path to file or full embedded resource name.</param>
		/// <param name="imageFormat">The format of the image, use <see langword="null"/> for default.</param>
		public static NImage FromFile(string fileName, NImageFormat imageFormat)
		{
			// The format chosen from the file name takes precedence. When it is a .NET-backed
			// format, it loads the file and the imageFormat argument is not used.
			NImageFormat format = NImageFormat.Select(fileName, FileAccess.Read);
			if ((format != null) && (format is NDotNetImageFormat))
			{
				return format.LoadImage(fileName);
			}

			IntPtr hImage;
			// A null imageFormat is passed as a zero handle.
			NResult.Check(NImageCreateFromFile(fileName, (imageFormat == null) ? IntPtr.Zero : imageFormat.Handle, out hImage));

			return FromHandle(hImage);
		}

		#endregion

		public static NImage FromHBitmap(IntPtr hBitmap)
		{
			return global::Neurotec.Images.Bmp.LoadImageFromHBitmap(hBitmap);
		}

		public static NImage FromBitmap(Bitmap bitmap)
		{
			return global::Neurotec.Images.Bmp.LoadImageFromBitmap(bitmap);
		}

		/// <summary>
		/// Every image object is built here, whether it was created, loaded, cloned or wrapped. If
		/// wrappedImage is given, this image is a view over part of it, and the source is marked as
		/// wrapped until this view is disposed. If wrappedPixels is given, it is the GCHandle
		/// pinning a managed array that this image reads and writes in place, and Dispose frees it.
		/// The base constructor runs first, so the handle is already set before PixelFormat is read
		/// below.
		/// </summary>
		protected NImage(IntPtr handle, bool ownsHandle, global::Neurotec.Images.NImage wrappedImage, object wrappedPixels)
			: base(handle, ownsHandle)
		{
			this.wrappedImage = wrappedImage;
			if (wrappedImage != null)
			{
				// This marks the source so that its IsOwned reports true for as long as this view
				// exists.
				wrappedImage.wrapperCount++;
				wrappedImage.isWrapped = true;
			}
			this.wrappedPixels = wrappedPixels;
			// A palette object is kept only for indexed pixel formats and is null for all others,
			// so callers of Palette must handle null.
			if (PixelFormat.IsIndexed)
			{
				palette = new global::Neurotec.Images.NImage.ImagePalette(this);
			}
			else
			{
				palette = null;
			}
		}

		protected override void FreeHandle(IntPtr handle)
		{
			NImageFree(handle);
		}

		/// <summary>
		/// The source image is unmarked only on an explicit dispose. On the finalizer path,
		/// wrappedImage may already have been finalized.
		/// </summary>
		protected override void Dispose(bool disposing)
		{
			if (disposing && (wrappedImage != null))
			{
				wrappedImage.wrapperCount--;
				wrappedImage.isWrapped = wrappedImage.wrapperCount > 0;
				wrappedImage = null;
			}
			// The pinned array's GCHandle is freed on both the dispose and the finalizer path,
			// because the pin would otherwise hold the array in place forever. wrappedPixels is
			// cleared so that a second Dispose does not free the handle twice. The cast only
			// succeeds because every non-null wrappedPixels set in this class is a GCHandle.
			if (wrappedPixels != null)
			{
				((GCHandle)wrappedPixels).Free();
				wrappedPixels = null;
			}
			palette = null;

			base.Dispose(disposing);
		}

		/// <summary>
		/// This is true from the moment a part wrapper is built over this image until every such
		/// wrapper is disposed.
		/// </summary>
		protected override bool IsOwned
		{
			get
			{
				return isWrapped;
			}
		}

		public void Save(string fileName)
		{
			Save(fileName, null);
		}

		/// <summary>
		/// When the name selects a .NET-backed format, that format writes the file and the
		/// imageFormat argument is not used. Otherwise the native saver is called, with a zero
		/// handle for a null imageFormat.
		/// </summary>
		public void Save(string fileName, NImageFormat imageFormat)
		{
			NImageFormat format = NImageFormat.Select(fileName, FileAccess.Write);
			if (format != null)
			{
				if (format is NDotNetSaveImageFormat || format is NDotNetImageFormat)
				{
					format.SaveImage(this, fileName);
					return;
				}
			}

			NResult.Check(NImageSaveToFile(Handle, fileName, (imageFormat == null) ? IntPtr.Zero : imageFormat.Handle));

			// This keeps the image alive until the native save has finished reading its pixels.
			GC.KeepAlive(this);
		}

		public void FlipHorizontally()
		{
			// The flip changes this image's pixels in place, so any view or wrapped buffer that
			// shares them sees the change too.
			NResult.Check(NImageFlipHorizontally(Handle));
		}

		public void FlipVertically()
		{
			NResult.Check(NImageFlipVertically(Handle));
		}

		public void FlipDiagonally()
		{
			NResult.Check(NImageFlipDiagonally(Handle));
		}

		/// <summary>
		/// Unlike the flips, this returns a new image and leaves this one unchanged.
		/// </summary>
		public NImage RotateFlip(NImageRotateFlipType rotateFlipType)
		{
			IntPtr hResultImage;
			NResult.Check(NImageRotateFlip(Handle, rotateFlipType, out hResultImage));

			return FromHandle(hResultImage);
		}

		/// <summary>
		/// This returns a new image for the rectangle. This image stays unchanged.
		/// </summary>
		public NImage Crop(uint left, uint top, uint width, uint height)
		{
			IntPtr hResultImage;
			NResult.Check(NImageCrop(Handle, left, top, width, height, out hResultImage));

			// This image must stay reachable until the native crop has returned.
			GC.KeepAlive(this);

			return FromHandle(hResultImage);
		}
		
		public Bitmap ToBitmap()
		{
			return global::Neurotec.Images.Bmp.SaveImageToBitmap(this);
		}
		
		public IntPtr ToHBitmap()
		{
			return global::Neurotec.Images.Bmp.SaveImageToHBitmap(this);
		}

		public NPixelFormat PixelFormat
		{
			get
			{
				NPixelFormat value;
				NResult.Check(NImageGetPixelFormat(Handle, out value));

				GC.KeepAlive(this);

				return value;
			}
		}

		/// <summary>
		/// Check runs before the cached palette is returned. The result is null for non-indexed
		/// formats.
		/// </summary>
		internal global::Neurotec.Images.NImage.ImagePalette Palette
		{
			get
			{
				Check();
				return palette;
			}
		}

		public uint Width
		{
			get
			{
				uint value;
				NResult.Check(NImageGetWidth(Handle, out value));

				GC.KeepAlive(this);

				return value;
			}
		}

		public uint Height
		{
			get
			{
				uint value;
				NResult.Check(NImageGetHeight(Handle, out value));

				GC.KeepAlive(this);

				return value;
			}
		}

		/// <summary>
		/// On a 64-bit process, UIntPtr.ToUInt32 throws OverflowException if the stride does not
		/// fit in 32 bits. Use LongStride for very wide rows.
		/// </summary>
		public uint Stride
		{
			get
			{
				UIntPtr value;
				NResult.Check(NImageGetStride(Handle, out value));

				GC.KeepAlive(this);

				return value.ToUInt32();
			}
		}

		public ulong LongStride
		{
			get
			{
				UIntPtr value;
				NResult.Check(NImageGetStride(Handle, out value));

				GC.KeepAlive(this);

				return value.ToUInt64();
			}
		}

		/// <summary>
		/// This throws OverflowException on a 64-bit process when the size exceeds 32 bits.
		/// LongSize returns the full value.
		/// </summary>
		public uint Size
		{
			get
			{
				UIntPtr value;
				NResult.Check(NImageGetSize(Handle, out value));

				GC.KeepAlive(this);

				return value.ToUInt32();
			}
		}

		public ulong LongSize
		{
			get
			{
				UIntPtr value;
				NResult.Check(NImageGetSize(Handle, out value));

				GC.KeepAlive(this);

				return value.ToUInt64();
			}
		}

		public float HorzResolution
		{
			get
			{
				float value;
				NResult.Check(NImageGetHorzResolution(Handle, out value));

				GC.KeepAlive(this);

				return value;
			}
		}

		public float VertResolution
		{
			get
			{
				float value;
				NResult.Check(NImageGetVertResolution(Handle, out value));

				GC.KeepAlive(this);

				return value;
			}
		}

		/// <summary>
		/// The pointer is only valid while this image is alive and not disposed. The KeepAlive
		/// below does not extend it past the return.
		/// </summary>
		public IntPtr Pixels
		{
			get
			{
				IntPtr value;
				NResult.Check(NImageGetPixels(Handle, out value));

				GC.KeepAlive(this);

				return value;
			}
		}

		/// <summary>
		/// This returns a new, independent native image wrapped through FromHandle, so its runtime
		/// type follows its pixel format.
		/// </summary>
		public object Clone()
		{
			IntPtr hClonedImage;
			NResult.Check(NImageClone(Handle, out hClonedImage));

			GC.KeepAlive(this);

			return FromHandle(hClonedImage);
		}


		#region Nested Types

		/// <summary>
		/// This reads palette entries through its owner's handle on every access and caches
		/// nothing. It is created only for images with indexed formats.
		/// </summary>
		internal sealed class ImagePalette
		{
			private NImage owner;

			[DllImport("NImages.dll", EntryPoint = "NImageGetPaletteEntriesRaw")]
			internal static extern int NImageGetPaletteEntriesRaw(IntPtr hImage, out IntPtr value);

			internal ImagePalette(global::Neurotec.Images.NImage owner)
			{
				this.owner = owner;
			}

			internal IntPtr Entries
			{
				get
				{
					IntPtr value;
					// The returned pointer refers to memory inside the owner and is only
					// meaningful while the owner is alive.
					NResult.Check(NImageGetPaletteEntriesRaw(owner.Handle, out value));

					GC.KeepAlive(owner);

					return value;
				}
			}
		}

		#endregion
	}
}
