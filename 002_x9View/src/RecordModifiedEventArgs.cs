using System;

namespace x9View
{
	/// <summary>
	/// The parameters of the RecordModified event (RecordModifiedEventHandler).
	/// </summary>
	public class RecordModifiedEventArgs : EventArgs
	{
	}
}
