using System;
using System.Drawing;

namespace Neurotec.Biometrics
{
	/// <summary>
	/// Structure defining detected information about face.
	/// </summary>
	[Serializable]
	[Obsolete("Use the NleFace instead.")]
	public struct VleFace
	{
		/// <summary>
		/// Same field layout as NleFace, so the two structures can be converted field by field.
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
}
