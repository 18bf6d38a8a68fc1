using System;
using System.Collections.Generic;
using System.Drawing;
using System.Runtime.InteropServices;

using Neurotec.Images;

namespace Neurotec.Biometrics
{
	#region Structures

	/// <summary>
	/// Structure defining detected information about face.
	/// </summary>
	[Serializable]
	public struct NleFace
	{
		/// <summary>
		/// Field order and types form the layout that Marshal.PtrToStructure reads from native
		/// memory, so they must not be reordered or retyped.
		/// </summary>
		Rectangle rectangle;
		double confidence;

		/// <summary>
		/// Gets or sets the positions of detected faces.
		/// </summary>
		public Rectangle Rectangle { get { return rectangle; } set { rectangle = value; } }
		/// <summary>
		/// Gets or sets the confidences of detected faces.
		/// </summary>
		public double Confidence { get { return confidence; } set { confidence = value; } }
	}

	/// <summary>
	/// Structure with information about eyes.
	/// </summary>
	[Serializable]
	public struct NleEyes
	{
		/// <summary>
		/// These four fields are filled by the native eye and feature detection calls in this
		/// order; reordering them changes the marshalled layout.
		/// </summary>
		Point first;
		double firstConfidence;
		Point second;
		double secondConfidence;

		/// <summary>
		/// Gets or sets the position of the first eye.
		/// </summary>
		public Point First { get { return first; } set { first = value; } }
		/// <summary>
		/// Gets or sets the detection confidence of the first eye.
		/// </summary>
		public double FirstConfidence { get { return firstConfidence; } set { firstConfidence = value; } }
		/// <summary>
		/// Gets or sets the position of the second eye.
		/// </summary>
		public Point Second { get { return second; } set { second = value; } }
		/// <summary>
		/// Gets or sets the detection confidence of the second eye.
		/// </summary>
		public double SecondConfidence { get { return secondConfidence; } set { secondConfidence = value; } }
	}

	/// <summary>
	/// Structure with detection details.
	/// </summary>
	[Serializable]
	public struct NleDetectionDetails
	{
		/// <summary>
		/// The availability flag precedes each payload; when it is false the following face or eyes
		/// value carries no meaningful data.
		/// </summary>
		bool faceAvailable;
		NleFace face;

		bool eyesAvailable;
		NleEyes eyes;

		/// <summary>
		/// Gets or sets the information about presence of face.
		/// </summary>
		public bool FaceAvailable { get { return faceAvailable; } set { faceAvailable = value; } }
		/// <summary>
		/// Gets or sets the face information.
		/// </summary>
		public NleFace Face { get { return face; } set { face = value; } }
		/// <summary>
		/// Gets or sets the information about the presence of the eyes.
		/// </summary>
		public bool EyesAvailable { get { return eyesAvailable; } set { eyesAvailable = value; } }
		/// <summary>
		/// Gets or sets the eyes information.
		/// </summary>
		public NleEyes Eyes { get { return eyes; } set { eyes = value; } }
	}

	#endregion
}

namespace Neurotec.Biometrics
{
	#region NLExtractor

	/// <summary>Detects faces and extracts templates from face images, as well as handles compression and generalization of templates.</summary>
	/// <remarks>
	/// Workflow: 
	/// <para>Templates are created using Extract() method. Faces to extract templates from can
	/// be detected using DetectFace() and DetectFacialFeatures() methods. Creation of templates is done as follows.
	/// <code>
	/// NLExtractor extractor = new NLExtractor();
	/// NleFace face;
	/// if (extractor.DetectFace(image, out face))
	/// {
	///     NleDetectionDetails details = extractor.DetectFacialFeatures(image, face);
	///     NleExtractionStatus extractionStatus;
	///     NLTemplate template = extractor.ExtractUsingDetails(image, details, out extractionStatus);
	/// }
	/// </code>
	/// or
	/// <code>
	/// NLExtractor extractor = new NLExtractor();
	/// NleDetectionDetails details;
	/// NleExtractionStatus extractionStatus;
	/// NLTemplate template = extractor.Extract(image, out details, out extractionStatus);
	/// </code>
	/// </para>
	/// <para>
	/// The number of records stored in a single template is set with the MaxRecordsPerTemplate property.
	/// Templates can be compressed using Compress() method and combined into one using Generalize() method.
	/// </para>
	/// </remarks>
	public class NLExtractor : Neurotec.NObject
	{
		/// <summary>
		/// This is the name of the DLL in which the methods of this component are implemented.
		/// </summary>
		public const string DllName = "NLExtractor.dll";

		/// <summary>
		/// Minimum IOD parameter id.
		/// </summary>
		public const ushort ParameterMinIod = 10101;
		/// <summary>
		/// Maximum IOD parameter id.
		/// </summary>
		public const ushort ParameterMaxIod = 10102;
		/// <summary>
		/// Face confidence threshold parameter id.
		/// </summary>
		public const ushort ParameterFaceConfidenceThreshold = 10103;
		/// <summary>
		/// Favor largest face parameter id.
		/// </summary>
		public const ushort ParameterFavorLargestFace = 10104;
		/// <summary>
		/// Parameters id, specifying quality threshold for faces captured.
		/// </summary>
		public const ushort ParameterFaceQualityThreshold = 10350;
		/// <summary>
		/// Parameter id, specifying the match threshold of two templates extracted using
		/// different neural network.
		/// </summary>
		[Obsolete]
		public const ushort ParameterGeneralizationThreshold = 10501;
		/// <summary>
		/// Parameter id, specifying if liveness check should be performed.
		/// </summary>
		public const ushort ParameterUseLivenessCheck = 10402;
		/// <summary>
		/// Parameter id, specifying liveness threshold used to validate liveness of extracted image.
		/// </summary>
		public const ushort ParameterLivenessThreshold = 10403;
		/// <summary>
		/// Maximum number of records per template parameter id.
		/// </summary>
		public const ushort ParameterMaxRecordsPerTemplate = 10408;

		#region N/Direct

		/// <summary>
		/// The info structure is passed by reference to the native side, which fills it in place.
		/// </summary>
		[DllImport(DllName, CharSet = CharSet.Unicode)]
		static extern int NleGetInfo(NLibraryInfo value);
		public static NLibraryInfo GetInfo()
		{
			return NLibraryInfo.Retrieve(NleGetInfo);
		}

		[DllImport(DllName)]
		static extern bool NleIsRegistered();

		[DllImport(DllName)]
		static extern int NleCreate(out IntPtr hExtractor);

		/// <summary>
		/// NResult.Check throws on a failing code, so the base constructor never receives an
		/// unchecked handle.
		/// </summary>
		static IntPtr Create()
		{
			IntPtr extractor;
			NResult.Check(NleCreate(out extractor));
			return extractor;
		}

		/// <summary>
		/// The second base argument hands ownership of the native handle to this object, which
		/// later releases it through FreeHandle.
		/// </summary>
		public NLExtractor()
			: base(Create(), true)
		{
		}

		[DllImport(DllName)]
		static extern int NleReset(IntPtr hExtractor);

		public void Reset()
		{
			// Each native call is followed by GC.KeepAlive so the finalizer cannot free the handle
			// while the call is still using it.
			NResult.Check(NleReset(Handle));
			GC.KeepAlive(this);
		}

		[DllImport(DllName)]
		static extern int NleFree(IntPtr hExtractor);

		protected override void FreeHandle(IntPtr handle)
		{
			// The result code is ignored here because freeing runs during disposal or
			// finalization, where throwing would do more harm.
			NleFree(handle);
		}

		[DllImport(DllName)]
		static extern int NleGetMaxTemplateSize(IntPtr hExtractor, out UIntPtr pSize);

		[Obsolete]
		public int GetMaxTemplateSize()
		{
			UIntPtr size;
			NResult.Check(NleGetMaxTemplateSize(Handle, out size));
			GC.KeepAlive(this);
			// The native size is unsigned and pointer-wide; values above int.MaxValue would wrap
			// to a negative number when cast.
			return (int)size.ToUInt32();
		}

		[DllImport(DllName)]
		static extern int NleCopyParameters(IntPtr hDstExtractor, IntPtr hSrcExtractor);
		public static void CopyParameters(NLExtractor sourceExtractor, NLExtractor destinationExtractor)
		{
			if (sourceExtractor == null) throw new ArgumentNullException("sourceExtractor");
			if (destinationExtractor == null) throw new ArgumentNullException("destinationExtractor");
			// The native argument order is destination first, the reverse of this method's
			// parameter order.
			NResult.Check(NleCopyParameters(destinationExtractor.Handle, sourceExtractor.Handle));
			GC.KeepAlive(sourceExtractor);
			GC.KeepAlive(destinationExtractor);
		}

		[DllImport(DllName, CharSet = CharSet.Unicode)]
		static extern int NleGetParameter(IntPtr hExtractor, uint parameterId, IntPtr pValue);

		protected static readonly NGetParameter getParameter = NleGetParameter;

		public static object GetStaticParameter(ushort parameterId)
		{
			// A zero handle addresses the library-wide parameter store rather than any one
			// extractor instance.
			return NParameters.GetValue(IntPtr.Zero, parameterId, getParameter);
		}

		public object GetParameter(ushort parameterId)
		{
			object value = NParameters.GetValue(Handle, parameterId, getParameter);
			GC.KeepAlive(this);
			return value;
		}

		[DllImport(DllName, CharSet = CharSet.Unicode)]
		static extern int NleSetParameter(IntPtr hExtractor, uint parameterId, IntPtr pValue);

		protected static readonly NSetParameter setParameter = NleSetParameter;

		public static void SetStaticParameter(ushort parameterId, object value)
		{
			// The getter is passed as well so NParameters can look up the parameter's type before
			// converting the value for the native setter.
			NParameters.SetValue(IntPtr.Zero, parameterId, value, getParameter, setParameter);
		}

		public void SetParameter(ushort parameterId, object value)
		{
			NParameters.SetValue(Handle, parameterId, value, getParameter, setParameter);
			GC.KeepAlive(this);
		}

		[DllImport(DllName)]
		static extern int NleDetectFaces(IntPtr hExtractor, IntPtr hImage, out int faceCount, out IntPtr faces);
		/// <summary>
		/// Detects all faces in the image.
		/// </summary>
		/// <param name="image">An image that is analyzed for containing faces.</param>
		/// <returns>List of detected faces.</returns>
		public NleFace[] DetectFaces(NGrayscaleImage image)
		{
			if (image == null) throw new ArgumentNullException("image");
			int faceCount;
			IntPtr faces;
			NResult.Check(NleDetectFaces(Handle, image.Handle, out faceCount, out faces));
			GC.KeepAlive(this);
			GC.KeepAlive(image);
			// A face count of zero yields an empty array and the loop does not run.
			NleFace[] array = new NleFace[faceCount];
			IntPtr ptr = faces;
			for (int i = 0; i != faceCount; i++)
			{
				// Records are laid out back to back in native memory; the pointer advances by the
				// marshalled size of NleFace each step.
				array[i] = (NleFace)Marshal.PtrToStructure(ptr, typeof(NleFace));
				// Arithmetic goes through Int64 so the address stays correct on 64-bit processes.
				ptr = (IntPtr)(ptr.ToInt64() + Marshal.SizeOf(typeof(NleFace)));
			}
			// The native array is copied out fully before being freed, so no managed value points
			// into freed memory.
			NCore.Free(faces);
			return array;
		}

		[DllImport(DllName)]
		static extern int NleDetectFace(IntPtr hExtractor, IntPtr hImage, out bool detected, out NleFace face);
		/// <summary>
		/// Detects the most confident face in the image.
		/// </summary>
		/// <param name="image">An image that is being analyzed for containing faces.</param>
		/// <param name="face">Detected face.</param>
		/// <returns>Returns true if face has been detected.</returns>
		public bool DetectFace(NGrayscaleImage image, out NleFace face)
		{
			if (image == null) throw new ArgumentNullException("image");
			bool detected;
			// When detected is false the face value is whatever the native call wrote and should
			// not be used.
			NResult.Check(NleDetectFace(Handle, image.Handle, out detected, out face));
			GC.KeepAlive(this);
			GC.KeepAlive(image);
			return detected;
		}

		[DllImport(DllName)]
		static extern int NleDetectEyes(IntPtr hExtractor, IntPtr hImage, [In] ref NleFace face, out NleEyes eyes);
		/// <summary>
		/// Detects eyes only without detecting facial features.
		/// </summary>
		/// <param name="image">An image, containing face.</param>
		/// <param name="face">The face, which features should be detected.</param>
		/// <returns>Detected eyes positions and confidences.</returns>
		[Obsolete("Use the DetectFacialFeatures(NGrayscaleImage, NleFace face) instead.")]
		public NleEyes DetectEyes(NGrayscaleImage image, NleFace face)
		{
			if (image == null) throw new ArgumentNullException("image");
			NleEyes eyes;
			// The face is passed by reference but marked In, so changes made on the native side
			// are not copied back.
			NResult.Check(NleDetectEyes(Handle, image.Handle, ref face, out eyes));
			GC.KeepAlive(this);
			GC.KeepAlive(image);
			return eyes;
		}

		[DllImport(DllName)]
		static extern int NleDetectFacialFeatures(IntPtr hExtractor, IntPtr hImage, [In] ref NleFace face, out NleDetectionDetails detectionDetails);
		/// <summary>
		/// Detects face and face's features.
		/// </summary>
		/// <param name="image">An image, containing the face.</param>
		/// <param name="face">A face.</param>
		/// <returns>Detected features and its details.</returns>
		public NleDetectionDetails DetectFacialFeatures(NGrayscaleImage image, NleFace face)
		{
			if (image == null) throw new ArgumentNullException("image");
			NleDetectionDetails details;
			NResult.Check(NleDetectFacialFeatures(Handle, image.Handle, ref face, out details));
			GC.KeepAlive(this);
			GC.KeepAlive(image);
			return details;
		}

		[DllImport(DllName)]
		static extern int NleExtractOld(IntPtr hExtractor, IntPtr hImage, out NleDetectionDetails detectionDetails, IntPtr buffer, UIntPtr bufferSize, out UIntPtr size);
		/// <summary>
		/// Extracts a recognition template from the specified face image.
		/// </summary>
		/// <param name="image">An image that is being analyzed for extracting of a template.</param>
		/// <param name="detectionDetails">A detectionDetails of detected face used for template extraction.</param>
		/// <param name="buffer">A buffer where a recognition template will be stored.</param>
		/// <param name="bufferSize">A size of supplied buffer.</param>
		/// <returns>Actual size of extracted template or zero if failed.</returns>
		[Obsolete("Use the Extract(NGrayscaleImage, out NleDetectionDetails, out NleExtractionStatus) instead.")]
		public int Extract(NGrayscaleImage image, out NleDetectionDetails detectionDetails, IntPtr buffer, int bufferSize)
		{
			if (image == null) throw new ArgumentNullException("image");
			UIntPtr size;
			// A negative bufferSize would wrap to a very large unsigned value when cast, and the
			// native side would be told the buffer is far bigger than it is.
			NResult.Check(NleExtractOld(Handle, image.Handle, out detectionDetails, buffer, new UIntPtr((uint)bufferSize), out size));
			GC.KeepAlive(this);
			GC.KeepAlive(image);
			// Zero means no template was written into the buffer.
			return (int)(uint)size;
		}

		/// <summary>
		/// Extracts a recognition template from the specified face image.
		/// </summary>
		/// <param name="image">An image that is being analyzed for extracting of a template.</param>
		/// <param name="detectionDetails">A detectionDetails of detected face used for template extraction.</param>
		/// <param name="buffer">A buffer where a recognition template will be stored.</param>
		/// <returns>Actual size of extracted template or zero if failed.</returns>
		[Obsolete("Use the Extract(NGrayscaleImage, out NleDetectionDetails, out NleExtractionStatus) instead.")]
		public int Extract(NGrayscaleImage image, out NleDetectionDetails detectionDetails, byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			// The array is pinned so the garbage collector cannot move it while the native side
			// writes through its address; the finally block releases the pin even when extraction
			// throws.
			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Extract(image, out detectionDetails, bufferHandle.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		/// <summary>
		/// This scratch buffer is shared by all byte-array overloads and only grows, so these
		/// overloads must not run at the same time on one instance.
		/// </summary>
		byte[] templateBuffer = new byte[0];
		/// <summary>
		/// Extracts a recognition template from the specified face image.
		/// </summary>
		/// <param name="image">An image that is being analyzed for extracting of a template.</param>
		/// <param name="detectionDetails">A detectionDetails of detected face used for template extraction.</param>
		/// <returns>Extracted template.</returns>
		[Obsolete("Use the Extract(NGrayscaleImage, out NleDetectionDetails, out NleExtractionStatus) instead.")]
		public byte[] Extract(NGrayscaleImage image, out NleDetectionDetails detectionDetails)
		{
			// The buffer is grown to the largest size a template can have, so the native side
			// never writes past its end.
			int maxSize = GetMaxTemplateSize();
			if (templateBuffer.Length < maxSize) templateBuffer = new byte[maxSize];
			int size = Extract(image, out detectionDetails, templateBuffer);
			// Zero size means extraction failed; null is returned rather than an empty array.
			if (size == 0) return null;
			byte[] template = new byte[size];
			// Only the written prefix is copied, so callers never see stale bytes left in the
			// shared buffer. For example, with a 2,000-byte scratch buffer and a 700-byte
			// template, 700 bytes are returned.
			Array.Copy(templateBuffer, template, size);
			return template;
		}

		[DllImport(DllName)]
		static extern int NleExtract(IntPtr hExtractor, IntPtr hImage, out NleDetectionDetails detectionDetails, out NleExtractionStatus status, out IntPtr hTemplate);
		/// <summary>
		/// Extracts a recognition template from the specified face image.
		/// </summary>
		/// <param name="image">An image that is being analyzed for extracting of a template.</param>
		/// <param name="detectionDetails">A detection details of detected face used for template extraction.</param>
		/// <param name="extractionStatus">An NleExtractionStatus that indicates the extraction status.</param>
		/// <returns>NLTemplate or null if template could not be extracted.</returns>
		public NLTemplate Extract(NGrayscaleImage image, out NleDetectionDetails detectionDetails, out NleExtractionStatus extractionStatus)
		{
			if (image == null) throw new ArgumentNullException("image");
			IntPtr hTemplate;
			NResult.Check(NleExtract(Handle, image.Handle, out detectionDetails, out extractionStatus, out hTemplate));
			GC.KeepAlive(this);
			GC.KeepAlive(image);
			// Only TemplateCreated wraps the handle; for any other status the returned handle is
			// not used and null is returned.
			return extractionStatus == NleExtractionStatus.TemplateCreated ? NLTemplate.FromHandle(hTemplate) : null;
		}

		[DllImport(DllName)]
		static extern int NleExtractStart(IntPtr hExtractor, int durationInFrames);
		/// <summary>
		/// Starts template extraction from a sequence of frames. The frames are then
		/// passed one by one to ExtractNext() method.
		/// </summary>
		/// <param name="durationInFrames">A number of frames used for extraction.</param>
		public void ExtractStart(int durationInFrames)
		{
			// This begins a stateful sequence on this extractor; ExtractNext calls after it feed
			// frames until a stopped or final status is reported.
			NResult.Check(NleExtractStart(Handle, durationInFrames));
			GC.KeepAlive(this);
		}

		[DllImport(DllName)]
		static extern int NleExtractNextOld(IntPtr hExtractor, IntPtr hImage, out NleDetectionDetails detectionDetails, IntPtr buffer, UIntPtr bufferSize, out UIntPtr size, out bool stopped);
		/// <summary>
		/// Passes the next frame to the extraction started with ExtractStart().
		/// </summary>
		/// <param name="image">A face image for extraction.</param>
		/// <param name="detectionDetails">A NleDetectionDetails structure containing details about face.</param>
		/// <param name="buffer">A pointer to the buffer containing extracted template.</param>
		/// <param name="bufferSize">A size of the buffer.</param>
		/// <param name="size">A actual size of generated template.</param>
		/// <returns>True, if extraction has stopped. False otherwise.</returns>
		[Obsolete("Use the ExtractNext(NGrayscaleImage, out NleDetectionDetails, out NLTemplate) instead.")]
		public bool ExtractNext(NGrayscaleImage image, out NleDetectionDetails detectionDetails, IntPtr buffer, int bufferSize, out int size)
		{
			if (image == null) throw new ArgumentNullException("image");
			UIntPtr tsize;
			bool stopped;
			NResult.Check(NleExtractNextOld(Handle, image.Handle, out detectionDetails, buffer, new UIntPtr((uint)bufferSize), out tsize, out stopped));
			GC.KeepAlive(this);
			GC.KeepAlive(image);
			// The unsigned native size is narrowed to int; zero means no template has been
			// produced yet for this frame.
			size = (int)(uint)tsize;
			return stopped;
		}

		/// <summary>
		/// Passes the next frame to the extraction started with ExtractStart().
		/// </summary>
		/// <param name="image">A face image for extraction.</param>
		/// <param name="detectionDetails">A NleDetectionDetails structure containing details about face.</param>
		/// <param name="buffer">A buffer where extracted template will be stored.</param>
		/// <param name="size">A actual size of generated template.</param>
		/// <returns>True, if extraction has stopped. False otherwise.</returns>
		[Obsolete("Use the ExtractNext(NGrayscaleImage, out NleDetectionDetails, out NLTemplate) instead.")]
		public bool ExtractNext(NGrayscaleImage image, out NleDetectionDetails detectionDetails, byte[] buffer, out int size)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return ExtractNext(image, out detectionDetails, bufferHandle.AddrOfPinnedObject(), buffer.Length, out size);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		/// <summary>
		/// Passes the next frame to the extraction started with ExtractStart().
		/// </summary>
		/// <param name="image">A face image for extraction.</param>
		/// <param name="detectionDetails">A NleDetectionDetails structure containing details about face.</param>
		/// <param name="template">Extracted template or null.</param>
		/// <returns>True, if extraction has stopped. False otherwise.</returns>
		[Obsolete("Use the ExtractNext(NGrayscaleImage, out NleDetectionDetails, out NLTemplate) instead.")]
		public bool ExtractNext(NGrayscaleImage image, out NleDetectionDetails detectionDetails, out byte[] template)
		{
			int maxSize = GetMaxTemplateSize();
			if (templateBuffer.Length < maxSize) templateBuffer = new byte[maxSize];
			int size;
			bool result = ExtractNext(image, out detectionDetails, templateBuffer, out size);
			// A zero size gives a null template even when the sequence reports it has stopped.
			if (size == 0) template = null;
			else
			{
				template = new byte[size];
				Array.Copy(templateBuffer, template, size);
			}
			return result;
		}

		[DllImport(DllName)]
		static extern int NleExtractNext(IntPtr hExtractor, IntPtr hImage, out NleDetectionDetails detectionDetails, out IntPtr hTemplate, out NleExtractionStatus status);
		/// <summary>
		/// Passes the next frame to the extraction started with ExtractStart().
		/// </summary>
		/// <param name="image">A face image for extraction.</param>
		/// <param name="detectionDetails">A NleDetectionDetails structure containing details about face.</param>
		/// <param name="template">Extracted template or null.</param>
		/// <returns>NleExtractionStatus indicating template extraction status.</returns>
		public NleExtractionStatus ExtractNext(NGrayscaleImage image, out NleDetectionDetails detectionDetails, out NLTemplate template)
		{
			if (image == null) throw new ArgumentNullException("image");
			IntPtr hTemplate;
			NleExtractionStatus status;
			NResult.Check(NleExtractNext(Handle, image.Handle, out detectionDetails, out hTemplate, out status));
			GC.KeepAlive(this);
			GC.KeepAlive(image);
			// Templates are produced only on TemplateCreated; intermediate frames return their
			// status with a null template.
			template = status == NleExtractionStatus.TemplateCreated ? NLTemplate.FromHandle(hTemplate) : null;
			return status;
		}

		[DllImport(DllName)]
		static extern int NleExtractUsingEyes(IntPtr hExtractor, IntPtr hImage, [In] ref NleEyes eyes, IntPtr buffer, UIntPtr bufferSize, out UIntPtr size);
		/// <summary>
		/// Extracts a recognition template from the specified face image using
		/// detected eyes.
		/// </summary>
		/// <param name="image">An image that is being analyzed for extracting of a template.</param>
		/// <param name="eyes">A detected eyes for template extraction.</param>
		/// <param name="buffer">A buffer where a template will be stored.</param>
		/// <param name="bufferSize">A size of supplied buffer in bytes.</param>
		/// <returns>Actual size of extracted template or zero if failed.</returns>
		[Obsolete("Use the ExtractUsingDetails(NGrayscaleImage, NleDetectionDetails, out NleExtractionStatus) instead.")]
		public int Extract(NGrayscaleImage image, NleEyes eyes, IntPtr buffer, int bufferSize)
		{
			if (image == null) throw new ArgumentNullException("image");
			UIntPtr size;
			// The eyes are passed as input only; the native side does not write back to the
			// caller's copy.
			NResult.Check(NleExtractUsingEyes(Handle, image.Handle, ref eyes, buffer, new UIntPtr((uint)bufferSize), out size));
			GC.KeepAlive(this);
			GC.KeepAlive(image);
			return (int)(uint)size;
		}

		/// <summary>
		/// Extracts a recognition template from the specified face image using
		/// detected eyes.
		/// </summary>
		/// <param name="image">An image that is being analyzed for extracting of a template.</param>
		/// <param name="eyes">A detected eyes for template extraction.</param>
		/// <param name="buffer">A buffer where a template will be stored.</param>
		/// <returns>Actual size of extracted template or zero if failed.</returns>
		[Obsolete("Use the ExtractUsingDetails(NGrayscaleImage, NleDetectionDetails, out NleExtractionStatus) instead.")]
		public int Extract(NGrayscaleImage image, NleEyes eyes, byte[] buffer)
		{
			if (buffer == null) throw new ArgumentNullException("buffer");
			GCHandle bufferHandle = GCHandle.Alloc(buffer, GCHandleType.Pinned);
			try
			{
				return Extract(image, eyes, bufferHandle.AddrOfPinnedObject(), buffer.Length);
			}
			finally
			{
				bufferHandle.Free();
			}
		}

		/// <summary>
		/// Extracts a recognition template from the specified face image using
		/// detected eyes.
		/// </summary>
		/// <param name="image">An image that is being analyzed for extracting of a template.</param>
		/// <param name="eyes">A detected eyes for template extraction.</param>
		/// <returns>Extracted template.</returns>
		[Obsolete("Use the ExtractUsingDetails(NGrayscaleImage, NleDetectionDetails, out NleExtractionStatus) instead.")]
		public byte[] Extract(NGrayscaleImage image, NleEyes eyes)
		{
			int maxSize = GetMaxTemplateSize();
			if (templateBuffer.Length < maxSize) templateBuffer = new byte[maxSize];
			int size = Extract(image, eyes, templateBuffer);
			if (size == 0) return null;
			byte[] template = new byte[size];
			Array.Copy(templateBuffer, template, size);
			return template;
		}

		[DllImport(DllName)]
		static extern int NleExtractUsingDetails(IntPtr hExtractor, IntPtr hImage, [In] ref NleDetectionDetails detectionDetails, out NleExtractionStatus status, out IntPtr hTemplate);
		/// <summary>
		/// Extracts a recognition template from the specified face image using
		/// previously detected facial features.
		/// </summary>
		/// <param name="image">An image that is being analyzed for extracting of a template.</param>
		/// <param name="detectionDetails">A detectionDetails of detected face used for template extraction.</param>
		/// <param name="extractionStatus">An NleExtractionStatus that indicates the extraction status.</param>
		/// <returns>Extracted template or null.</returns>
		public NLTemplate ExtractUsingDetails(NGrayscaleImage image, NleDetectionDetails detectionDetails, out NleExtractionStatus extractionStatus)
		{
			if (image == null) throw new ArgumentNullException("image");
			IntPtr hTemplate;
			NResult.Check(NleExtractUsingDetails(Handle, image.Handle, ref detectionDetails, out extractionStatus, out hTemplate));
			GC.KeepAlive(this);
			GC.KeepAlive(image);
			// Every other status returns null even though the native call succeeded.
			return extractionStatus == NleExtractionStatus.TemplateCreated ? NLTemplate.FromHandle(hTemplate) : null;
		}

		[DllImport(DllName)]
		static extern int NleCompressOld(IntPtr hExtractor, IntPtr bufferSrc, UIntPtr bufferSrcSize, IntPtr bufferDst, UIntPtr bufferDstSize, out UIntPtr size);

		/// <summary>
		/// Compresses a template. 
		/// </summary>
		/// <param name="template">A buffer containing the template.</param>
		/// <returns>Compressed template.</returns>
		[Obsolete("Use the Compress(NLTemplate) instead.")]
		public byte[] Compress(byte[] template)
		{
			if (template == null) throw new ArgumentNullException("template");
			int maxSize = GetMaxTemplateSize();
			if (templateBuffer.Length < maxSize) templateBuffer = new byte[maxSize];
			UIntPtr size;
			// Both the source and the shared destination buffer are pinned for the native call and
			// unpinned in finally, even on failure.
			GCHandle srcHandle = GCHandle.Alloc(template, GCHandleType.Pinned), dstHandle = GCHandle.Alloc(templateBuffer, GCHandleType.Pinned);
			try
			{
				// The destination capacity is the full current length of the shared buffer, which
				// is at least the maximum template size after the growth above.
				NResult.Check(NleCompressOld(Handle, srcHandle.AddrOfPinnedObject(), (UIntPtr)(ulong)template.Length, dstHandle.AddrOfPinnedObject(), new UIntPtr((uint)templateBuffer.Length), out size));
				GC.KeepAlive(this);
			}
			finally
			{
				srcHandle.Free();
				dstHandle.Free();
			}
			// The returned array holds only the compressed bytes; the rest of the shared buffer is
			// left as is.
			byte[] array = new byte[(uint)size];
			Array.Copy(templateBuffer, array, (int)(uint)size);
			return array;
		}

		[DllImport(DllName)]
		static extern int NleCompress(IntPtr hExtractor, IntPtr hSrcTemplate, out IntPtr hDstTemplate);
		/// <summary>
		/// Compresses a template. 
		/// </summary>
		/// <param name="template">Template to be compressed.</param>
		/// <returns>Compressed template or null.</returns>
		public NLTemplate Compress(NLTemplate template)
		{
			if (template == null) throw new ArgumentNullException("template");
			IntPtr hTemplate;
			NResult.Check(NleCompress(Handle, template.Handle, out hTemplate));
			GC.KeepAlive(this);
			GC.KeepAlive(template);
			// A zero handle from the native side becomes null rather than an empty template.
			return hTemplate == IntPtr.Zero ? null : NLTemplate.FromHandle(hTemplate);
		}

		[DllImport(DllName)]
		static extern int NleGeneralizeOld(IntPtr hExtractor, int templateCount, [In] IntPtr[] templates, [In] UIntPtr[] templateSizes, IntPtr buffer, UIntPtr bufferSize, out UIntPtr size);

		/// <summary>
		/// Generates a single biometrical template from a group of others.
		/// </summary>
		/// <param name="templates">The source templates.</param>
		/// <returns>Generalized template.</returns>
		[Obsolete("Use the Generalize(NLTemplate[]) instead.")]
		public byte[] Generalize(byte[][] templates)
		{
			if (templates == null) throw new ArgumentNullException("templates");
			int maxSize = GetMaxTemplateSize();
			if (templateBuffer.Length < maxSize) templateBuffer = new byte[maxSize];
			int count = templates.Length;
			// One pin per source template keeps every array in place while the native side reads
			// through the pointer list.
			GCHandle[] handles = new GCHandle[count];
			IntPtr[] ptrs = new IntPtr[count];
			UIntPtr[] sizes = new UIntPtr[count];
			for (int i = 0; i != count; i++)
			{
				// A null element throws before it is pinned, but the arrays pinned before it are
				// not released, because the finally block comes later.
				if (templates[i] == null) throw new ArgumentNullException(string.Format("templates[{0}]", i));
				handles[i] = GCHandle.Alloc(templates[i], GCHandleType.Pinned);
				ptrs[i] = handles[i].AddrOfPinnedObject();
				sizes[i] = new UIntPtr((uint)templates[i].Length);
			}
			UIntPtr size;
			GCHandle bufferHandle = GCHandle.Alloc(templateBuffer, GCHandleType.Pinned);
			try
			{
				NResult.Check(NleGeneralizeOld(Handle, count, ptrs, sizes, bufferHandle.AddrOfPinnedObject(), new UIntPtr((uint)templateBuffer.Length), out size));
				GC.KeepAlive(this);
			}
			finally
			{
				// All handles are freed after the call, since the native side reads every source
				// during generalization.
				for (int i = 0; i != count; i++) handles[i].Free();
				bufferHandle.Free();
			}
			// A zero output size means no generalized template was produced.
			if (size == UIntPtr.Zero)
			{
				return null;
			}
			else
			{
				byte[] result = new byte[(uint)size];
				Array.Copy(templateBuffer, result, (int)(uint)size);
				return result;
			}
		}

		[DllImport(DllName)]
		static extern int NleGeneralize(IntPtr hExtractor, int templateCount, [In] IntPtr[] arHTemplates, out IntPtr hTemplate);
		/// <summary>
		/// Generates a single biometrical template from a group of others.
		/// </summary>
		/// <param name="templates">A group of source templates.</param>
		/// <returns>Generalized template.</returns>
		public NLTemplate Generalize(NLTemplate[] templates)
		{
			// A null array is treated as empty, so the native call receives a count of zero rather
			// than the method throwing.
			if (templates == null) templates = new NLTemplate[0];
			int count = templates.Length;
			IntPtr[] ptrs = new IntPtr[count];
			for (int i = 0; i != count; i++)
			{
				// All elements are checked before the native call, so a null in any position stops
				// the call before the library sees any handle.
				if (templates[i] == null) throw new ArgumentException("One of templates elements is null", "templates");
				ptrs[i] = templates[i].Handle;
			}
			IntPtr hTemplate;
			NResult.Check(NleGeneralize(Handle, count, ptrs, out hTemplate));
			GC.KeepAlive(this);
			// Every source template is kept alive until after the call, since the native side
			// reads through their raw handles.
			for (int i = 0; i != count; i++) GC.KeepAlive(templates[i]);
			return hTemplate == IntPtr.Zero ? null : NLTemplate.FromHandle(hTemplate);
		}

		/// <summary>
		/// Gets or sets the minimum IOD.
		/// </summary>
		/// <value>The minimum IOD.</value>
		public int MinIod
		{
			// The unboxing cast requires the stored parameter to come back as int; any other boxed
			// type throws InvalidCastException.
			get { return (int)GetParameter(NLExtractor.ParameterMinIod); }
			set { SetParameter(NLExtractor.ParameterMinIod, value); }
		}

		/// <summary>
		/// Gets or sets the maximum IOD.
		/// </summary>
		/// <value>The maximum IOD.</value>
		public int MaxIod
		{
			get { return (int)GetParameter(NLExtractor.ParameterMaxIod); }
			set { SetParameter(NLExtractor.ParameterMaxIod, value); }
		}

		/// <summary>
		/// Gets or sets the face confidence threshold.
		/// </summary>
		/// <value>The face confidence threshold.</value>
		public double FaceConfidenceThreshold
		{
			get { return (double)GetParameter(NLExtractor.ParameterFaceConfidenceThreshold); }
			set { SetParameter(NLExtractor.ParameterFaceConfidenceThreshold, value); }
		}

		/// <summary>
		/// Gets or sets a value indicating whether to [favor largest face].
		/// </summary>
		/// <value><c>true</c> if [favor largest face]; otherwise, <c>false</c>.</value>
		/// <remarks> 
		/// Higher priority will be given to
		/// faces, which have the size closer to maximum IOD value rather than faces with
		/// confidence levels closer to confidence threshold.
		/// </remarks>
		public bool FavorLargestFace
		{
			get { return (bool)GetParameter(NLExtractor.ParameterFavorLargestFace); }
			set { SetParameter(NLExtractor.ParameterFavorLargestFace, value); }
		}

		/// <summary>
		/// Gets or sets the face quality threshold.
		/// </summary>
		/// <value>The face quality threshold.</value>
		public byte FaceQualityThreshold
		{
			// The quality threshold is a byte, limiting it to 0 through 255.
			get { return (byte)GetParameter(NLExtractor.ParameterFaceQualityThreshold); }
			set { SetParameter(NLExtractor.ParameterFaceQualityThreshold, value); }
		}

		/// <summary>
		/// Gets or sets the generalization threshold.
		/// </summary>
		/// <value>The generalization threshold.</value>
		/// <remarks>The "Generalization threshold" parameter specifies the match threshold of two templates extracted using different neural network.</remarks>
		[Obsolete]
		public double GeneralizationThreshold
		{
			get { return (double)GetParameter(NLExtractor.ParameterGeneralizationThreshold); }
			set { SetParameter(NLExtractor.ParameterGeneralizationThreshold, value); }
		}

		/// <summary>
		/// Gets or sets the liveness threshold.
		/// </summary>
		/// <value>The liveness threshold.</value>
		/// <remarks>The "Liveness threshold" parameter specifies if tested image is a live image or not.</remarks>
		public double LivenessThreshold
		{
			get { return (double)GetParameter(NLExtractor.ParameterLivenessThreshold); }
			set { SetParameter(NLExtractor.ParameterLivenessThreshold, value); }
		}

		/// <summary>
		/// Gets or sets a value indicating whether liveness should be checked.
		/// </summary>
		/// <value><c>true</c> if liveness needs to be checked; otherwise, <c>false</c>.</value>
		/// <remarks>The "Use liveness check" parameter indicates if liveness check should be performed or not.</remarks>
		public bool UseLivenessCheck
		{
			get { return (bool)GetParameter(NLExtractor.ParameterUseLivenessCheck); }
			set { SetParameter(NLExtractor.ParameterUseLivenessCheck, value); }
		}

		/// <summary>
		/// Gets or sets the maximum number of records per template.
		/// </summary>
		/// <value>The maximum number of records per template.</value>
		/// <remarks>The "Maximum records per template" parameter specifies the number of records to be stored in a single template.</remarks>
		public int MaxRecordsPerTemplate
		{
			get { return (int)GetParameter(NLExtractor.ParameterMaxRecordsPerTemplate); }
			set { SetParameter(NLExtractor.ParameterMaxRecordsPerTemplate, value); }
		}

		#endregion

		/// <summary>
		/// Gets a value indicating whether NLExtractor is registered in this computer.
		/// </summary>
		/// <returns>True if NLExtractor is registered; otherwise false.</returns>
		public static bool IsRegistered { get { return NleIsRegistered(); } }
	}

	#endregion
}
