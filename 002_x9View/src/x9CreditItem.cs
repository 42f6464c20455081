/*
 * Represents one 61 credit record and the records that follow it in a cash letter, and keeps that
 * cash letter's totals in step with it. Parse takes the 61 header and its addenda, and hands any
 * check records to ParseCheck. It stops at a record that starts something new and leaves that
 * record for the caller. It then stores the usage indicator and amount that were counted. Deletion
 * and DoUpdate compare later values against that stored copy and send only the differences to the
 * parent through ModifyTotals.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Collections;

namespace x9View
{
	public class x9CreditItem : x9Item
	{
		/// <summary>
		/// The side and amounts last reported to the parent's totals. Deletion and DoUpdate work
		/// from these, not from the record's current values.
		/// </summary>
		int usageIndicatorUsed;
		long creditAmountUsed;
		long debitAmountUsed;

		public override string ID
		{
			get { return ((Record61)detail).InstitutionItemSequenceNumber.Trim(); }
		}

		public override string Name
		{
			get 
			{ 
				return string.Format("Credit Item {0} - {1}",Index.ToString(),ID.Trim());
			}
		}

		public string InstitutionItemSequenceNumber 
		{
			get { return ((Record61)detail).InstitutionItemSequenceNumber; }

		}

		public string ExternalProcessingCode
		{
			get { return ((Record61)detail).ExternalProcessingCode; }
		}

		public int RecordUsageIndicator
		{
			get { int ret;
					// A usage indicator that does not parse reads as 0, which counts the item as a
					// credit.
					int.TryParse(((Record61)detail).RecordUsageIndicator,out ret); 
					return ret;
				}
		}		

		public string AuxOnUs
		{
			get { return ((Record61)detail).AuxOnUs; }
		}

		public string PostingBankRoutingNumber
		{
			get { return ((Record61)detail).PostingBankRoutingNumber; }
		}

		public string PostingAccountNumber
		{
			get { return ((Record61)detail).PostingAccountNumber; }
		}

		public string DocTypeIndicator
		{
			get { return ((Record61)detail).DocTypeIndicator; }
		}

		public string TypeOfAccountCode
		{
			get { return ((Record61)detail).TypeOfAccountCode; }
		}

		public string SourceOfWorkCode
		{
			get { return ((Record61)detail).SourceOfWorkCode; }
		}

		public string WorkType
		{
			get { return ((Record61)detail).WorkType; }
		}

		public override string Amount
		{
			get 
			{ 
				long amount;
				// The amount is held in cents, and an unparsable amount reads as 0. "12345" shows
				// as 123.45 in the current culture's currency format, followed by the file-wide
				// currency code.
				long.TryParse(((Record61)detail).ItemAmount,out amount);
                return string.Format("{0:C} {1}", amount / 100.0, x9File.Currency);
			}
		}

        public override long AmountValue
        {
            get
            {
                long amount;
                long.TryParse(((Record61)detail).ItemAmount, out amount);
                return amount;
            }
        }


		public x9CreditItem(x9Obj parent, ParseContext pc, StandardsVersion _versionToUse) : base(parent, pc, _versionToUse)
		{
			isDebitItem = false;
		}

		public override void Parse(RecordArrayList recList, ref int idx, ArrayList itemList, ParseContext parseContext)
		{
			Header = recList[idx++];
			// Counts the 61 record and each addendum, so deletion can move the parent's record
			// count by the same number.
			calcRecordsInItem++;

			BaseRecord record;

			bool rollback = false;
			while (!rollback && idx < recList.Count)
			{
				record = recList[idx];

				switch (record.RecordNumber)
				{
					//well known special case. Need to make sure we break on records
					//that don't belong in Item even if they are declared as if they do
					case 1: 
					case 10:
					case 20: 
					case 25: 
					case 31: 
					case 61: 
					case 40: 
					case 41: 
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

					case 50:
					case 52:
					case 54:
						// Check records are handed to ParseCheck, which advances idx; the item
						// ends right after.
						ParseCheck(recList, ref idx, itemList, parseContext);
						rollback = true;
						break;

					// A 70 record ends the item without being consumed.
					case 70:
                        rollback = true;
						break;
										
					default:
						idx++;
						components.Add(record);
						break;
				}
			}

			// Only when the records run out does this happen. The generated 70 is appended at the
			// end of recList and is not counted in calcRecordsInItem.
			if (!rollback )
			{
				record = BaseRecord.GetRecord("70", StandardsLevel, true);
				recList.Add(record);

				parseContext.LogParseError(this, record, 0, LogMessage.MissingRecord, false);
				parseContext.TotalRecords += 1;
			}

			
			if (itemList != null)
				itemList.Add(this);

			// Stores the values now counted in the parent's totals, so later deletes and edits can
			// undo exactly these values.
			usageIndicatorUsed = this.RecordUsageIndicator;
			if (usageIndicatorUsed == 9)
			{
				debitAmountUsed = this.AmountValue;
				creditAmountUsed = 0;
			}
			else 
			{
				creditAmountUsed = this.AmountValue;
				debitAmountUsed = 0;
			}

			// idx already points past the last consumed record, so it is the count processed.
			parseContext.RecordsProcessed = idx;
		}

		public override bool IsDeleted 
		{
			set 
			{ 
				if (this.isDeleted != value)
				{
					isDeleted = value;

					// Checks are deleted or restored along with the item.
					foreach (x9Obj chk in this.Checks)
					{
						chk.IsDeleted = value;
					}

					x9Obj parent = this.Parent;
					if (parent != null)
					{
						// Deleting subtracts the item's counts and amounts, and restoring adds
						// them back. Only the side the item was counted on, by its usage indicator,
						// has its item count adjusted.
						int factor = (isDeleted) ? (-1) : 1;
						parent.ModifyTotals(0,
							0,
							(usageIndicatorUsed != 9) ? factor : 0,
							creditAmountUsed*factor,
							(usageIndicatorUsed == 9) ? factor : 0, 
							debitAmountUsed*factor,
							0,
							calcImageCount*factor,
							calcRecordsInItem*factor);
					}
				}
			}
		}

		public override void DoUpdate()
		{
			long credit = 0;
			long debit = 0;
			if (this.RecordUsageIndicator == 9)
			{
				debit = this.AmountValue;
			}
			else
			{
				credit = this.AmountValue;
			}

			// Does nothing when neither amount moved. Example: a credit of 500 edited to usage
			// indicator 9 with amount 700 sends credit items -1, credit amount -500, debit items
			// +1, debit amount +700.
			if (credit != creditAmountUsed || debit != debitAmountUsed)
			{
				x9Obj parent = this.Parent;
				if (parent != null)
				{
					int diffCredit = 0;
					int diffDebit = 0;

					// An item count moves between credit and debit only when the item changed side.
					// A pure amount change adjusts the amounts alone.
					if ((usageIndicatorUsed == 9) != (this.RecordUsageIndicator == 9))
					{
						if (this.RecordUsageIndicator == 9)
						{
							diffCredit = -1;
							diffDebit = 1;
						}
						else 
						{
							diffCredit = 1;
							diffDebit = -1;
						}
					}
					parent.ModifyTotals(0,0,
						diffCredit,
						credit-creditAmountUsed,
						diffDebit,
						debit-debitAmountUsed,
						0,0,0);

				}

				// The stored copy is updated only after the parent has been told, so the next
				// DoUpdate measures from these new values.
				creditAmountUsed = credit;
				usageIndicatorUsed = this.RecordUsageIndicator;
				debitAmountUsed = debit;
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
		
		public override void Analyze(AnalyzeContext analyzeContext, bool doChildren)
		{
			base.Analyze (analyzeContext, doChildren);

			// The cash letter's documentation type is used unless it is "z" or there is no parent;
			// then the item's own type is used. Types g, h, i and j need a front and a back image,
			// each with a nonzero size.
			string docType = "z";
			if (Parent != null)
			{
				docType = Parent.CashLetter.DocumentationType.ToLower();
			}
			if (docType == "z")
			{
				docType = ((Record61)this.Header).DocTypeIndicator.ToLower();
			}
			
			if (docType == "g" || docType == "h" || docType == "i" || docType == "j")
			{
				bool frontGood = false;
				bool backGood = false;

				if (Checks.Count > 0)
				{
					foreach (x9CheckView chk in this.Checks)
					{						
                        if (chk.Side == CheckSide.Front && chk.ImageSize > 0) 
						{
							frontGood = true;
						}
                        else if (chk.Side == CheckSide.Back && chk.ImageSize > 0) 
						{
							backGood = true;
						}
					}
				}

				if (!frontGood || !backGood)
				{
					analyzeContext.LogObjectAnalyzeError(this, LogMessage.NoImageData, false);
					m_myState.Set(eObjectState.Error);
				}
			}

		}
	}



}
