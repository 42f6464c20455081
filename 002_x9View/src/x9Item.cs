using System;
using System.IO;
using System.Collections;

namespace x9View
{
	/// <summary>
	/// Check item: a type 25 detail record with its addendum records and image views. It keeps the
	/// amount it last added to its parent's totals so that deletes and updates apply the difference.
	/// </summary>
	public class x9Item : x9Obj
	{
		protected bool isDebitItem;
		/// <summary>
		/// The item's detail record (25, or 61 for a credit item); it is also the item's Header.
		/// </summary>
		protected BaseRecord detail = null;
		protected int calcRecordsInItem = 0;
		protected int calcImageCount = 0;

		private ArrayList m_addendums = new ArrayList();
		private ArrayList m_checks = new ArrayList();
		private int m_absoluteIndex;
		private long amountUsed;

		public x9Item(x9Obj parent, ParseContext pc, StandardsVersion _versionToUse) : base(parent, _versionToUse)
		{
			isDebitItem = true;
			Index = pc.ItemIndex;
			m_absoluteIndex = pc.AbsoluteItemIndex;
		}

		/// <summary>
		/// The item's 1-based position in the file.
		/// </summary>
		public int AbsoluteIndex
		{
			get { return m_absoluteIndex; }
		}

		public override BaseRecord Header
		{
			get { return detail; }
			set { detail = value; }
		}

		/// <summary>
		/// The addendum records (26, 27, 28, 32 - 35).
		/// </summary>
		public ArrayList Addendums
		{
			get { return m_addendums; }
		}

		/// <summary>
		/// The image views (x9CheckView).
		/// </summary>
		public ArrayList Checks
		{
			get { return m_checks; }
		}

		public int CalculatedImageCountValue
		{
			get { return calcImageCount; }
		}

		public virtual string ID
		{
			get { return ((Record25)detail).ECEInstitutionItemSequenceNumber.Trim(); }
		}

		/// <summary>
		/// The amount in the current currency; an unparsable amount shows as zero.
		/// </summary>
		public virtual string Amount
		{
			get { return string.Format("{0:C} {1}", AmountValue / 100.0, x9File.Currency); }
		}

		/// <summary>
		/// The amount in cents.
		/// </summary>
		public virtual long AmountValue
		{
			get
			{
				long amount;
				long.TryParse(((Record25)detail).ItemAmount, out amount);
				return amount;
			}
		}

		public override void ReIndex(ParseContext pc)
		{
			Index = pc.ItemIndex;
			m_absoluteIndex = pc.AbsoluteItemIndex;
		}

		public override void Parse(RecordArrayList recList, ref int idx, ArrayList itemList, ParseContext parseContext)
		{
			detail = recList[idx++];
			calcRecordsInItem++;

			BaseRecord record;

			bool rollback = false;
			// Stops at the first record that starts another item or a higher-level structure and
			// leaves it for the caller.
			while (!rollback && idx < recList.Count)
			{
				record = recList[idx];

				switch (record.RecordNumber)
				{
					case 1:
					case 10:
					case 20:
					case 25:
					case 31:
					case 40:
					case 41:
					case 61:
					case 70:
					case 75:
					case 85:
					case 90:
					case 99:
						rollback = true;
						break;

					case 26:
					case 27:
					case 28:
					case 32:
					case 33:
					case 34:
					case 35:
						this.Addendums.Add(record);
						calcRecordsInItem++;
						components.Add(record);
						idx++;
						break;

					// The image views come last in an item.
					case 50:
					case 52:
					case 54:
						ParseCheck(recList, ref idx, itemList, parseContext);
						rollback = true;
						break;

					default:
						idx++;
						components.Add(record);
						calcRecordsInItem++;
						break;
				}
			}

			if (itemList != null)
				itemList.Add(this);

			amountUsed = this.AmountValue;

			parseContext.RecordsProcessed = idx;
		}

		/// <summary>
		/// Parses the run of image views (50 with its 52 and 54) starting at idx. Image data without
		/// its 50 gets a generated 50, logged as missing.
		/// </summary>
		protected void ParseCheck(RecordArrayList recList, ref int idx, ArrayList itemList, ParseContext parseContext)
		{
			BaseRecord record;

			bool rollback = false;
			while (!rollback && idx < recList.Count)
			{
				record = recList[idx];

				switch (record.RecordNumber)
				{
					case 50:
						int start = idx;
						x9CheckView view = new x9CheckView(this, StandardsLevel);
						components.Add(view);
						this.Checks.Add(view);
						view.Parse(recList, ref idx, itemList, parseContext);

						calcImageCount++;
						calcRecordsInItem += idx - start;
						break;

					// A generated 50 is inserted at idx without advancing, so the next pass parses
					// it as the view of this image data.
					case 52:
					case 54:
						record = BaseRecord.GetRecord("50", StandardsLevel, true);
						recList.Insert(idx, record);

						parseContext.LogParseError(this, record, 0, LogMessage.MissingRecord, false);
						parseContext.TotalRecords += 1;
						break;

					default:
						rollback = true;
						break;
				}
			}
		}

		public override bool IsDeleted
		{
			set
			{
				// Only a real change moves the totals.
				if (this.isDeleted != value)
				{
					isDeleted = value;

					foreach (x9Obj chk in this.Checks)
					{
						chk.IsDeleted = value;
					}

					x9Obj parent = this.Parent;
					if (parent != null)
					{
						int factor = (isDeleted) ? (-1) : 1;
						parent.ModifyTotals(0,
							0,
							0,
							0,
							factor,
							amountUsed*factor,
							0,
							calcImageCount*factor,
							calcRecordsInItem*factor);
					}
				}
			}
		}

		/// <summary>
		/// Applies a change of the item's amount to its parent's totals.
		/// </summary>
		public virtual void DoUpdate()
		{
			long amount = this.AmountValue;
			if (amount != amountUsed)
			{
				x9Obj parent = this.Parent;
				if (parent != null)
				{
					parent.ModifyTotals(0, 0, 0, 0, 0, amount-amountUsed, 0, 0, 0);
				}
				amountUsed = amount;
			}
		}

		public override void Write(MyBinaryWriter wrt, Stream fsRead, SaveContext saveContext)
		{
			if (this.IsDeleted || ((saveContext.OnlySelected && !IsSelected) && !HasSelectedChildren))
			{
				return;
			}

			base.Write(wrt, fsRead, saveContext);
		}

		/// <summary>
		/// Picks the item with the code: logs it as a PickListMessage with the code as its text.
		/// </summary>
		public bool ExecutePickItem(AnalyzeContext analyzeContext, long code)
		{
			analyzeContext.LogObjectAnalyzeError(this, detail, 0, LogMessage.PickListMessage, code.ToString(), false);
			return true;
		}
	}
}
