/*
 * Wraps NLExtractor so callers can keep using the older Vle face, eyes and detection-details
 * types. Each public method converts any Vle argument to its Nle counterpart, calls the matching
 * base-class method, and converts the Nle result back. The conversions copy field by field:
 * confidence and rectangle for faces, both positions and confidences for eyes. Detection details
 * are built from a converted face and eyes plus the two availability flags. The wrapper adds no
 * state of its own.
 */
using System;
using System.Linq;
using Neurotec.Images;

namespace Neurotec.Biometrics
{
	[Obsolete("Use the NLExtractor instead.")]
	public class VLExtractor: NLExtractor
	{
		private static VleFace ConvertToVleFace(NleFace nleFace)
		{
			return new VleFace()
			{
				Confidence = nleFace.Confidence,
				Rectangle = nleFace.Rectangle,
			};
		}

		private static NleFace ConvertFromVleFace(VleFace face)
		{
			return new NleFace()
			{
				Confidence = face.Confidence,
				Rectangle = face.Rectangle,
			};
		}

		private static VleEyes ConvertToVleEyes(NleEyes nleEyes)
		{
			return new VleEyes()
			{
				First = nleEyes.First,
				FirstConfidence = nleEyes.FirstConfidence,
				Second = nleEyes.Second,
				SecondConfidence = nleEyes.SecondConfidence,
			};
		}

		private static NleEyes ConvertFromVleEyes(VleEyes eyes)
		{
			return new NleEyes()
			{
				First = eyes.First,
				FirstConfidence = eyes.FirstConfidence,
				Second = eyes.Second,
				SecondConfidence = eyes.SecondConfidence,
			};
		}

		/// <summary>
		/// Eyes and Face are converted even when EyesAvailable or FaceAvailable is false, so the
		/// Vle details then carry whatever values the base left in those fields; callers should
		/// check the flags before reading them.
		/// </summary>
		private static VleDetectionDetails ConvertToVleDetectionDetails(NleDetectionDetails nleDetectionDetails)
		{
			return new VleDetectionDetails()
			{
				Eyes = ConvertToVleEyes(nleDetectionDetails.Eyes),
				EyesAvailable = nleDetectionDetails.EyesAvailable,
				Face = ConvertToVleFace(nleDetectionDetails.Face),
				FaceAvailable = nleDetectionDetails.FaceAvailable,
			};
		}

		/// <summary>
		/// This has the same name and parameter list as the base method, so it hides it: a caller
		/// holding an NLExtractor reference gets NleFace results instead of these.
		/// </summary>
		public VleFace[] DetectFaces(NGrayscaleImage image)
		{
			var nleFaces = base.DetectFaces(image);
			// The output array has one entry per base face, in the same order; an empty base
			// result gives an empty array.
			var faces = new VleFace[nleFaces.Length];
			for (int i = 0; i < nleFaces.Length; i++)
			{
				faces[i] = ConvertToVleFace(nleFaces[i]);
			}
			return faces;
		}

		public bool DetectFace(NGrayscaleImage image, out VleFace face)
		{
			NleFace nleFace;
			bool result = base.DetectFace(image, out nleFace);
			// The face is converted whatever the result, so on false it holds the base's unset
			// values.
			face = ConvertToVleFace(nleFace);
			return result;
		}

		public VleEyes DetectEyes(NGrayscaleImage image, VleFace face)
		{
			return ConvertToVleEyes(base.DetectEyes(image, ConvertFromVleFace(face)));
		}

		public int Extract(NGrayscaleImage image, out VleDetectionDetails detectionDetails, IntPtr buffer, int bufferSize)
		{
			NleDetectionDetails nleDetectionDetails;
			// The base return value passes through unchanged, and the details are converted only
			// after the base call has filled them.
			int result = base.Extract(image, out nleDetectionDetails, buffer, bufferSize);
			detectionDetails = ConvertToVleDetectionDetails(nleDetectionDetails);
			return result;
		}

		public int Extract(NGrayscaleImage image, out VleDetectionDetails detectionDetails, byte[] buffer)
		{
			NleDetectionDetails nleDetectionDetails;
			int result = base.Extract(image, out nleDetectionDetails, buffer);
			detectionDetails = ConvertToVleDetectionDetails(nleDetectionDetails);
			return result;
		}

		public byte[] Extract(NGrayscaleImage image, out VleDetectionDetails detectionDetails)
		{
			NleDetectionDetails nleDetectionDetails;
			byte[] result = base.Extract(image, out nleDetectionDetails);
			detectionDetails = ConvertToVleDetectionDetails(nleDetectionDetails);
			return result;
		}

		public bool ExtractNext(NGrayscaleImage image, out VleDetectionDetails detectionDetails, IntPtr buffer, int bufferSize, out int size)
		{
			NleDetectionDetails nleDetectionDetails;
			// The size out value comes straight from the base call without conversion.
			bool result = base.ExtractNext(image, out nleDetectionDetails, buffer, bufferSize, out size);
			detectionDetails = ConvertToVleDetectionDetails(nleDetectionDetails);
			return result;
		}

		public bool ExtractNext(NGrayscaleImage image, out VleDetectionDetails detectionDetails, byte[] buffer, out int size)
		{
			NleDetectionDetails nleDetectionDetails;
			bool result = base.ExtractNext(image, out nleDetectionDetails, buffer, out size);
			detectionDetails = ConvertToVleDetectionDetails(nleDetectionDetails);
			return result;
		}

		public bool ExtractNext(NGrayscaleImage image, out VleDetectionDetails detectionDetails, out byte[] template)
		{
			NleDetectionDetails nleDetectionDetails;
			bool result = base.ExtractNext(image, out nleDetectionDetails, out template);
			detectionDetails = ConvertToVleDetectionDetails(nleDetectionDetails);
			return result;
		}

		public int Extract(NGrayscaleImage image, VleEyes eyes, IntPtr buffer, int bufferSize)
		{
			// Only the eyes are converted here; the image and buffer go to the base call as given.
			return base.Extract(image, ConvertFromVleEyes(eyes), buffer, bufferSize);
		}

		public int Extract(NGrayscaleImage image, VleEyes eyes, byte[] buffer)
		{
			return base.Extract(image, ConvertFromVleEyes(eyes), buffer);
		}

		public byte[] Extract(NGrayscaleImage image, VleEyes eyes)
		{
			return base.Extract(image, ConvertFromVleEyes(eyes));
		}
	}
}
