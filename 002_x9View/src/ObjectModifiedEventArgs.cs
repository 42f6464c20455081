using System;

namespace x9View
{
	/// <summary>
	/// The parameters of the ObjectModified event (ObjectModifiedEventHandler).
	/// </summary>
	public class ObjectModifiedEventArgs : EventArgs
	{
	}
}
