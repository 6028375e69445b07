namespace FenveLia.Products.ZENNETIX {
	/// <summary>
	/// Video format of a logo, in the order of LGConst.FormatStrings.
	/// </summary>
	public enum Format {
		SD_525,
		SD_625,
		HD_1080,
		HD_720,
	}
	/// <summary>
	/// Logo size as a part of the full frame, in the order of LGConst.ModeStrings.
	/// </summary>
	public enum Mode {
		Full,
		Quarter,
		Ninth,
		Sixteenth,
	}
}
