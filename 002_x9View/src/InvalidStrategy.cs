using System;

namespace x9View
{
	/// <summary>
	/// The check a record applies to a field on top of (or instead of) its format. A Validator
	/// converts to one, so SetValidator takes either.
	/// </summary>
	public class InvalidStrategy
	{
		private Validator validator;

		public InvalidStrategy(Validator _validator)
		{
			validator = _validator;
		}

		public static implicit operator InvalidStrategy(Validator v)
		{
			return new InvalidStrategy(v);
		}

		/// <summary>
		/// When true the validator replaces the format check.
		/// </summary>
		public bool OverrideType
		{
			get { return validator.OverrideType; }
		}

		public eObjectState Check(FieldData fd, string s)
		{
			return validator.Check(fd, s);
		}
	}
}
