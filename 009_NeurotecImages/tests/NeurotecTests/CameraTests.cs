using System;
using System.IO;
using Neurotec.Cameras;
using Neurotec.Images;
using Xunit;

public class CameraTests
{
	// List the cameras, capture, grab frames, save one.
	[Fact]
	public void ListCamerasCaptureGrabAndSaveFrames()
	{
		string file = Path.Combine(Path.GetTempPath(), "NeurotecTests-" + Guid.NewGuid().ToString("N") + ".png");
		using (CameraMan cameraMan = new CameraMan(null))
		{
			Assert.Equal(2, cameraMan.Cameras.Count);
			Camera camera = cameraMan.Cameras["Virtual Camera 2"];
			Assert.Same(cameraMan.Cameras[1], camera);
			CameraVideoFormat[] formats = camera.GetAvailableVideoFormats();
			camera.VideoFormat = formats[2];
			camera.StartCapturing();
			Assert.True(camera.IsCapturing);
			try
			{
				using (NImage first = camera.GetCurrentFrame())
				using (NImage second = camera.GetCurrentFrame())
				{
					Assert.IsType<NRgbImage>(first);
					Assert.Equal((uint)formats[2].FrameWidth, first.Width);
					Assert.Equal((uint)formats[2].FrameHeight, first.Height);
					Assert.NotEqual(ImageTests.Row(first, 0), ImageTests.Row(second, 0));
					first.Save(file);
					using (NImage saved = NImage.FromFile(file))
					{
						Assert.Equal(ImageTests.Row(first, 7), ImageTests.Row(saved, 7));
					}
				}
			}
			finally
			{
				camera.StopCapturing();
				File.Delete(file);
			}
		}
	}

	[Fact]
	public void CamerasRefuseFramesWhenNotCapturingAndAfterTheManagerIsDisposed()
	{
		Camera camera;
		using (CameraMan cameraMan = new CameraMan(null))
		{
			camera = cameraMan.Cameras[0];
			Assert.Throws<InvalidOperationException>(() => camera.GetCurrentFrame());
			Assert.Throws<ArgumentException>(() => camera.VideoFormat = new CameraVideoFormat { FrameWidth = 1, FrameHeight = 1, FrameRate = 1 });
		}
		Assert.Throws<ObjectDisposedException>(() => camera.StartCapturing());
		Assert.Equal("Virtual Camera 1", camera.ID);
	}
}
