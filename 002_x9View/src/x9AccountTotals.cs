/*
 * Gathers a run of consecutive 40 and 41 records into one object and adjusts the parent's record
 * count when that object is deleted or restored.
 */
using System;
using System.IO;
using System.Collections;

namespace x9View
{
	/// <summary>
	/// A run of account totals detail records (40 and 41) in a cash letter.
	/// </summary>
	public class x9AccountTotals : x9Obj
	{
		public x9AccountTotals(x9Obj parent, StandardsVersion _versionToUse) : base(parent, _versionToUse)
		{
		}

		public override void Parse(RecordArrayList recList, ref int idx, ArrayList itemList, ParseContext parseContext)
		{
			// Taken as Header whether or not it is a 40 or 41; idx must be within recList.
			Header = recList[idx];

			while (idx < recList.Count && (recList[idx].RecordNumber == 40 || recList[idx].RecordNumber == 41))
			{
				components.Add(recList[idx++]);
			}

			// idx now points at the first record after the run.
			parseContext.RecordsProcessed = idx;
		}

		public override bool IsDeleted
		{
			set
			{
				if (this.isDeleted != value)
				{
					isDeleted = value;

					x9Obj parent = this.Parent;
					if (parent != null)
					{
						// E.g. deleting three own records passes -3 up; restoring them passes +3.
						int factor = (isDeleted) ? (-1) : 1;
						parent.ModifyTotals(0, 0, 0, 0, 0, 0, 0, 0, OwnRecordCount*factor);
					}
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
