using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.Linq;
using Neurotec.Biometrics;
using Neurotec.Images;
using Xunit;

#pragma warning disable 618 // the obsolete VLExtractor is part of the job

public class FaceTests
{
	// A drawn face of one of three people: a light oval with dark eyes on a gray background; the people differ in
	// brows, nose and mouth. size is the face's width over 0.84; (x, y) its center; the image is width x height.
	internal static NGrayscaleImage Face(int person, int x, int y, int size, int width = 240, int height = 240)
	{
		using (Bitmap bitmap = new Bitmap(width, height, PixelFormat.Format24bppRgb))
		{
			using (Graphics g = Graphics.FromImage(bitmap))
			{
				Func<int, Brush> gray = v => new SolidBrush(Color.FromArgb(v, v, v));
				Func<double, double, double, double, RectangleF> box = (l, t, w, h) =>
					new RectangleF((float)(x + l * size), (float)(y + t * size), (float)(w * size), (float)(h * size));
				g.Clear(Color.FromArgb(80, 80, 80));
				g.FillEllipse(gray(200 - 20 * person), box(-.42, -.55, .84, 1.1));
				foreach (int side in new[] { -1, 1 })
				{
					g.FillEllipse(gray(30), box(side * .17 - .07, -.125, .14, .09));
					g.FillRectangle(gray(60), box(side * .17 - .12, -.2 - .03 * person, .24, .03 + .015 * person));
				}
				g.FillRectangle(gray(150 - 20 * person), box(-.04, 0, .08, .12 + .06 * person));
				g.FillRectangle(gray(60), box(-.08 - .04 * person, .25 + .04 * person, .16 + .08 * person, .05));
			}
			using (NImage image = NImage.FromBitmap(bitmap))
			{
				return (NGrayscaleImage)NImage.FromImage(NPixelFormat.Grayscale, 0, image);
			}
		}
	}

	// Detect the face, its eyes, extract a template from them; Extract finds the same on its own.
	[Fact]
	public void DetectsAFaceAndItsEyesAndExtractsATemplate()
	{
		using (NGrayscaleImage image = Face(0, 110, 120, 150))
		using (NLExtractor extractor = new NLExtractor())
		{
			NleFace face;
			Assert.True(extractor.DetectFace(image, out face));
			Assert.InRange(face.Rectangle.X + face.Rectangle.Width / 2, 100, 120);
			Assert.Single(extractor.DetectFaces(image));

			NleDetectionDetails details = extractor.DetectFacialFeatures(image, face);
			Assert.True(details.EyesAvailable);
			Assert.InRange(details.Eyes.First.X, 80, 90);
			Assert.InRange(details.Eyes.Second.X, 130, 140);
			Assert.InRange(details.Eyes.First.Y, 98, 108);

			NleExtractionStatus status;
			byte[] saved;
			using (NLTemplate template = extractor.ExtractUsingDetails(image, details, out status))
			{
				Assert.Equal(NleExtractionStatus.TemplateCreated, status);
				Assert.Single(template.Records);
				saved = template.Save();
			}
			NleDetectionDetails found;
			using (NLTemplate template = extractor.Extract(image, out found, out status))
			{
				Assert.Equal(saved, template.Save());
				Assert.Equal(details.Eyes.Second, found.Eyes.Second);
			}
		}
	}

	// The byte array calls of VLExtractor: its templates come back whole, as NLExtractor makes them.
	[Fact]
	public void LegacyExtractorReturnsTheSameTemplates()
	{
		using (NGrayscaleImage image = Face(1, 120, 110, 140))
		using (NLExtractor extractor = new NLExtractor())
		using (VLExtractor legacy = new VLExtractor())
		{
			NleDetectionDetails details;
			NleExtractionStatus status;
			byte[] expected;
			using (NLTemplate template = extractor.Extract(image, out details, out status)) expected = template.Save();

			VleDetectionDetails legacyDetails;
			Assert.Equal(expected, legacy.Extract(image, out legacyDetails));
			Assert.Equal(details.Eyes.First, legacyDetails.Eyes.First);
			Assert.Equal(details.Face.Rectangle, legacyDetails.Face.Rectangle);
			Assert.Equal(expected, legacy.Extract(image, legacyDetails.Eyes));

			VleFace face;
			Assert.True(legacy.DetectFace(image, out face));
			Assert.Equal(legacyDetails.Eyes.Second, legacy.DetectEyes(image, face).Second);
		}
	}

	// No template and the reason: no face, a face too close to the border, a quality (contrast, at most 100) not reached.
	[Fact]
	public void ExtractionTellsWhyNoTemplateWasMade()
	{
		using (NLExtractor extractor = new NLExtractor())
		using (NGrayscaleImage blank = Face(0, -1000, -1000, 10))
		using (NGrayscaleImage cut = Face(0, 120, 150, 130, 240, 200))
		using (NGrayscaleImage face = Face(2, 120, 120, 140))
		{
			NleDetectionDetails details;
			NleExtractionStatus status;
			Assert.Null(extractor.Extract(blank, out details, out status));
			Assert.Equal(NleExtractionStatus.FaceNotDetected, status);
			Assert.False(details.FaceAvailable);

			Assert.Null(extractor.Extract(cut, out details, out status));
			Assert.Equal(NleExtractionStatus.FaceTooCloseToImageBorder, status);
			Assert.True(details.EyesAvailable);

			extractor.FaceQualityThreshold = 101;
			Assert.Null(extractor.Extract(face, out details, out status));
			Assert.Equal(NleExtractionStatus.QualityCheckGrayscaleDensityFailed, status);
			Assert.Throws<ArgumentNullException>(() => extractor.Extract(null, out details, out status));
		}
	}

	// A sequence of frames makes its template on the last frame, of the best frames; a still picture fails the liveness check.
	[Fact]
	public void FrameSequenceMakesATemplateOnItsLastFrame()
	{
		NGrayscaleImage[] frames = Enumerable.Range(0, 3).Select(i => Face(0, 110 + 4 * i, 120, 150 - 5 * i)).ToArray();
		try
		{
			using (NLExtractor extractor = new NLExtractor())
			{
				extractor.MaxRecordsPerTemplate = 2;
				extractor.UseLivenessCheck = true;
				NleDetectionDetails details;
				NLTemplate template;
				extractor.ExtractStart(3);
				Assert.Equal(NleExtractionStatus.None, extractor.ExtractNext(frames[0], out details, out template));
				Assert.Null(template);
				Assert.True(details.FaceAvailable);
				Assert.Equal(NleExtractionStatus.None, extractor.ExtractNext(frames[1], out details, out template));
				Assert.Equal(NleExtractionStatus.TemplateCreated, extractor.ExtractNext(frames[2], out details, out template));
				using (template) Assert.Equal(2, template.Records.Count);
				Assert.Throws<InvalidOperationException>(() => extractor.ExtractNext(frames[0], out details, out template));

				extractor.ExtractStart(2);
				extractor.ExtractNext(frames[0], out details, out template);
				Assert.Equal(NleExtractionStatus.LivenessCheckFailed, extractor.ExtractNext(frames[0], out details, out template));
				Assert.Null(template);
			}
		}
		finally
		{
			foreach (NGrayscaleImage frame in frames) frame.Dispose();
		}
	}

	// Compress makes a smaller template; generalize makes one of templates that agree, none of templates that don't.
	[Fact]
	public void CompressAndGeneralize()
	{
		using (NLExtractor extractor = new NLExtractor())
		using (NLTemplate first = Extract(extractor, Face(0, 110, 120, 150)))
		using (NLTemplate second = Extract(extractor, Face(0, 130, 115, 130)))
		using (NLTemplate other = Extract(extractor, Face(2, 120, 120, 140)))
		using (NLTemplate compressed = extractor.Compress(first))
		using (NLTemplate general = extractor.Generalize(new[] { first, second }))
		using (NLMatcher matcher = new NLMatcher())
		{
			Assert.True(compressed.GetSize() < first.GetSize());
			Assert.True(matcher.Verify(compressed.Save(), second.Save()) > 0);
			Assert.Single(general.Records);
			Assert.True(matcher.Verify(general.Save(), second.Save()) > matcher.Verify(first.Save(), second.Save()));
			Assert.Null(extractor.Generalize(new[] { first, other }));
			Assert.Null(extractor.Generalize((NLTemplate[])null));
			Assert.Throws<ArgumentException>(() => extractor.Generalize(new[] { first, null }));
		}
	}

	internal static NLTemplate Extract(NLExtractor extractor, NGrayscaleImage image)
	{
		using (image)
		{
			NleDetectionDetails details;
			NleExtractionStatus status;
			NLTemplate template = extractor.Extract(image, out details, out status);
			Assert.Equal(NleExtractionStatus.TemplateCreated, status);
			return template;
		}
	}
}
