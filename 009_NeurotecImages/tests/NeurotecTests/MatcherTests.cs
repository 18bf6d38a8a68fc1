using System;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using Neurotec;
using Neurotec.Biometrics;
using Xunit;

#pragma warning disable 618 // the obsolete VLMatcher is part of the job

public class MatcherTests
{
	private const int Person = 2;

	// Two fingers of a person: minutiae from a seeded random. A new capture is turned by 0.1 rad and moved, with every
	// ninth minutia missed.
	private static byte[] Fingers(int person, bool recapture)
	{
		using (NFTemplate template = new NFTemplate())
		{
			for (int f = 0; f < 2; f++)
			{
				Random random = new Random(10 * person + f);
				NFRecord record = template.Records.Add(300, 400, 500, 500);
				record.Position = f == 0 ? NFPosition.LeftIndex : NFPosition.LeftMiddle;
				for (int i = 0, count = 25 + random.Next(10); i < count; i++)
				{
					double x = 30 + 240 * random.NextDouble(), y = 30 + 340 * random.NextDouble(), turn = recapture ? 0.1 : 0;
					byte direction = (byte)(random.Next(256) + turn * 128 / Math.PI);
					if (recapture && i % 9 == 4) continue;
					if (recapture) record.Minutiae.Add(new NFMinutia { X = (ushort)(150 + (x - 150) * Math.Cos(turn) - (y - 200) * Math.Sin(turn) + 12),
						Y = (ushort)(200 + (x - 150) * Math.Sin(turn) + (y - 200) * Math.Cos(turn) - 5), Direction = direction });
					else record.Minutiae.Add(new NFMinutia { X = (ushort)x, Y = (ushort)y, Direction = direction });
				}
			}
			return template.Save();
		}
	}

	// Irises and a face of a person, as records without features: their positions and qualities (a new capture: 1 lower).
	private static byte[] Irises(int person, bool recapture)
	{
		using (NETemplate template = new NETemplate())
		{
			foreach (NEPosition position in new[] { NEPosition.Right, NEPosition.Left })
			{
				NERecord record = template.Records.Add();
				record.Position = position;
				record.Quality = (byte)(20 * person + (position == NEPosition.Left ? 10 : 0) - (recapture ? 1 : 0) + 5);
			}
			return template.Save();
		}
	}

	private static byte[] All(int person, bool recapture)
	{
		using (NTemplate template = new NTemplate())
		using (NFTemplate fingers = new NFTemplate(Fingers(person, recapture)))
		using (NLTemplate faces = new NLTemplate())
		using (NETemplate irises = new NETemplate(Irises(person, recapture)))
		{
			faces.Records.Add().Quality = (byte)(30 * person + (recapture ? 3 : 0));
			template.AddFingersCopy(fingers);
			template.AddFacesCopy(faces);
			template.AddIrisesCopy(irises);
			return template.Save();
		}
	}

	private static byte[] FirstRecord(byte[] fingers)
	{
		using (NFTemplate template = new NFTemplate(fingers)) return template.Records[0].Save();
	}

	private static byte[] Bytes(NBuffer buffer)
	{
		using (buffer)
		{
			byte[] bytes = new byte[(int)buffer.Size];
			Marshal.Copy(buffer.Handle, bytes, 0, bytes.Length);
			return bytes;
		}
	}

	// One finger verified against its new capture and another; the new capture identified among four people, with
	// the details of each candidate in turn.
	[Fact]
	public void FingerprintsVerifyAndIdentifyWithMatchDetails()
	{
		byte[] probe = Fingers(Person, true);
		byte[][] enrolled = Enumerable.Range(0, 4).Select(p => Fingers(p, false)).ToArray();
		using (VFMatcher matcher = new VFMatcher())
		{
			VfmMatchDetails details;
			Assert.True(matcher.Verify(FirstRecord(probe), FirstRecord(enrolled[Person]), out details) >= 60);
			using (details)
			{
				Assert.InRange(details.MatedMinutiae.Length, 20, 35);
				Assert.InRange((sbyte)details.RawRotation, -6, -2);
				Assert.All(details.MatedMinutiae, pair => Assert.Equal(pair.Index1 + (pair.Index1 + 4) / 8, pair.Index2));
			}
			Assert.Equal(0, matcher.Verify(FirstRecord(probe), FirstRecord(enrolled[0])));
		}
		using (NfsMatcher matcher = new NfsMatcher())
		{
			NfsmMatchDetails details;
			matcher.IdentifyStart(probe, out details);
			using (details)
			{
				int[] scores = new int[enrolled.Length];
				for (int p = 0; p < enrolled.Length; p++)
				{
					scores[p] = matcher.IdentifyNext(enrolled[p], details);
					Assert.Equal(scores[p], details.Score);
					if (p != Person) continue;
					Assert.Equal(2, details.Fingers.Count);
					Assert.Equal(1, details.Fingers[1].MatchedIndex);
					Assert.Equal(details.Fingers[1].Score, details.Fingers[1].NfmMatchDetails.Score);
					Assert.Equal(scores[p], details.Fingers[0].Score + details.Fingers[1].Score);
				}
				Assert.Equal(Person, Array.IndexOf(scores, scores.Max()));
				Assert.Equal(0, details.Fingers[1].Score);
			}
			matcher.IdentifyEnd();
		}
	}

	// Faces extracted from drawn images and irises: the new capture is identified among three people.
	[Fact]
	public void FacesAndIrisesIdentifyTheRightPerson()
	{
		byte[] probe;
		byte[][] enrolled;
		using (NLExtractor extractor = new NLExtractor())
		{
			using (NLTemplate template = FaceTests.Extract(extractor, FaceTests.Face(Person, 130, 110, 135))) probe = template.Save();
			enrolled = Enumerable.Range(0, 3).Select(p => { using (NLTemplate t = FaceTests.Extract(extractor, FaceTests.Face(p, 115, 120, 150))) return t.Save(); }).ToArray();
		}
		using (VLMatcher matcher = new VLMatcher())
		{
			Assert.True(matcher.Verify(probe, enrolled[Person]) >= matcher.MatchingThreshold);
			Assert.Equal(0, matcher.Verify(probe, enrolled[0]));
		}
		using (NlsMatcher matcher = new NlsMatcher())
		{
			NlsmMatchDetails details;
			matcher.IdentifyStart(probe, out details);
			using (details)
			{
				double[] scores = enrolled.Select(t => matcher.IdentifyNext(t, details)).ToArray();
				Assert.Equal(Person, Array.IndexOf(scores, scores.Max()));
				Assert.Equal(scores.Last(), details.Faces[0].Score);
			}
			matcher.IdentifyEnd();
		}

		byte[] irises = Irises(Person, true);
		using (NesMatcher matcher = new NesMatcher())
		{
			NesmMatchDetails details;
			matcher.IdentifyStart(irises, out details);
			using (details)
			{
				int[] scores = Enumerable.Range(0, 4).Select(p => matcher.IdentifyNext(Irises(p, false), details)).ToArray();
				Assert.Equal(Person, Array.IndexOf(scores, scores.Max()));
				Assert.Equal(1, details.Irises[1].MatchedIndex);
				Assert.Equal(0, details.Irises[1].NemMatchDetails.Score);
			}
			matcher.IdentifyEnd();
			NesmMatchDetails right;
			Assert.True(matcher.Verify(irises, Irises(Person, false), out right) > 0);
			using (right) Assert.Equal(right.Irises[1].Score, right.Irises[1].NemMatchDetails.Score);
		}
	}

	// Multi-part templates: the parts' scores add up; select-by-face fusion asks the face to reach its threshold; the
	// parts' details belong to the NMatcher's details.
	[Fact]
	public void MultiPartTemplatesFuseTheirParts()
	{
		byte[] probe = All(Person, true), enrolled = All(Person, false);
		using (NMatcher matcher = new NMatcher())
		{
			NMMatchDetails details;
			int score = matcher.Verify(probe, enrolled, out details);
			NfsmMatchDetails fingers = details.FingersMatchDetails;
			Assert.Equal(score, details.Score);
			Assert.True(fingers.Score > 0 && details.FacesMatchDetails.Score > 0);
			Assert.True(score > fingers.Score + details.FacesMatchDetails.Score);
			Assert.Throws<InvalidOperationException>(() => fingers.Dispose());
			details.Dispose();
			Assert.Throws<ObjectDisposedException>(() => fingers.Score);

			matcher.FusionType = NMFusionType.SelectByFaceThenFuse;
			Assert.Equal(score, matcher.Verify(probe, enrolled));
			matcher.FacesMatchingThreshold = 100;
			Assert.Equal(0, matcher.Verify(probe, enrolled));
			Assert.Equal(0, matcher.Verify(probe, All(0, false)));
		}
	}

	// Match details written to bytes or to a stream read back the same, multi-part ones with their parts; a buffer of other details or a cut one is refused.
	[Fact]
	public void MatchDetailsSerializeAndDeserialize()
	{
		byte[] bytes;
		using (NfsMatcher matcher = new NfsMatcher())
		{
			NfsmMatchDetails details;
			matcher.Verify(Fingers(Person, true), Fingers(Person, false), out details);
			using (details)
			{
				bytes = Bytes(details.Serialize());
				using (NfsmMatchDetails copy = NfsmMatchDetails.Deserialize(bytes))
				{
					Assert.Equal(details.Score, copy.Score);
					Assert.Equal(details.Fingers[1].NfmMatchDetails.MatedMinutiae, copy.Fingers[1].NfmMatchDetails.MatedMinutiae);
					Assert.Equal(details.Fingers[1].NfmMatchDetails.CenterY, copy.Fingers[1].NfmMatchDetails.CenterY);
				}
			}
		}
		using (NlsMatcher matcher = new NlsMatcher())
		using (NLExtractor extractor = new NLExtractor())
		using (NLTemplate first = FaceTests.Extract(extractor, FaceTests.Face(1, 120, 120, 150)))
		using (NLTemplate second = FaceTests.Extract(extractor, FaceTests.Face(1, 110, 125, 140)))
		using (MemoryStream stream = new MemoryStream())
		{
			NlsmMatchDetails details;
			double score = matcher.Verify(first.Save(), second.Save(), out details);
			using (details) details.Serialize(stream);
			stream.Position = 0;
			using (NlsmMatchDetails copy = NlsmMatchDetails.Deserialize(stream))
			{
				Assert.True(score > 0);
				Assert.Equal(score, copy.Score);
				Assert.Equal(score, copy.Faces[0].Score);
			}
			Assert.Throws<FormatException>(() => NlsmMatchDetails.Deserialize(new MemoryStream(stream.ToArray(), 0, (int)stream.Length - 1)));
		}
		using (NMatcher matcher = new NMatcher())
		using (MemoryStream stream = new MemoryStream())
		{
			NMMatchDetails details;
			int score = matcher.Verify(All(Person, true), All(Person, false), out details);
			int fingersScore = details.FingersMatchDetails.Score;
			using (details) details.Serialize(stream);
			stream.Position = 0;
			using (NMMatchDetails copy = NMMatchDetails.Deserialize(stream))
			{
				Assert.Equal(score, copy.Score);
				Assert.Equal(fingersScore, copy.FingersMatchDetails.Score);
			}
		}
		Assert.Throws<FormatException>(() => NfmMatchDetails.Deserialize(bytes));
		Assert.Throws<FormatException>(() => NfsmMatchDetails.Deserialize(bytes.Take(bytes.Length - 1).ToArray()));
	}

	// Parameters reach the engine and part they name; the library-wide ones are where new matchers start.
	[Fact]
	public void ParametersReachTheirEngines()
	{
		byte[] probe = Fingers(Person, true), enrolled = Fingers(Person, false);
		using (NFMatcher matcher = new NFMatcher())
		{
			int score = matcher.Verify(FirstRecord(probe), FirstRecord(enrolled));
			matcher.MatchingThreshold = score + 1;
			Assert.Equal(0, matcher.Verify(FirstRecord(probe), FirstRecord(enrolled)));
			matcher.MatchingThreshold = score;
			matcher.MaximalRotation = 0;
			Assert.Equal(0, matcher.Verify(FirstRecord(probe), FirstRecord(enrolled)));
		}
		using (NMatcher matcher = new NMatcher())
		{
			int score = matcher.Verify(All(Person, true), All(Person, false));
			matcher.FingersNfmMaximalRotation = 0;
			Assert.True(matcher.Verify(All(Person, true), All(Person, false)) < score);
		}
		NEMatcher.SetStaticParameter(NEMatcher.ParameterMatchingThreshold, 77);
		try
		{
			using (NEMatcher first = new NEMatcher())
			using (NEMatcher second = new NEMatcher())
			{
				Assert.Equal(77, first.MatchingThreshold);
				first.MatchingThreshold = 12;
				NEMatcher.CopyParameters(first, second);
				Assert.Equal(12, second.MatchingThreshold);
				Assert.Throws<ArgumentOutOfRangeException>(() => second.MatchingThreshold = 101);
			}
		}
		finally
		{
			NEMatcher.SetStaticParameter(NEMatcher.ParameterMatchingThreshold, 50);
		}
	}

	// What the matchers refuse: negative sizes and null templates (the wrappers), a cut template or one of another kind,
	// identifying before starting, details of another identification.
	[Fact]
	public void WrongCallsAreRefused()
	{
		byte[] probe = Fingers(Person, true);
		using (NfsMatcher matcher = new NfsMatcher())
		using (NfsMatcher other = new NfsMatcher())
		{
			Assert.Throws<ArgumentOutOfRangeException>(() => matcher.Verify(IntPtr.Zero, -1, IntPtr.Zero, 0));
			Assert.Throws<ArgumentNullException>(() => matcher.Verify(null, probe));
			Assert.Throws<FormatException>(() => matcher.Verify(probe.Take(probe.Length - 1).ToArray(), probe));
			Assert.Throws<FormatException>(() => matcher.Verify(Irises(Person, false), probe));
			Assert.Throws<InvalidOperationException>(() => matcher.IdentifyNext(probe));

			NfsmMatchDetails details, foreign;
			other.Verify(probe, probe, out foreign);
			matcher.IdentifyStart(probe, out details);
			using (details)
			using (foreign)
			{
				Assert.Throws<ArgumentException>(() => matcher.IdentifyNext(probe, foreign));
				Assert.True(matcher.IdentifyNext(probe, details) > 0);
			}
			matcher.IdentifyEnd();
			Assert.Throws<InvalidOperationException>(() => matcher.IdentifyEnd());
		}
		Assert.Throws<ArgumentOutOfRangeException>(() => NMMatchDetails.Deserialize(IntPtr.Zero, -1));
	}
}
