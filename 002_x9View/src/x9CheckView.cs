using System;
using System.IO;
using System.Collections;

namespace x9View
{
	/// <summary>
	/// Image view of an item: a type 50 view detail with its 52 image data and 54 analysis records.
	/// </summary>
	public class x9CheckView : x9Obj
	{
		private Record52 m_imageData = null;

		public x9CheckView(x9Obj parent, StandardsVersion _versionToUse) : base(parent, _versionToUse)
		{
		}

		/// <summary>
		/// Front for view side indicator 0, Back for 1.
		/// </summary>
		public CheckSide Side
		{
			get
			{
				switch (((Record50)Header).ViewSideIndicator)
				{
					case "0":
						return CheckSide.Front;
					case "1":
						return CheckSide.Back;
					default:
						return CheckSide.None;
				}
			}
		}

		/// <summary>
		/// The length of the image data; 0 without a 52 record.
		/// </summary>
		public long ImageSize
		{
			get { return (m_imageData != null) ? m_imageData.ImageData.Length : 0; }
		}

		/// <summary>
		/// The image data of the 52 record; null without one.
		/// </summary>
		public VariableFieldData ImageData
		{
			get { return (m_imageData != null) ? m_imageData.ImageData : null; }
		}

		public override void Parse(RecordArrayList recList, ref int idx, ArrayList itemList, ParseContext parseContext)
		{
			Header = recList[idx++];
			components.Add(Header);

			bool rollback = false;
			while (!rollback && idx < recList.Count)
			{
				BaseRecord record = recList[idx];
				switch (record.RecordNumber)
				{
					case 52:
						m_imageData = (Record52)record;
						components.Add(record);
						idx++;
						break;

					case 54:
						components.Add(record);
						idx++;
						break;

					default:
						rollback = true;
						break;
				}
			}
		}

		public override void Write(MyBinaryWriter wrt, Stream fsRead, SaveContext saveContext)
		{
			if (this.IsDeleted)
			{
				return;
			}

			base.Write(wrt, fsRead, saveContext);
		}
	}
}
