/*
 * Drives LGCtrl end to end against UnitServer on loopback. The constructor starts a server on a
 * free port and connects, and Dispose closes the client before stopping the server. Each test then
 * uses that connection to upload, read back, name, delete and assign logos, or to provoke errors.
 * Uploads go through Send, which waits for the flash write to end, and failures off the calling
 * thread are caught through the ThrewException event.
 */
using System;
using System.Diagnostics;
using System.Drawing;
using System.Net;
using System.Threading;
using FenveLia.Products.ZENNETIX.Controls;
using Xunit;
using ZennetixUnit;

namespace FenveLia.Products.ZENNETIX.Tests {
	/// <summary>LGCtrl against the unit stand-in on 127.0.0.1, each test on a unit of its own.</summary>
	public class LGCtrlTests : IDisposable {
		/// <summary>
		/// Port 0 lets the system pick a free port, read back through unit.Port; format 3 is what
		/// every converter reports to GetConvFormat.
		/// </summary>
		private readonly UnitServer unit = new UnitServer(IPAddress.Loopback, 0, "TESTUNIT", 3);
		private readonly LGCtrl ctrl = new LGCtrl();

		public LGCtrlTests()
		{
			unit.Start();
			ctrl.Connect(IPAddress.Loopback, unit.Port);
		}

		public void Dispose()
		{
			ctrl.Close();
			unit.Stop();
		}

		/// <summary>
		/// Every channel, alpha included, is computed from x and y, so a pixel read back from the
		/// wrong place or with swapped channels differs.
		/// </summary>
		private static Bitmap Picture(int width, int height)
		{
			var image = new Bitmap(width, height);
			for (var y = 0; y < height; y++)
				for (var x = 0; x < width; x++)
					image.SetPixel(x, y, Color.FromArgb((x * 7) % 256, x % 256, y % 256, (x + y) % 256));
			return image;
		}

		/// <summary>
		/// SendLogoImage can return while the upload runs on, so this polls IsFlashWriting every 50
		/// ms for up to a minute and fails if it never ends.
		/// </summary>
		private void Send(int id, Bitmap image, Format format, Mode mode)
		{
			ctrl.SendLogoImage(id, image, format, mode);
			var sw = Stopwatch.StartNew();
			while (ctrl.IsFlashWriting && sw.ElapsedMilliseconds < 60000) Thread.Sleep(50);
			Assert.False(ctrl.IsFlashWriting);
		}

		[Fact]
		public void ConnectReadsTheNameAndCloses()
		{
			Assert.True(ctrl.IsConnected);
			Assert.Equal("TESTUNIT", ctrl.GetUnitName());
			ctrl.Close();
			Assert.False(ctrl.IsConnected);

			// A second controller checks the asynchronous path, where the Connected event says
			// when it is ready.
			var other = new LGCtrl();
			using (var connected = new ManualResetEventSlim()) {
				other.Connected += (s, e) => connected.Set();
				other.ConnectAsync(IPAddress.Loopback, unit.Port);
				Assert.True(connected.Wait(10000));
			}
			Assert.Equal(IPAddress.Loopback, other.Address);
			Assert.Equal("TESTUNIT", other.GetUnitName());
			other.Close();
		}

		[Fact]
		public void ConnectAsyncReportsARefusedConnection()
		{
			// The port is kept before Stop so that the connection goes to a port no one listens
			// on.
			var port = unit.Port;
			unit.Stop();
			Exception thrown = null;
			using (var threw = new ManualResetEventSlim()) {
				var other = new LGCtrl();
				other.ThrewException += (s, e) => { thrown = e.Exception; threw.Set(); };
				other.ConnectAsync(IPAddress.Loopback, port);
				Assert.True(threw.Wait(10000));
			}
			Assert.IsType<System.Net.Sockets.SocketException>(thrown);
		}

		[Fact]
		public void ALogoIsWrittenReadAndNamed()
		{
			using (var image = Picture(160, 120)) {
				Send(5, image, Format.SD_525, Mode.Sixteenth);
				var info = ctrl.GetLogoInfo(5);
				Assert.True(info.Enable);
				Assert.Equal(Format.SD_525, info.Format);
				Assert.Equal(Mode.Sixteenth, info.Mode);

				ctrl.SetLogoName(5, "A LONG LOGO NAME THAT IS CUT");
				ctrl.SetPosition(5, new Point(100, 40));
				ctrl.SetKeyLevel(5, 70);
				info = ctrl.GetLogoInfo(5);
				// Only the first 15 characters of the name come back.
				Assert.Equal("A LONG LOGO NAM", info.Title);
				Assert.Equal(new Point(100, 40), info.Position);
				Assert.Equal(70, info.KeyLevel);

				using (var back = ctrl.GetLogoImage(5, Format.SD_525, Mode.Sixteenth)) {
					// The slot is 180 x 122; the image fills its top-left corner.
					Assert.Equal(new Size(180, 122), back.Size);
					foreach (var p in new[] { new Point(0, 0), new Point(159, 119), new Point(77, 33) })
						Assert.Equal(image.GetPixel(p.X, p.Y), back.GetPixel(p.X, p.Y));
					// Beyond the sent image, the slot reads as all-zero ARGB.
					Assert.Equal(0, back.GetPixel(170, 121).ToArgb());
				}
			}
		}

		[Fact]
		public void AnImageShorterThanItsSizeEndsInATimeOut()
		{
			using (var image = Picture(16, 16)) {
				Send(1, image, Format.SD_525, Mode.Sixteenth);
			}
			// Read as SD 625, the slot's image is shorter than the size asks for, and no more comes.
			Assert.Throws<TimeoutException>(() => ctrl.GetLogoImage(1, Format.SD_625, Mode.Sixteenth));
		}

		[Fact]
		public void AnUploadThatLosesTheUnitIsReported()
		{
			Exception thrown = null;
			using (var threw = new ManualResetEventSlim())
			using (var image = new Bitmap(8, 8)) {
				ctrl.ThrewException += (s, e) => { thrown = e.Exception; threw.Set(); };
				// Stopping the unit right after the call cuts the upload off, and the error
				// surfaces only through ThrewException.
				ctrl.SendLogoImage(1, image, Format.HD_1080, Mode.Full);
				unit.Stop();
				Assert.True(threw.Wait(10000));
			}
			Assert.NotNull(thrown);
		}

		[Fact]
		public void DeleteEmptiesSlotsAndInsertersAnswerPerConverter()
		{
			using (var image = Picture(16, 16)) {
				Send(1, image, Format.SD_525, Mode.Sixteenth);
				Send(2, image, Format.SD_525, Mode.Sixteenth);
			}
			ctrl.Delete(1);
			Assert.False(ctrl.GetLogoInfo(1).Enable);
			Assert.True(ctrl.GetLogoInfo(2).Enable);
			ctrl.Delete();
			Assert.False(ctrl.GetLogoInfo(2).Enable);

			// Converter 1 gets logo 7 with its keyer on, while converter 0 keeps the unit's
			// defaults.
			ctrl.SetInserter(1, 7, true);
			Assert.Equal(7, ctrl.GetAssign(1));
			Assert.True(ctrl.GetKeyerState(1));
			Assert.Equal(0, ctrl.GetAssign(0));
			Assert.False(ctrl.GetKeyerState(0));
			Assert.Equal(3, ctrl.GetConvFormat(0));
			Assert.Equal(0, ctrl.GetState());
		}

		[Fact]
		public void TheUnitsRefusalsBecomeExceptions()
		{
			Assert.Throws<ParameterOutOfRangeExeption>(() => ctrl.SendLogoImage(256, new Bitmap(8, 8), Format.SD_525, Mode.Full));
			// A refused registration starts no flash write.
			Assert.False(ctrl.IsFlashWriting);
			using (var image = new Bitmap(8, 8)) {
				// Fills the flash with 15 HD 1080 full logos of 64 sectors each.
				for (var id = 0; id < LGConst.MaxLogos(Format.HD_1080, Mode.Full); id++) Send(id, image, Format.HD_1080, Mode.Full);
				// Rewriting a slot gives its own sectors back first, so only a new slot is refused.
				Send(0, image, Format.HD_1080, Mode.Full);
				// A new slot needs at least one more sector, and none is free.
				Assert.Throws<FlashShortageExeption>(() => ctrl.SendLogoImage(20, image, Format.SD_525, Mode.Sixteenth));
			}
			// A refused GetLogoInfo, for a slot out of range, reads as an empty slot.
			Assert.False(ctrl.GetLogoInfo(256).Enable);
		}
	}
}
