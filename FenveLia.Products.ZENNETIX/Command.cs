namespace FenveLia.Products.ZENNETIX {
	/// <summary>
	/// Command codes of the unit's TCP protocol, sent as the first Int32 of every packet.
	/// </summary>
	public enum Command {
		Result = 0,
		GetUnitName = 1,
		GetLogoInfo = 2,
		SetLogoName = 3,
		SetPosition = 4,
		SetKeyLevel = 5,
		RegisterLogo = 6,
		AppendLogoData = 7,
		GetLogoData = 8,
		DeleteLogoInfo = 9,
		ClearAllLogos = 10,
		GetAssign = 11,
		SetInserter = 12,
		GetKeyer = 13,
		GetConvFormat = 14,
		PollCheck = 15,
	}
}
