using System;

namespace x9View
{
	/// <summary>
	/// The parameters of the RecordDeleted event (RecordDeletedEventHandler).
	/// </summary>
	public class RecordDeletedEventArgs : EventArgs
	{
	}
}
