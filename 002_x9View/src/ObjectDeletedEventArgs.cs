using System;

namespace x9View
{
	/// <summary>
	/// The parameters of the ObjectDeleted event (ObjectDeletedEventHandler).
	/// </summary>
	public class ObjectDeletedEventArgs : EventArgs
	{
	}
}
