using System;
using Neurotec.Images;

namespace Neurotec.Biometrics
{
	/// <summary>
	/// Status codes are grouped by range: values below 100 cover detection results, the 100s cover
	/// quality checks and 200 covers the liveness check. Only TemplateCreated means a template was
	/// produced.
	/// </summary>
	[Serializable]
	public enum NleExtractionStatus
	{
		/// <summary>
		/// Extraction not done
		/// </summary>
		None = 0,
		/// <summary>
		/// Template was created
		/// </summary>
		TemplateCreated = 1,
		/// <summary>
		/// Face was not detected
		/// </summary>
		FaceNotDetected = 2,
		/// <summary>
		/// Eyes were not detected
		/// </summary>
		EyesNotDetected = 3,
		/// <summary>
		/// Face is too close to image border
		/// </summary>
		FaceTooCloseToImageBorder = 4,
		/// <summary>
		/// Grayscale density test failed
		/// </summary>
		QualityCheckGrayscaleDensityFailed = 100,
		/// <summary>
		/// Exposure test failed
		/// </summary>
		QualityCheckExposureFailed = 101,
		/// <summary>
		/// Sharpness test failed
		/// </summary>
		QualityCheckSharpnessFailed = 102,
		/// <summary>
		/// Liveness test failed
		/// </summary>
		LivenessCheckFailed = 200,
	}
}
