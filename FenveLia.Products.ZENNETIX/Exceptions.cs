using System;

namespace FenveLia.Products.ZENNETIX {
	/// <summary>The unit did not know the command (Result code 1).</summary>
	public class CommandErrorExeption : FieldAccessException {
		public CommandErrorExeption() : base(ExceptionMessages.CommandError) { }
	}
	/// <summary>The command's length was wrong (Result code 2).</summary>
	public class CommandLengthExeption : FieldAccessException {
		public CommandLengthExeption() : base(ExceptionMessages.CommandLength) { }
	}
	/// <summary>A parameter was out of range (Result code 3).</summary>
	public class ParameterOutOfRangeExeption : FieldAccessException {
		public ParameterOutOfRangeExeption() : base(ExceptionMessages.ParameterOutOfRange) { }
	}
	/// <summary>The flash has too few free sectors for the logo (Result code 8).</summary>
	public class FlashShortageExeption : FieldAccessException {
		public FlashShortageExeption() : base(ExceptionMessages.FlashShortage) { }
	}
}
