using System;

namespace x9View
{
	/// <summary>
	/// Reserved space in a record; the base validators require it to be blank.
	/// </summary>
	public class ReservedField : Field
	{
		public ReservedField(string _title, int _length, int _format)
			: base(_title, _length, _format)
		{
		}
	}
}
