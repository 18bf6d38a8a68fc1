using System;

namespace Neurotec.Biometrics
{
	/// <summary>
	/// Structure with detection details.
	/// </summary>
	[Serializable]
	[Obsolete("Use the NleDetectionDetails instead.")]
	public struct VleDetectionDetails
	{
		/// <summary>
		/// Mirrors NleDetectionDetails with the obsolete nested types; each availability flag
		/// states whether the value after it holds data.
		/// </summary>
		bool faceAvailable;
		VleFace face;

		bool eyesAvailable;
		VleEyes eyes;

		/// <summary>
		/// Gets or sets the information about presence of face.
		/// </summary>
		public bool FaceAvailable { get { return faceAvailable; } set { faceAvailable = value; } }
		/// <summary>
		/// Gets or sets the face information.
		/// </summary>
		public VleFace Face { get { return face; } set { face = value; } }
		/// <summary>
		/// Gets or sets the information about the presence of the eyes.
		/// </summary>
		public bool EyesAvailable { get { return eyesAvailable; } set { eyesAvailable = value; } }
		/// <summary>
		/// Gets or sets the eyes information.
		/// </summary>
		public VleEyes Eyes { get { return eyes; } set { eyes = value; } }
	}
}
