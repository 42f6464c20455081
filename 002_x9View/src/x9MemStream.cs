using System;
using System.IO;

namespace x9View
{
	/// <summary>
	/// A file read whole into memory, for data kept on a server.
	/// </summary>
	public class x9MemStream : MemoryStream
	{
		public x9MemStream(string path)
			: base(File.ReadAllBytes(path), false)
		{
		}
	}
}
