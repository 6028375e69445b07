/*
 * Works out picture sizes for each video format and split mode, and how many 128 KiB sectors one
 * picture needs, to bound how many logos fit in storage. The static constructor fills the sizes
 * table from the full-frame sizes before any lookup. ImageSize reads that table, and
 * GetNeedSectors and MaxLogos build on it.
 */
using System;
using System.Drawing;
using System.Text;

namespace FenveLia.Products.ZENNETIX {
	public static class LGConst {
		internal const string validChars = " !\"%&'()*+,.-/;:<=>?0123456789ABCDEFGHIJKLMNOPQRSTUVWXYZabcdefghijklmnopqrstuvwxyz";
		public const int MaxSectors = 240 * 4;

		private static Size[][] sizes = new Size[][] {
			new Size[4],
			new Size[4],
			new Size[4],
			new Size[4],
		};
		private static Size[][] rectPixelSizes = new Size[][] {
			new []{
				new Size(648, 486),
				new Size(320, 240),
				new Size(216, 162),
				new Size(160, 120),
			},
			new []{
				new Size(768, 576),
				new Size(384, 288),
				new Size(256, 192),
				new Size(192, 144),
			},
		};

		private static Size[] fullSizes = new []{
			new Size(720, 487),
			new Size(720, 576),
			new Size(1920, 1080),
			new Size(1280, 720),
		};

		public static readonly string[] ModeStrings = new [] {
			"Full",
			"1/4",
			"1/9",
			"1/16",
			"1/25",
		};

		public static readonly string[] FormatStrings = new []{
			"SD 525",
			"SD 625",
			"HD 1080",
			"HD 720"
		};

		static LGConst() {
			SetSize();
		}

		public static int GetNeedSectors(Format format, Mode mode) {
			var size = ImageSize(format, mode);
			// Each row is padded up to a multiple of 64 pixels at 4 bytes per pixel. For example,
			// full HD 1080 gives 1920*1080*4 = 8294400 bytes, which is 63.28 sectors and rounds up
			// to 64.
			var need = ((size.Width + 63) / 64 * 64) * size.Height * 4;
			return (int)Math.Ceiling((double)need / 1024.0 / 128.0);

		}
		public static Size ImageSize(Format format, Mode mode) {
			return ImageSize(format, mode, false);
		}
		public static Size ImageSize(Format format, Mode mode, bool rectPixel) {
			var f = (int)format;
			// A negative format or mode falls back to the full SD 525 size.
			if (f < 0 || (int)mode < 0) {
				return sizes[0][0];
			}

			switch (f) {
				case 0:
				case 1:
					// Only the two SD formats have rectangular-pixel sizes, so other formats
					// ignore the flag.
					return rectPixel ? rectPixelSizes[f][(int)mode] : sizes[f][(int)mode];
				default:
					return sizes[f][(int)mode];
			}
		}

		private static void SetSize() {
			for (var f = 0; f < 4; f++) {
				for (var m = 0; m < 4; m++) {
					// This is ceiling division. For example, 487 high at m=2 gives (487+2)/3 =
					// 163.
					var w = (fullSizes[f].Width + m) / (m + 1);
					var h = (fullSizes[f].Height + m) / (m + 1);
					sizes[f][m] = new Size(w, h);
				}
			}
		}

		public static int MaxLogos(Format format, Mode mode) {
			// SD formats are measured as SD 625 and HD formats as HD 1080, the larger of each
			// pair.
			return MaxSectors / GetNeedSectors(format < Format.HD_1080 ? Format.SD_625 : Format.HD_1080, mode);
		}

		internal static byte[] GetBytes(this Command command) { return BitConverter.GetBytes((int)command); }
	}
}
