using System.Resources;

namespace FenveLia.Products.ZENNETIX {
	/// <summary>
	/// The texts of ExceptionMessages.resx.
	/// </summary>
	internal static class ExceptionMessages {
		private static readonly ResourceManager manager = new ResourceManager("FenveLia.Products.ZENNETIX.ExceptionMessages", typeof(ExceptionMessages).Assembly);
		internal static string FlashWriteTimeout { get { return manager.GetString("FlashWriteTimeout"); } }
		internal static string ErrorCode { get { return manager.GetString("ErrorCode"); } }
		internal static string CommandError { get { return manager.GetString("CommandError"); } }
		internal static string CommandLength { get { return manager.GetString("CommandLength"); } }
		internal static string ParameterOutOfRange { get { return manager.GetString("ParameterOutOfRange"); } }
		internal static string FlashShortage { get { return manager.GetString("FlashShortage"); } }
	}
}
