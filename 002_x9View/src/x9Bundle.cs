using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;

namespace x9View
{
	/// <summary>
	/// Bundle: everything from a type 20 header to its type 70 control. It holds items and credit
	/// items and keeps calculated totals that are checked against the 70 record.
	/// </summary>
	public class x9Bundle : x9Obj
	{
		protected x9Number m_itemCount;
		protected x9Number m_imageCount;
		protected x9Amount m_totalAmount;
		protected x9Number m_debitItems;
		protected x9Amount m_debitAmount;
		protected x9Number m_creditItems;
		protected x9Amount m_creditAmount;

		private Record20 BundleHeader = null;
		private Record70 BundleControl = null;

		private bool m_isForward = true;

		public x9Bundle(x9Obj parent, int _idx, StandardsVersion _versionToUse) : base(parent, _versionToUse)
		{
			Index = _idx;

			m_itemCount = new x9Number(LogMessage.CalculatedValue_ItemsInBundle);
			this.calculatedFields.Add(m_itemCount);

			m_imageCount = new x9Number(LogMessage.CalculatedValue_ImagesInBundle);
			this.calculatedFields.Add(m_imageCount);

			m_totalAmount = new x9Amount(LogMessage.CalculatedValue_TotalAmountInBundle);
			this.calculatedFields.Add(m_totalAmount);

			m_debitItems = new x9Number(LogMessage.CalculatedValue_DebitItemsInBundle);
			this.calculatedFields.Add(m_debitItems);

			m_debitAmount = new x9Amount(LogMessage.CalculatedValue_DebitAmountInBundle);
			this.calculatedFields.Add(m_debitAmount);

			m_creditItems = new x9Number(LogMessage.CalculatedValue_CreditItemsInBundle);
			this.calculatedFields.Add(m_creditItems);

			m_creditAmount = new x9Amount(LogMessage.CalculatedValue_CreditAmountInBundle);
			this.calculatedFields.Add(m_creditAmount);
		}

		public string ID
		{
			get { return BundleHeader.BundleID.Trim(); }
		}

		public string SequenceNumber
		{
			get { return BundleHeader.BundleSequenceNumber; }
		}

		/// <summary>
		/// False for a bundle of a cash letter whose collection type is above 2.
		/// </summary>
		public bool IsForward
		{
			get { return m_isForward; }
			set { m_isForward = value; }
		}

		public x9Number ItemCount { get { return m_itemCount; } }
		public x9Number ImageCount { get { return m_imageCount; } }
		public x9Amount TotalAmount { get { return m_totalAmount; } }
		public x9Number DebitItems { get { return m_debitItems; } }
		public x9Amount DebitAmount { get { return m_debitAmount; } }
		public x9Number CreditItems { get { return m_creditItems; } }
		public x9Amount CreditAmount { get { return m_creditAmount; } }

		public override BaseRecord Header
		{
			get { return this.BundleHeader; }
		}

		public override BaseRecord Control
		{
			get { return this.BundleControl; }
		}

		public override void ReIndex(ParseContext pc)
		{
			this.Index = pc.BundleIndex;
			base.ReIndex(pc);
		}

		public override void Parse(RecordArrayList recList, ref int idx, ArrayList itemList, ParseContext parseContext)
		{
			BundleHeader = (Record20)recList[idx++];
			components.Add(BundleHeader);

			BaseRecord record;

			bool rollback = false;

			while (!rollback && idx < recList.Count)
			{
				record = recList[idx];

				switch (record.RecordNumber)
				{
					case 25:
						x9Item item = new x9Item(this, parseContext, StandardsLevel);
						components.Add(item);
						item.Parse(recList, ref idx, itemList, parseContext);

						m_itemCount.CalculatedValue += 1;
						m_imageCount.CalculatedValue += item.CalculatedImageCountValue;
						m_totalAmount.CalculatedValue += item.AmountValue;
						m_debitItems.CalculatedValue += 1;
						m_debitAmount.CalculatedValue += item.AmountValue;
						break;

					// Debits (usage 9) count toward the total amount, and credits do not.
					case 61:
						x9CreditItem citem = new x9CreditItem(this, parseContext, StandardsLevel);
						components.Add(citem);
						citem.Parse(recList, ref idx, itemList, parseContext);

						m_itemCount.CalculatedValue += 1;
						m_imageCount.CalculatedValue += citem.CalculatedImageCountValue;
						if (citem.RecordUsageIndicator == 9)
						{
							m_totalAmount.CalculatedValue += citem.AmountValue;
							m_debitAmount.CalculatedValue += citem.AmountValue;
							m_debitItems.CalculatedValue += 1;
						}
						else
						{
							m_creditAmount.CalculatedValue += citem.AmountValue;
							m_creditItems.CalculatedValue += 1;
						}

						if (!record.IsPartOfSpec)
						{
							parseContext.LogParseError(this, record, 0, LogMessage.UnsupportedRecordType, false);
						}
						break;

					case 70:
						this.BundleControl = (Record70)record;
						components.Add(record);
						rollback = true;
						idx++;
						break;

					// A record of a higher level or the next bundle came before the 70 record. A
					// generated 70 is inserted without advancing, so the next pass consumes it as
					// the control record.
					case 1:
					case 10:
					case 20:
					case 40:
					case 41:
					case 75:
					case 85:
					case 90:
					case 99:
						record = BaseRecord.GetRecord("70", StandardsLevel, true);
						recList.Insert(idx, record);

						parseContext.LogParseError(this, record, 0, LogMessage.MissingRecord, false);
						parseContext.TotalRecords += 1;
						break;

					default:
						idx++;
						components.Add(record);
						break;
				}
			}

			// The records ran out before the 70 record: a generated one is appended.
			if (this.BundleControl == null)
			{
				this.BundleControl = (Record70)BaseRecord.GetRecord("70", StandardsLevel, true);
				components.Add(BundleControl);

				recList.Add(BundleControl);

				parseContext.LogParseError(this, this.BundleControl, 0, LogMessage.MissingRecord, false);
				parseContext.TotalRecords += 1;

				idx++;
			}

			// Binds each calculated value to its field in the control record; fields the layout does
			// not have are null and not compared.
			m_itemCount.Field = BundleControl.ItemsWithinBundleCountField;
			m_imageCount.Field = BundleControl.ImagesWithinBundleCountField;
			m_totalAmount.Field = BundleControl.BundleTotalAmountField;
			m_debitItems.Field = BundleControl.DebitItemsInBundleCountField;
			m_debitAmount.Field = BundleControl.DebitItemsInBundleAmountField;
			m_creditItems.Field = BundleControl.CreditItemsInBundleCountField;
			m_creditAmount.Field = BundleControl.CreditItemsInBundleAmountField;

			// A generated control record is filled from the calculated totals.
			if (BundleControl.IsGenerated)
			{
				foreach (x9Value fld in this.calculatedFields)
				{
					fld.Update();
				}
			}

			parseContext.RecordsProcessed = idx;
		}

		public override bool IsDeleted
		{
			set
			{
				if (this.IsDeleted != value)
				{
					base.IsDeleted = value;
					foreach (x9EnumerableObject chld in this.components)
					{
						x9Obj tst = chld as x9Obj;
						if (tst != null)
						{
							tst.IsDeleted = value;
						}
					}

					x9Obj parent = this.Parent;
					if (parent != null)
					{
						// The bundle's own records: header, control and any other record not in an
						// item.
						int factor = (isDeleted) ? (-1) : 1;
						parent.ModifyTotals(0, factor, 0, 0, 0, 0, 0, 0, OwnRecordCount*factor);
					}
				}
			}
		}

		/// <summary>
		/// Writes calculated values into control fields that disagree with them.
		/// </summary>
		private void UpdateTotals()
		{
			foreach (x9Value fld in this.calculatedFields)
			{
				if (!fld.IsValid)
				{
					this.IsDirty = true;
					this.BundleControl.IsDirty = true;
					fld.Update();
				}
			}
		}

		public override void Write(MyBinaryWriter wrt, Stream fsRead, SaveContext saveContext)
		{
			if (this.IsDeleted || ((saveContext.OnlySelected && !IsSelected) && !HasSelectedChildren))
			{
				return;
			}

			if (saveContext.UpdateTotals)
			{
				UpdateTotals();
			}

			base.Write(wrt, fsRead, saveContext);
		}

		public override void ModifyTotals(int cashLetters, int bundles, int creditItems, long creditAmount,
			int debitItems, long debitAmount, long micrAmount, int images, int records)
		{
			// Applies the item changes and passes everything up to the cash letter. The total amount
			// follows debit amounts only.
			m_creditItems.CalculatedValue += creditItems;
			m_creditAmount.CalculatedValue += creditAmount;
			m_debitItems.CalculatedValue += debitItems;
			m_debitAmount.CalculatedValue += debitAmount;
			m_totalAmount.CalculatedValue += debitAmount;
			m_itemCount.CalculatedValue += (creditItems + debitItems);
			m_imageCount.CalculatedValue += images;

			base.ModifyTotals(cashLetters, bundles, creditItems, creditAmount, debitItems, debitAmount, micrAmount, images, records);
		}

		/// <summary>
		/// item is a 1-based position counted down in place. It is restored unless useAbsolute is
		/// set, in which case the caller sees how far the count went.
		/// </summary>
		public bool ExecutePickItem(AnalyzeContext analyzeContext, ref int item, long code, bool useAbsolute)
		{
			bool ret = false;
			int saveItem = item;
			foreach (x9EnumerableObject child in components)
			{
				x9Item chld = child as x9Item;
				if (chld != null)
				{
					if (--item == 0)
					{
						ret = chld.ExecutePickItem(analyzeContext, code);
						break;
					}
				}
			}
			if (!useAbsolute)
			{
				item = saveItem;
			}
			return ret;
		}
	}
}
