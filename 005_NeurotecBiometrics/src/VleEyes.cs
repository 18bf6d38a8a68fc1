using System;
using System.Drawing;

namespace Neurotec.Biometrics
{
	/// <summary>
	/// Structure with information about eyes.
	/// </summary>
	[Serializable]
	[Obsolete("Use the NleEyes instead.")]
	public struct VleEyes
	{
		/// <summary>
		/// Same field order as NleEyes: first point and its confidence, then second point and its
		/// confidence.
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
}
