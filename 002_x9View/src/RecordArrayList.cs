using System;
using System.Collections.Generic;

namespace x9View
{
	/// <summary>
	/// The records of a file in file order, as the parse walks them.
	/// </summary>
	public class RecordArrayList : List<BaseRecord>
	{
	}
}
