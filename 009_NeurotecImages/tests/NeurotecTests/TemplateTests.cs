using System;
using System.Linq;
using Neurotec.Biometrics;
using Xunit;

public class TemplateTests
{
	private static NFMinutia Minutia(int i)
	{
		return new NFMinutia { X = (ushort)(10 + 7 * i), Y = (ushort)(300 - 5 * i), Type = (byte)(1 + i % 2), Direction = (byte)(37 * i), Quality = (byte)(50 + i), Curvature = (byte)i, G = (byte)(2 * i) };
	}

	private static NFRecord AddFinger(NFTemplate template, NFPosition position, int minutiaCount)
	{
		NFRecord record = template.Records.Add(320, 480, 500, 500);
		record.Position = position;
		record.ImpressionType = NFImpressionType.LiveScanRolled;
		record.PatternClass = NFPatternClass.RadialLoop;
		record.Quality = 77;
		record.G = 9;
		record.CbeffProductType = 0x1234;
		record.MinutiaFormat = NFMinutiaFormat.HasQuality | NFMinutiaFormat.HasCurvature | NFMinutiaFormat.HasG;
		for (int i = 0; i < minutiaCount; i++) record.Minutiae.Add(Minutia(i));
		record.Cores.Add(new NFCore { X = 160, Y = 200, Direction = -1 });
		record.Deltas.Add(new NFDelta { X = 60, Y = 400, Direction1 = 3, Direction2 = 90, Direction3 = 200 });
		record.DoubleCores.Add(new NFDoubleCore { X = 170, Y = 230 });
		return record;
	}

	// A fingerprint template with minutiae, cores, deltas and double cores; save, reload, read info.
	[Fact]
	public void FingerprintTemplateSavesAndReloadsWithInfo()
	{
		byte[] saved;
		using (NFTemplate template = new NFTemplate())
		{
			AddFinger(template, NFPosition.RightThumb, 12);
			AddFinger(template, NFPosition.LeftRing, 3);
			saved = template.Save();
		}

		NFTemplate.Check(saved);
		NFTemplateInfo info;
		using (NFTemplate reloaded = new NFTemplate(saved, out info))
		using (info)
		{
			Assert.Equal(2, info.RecordInfos.Count);
			Assert.Equal((uint)saved.Length, info.Size);
			Assert.Equal(saved.Length - info.HeaderSize, info.RecordInfos[0].Size + info.RecordInfos[1].Size);
			Assert.Equal(1, info.MajorVersion);
			Assert.Equal(2, reloaded.Records.Count);
			NFRecord record = reloaded.Records[0];
			Assert.Equal(new object[] { 320, 480, 500, 500, NFPosition.RightThumb, NFImpressionType.LiveScanRolled, NFPatternClass.RadialLoop, 77, 9, 0x1234 },
				new object[] { (int)record.Width, (int)record.Height, (int)record.HorzResolution, (int)record.VertResolution, record.Position,
					record.ImpressionType, record.PatternClass, (int)record.Quality, (int)record.G, (int)record.CbeffProductType });
			Assert.Equal(NFMinutiaFormat.HasQuality | NFMinutiaFormat.HasCurvature | NFMinutiaFormat.HasG, record.MinutiaFormat);
			NFMinutia[] minutiae = new NFMinutia[12];
			record.Minutiae.CopyTo(minutiae, 0);
			Assert.Equal(Enumerable.Range(0, 12).Select(Minutia), minutiae);
			Assert.Equal(new NFCore { X = 160, Y = 200, Direction = -1 }, record.Cores[0]);
			Assert.Equal(new NFDelta { X = 60, Y = 400, Direction1 = 3, Direction2 = 90, Direction3 = 200 }, record.Deltas[0]);
			Assert.Equal(new NFDoubleCore { X = 170, Y = 230 }, record.DoubleCores[0]);
			Assert.Equal(NFPosition.LeftRing, reloaded.Records[1].Position);
			Assert.Equal(3, reloaded.Records[1].Minutiae.Count);
			Assert.Equal(saved, reloaded.Save());
		}
	}

	// Face templates and a multi-part template built from finger, face and iris templates.
	[Fact]
	public void FaceAndMultiPartTemplatesSaveAndReloadWithInfo()
	{
		byte[] saved;
		using (NFTemplate fingers = new NFTemplate())
		using (NLTemplate faces = new NLTemplate())
		using (NETemplate irises = new NETemplate())
		using (NTemplate template = new NTemplate())
		{
			AddFinger(fingers, NFPosition.RightIndex, 5);
			faces.Records.Add().Quality = 91;
			faces.Records.Add().Quality = 42;
			irises.Records.Add().Position = NEPosition.Left;
			template.AddFingersCopy(fingers);
			template.AddFacesCopy(faces);
			template.AddIrisesCopy(irises);
			faces.Records[0].Quality = 1; // the template holds copies
			saved = template.Save();
			Assert.Equal(NTemplate.CalculateSize(fingers.GetSize(), faces.GetSize(), irises.GetSize()), saved.Length);
		}

		NTemplateInfo info;
		using (NTemplate reloaded = new NTemplate(saved, out info))
		using (info)
		{
			Assert.Equal(new[] { 91, 42 }, reloaded.Faces.Records.Cast<NLRecord>().Select(r => (int)r.Quality));
			Assert.Equal(5, reloaded.Fingers.Records[0].Minutiae.Count);
			Assert.Equal(NEPosition.Left, reloaded.Irises.Records[0].Position);
			Assert.Equal((uint)saved.Length, info.Size);
			Assert.Equal((uint)saved.Length, info.HeaderSize + info.FingersInfo.Size + info.FacesInfo.Size + info.IrisesInfo.Size);
			Assert.Equal(2, info.FacesInfo.RecordInfos.Count);
			Assert.Single(info.IrisesInfo.RecordInfos);
			Assert.Equal(reloaded.Fingers.Records[0].GetSize(), info.FingersInfo.RecordInfos[0].Size);
			Assert.Equal(saved, reloaded.Save());

			using (NLTemplate faces = new NLTemplate(reloaded.Faces.Save()))
			{
				Assert.Equal(42, faces.Records[1].Quality);
			}
		}
	}

	// An iris template; save, reload, read info.
	[Fact]
	public void IrisTemplateSavesAndReloadsWithInfo()
	{
		byte[] saved;
		using (NETemplate template = new NETemplate())
		{
			NERecord right = template.Records.Add();
			right.Position = NEPosition.Right;
			right.Quality = 88;
			using (NERecord left = new NERecord())
			{
				left.Position = NEPosition.Left;
				left.Quality = 61;
				template.Records.AddCopy(left);
			}
			saved = template.Save();
		}

		NETemplateInfo info;
		using (NETemplate reloaded = new NETemplate(saved, out info))
		using (info)
		{
			Assert.Equal(new[] { NEPosition.Right, NEPosition.Left }, reloaded.Records.Cast<NERecord>().Select(r => r.Position).ToArray());
			Assert.Equal(new[] { 88, 61 }, reloaded.Records.Cast<NERecord>().Select(r => (int)r.Quality));
			Assert.Equal(2, info.RecordInfos.Count);
			Assert.Equal(saved.Length, info.HeaderSize + info.RecordInfos[0].Size + info.RecordInfos[1].Size);
			Assert.Equal(saved, reloaded.Save());
		}
	}

	// Records packed into templates and unpacked again, for record templates and the multi-part template.
	[Fact]
	public void PackAndUnpackKeepTheRecordsAndParts()
	{
		byte[] first, second, faces;
		using (NFTemplate fingers = new NFTemplate())
		using (NLTemplate faceTemplate = new NLTemplate())
		{
			first = AddFinger(fingers, NFPosition.LeftThumb, 4).Save();
			second = AddFinger(fingers, NFPosition.LeftIndex, 7).Save();
			faceTemplate.Records.Add().Quality = 50;
			faces = faceTemplate.Save();
		}

		byte[] packed = NFTemplate.Pack(first, second);
		Assert.Equal(NFTemplate.CalculateSize(new[] { first.Length, second.Length }), packed.Length);
		byte major, minor, headerSize;
		uint size;
		byte[][] records;
		NFTemplate.Unpack(packed, out major, out minor, out size, out headerSize, out records);
		Assert.Equal(new[] { first, second }, records);
		Assert.Equal((uint)packed.Length, size);
		using (NFTemplate template = new NFTemplate(packed))
		using (NFRecord record = new NFRecord(records[1]))
		{
			Assert.Equal(NFPosition.LeftIndex, template.Records[1].Position);
			Assert.Equal(7, record.Minutiae.Count);
		}

		byte[] all = NTemplate.Pack(packed, faces, null);
		byte[] fingersPart, facesPart, irisesPart;
		NTemplate.Unpack(all, out major, out minor, out size, out headerSize, out fingersPart, out facesPart, out irisesPart);
		Assert.Equal(packed, fingersPart);
		Assert.Equal(faces, facesPart);
		Assert.Null(irisesPart);
		using (NTemplate template = new NTemplate(all))
		{
			Assert.Null(template.Irises);
			Assert.Equal(50, template.Faces.Records[0].Quality);
		}
	}

	// What the wrappers refuse: a truncated or foreign buffer, a buffer too small to save into, an index out of range.
	[Fact]
	public void TruncatedBuffersAndIndexesOutOfRangeAreRefused()
	{
		using (NFTemplate template = new NFTemplate())
		{
			NFRecord record = AddFinger(template, NFPosition.RightMiddle, 3);
			byte[] saved = template.Save();
			byte[] truncated = saved.Take(saved.Length - 1).ToArray();
			NFTemplateInfo info;
			Assert.Throws<FormatException>(() => NFTemplate.Check(truncated));
			Assert.Throws<FormatException>(() => new NFTemplate(truncated, out info));
			Assert.Throws<FormatException>(() => new NFRecord(record.Save().Take(40).ToArray()));
			Assert.Throws<FormatException>(() => new NTemplate(saved));
			Assert.Throws<ArgumentException>(() => template.Save(new byte[saved.Length - 1]));

			Assert.Throws<ArgumentOutOfRangeException>(() => record.Minutiae[3]);
			Assert.Throws<ArgumentOutOfRangeException>(() => record.Minutiae.Insert(4, Minutia(9)));
			Assert.Throws<ArgumentOutOfRangeException>(() => record.Cores.RemoveAt(1));
			Assert.Throws<ArgumentOutOfRangeException>(() => record.Deltas[-1] = new NFDelta());
			Assert.Equal(3, record.Minutiae.Count);
		}
	}

	// Removing a record from a template: the remaining wrappers stay on their own records.
	[Fact]
	public void RemovingRecordsKeepsTheWrappersInStep()
	{
		using (NFTemplate template = new NFTemplate())
		{
			AddFinger(template, NFPosition.RightThumb, 1);
			AddFinger(template, NFPosition.RightIndex, 2);
			NFRecord third = AddFinger(template, NFPosition.RightMiddle, 3);
			template.Records.RemoveAt(0);
			Assert.Same(third, template.Records[1]);
			third.Minutiae.RemoveAt(0);
			using (NFTemplate reloaded = new NFTemplate(template.Save()))
			{
				Assert.Equal(new[] { NFPosition.RightIndex, NFPosition.RightMiddle }, reloaded.Records.Cast<NFRecord>().Select(r => r.Position).ToArray());
				Assert.Equal(Minutia(1), reloaded.Records[1].Minutiae[0]);
			}
			template.Records.Clear();
			Assert.Equal(NFTemplate.CalculateSize(new int[0]), template.GetSize());
		}
	}
}
