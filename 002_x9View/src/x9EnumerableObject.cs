using System;

namespace x9View
{
	/// <summary>
	/// Common base of records and objects, so an object's components can hold both.
	/// </summary>
	public abstract class x9EnumerableObject
	{
	}
}
