/*
 * Pins LGConst's size arithmetic with fixed expected values: image sizes for each format and mode,
 * the rectangular-pixel variant, the flash sectors a logo needs, and how many logos fit.
 */
using System.Drawing;
using Xunit;

namespace FenveLia.Products.ZENNETIX.Tests {
	public class LGConstTests {
		[Fact]
		public void ImageSizeDividesTheFrameRoundingUp()
		{
			Assert.Equal(new Size(720, 487), LGConst.ImageSize(Format.SD_525, Mode.Full));
			// Quarter halves each side and rounds up, so the odd height 487 becomes 244, not 243.
			Assert.Equal(new Size(360, 244), LGConst.ImageSize(Format.SD_525, Mode.Quarter));
			Assert.Equal(new Size(640, 360), LGConst.ImageSize(Format.HD_1080, Mode.Ninth));
			Assert.Equal(new Size(320, 180), LGConst.ImageSize(Format.HD_720, Mode.Sixteenth));
		}

		[Fact]
		public void RectangularPixelSizesOnlyForSd()
		{
			Assert.Equal(new Size(648, 486), LGConst.ImageSize(Format.SD_525, Mode.Full, true));
			Assert.Equal(new Size(192, 144), LGConst.ImageSize(Format.SD_625, Mode.Sixteenth, true));
			// The rectangular flag changes only SD sizes; for HD the result equals the
			// square-pixel one.
			Assert.Equal(LGConst.ImageSize(Format.HD_720, Mode.Full), LGConst.ImageSize(Format.HD_720, Mode.Full, true));
			// A negative format falls back to SD 525 Full.
			Assert.Equal(new Size(720, 487), LGConst.ImageSize((Format)(-1), Mode.Quarter));
		}

		[Fact]
		public void SectorsRoundPaddedRowsUpToWholeSectors()
		{
			Assert.Equal(64, LGConst.GetNeedSectors(Format.HD_1080, Mode.Full));
			// 720 pads to 768: 768 * 487 * 4 bytes is 11.4 sectors.
			Assert.Equal(12, LGConst.GetNeedSectors(Format.SD_525, Mode.Full));
			// Even the smallest SD logo takes one whole sector.
			Assert.Equal(1, LGConst.GetNeedSectors(Format.SD_525, Mode.Sixteenth));
		}

		[Fact]
		public void MaxLogosCountsSdAt625AndHdAt1080()
		{
			// HD 720 is counted at HD 1080's 64 sectors, so 15 logos of 64 sectors make 960.
			Assert.Equal(15, LGConst.MaxLogos(Format.HD_720, Mode.Full));
			Assert.Equal(LGConst.MaxLogos(Format.SD_625, Mode.Quarter), LGConst.MaxLogos(Format.SD_525, Mode.Quarter));
			Assert.Equal(960 / LGConst.GetNeedSectors(Format.SD_625, Mode.Full), LGConst.MaxLogos(Format.SD_525, Mode.Full));
		}
	}
}
