using System.Drawing;

namespace FenveLia.Products.ZENNETIX {
	/// <summary>
	/// One logo slot of the unit, as GetLogoInfo reads it.
	/// </summary>
	public class LogoData {
		public bool Enable { get; set; }
		public Point Position { get; set; }
		public int KeyLevel { get; set; }
		public Format Format { get; set; }
		public Mode Mode { get; set; }
		public string Title { get; set; } = string.Empty;
		/// <summary>
		/// A disabled slot, for a slot that gave no answer.
		/// </summary>
		public static LogoData Default {
			get { return new LogoData(); }
		}
	}
}
