using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using Neurotec;
using Neurotec.Biometrics;
using Neurotec.Cameras;
using Neurotec.Images;

// Uses the wrappers 005-009 the way a program would:
//   images <image file> [output folder]   load, convert to grayscale, flip, crop, save, reload, Bitmap round trip
//   cameras [output folder]               list the cameras, capture, grab a frame of each, save it
//   templates [output folder]             build fingerprint, face, iris and multi-part templates, save, reload, show info
//   faces <image> <image>... [-o folder]  detect faces, extract and save a face template of each image; verify the first
//                                         against the second, identify the first among the others
//   match                                 fingerprint, iris and multi-part templates of four people and a new capture of
//                                         one of them: verify and identify, with match details
static class Program
{
	static int Main(string[] args)
	{
		int o = Array.IndexOf(args, "-o");
		if (args.Length >= 3 && args[0] == "faces" && o != 1 && o != 2 && o != args.Length - 1)
			return Faces(args.Skip(1).Where((a, i) => i + 1 != o && i != o).ToArray(), o > 0 ? args[o + 1] : ".");
		if (args.Length == 1 && args[0] == "match") return Match();
		if (args.Length >= 2 && args[0] == "images") return Images(args[1], args.Length > 2 ? args[2] : ".");
		if (args.Length >= 1 && args[0] == "cameras") return Cameras(args.Length > 1 ? args[1] : ".");
		if (args.Length >= 1 && args[0] == "templates") return Templates(args.Length > 1 ? args[1] : ".");
		Console.Error.WriteLine("usage: NeurotecExample.exe images <image file> [output folder]\n       NeurotecExample.exe cameras [output folder]\n" +
			"       NeurotecExample.exe templates [output folder]\n       NeurotecExample.exe faces <image> <image>... [-o output folder]\n" +
			"       NeurotecExample.exe match");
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

	static int Templates(string outputFolder)
	{
		Directory.CreateDirectory(outputFolder);
		using (NFTemplate fingers = new NFTemplate())
		using (NLTemplate faces = new NLTemplate())
		using (NETemplate irises = new NETemplate())
		{
			for (int f = 0; f < 2; f++)
			{
				// minutiae on a spiral around the core
				NFRecord record = fingers.Records.Add(300, 400, NFRecord.Resolution, NFRecord.Resolution);
				record.Position = f == 0 ? NFPosition.RightIndex : NFPosition.LeftIndex;
				record.PatternClass = f == 0 ? NFPatternClass.Whorl : NFPatternClass.UlnarLoop;
				record.Quality = (byte)(80 - 10 * f);
				record.MinutiaFormat = NFMinutiaFormat.HasQuality;
				for (int i = 0; i < 20 + 5 * f; i++)
				{
					double a = 0.7 * i + f;
					record.Minutiae.Add(new NFMinutia { X = (ushort)(150 + (20 + 5 * i) * Math.Cos(a)), Y = (ushort)(190 + (20 + 6 * i) * Math.Sin(a)),
						Type = (byte)(1 + i % 2), Direction = (byte)((int)(a * 128 / Math.PI + 64) & 255), Quality = (byte)(40 + 2 * i) });
				}
				record.Cores.Add(new NFCore { X = 150, Y = 190, Direction = (short)(64 * f) });
				record.Deltas.Add(new NFDelta { X = (ushort)(90 + 120 * f), Y = 320, Direction1 = 10, Direction2 = 100, Direction3 = 180 });
				if (f == 0) record.DoubleCores.Add(new NFDoubleCore { X = 155, Y = 205 });
			}
			faces.Records.Add().Quality = 90;
			faces.Records.Add().Quality = 75;
			NERecord iris = irises.Records.Add();
			iris.Position = NEPosition.Right;
			iris.Quality = 85;
			iris = irises.Records.Add();
			iris.Position = NEPosition.Left;
			iris.Quality = 70;

			byte[] saved = SaveAndReload(fingers.Save(), Path.Combine(outputFolder, "fingers.template"));
			NFTemplateInfo fingersInfo;
			using (NFTemplate reloaded = new NFTemplate(saved, out fingersInfo))
			using (fingersInfo)
			{
				Console.WriteLine("fingerprint template: {0}", Info(fingersInfo));
				foreach (NFRecord record in reloaded.Records)
				{
					NFMinutia m = record.Minutiae[0];
					Console.WriteLine("  {0} {1}, quality {2}, {3}x{4} at {5} ppi: {6} minutiae (first at {7},{8}), {9} core(s), {10} delta(s), {11} double core(s)",
						record.Position, record.PatternClass, record.Quality, record.Width, record.Height, record.HorzResolution, record.Minutiae.Count,
						m.X, m.Y, record.Cores.Count, record.Deltas.Count, record.DoubleCores.Count);
				}
				Console.WriteLine("  reads back the same: {0}", reloaded.Save().SequenceEqual(saved));
			}

			saved = SaveAndReload(faces.Save(), Path.Combine(outputFolder, "faces.template"));
			NLTemplateInfo facesInfo;
			using (NLTemplate reloaded = new NLTemplate(saved, out facesInfo))
			using (facesInfo)
			{
				Console.WriteLine("face template: {0}", Info(facesInfo));
				foreach (NLRecord record in reloaded.Records) Console.WriteLine("  face record, quality {0}", record.Quality);
				Console.WriteLine("  reads back the same: {0}", reloaded.Save().SequenceEqual(saved));
			}

			saved = SaveAndReload(irises.Save(), Path.Combine(outputFolder, "irises.template"));
			NETemplateInfo irisesInfo;
			using (NETemplate reloaded = new NETemplate(saved, out irisesInfo))
			using (irisesInfo)
			{
				Console.WriteLine("iris template: {0}", Info(irisesInfo));
				foreach (NERecord record in reloaded.Records) Console.WriteLine("  {0} eye, quality {1}", record.Position, record.Quality);
				Console.WriteLine("  reads back the same: {0}", reloaded.Save().SequenceEqual(saved));
			}

			using (NTemplate template = new NTemplate())
			{
				template.AddFingersCopy(fingers);
				template.AddFacesCopy(faces);
				template.AddIrisesCopy(irises);
				saved = SaveAndReload(template.Save(), Path.Combine(outputFolder, "all.template"));
				NTemplateInfo info;
				using (NTemplate reloaded = new NTemplate(saved, out info))
				using (info)
				{
					Console.WriteLine("multi-part template: version {0}.{1}, {2} bytes, header {3} bytes", info.MajorVersion, info.MinorVersion, info.Size, info.HeaderSize);
					Console.WriteLine("  fingers: {0}\n  faces: {1}\n  irises: {2}", Info(info.FingersInfo), Info(info.FacesInfo), Info(info.IrisesInfo));
					Console.WriteLine("  {0} finger, {1} face and {2} iris records; reads back the same: {3}", reloaded.Fingers.Records.Count,
						reloaded.Faces.Records.Count, reloaded.Irises.Records.Count, reloaded.Save().SequenceEqual(saved));
				}
			}
		}
		return 0;
	}

	static int Faces(string[] fileNames, string outputFolder)
	{
		Directory.CreateDirectory(outputFolder);
		List<byte[]> templates = new List<byte[]>();
		using (NLExtractor extractor = new NLExtractor())
		{
			foreach (string fileName in fileNames)
			{
				using (NImage image = NImage.FromFile(fileName))
				using (NGrayscaleImage gray = (NGrayscaleImage)NImage.FromImage(NPixelFormat.Grayscale, 0, image))
				{
					NleFace[] faces = extractor.DetectFaces(gray);
					Console.WriteLine("{0}: {1} face(s){2}", fileName, faces.Length,
						string.Concat(faces.Select(f => string.Format(" at {0},{1} {2}x{3} (confidence {4:F0})", f.Rectangle.X, f.Rectangle.Y, f.Rectangle.Width, f.Rectangle.Height, f.Confidence))));
					NleDetectionDetails details;
					NleExtractionStatus status;
					using (NLTemplate template = extractor.Extract(gray, out details, out status))
					{
						if (details.EyesAvailable) Console.WriteLine("  eyes at {0},{1} and {2},{3}", details.Eyes.First.X, details.Eyes.First.Y, details.Eyes.Second.X, details.Eyes.Second.Y);
						Console.WriteLine("  extraction: {0}", status);
						if (template == null) return 1;
						byte[] saved = template.Save();
						string path = Path.Combine(outputFolder, Path.GetFileNameWithoutExtension(fileName) + ".template");
						File.WriteAllBytes(path, saved);
						Console.WriteLine("  face template of {0} bytes, quality {1}, saved to {2}", saved.Length, template.Records[0].Quality, path);
						templates.Add(saved);
					}
				}
			}
		}
		using (NLMatcher matcher = new NLMatcher())
		{
			Console.WriteLine("verify {0} against {1} (NLMatcher): score {2:F1}, threshold {3}", fileNames[0], fileNames[1],
				matcher.Verify(templates[0], templates[1]), matcher.MatchingThreshold);
		}
		using (NlsMatcher matcher = new NlsMatcher())
		{
			NlsmMatchDetails details;
			double[] scores = new double[templates.Count];
			matcher.IdentifyStart(templates[0], out details);
			using (details)
			{
				for (int i = 1; i < templates.Count; i++)
				{
					scores[i] = matcher.IdentifyNext(templates[i], details);
					Console.WriteLine("identify {0} (NlsMatcher): {1}: score {2:F1}, best face record {3}", fileNames[0], fileNames[i], scores[i], details.Faces[0].MatchedIndex);
				}
			}
			matcher.IdentifyEnd();
			int best = Array.IndexOf(scores, scores.Max());
			Console.WriteLine(best > 0 ? "identified as {0}" : "not identified", best > 0 ? fileNames[best] : null);
		}
		return 0;
	}

	const int People = 4, RecapturedPerson = 2;

	// A person's two fingers (minutiae from a seeded random) or, for a new capture, the same fingers turned by 0.1 rad,
	// moved by (10, -6), with some minutiae missed and the others a pixel off.
	static NFTemplate Fingers(int person, bool recapture)
	{
		NFTemplate template = new NFTemplate();
		Random noise = new Random(person + 100);
		for (int f = 0; f < 2; f++)
		{
			Random random = new Random(10 * person + f);
			NFRecord record = template.Records.Add(300, 400, NFRecord.Resolution, NFRecord.Resolution);
			record.Position = f == 0 ? NFPosition.RightIndex : NFPosition.RightMiddle;
			for (int i = 0, count = 28 + random.Next(8); i < count; i++)
			{
				double x = 30 + 240 * random.NextDouble(), y = 30 + 340 * random.NextDouble(), direction = random.Next(256), turn = recapture ? 0.1 : 0;
				if (recapture && i % 9 == 4) continue;
				if (recapture)
				{
					double dx = x - 150, dy = y - 200;
					x = 160 + dx * Math.Cos(turn) - dy * Math.Sin(turn) + noise.Next(-1, 2);
					y = 194 + dx * Math.Sin(turn) + dy * Math.Cos(turn) + noise.Next(-1, 2);
				}
				record.Minutiae.Add(new NFMinutia { X = (ushort)x, Y = (ushort)y, Direction = (byte)(direction + turn * 128 / Math.PI), Type = (byte)(1 + i % 2) });
			}
		}
		return template;
	}

	// A person's irises and face as records without features: positions and qualities (a new capture: 2 lower).
	static NETemplate Irises(int person, bool recapture)
	{
		NETemplate template = new NETemplate();
		NERecord record = template.Records.Add();
		record.Position = NEPosition.Right;
		record.Quality = (byte)(30 + 20 * person - (recapture ? 2 : 0));
		record = template.Records.Add();
		record.Position = NEPosition.Left;
		record.Quality = (byte)(90 - 20 * ((person + 1) % People) - (recapture ? 2 : 0));
		return template;
	}

	static NTemplate All(int person, bool recapture)
	{
		NTemplate template = new NTemplate();
		using (NFTemplate fingers = Fingers(person, recapture))
		using (NLTemplate faces = new NLTemplate())
		using (NETemplate irises = Irises(person, recapture))
		{
			faces.Records.Add().Quality = (byte)(20 + 25 * person - (recapture ? 2 : 0));
			template.AddFingersCopy(fingers);
			template.AddFacesCopy(faces);
			template.AddIrisesCopy(irises);
		}
		return template;
	}

	static byte[] Save(NFTemplate template) { using (template) return template.Save(); }
	static byte[] Save(NETemplate template) { using (template) return template.Save(); }
	static byte[] Save(NTemplate template) { using (template) return template.Save(); }

	static int Match()
	{
		byte[][] fingers = Enumerable.Range(0, People).Select(p => Save(Fingers(p, false))).ToArray();
		byte[][] irises = Enumerable.Range(0, People).Select(p => Save(Irises(p, false))).ToArray();
		byte[][] all = Enumerable.Range(0, People).Select(p => Save(All(p, false))).ToArray();
		byte[] probeFingers = Save(Fingers(RecapturedPerson, true)), probeIrises = Save(Irises(RecapturedPerson, true)), probeAll = Save(All(RecapturedPerson, true));
		Console.WriteLine("{0} people enrolled; a new capture of person {1}", People, RecapturedPerson);

		using (NFMatcher matcher = new NFMatcher())
		using (NFTemplate probe = new NFTemplate(probeFingers))
		{
			byte[] finger = probe.Records[0].Save();
			for (int p = 0; p < People; p++)
			{
				NfmMatchDetails details;
				byte[] enrolled;
				using (NFTemplate template = new NFTemplate(fingers[p])) enrolled = template.Records[0].Save();
				int score = matcher.Verify(finger, enrolled, out details);
				using (details)
				{
					Console.WriteLine("fingerprint, one finger (NFMatcher): verify against person {0}: score {1}, {2} mated minutiae, turned {3:F1} degrees, moved {4},{5}",
						p, score, details.MatedMinutiae.Length, (sbyte)details.RawRotation * 360.0 / 256, details.TranslationX, details.TranslationY);
				}
			}
		}
		using (NfsMatcher matcher = new NfsMatcher())
		{
			NfsmMatchDetails details;
			matcher.IdentifyStart(probeFingers, out details);
			using (details)
			{
				Identify("fingerprints (NfsMatcher)", p => matcher.IdentifyNext(fingers[p], details),
					() => string.Join(", ", details.Fingers.Cast<NfsmFingerMatchDetails>().Select(f => string.Format("finger score {0} with record {1}", f.Score, f.MatchedIndex))));
			}
			matcher.IdentifyEnd();
		}
		using (NEMatcher matcher = new NEMatcher())
		using (NETemplate probe = new NETemplate(probeIrises))
		using (NETemplate enrolled = new NETemplate(irises[RecapturedPerson]))
		{
			Console.WriteLine("iris (NEMatcher): verify the right iris against person {0}'s: score {1}", RecapturedPerson, matcher.Verify(probe.Records[0].Save(), enrolled.Records[0].Save()));
		}
		using (NesMatcher matcher = new NesMatcher())
		{
			NesmMatchDetails details;
			matcher.IdentifyStart(probeIrises, out details);
			using (details)
			{
				Identify("irises (NesMatcher)", p => matcher.IdentifyNext(irises[p], details),
					() => string.Join(", ", details.Irises.Cast<NesmIrisMatchDetails>().Select(i => string.Format("iris score {0} with record {1}", i.Score, i.MatchedIndex))));
			}
			matcher.IdentifyEnd();
		}
		using (NMatcher matcher = new NMatcher())
		{
			NMMatchDetails details;
			matcher.IdentifyStart(probeAll, out details);
			using (details)
			{
				Identify("fingers, face and irises (NMatcher)", p => matcher.IdentifyNext(all[p], details),
					() => string.Format("fingers {0}, face {1}", details.FingersMatchDetails.Score, details.FacesMatchDetails.Score));
			}
			matcher.IdentifyEnd();
			int score = matcher.Verify(probeAll, all[RecapturedPerson], out details);
			using (details)
			using (NBuffer buffer = details.Serialize())
			{
				byte[] serialized = new byte[(int)buffer.Size];
				Marshal.Copy(buffer.Handle, serialized, 0, serialized.Length);
				using (NMMatchDetails deserialized = NMMatchDetails.Deserialize(serialized))
				{
					Console.WriteLine("verify against person {0} (NMatcher): score {1}; its match details serialized in {2} bytes read back with score {3}, {4} finger(s)",
						RecapturedPerson, score, serialized.Length, deserialized.Score, deserialized.FingersMatchDetails.Fingers.Count);
				}
			}
		}
		return 0;
	}

	static void Identify(string what, Func<int, int> identifyNext, Func<string> details)
	{
		int[] scores = new int[People];
		for (int p = 0; p < People; p++)
		{
			scores[p] = identifyNext(p);
			Console.WriteLine("{0}: identify against person {1}: score {2} ({3})", what, p, scores[p], details());
		}
		int best = Array.IndexOf(scores, scores.Max());
		Console.WriteLine(scores[best] > 0 ? "{0}: identified as person {1}" : "{0}: not identified", what, best);
	}

	static byte[] SaveAndReload(byte[] template, string path)
	{
		File.WriteAllBytes(path, template);
		Console.WriteLine("saved {0} ({1} bytes)", path, template.Length);
		return File.ReadAllBytes(path);
	}

	static string Info(NFTemplateInfo info)
	{
		return Info(info.MajorVersion, info.MinorVersion, info.Size, info.HeaderSize, info.RecordInfos.Cast<NFRecordInfo>().Select(r => r.Size));
	}

	static string Info(NLTemplateInfo info)
	{
		return Info(info.MajorVersion, info.MinorVersion, info.Size, info.HeaderSize, info.RecordInfos.Cast<NLRecordInfo>().Select(r => r.Size));
	}

	static string Info(NETemplateInfo info)
	{
		return Info(info.MajorVersion, info.MinorVersion, info.Size, info.HeaderSize, info.RecordInfos.Cast<NERecordInfo>().Select(r => r.Size));
	}

	static string Info(byte major, byte minor, uint size, byte headerSize, System.Collections.Generic.IEnumerable<ushort> recordSizes)
	{
		return string.Format("version {0}.{1}, {2} bytes, header {3} bytes, records of {4} bytes", major, minor, size, headerSize, string.Join(", ", recordSizes));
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
