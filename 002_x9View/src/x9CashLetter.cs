/*
 * Builds and checks one cash letter (a 10 header record through its 90 control record) out of a
 * flat record list, and keeps running totals of its bundles, images, credit items and amounts.
 * Parse creates the two lists and the header that most other members read, so it must run first.
 * It hands bundle, account-total and credit-item records to those types' Parse, which move the
 * shared index forward, then adds their totals and binds each total to its matching control-record
 * field. Later deletions and edits in children arrive through ModifyTotals and are passed on to
 * the parent file. Analyze and CheckTotals compare the computed totals and per-standard rules
 * against the records, and Write refreshes any total that no longer matches.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Generic;

namespace x9View
{
	public class x9CashLetter : x9Obj
	{
		protected x9Number m_bundleCount;
		protected x9Number m_itemCount;
		protected x9Amount m_totalAmount;
		protected x9Number m_debitItems;
		protected x9Number m_creditItems;
		protected x9Amount m_debitAmount;
		protected x9Amount m_creditAmount;
		protected x9Number m_imageCount;

		/// <summary>
		/// Set by Parse from the first record it consumes; every header-based property reads it, so
		/// they need Parse to have run.
		/// </summary>
		private Record10 CashLetterHeader = null;
		/// <summary>
		/// Either the 90 record found while parsing or one generated when none was found, so it is
		/// never null once Parse returns.
		/// </summary>
		private Record90 CashLetterControl = null;
		
		/// <summary>
		/// Both lists are created by Parse; Analyze and the IsDeleted setter read them, so those
		/// need a parsed cash letter.
		/// </summary>
		private ArrayList AccountTotalRecords = null;
		private ArrayList RoutingNumberSummaries = null;		

		public string ID 
		{
			get { return CashLetterHeader.CashLetterID.Trim(); }
		}

		public override bool IsRemovable
		{
			get {return true;}
		}

		public string BusinessDate
		{
			get { return FormatDate(CashLetterHeader.CashLetterBusinessDate);}
		}

		public string CreateDate
		{
			get {return FormatDate(CashLetterHeader.CashLetterCreationDate);}
		}

		public string CreateTime
		{
			get {return FormatTime(CashLetterHeader.CashLetterCreationTime);}
		}

		public string SettlementDate
		{
			get {return  FormatDate(CashLetterControl.SettlementDate);}
		}

		public int CollectionType
		{
			get 
			{
				// Gives -1 when the header's collection type indicator does not parse as an
				// integer. Parse uses the value to mark bundles as not forward, and Analyze uses
				// it to check account totals.
				int ret = -1;
				if (!int.TryParse(CashLetterHeader.CollectionTypeIndicator, out ret))
				{
					ret = -1;
				}

				return ret;
			}

		}

		public string RecordTypeIndicator
		{
			get {return CashLetterHeader.CashLetterRecordTypeIndicator;}
		}

		public string DestRoutingNumber
		{
			get {return CashLetterHeader.DestinationRoutingNumber;}
		}

		public string ECERoutingNumber
		{
			get {return CashLetterHeader.ECEInstitutionRoutingNumber;}
		}

		public string ECEName
		{
			get {return CashLetterControl.ECEInstitutionName;}
		}

		public string OriginatorContact
		{
			get {return CashLetterHeader.OriginatorContactName;}
		}

		public string DocumentationType
		{
			get {return CashLetterHeader.DocumentationType;}
		}

		public string ReturnsIndicator
		{
			get { return CashLetterHeader.ReturnsIndicator; }
		}

		public string OriginatorPhone
		{
			get 
			{
				// Needs at least 10 characters and formats only the first ten, so "1234567890"
				// gives "(123) 456-7890". Anything shorter gives an empty string.
				if (CashLetterHeader.OriginatorContactPhoneNumber.Length > 9)
				{
					return string.Format("({0}) {1}-{2}", CashLetterHeader.OriginatorContactPhoneNumber.Substring(0,3), CashLetterHeader.OriginatorContactPhoneNumber.Substring(3,3), CashLetterHeader.OriginatorContactPhoneNumber.Substring(6,4));					
				}
				return "";
			}
		}

		public x9Number BundleCount { get { return m_bundleCount; } }
		public x9Number ItemCount { get { return m_itemCount; } }
		public x9Amount TotalAmount { get { return m_totalAmount; } }
		public x9Number DebitItems { get { return m_debitItems; } }
		public x9Number CreditItems { get { return m_creditItems; } }
		public x9Amount DebitAmount { get { return m_debitAmount; } }
		public x9Amount CreditAmount { get { return m_creditAmount; } }
		public x9Number ImageCount { get { return m_imageCount; } }
		
		
		public override BaseRecord Header
		{
			get	{return this.CashLetterHeader;}
		}

		public override BaseRecord Control
		{
			get {return this.CashLetterControl;}
		}

		public override bool IsActionable {get {return true;}}

		public override x9CashLetter CashLetter {get{return this;}}

		public x9CashLetter(x9Obj parent, int _idx, StandardsVersion _versionToUse) :  base(parent, _versionToUse)
		{
			Index = _idx;

			// Eight calculated totals are registered here. UpdateTotals, CheckTotals and the
			// generated-control path in Parse all walk this list, so a new total must be added to
			// it to be refreshed and checked.
			this.calculatedFields = new List<x9Value>();

			m_bundleCount = new x9Number(LogMessage.CalculatedValue_BundlesInCashLetter);
			this.calculatedFields.Add(m_bundleCount);

			m_itemCount = new x9Number(LogMessage.CalculatedValue_ItemsInCashLetter);
			this.calculatedFields.Add(m_itemCount);

			m_imageCount = new x9Number(LogMessage.CalculatedValue_ImagesInCashLetter);
			this.calculatedFields.Add(m_imageCount);

			m_totalAmount = new x9Amount(LogMessage.CalculatedValue_TotalAmountInCashLetter);
			this.calculatedFields.Add(m_totalAmount);

			m_debitItems = new x9Number(LogMessage.CalculatedValue_DebitItemsInCashLetter);
			this.calculatedFields.Add(m_debitItems);

			m_debitAmount = new x9Amount(LogMessage.CalculatedValue_DebitAmountInCashLetter);
			this.calculatedFields.Add(m_debitAmount);

			m_creditItems = new x9Number(LogMessage.CalculatedValue_CreditItemsInCashLetter);
			this.calculatedFields.Add(m_creditItems);

			m_creditAmount = new x9Amount(LogMessage.CalculatedValue_CreditAmountInCashLetter);
			this.calculatedFields.Add(m_creditAmount);

			// Under this standard, the bundle, item, image and total-amount counts are still
			// summed, but they are not validated against the control record.
			if (_versionToUse == StandardsVersion.UCD_Viewpointe)
			{
				m_bundleCount.DoValidation = false;
				m_itemCount.DoValidation = false;
				m_totalAmount.DoValidation = false;
				m_imageCount.DoValidation = false;
			}
		}

		public x9Bundle[] Bundles
		{
			get
			{
				// Only bundles held directly are returned. Bundles that a 75 record moved into a
				// box are no longer in components.
				ArrayList retList = new ArrayList();
				foreach (x9EnumerableObject eObj in components)
				{
					x9Bundle bun = eObj as x9Bundle;
					if (bun != null)
					{
						retList.Add(bun);
					}
				}

				x9Bundle[] ret = new x9Bundle[retList.Count];
				retList.CopyTo(ret);

				return ret;
			}
		}

		public override void Analyze(AnalyzeContext analyzeContext, bool doChildren)
		{
			base.Analyze (analyzeContext, doChildren);

			// This standard requires at least one credit (61) item directly in the cash letter.
			if (StandardsLevel == StandardsVersion.Wachovia_937_with61)
			{
				if (this.CreditItems.CalculatedValue < 1)
				{
					analyzeContext.LogObjectAnalyzeError(this, LogMessage.OneCreditItem, false);
					m_myState.Set(eObjectState.Error);
				}
			}

			if (StandardsLevel == StandardsVersion.Canadian_180)
			{
				// Each bundle's 20 header must repeat the cash letter's collection type,
				// destination and ECE routing numbers. A bundle's position index must also equal
				// its parsed sequence number, and an unparsable sequence number reads as 0.
				foreach (x9EnumerableObject eObj in this.components)
				{
					x9Bundle bun = eObj as x9Bundle;
					if (bun != null)
					{
						if (((Record20)bun.Header).CollectionTypeIndicator != this.CashLetterHeader.CollectionTypeIndicator)
						{
							analyzeContext.LogObjectAnalyzeError(this, LogMessage.BadCollectionTypeIndicator, false);
							m_myState.Set(eObjectState.Error);
						}

						if (((Record20)bun.Header).DestinationRoutingNumber != this.CashLetterHeader.DestinationRoutingNumber)
						{
							analyzeContext.LogObjectAnalyzeError(this, LogMessage.BadDestination, false);
							m_myState.Set(eObjectState.Error);
						}

						if (((Record20)bun.Header).ECEInstitutionRoutingNumber != this.CashLetterHeader.ECEInstitutionRoutingNumber)
						{
							analyzeContext.LogObjectAnalyzeError(this, LogMessage.BadECE, false);
							m_myState.Set(eObjectState.Error);
						}

						int sequenceNumber;
						int.TryParse(((Record20)bun.Header).BundleSequenceNumber, out sequenceNumber);
						if (bun.Index != sequenceNumber)
						{
							analyzeContext.LogObjectAnalyzeError(this, LogMessage.BadBundleSequence, false);
							bun.AnalyzeState = eObjectState.Error;
						}
					}
				}
			}
			else if (Standards.IsUCD(StandardsLevel))
			{
				{
					// Holds only the last offending component found in the loop, so at most one
					// BadRecord error is logged, however many components break the rule.
					x9Obj throwObj = null;

					string recordTypeIndicator = CashLetterHeader.CashLetterRecordTypeIndicator;
					ArrayList bundleKeys = new ArrayList();

					foreach (x9EnumerableObject eObj in this.components)
					{
						x9Obj tst = eObj as x9Obj;
						if (tst != null)
						{
							// With indicator "I" an account-totals component is not allowed. With
							// "N", any component that is an x9Obj but not account totals is
							// flagged, bundles included. Other indicator values are not checked.
							switch (recordTypeIndicator)
							{
								case "I":
								{
									x9AccountTotals rec = eObj as x9AccountTotals;
									if (rec != null)
									{
										throwObj = tst;
									}
									break;
								}

								case "N":
								{
									x9AccountTotals rec = eObj as x9AccountTotals;
									if (rec == null)
									{
										throwObj = tst;
									}
									break;
								}
							}

							if (this.StandardsLevel == StandardsVersion.UCD)
							{
								x9Bundle bun = eObj as x9Bundle;
								if (bun != null)
								{
									// ID plus sequence number must be unique among bundles. A key
									// that is blank after trimming is skipped, so bundles with no
									// ID or sequence never clash.
									string key = bun.ID + bun.SequenceNumber;
									if (key.Trim().Length > 0)
									{
										if (bundleKeys.Contains(key))
										{
											analyzeContext.LogObjectAnalyzeError(bun, LogMessage.NonUniqueIDSeq, false);
											bun.AnalyzeState = eObjectState.Error;
										}
										else 
										{
											bundleKeys.Add(key);
										}
									}
	
								}
							}
						}
					}

					if (throwObj != null)
					{
						analyzeContext.LogObjectAnalyzeError(throwObj, LogMessage.BadRecord, false);
						throwObj.AnalyzeState = eObjectState.Error;
					}
				}
			}

			// Account-total (40/41) records are accepted only when the header collection type
			// parses as 10. An unparsable type reads as -1 and fails this check.
			if (this.AccountTotalRecords.Count > 0 && this.CollectionType != 10)
			{
				analyzeContext.LogObjectAnalyzeError(this, LogMessage.AccountTotal, false);
				m_myState.Set(eObjectState.Error);
			}
		}

		public override void ReIndex(ParseContext pc)
		{
			// Only items and bundles are re-indexed below. Boxes, account totals and plain records
			// keep their indexes.
			this.Index = pc.CashLetterIndex;
			foreach (x9EnumerableObject eObj in components)
			{
				x9Item it = eObj as x9Item;
				if (it != null)
				{
					it.ReIndex(pc);
				}
				else
				{
					x9Bundle bun = eObj as x9Bundle;
					if (bun != null)
					{
						bun.ReIndex(pc);
					}
				}
			}
		}

		public override void Delete(x9EnumerableObject eObj)
		{
			base.Delete (eObj);
		}

		public override void Parse(RecordArrayList recList, ref int idx, ArrayList itemList, ParseContext parseContext)
		{			
			AccountTotalRecords = new ArrayList();
			RoutingNumberSummaries = new ArrayList();

			CashLetterHeader = (Record10)recList[idx++];
			components.Add(CashLetterHeader);

			// Sets the currency code on the x9File type rather than on one instance, so every
			// later amount display uses "CDN", including those of other cash letters.
			if (CashLetterHeader.FedWorkType == "91")
			{
				x9File.Currency = "CDN";
			}

			BaseRecord record;

			bool rollback = false;

			try
			{
				// idx is shared with the child parsers, which advance it past what they consume.
				// The loop ends after a 90 record, or when the list runs out.
				while (!rollback && idx < recList.Count)
				{
					record = recList[idx];
					
					switch (record.RecordNumber)
					{
						case 20: 
							m_bundleCount.CalculatedValue += 1;
							x9Bundle bundle = new x9Bundle(this, 
								parseContext.BundleIndex, StandardsLevel);
							components.Add(bundle);
							// Collection types above 2 mark the bundle as not forward. An
							// unparsable type (-1) leaves the bundle forward.
							if (this.CollectionType > 2)
							{
								bundle.IsForward = false;
							}
							bundle.Parse(recList, ref idx, itemList, parseContext);

							m_itemCount.CalculatedValue += bundle.ItemCount.CalculatedValue;
							m_imageCount.CalculatedValue += bundle.ImageCount.CalculatedValue;
							m_totalAmount.CalculatedValue += bundle.TotalAmount.CalculatedValue;
							m_debitItems.CalculatedValue += bundle.DebitItems.CalculatedValue;
							m_debitAmount.CalculatedValue += bundle.DebitAmount.CalculatedValue;
							m_creditItems.CalculatedValue += bundle.CreditItems.CalculatedValue;
							m_creditAmount.CalculatedValue += bundle.CreditAmount.CalculatedValue;

							break;

						// A detail record with no open bundle gets a generated 20 record inserted
						// at idx without advancing. The next pass then reads that 20 and parses a
						// bundle that takes in the stray record.
						case 25: //folowing records invalid....
						case 26: //folowing records invalid....
						case 27: //folowing records invalid....
						case 28: //folowing records invalid....
						case 31: //folowing records invalid....
						case 32: //folowing records invalid....
						case 33: //folowing records invalid....
						case 34: //folowing records invalid....
						case 35: //folowing records invalid....
						case 50: //folowing records invalid....
						case 52: //folowing records invalid....
						case 54: //folowing records invalid....
						case 66: //folowing records invalid....
						{
							record = BaseRecord.GetRecord("20", StandardsLevel, true);
							recList.Insert(idx, record);

							parseContext.LogParseError(this, record, 0, LogMessage.MissingRecord, false);
							parseContext.TotalRecords += 1;

							break;
						}
						case 40: 
						case 41: 
							x9AccountTotals atrec = new x9AccountTotals(this, StandardsLevel);
							components.Add(atrec);
							AccountTotalRecords.Add(atrec);
							atrec.Parse(recList, ref idx, itemList, parseContext);
							break;

						case 61:
							// A 61 record counts as one item whether it is a credit or a debit. A
							// usage indicator of 9 counts it on the debit side and in the total
							// amount; any other value counts it as a credit, outside the total
							// amount.
							m_itemCount.CalculatedValue += 1;
							x9CreditItem citem = new x9CreditItem(this, parseContext, StandardsLevel);
							components.Add(citem);

							citem.Parse(recList, ref idx, itemList, parseContext);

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

							// record still holds the 61 record read at the top of the pass,
							// because the credit item's parse does not reassign it.
							if (!record.IsPartOfSpec)
							{
								parseContext.LogParseError(this, record, 0, LogMessage.UnsupportedRecordType, false);
							}
							
							break;
						case 75:
							x9Box box = new x9Box(this, parseContext.BoxIndex, StandardsLevel);

							int startBun = 0;
							int cntBun = 0;

							// Walks back from the end to count the trailing run of bundles,
							// stopping at the first non-bundle. With components [header, bunA,
							// bunB], cntBun becomes 2 and startBun becomes 0.
							for (int i = components.Count-1; i >= 0; i--)
							{
								x9Bundle bun = components[i] as x9Bundle;
								if (bun == null)
								{
									startBun = i;
									break;
								}
								else 
								{
									cntBun++;
								}								
							}

							// Moves the trailing bundles into the box, then removes the same range
							// from components: RemoveRange(1, 2) in the example leaves [header].
							// The box is appended after it.
							for (int i = startBun; i < components.Count; i++)
							{
								x9Bundle bun = components[i] as x9Bundle;
								if (bun != null)
								{
									box.Add(bun);
								}
							}

							components.RemoveRange(startBun + 1, cntBun);

							 // Boxed bundles are no longer counted directly. The box checks their
							 // number against its own bundle count field (field 3).
							 m_bundleCount.CalculatedValue -= cntBun;

							box.BoxSummary = record;
							if (box.BundleCount.Value != cntBun)
							{
								parseContext.LogParseError(box, record, 3, LogMessage.InvalidBox, false);
							}

							components.Add(box);
							// The 75 record becomes the box summary and is not added to components
							// itself, so idx is advanced here.
							idx++;
							break;

						case 85:
							RoutingNumberSummaries.Add(record);
							components.Add(record);
							idx++;
							break;

						case 90: //break on EOF
							this.CashLetterControl = (Record90)record;
							components.Add(record);
							rollback = true;
							idx++;
							break;

						// A 10 or 99 record means the control record is missing. A generated 90
						// record is inserted at idx, so the next pass closes the cash letter and
						// leaves the 10 or 99 record for the caller.
						case 10: //special case -- next CashLetter found - bail time
						case 99: //special case -- End of File - bail time
							record = BaseRecord.GetRecord("90", StandardsLevel, true);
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
			}
			catch (Exception e)
			{
				// After an exception the partial cash letter is kept. If no control was reached,
				// the block below still supplies one.
				Log.LogException(e);
			}

			// Happens when the records run out with no 90 record. The generated control goes at
			// the end of recList, and idx is advanced over it.
			if (this.CashLetterControl == null)
			{
				this.CashLetterControl = (Record90)BaseRecord.GetRecord("90", StandardsLevel, true);
				components.Add(CashLetterControl);

				recList.Add(CashLetterControl);

				parseContext.LogParseError(this, this.CashLetterControl, 0, LogMessage.MissingRecord, false);
				parseContext.TotalRecords += 1;
				
				idx++;
			}
			// Binds each computed total to its control field, so IsValid can compare the two and
			// Update can write the computed value into the field.
			m_bundleCount.Field = CashLetterControl.BundleCountField;
			m_itemCount.Field = CashLetterControl.ItemsWithinCashLetterCountField;
			m_imageCount.Field = CashLetterControl.ImagesWithinCashLetterCountField;
			m_totalAmount.Field = CashLetterControl.CashLetterTotalAmountField;
			m_debitItems.Field = CashLetterControl.CashLetterDebitItemCountField;
			m_debitAmount.Field = CashLetterControl.CashLetterDebitTotalAmountField;
			m_creditItems.Field = CashLetterControl.CashLetterCreditItemCountField;
			m_creditAmount.Field = CashLetterControl.CashLetterCreditTotalAmountField;

			// A generated control has no values of its own, so it is filled from the computed
			// totals.
			if (CashLetterControl.IsGenerated)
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
				// The change cascades to children. Child credit items report their own counts and
				// amounts through ModifyTotals on this cash letter.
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

					x9File parent = (x9File)Parent;
					if (parent != null)
					{
						// The record count moves by the header and control records plus one for
						// each 85 routing summary: deleting a letter with one 85 gives -3.
						int factor = (isDeleted) ? (-1) : 1;

						parent.ModifyTotals(factor, 
							0, 
							0, 
							0, 
							0, 
							0, 
							0,
							0,
							(2+RoutingNumberSummaries.Count)*factor);
					}
				}
			}
		}

		/// <summary>
		/// Simple mechanism to identify what is selected
		/// </summary>
		public override string Name
		{
			get 
			{
				return string.Format("Cash Letter {0} - {1} ",Index.ToString(),this.CashLetterHeader.CashLetterID.Trim());
			}
		}
		
		public override bool IsModified
		{
			get { 
				// Reports modified when this object, the header, any x9Obj child or the control
				// record is modified, checked in that order.
				if (base.IsModified)
				{
					return true;
				}
				else if (this.CashLetterHeader != null && this.CashLetterHeader.IsModified)
				{
					return true;
				}
				else
				{
					foreach (x9EnumerableObject child in components)
					{
						x9Obj chld = child as x9Obj;
						if (chld != null && chld.IsModified)
						{
							return true;
						}
					}

					if (this.CashLetterControl != null && this.CashLetterControl.IsModified)
					{
						return true;
					}
				}
				return false;
			}
		}

		private void UpdateTotals()
		{
			foreach (x9Value fld in this.calculatedFields)
			{
				// Only totals that no longer match their control field are rewritten. Each rewrite
				// marks both this cash letter and the control record dirty, so both get written
				// again.
				if (!fld.IsValid)
				{
					this.IsDirty = true;
					this.CashLetterControl.IsDirty = true;
					fld.Update();
				}
			}
		}

		public override void Write(MyBinaryWriter wrt, Stream fsRead, SaveContext saveContext)
		{
			// Writes nothing for a deleted cash letter. When only the selection is saved, it also
			// writes nothing unless the letter or one of its children is selected.
			if (this.IsDeleted || ((saveContext.OnlySelected && !IsSelected) && !HasSelectedChildren))
			{
				return;
			}

			// Totals are refreshed before base.Write, so the control record is written with
			// corrected values.
			if (saveContext.UpdateTotals)
			{
				UpdateTotals();
			}


			base.Write(wrt, fsRead, saveContext);
		}

		public override bool IsSelected
		{
			// Ignored while the cash letter is deleted. Otherwise the selection is passed to every
			// x9Obj child.
			set { if (!this.IsDeleted) { base.IsSelected = value;
												  foreach (x9EnumerableObject child in components)
												  {
													  x9Obj chld = child as x9Obj;
													  if (chld != null)
													  {
														  chld.IsSelected = value;
													  }
												  }
											  }
						
			}
		}

		public override bool HasSelectedChildren
		{
			get
			{
				if (!this.IsDeleted)
				{
					foreach (x9EnumerableObject child in components)
					{
						x9Obj chld = child as x9Obj;
						// Looks through children recursively, so an item selected inside a bundle
						// makes this property true.
						if (chld != null && (chld.IsSelected || chld.HasSelectedChildren))
						{
							return true;
						}									 
					}
				}
                return false;
			}
		}

		public override int SelectedItems
		{
			get
			{
				int ret = 0;
				if (!this.IsDeleted)
				{
					foreach (x9EnumerableObject child in components)
					{
						// Counts selected credit items held directly, plus each bundle's own count
						// of selected items. Items inside boxes are not counted.
						x9CreditItem it = child as x9CreditItem;
						if (it != null && it.IsSelected)
						{
							ret++;
						}
						else
						{
							x9Bundle chld = child as x9Bundle;
							if (chld != null)
							{
								ret += chld.SelectedItems;
							}
						}									 
					}
				}
				return ret;
			}
		}

		public override void ModifyTotals(int cashLetters, int bundles, int creditItems, long creditAmount, 
			int debitItems, long debitAmount, long micrAmount, int images, int records)
		{
			// Moves the item count by credit plus debit items, but moves the total amount by the
			// debit amount alone. The cash-letter count is sent to the file as 0, and the file
			// receives the same deltas.
			m_bundleCount.CalculatedValue += bundles;
			m_creditItems.CalculatedValue += creditItems;
			m_creditAmount.CalculatedValue += creditAmount;
			m_debitItems.CalculatedValue += debitItems;
			m_debitAmount.CalculatedValue += debitAmount;
			m_totalAmount.CalculatedValue += debitAmount;
			m_itemCount.CalculatedValue += (creditItems + debitItems);
			m_imageCount.CalculatedValue += images;

			x9File parent = (x9File)Parent;
			if (parent != null)
			{
				parent.ModifyTotals(0, 
					bundles, 
					creditItems, 
					creditAmount, 
					debitItems, 
					debitAmount, 
					micrAmount,
					images,
					records);
			}
		}

		public override void CheckTotals(AnalyzeContext analyzeContext)
		{
			bool ret = true;
			if (!this.IsDeleted)
			{
				Record90 rec = (Record90)Control;
				foreach (x9Value field in this.calculatedFields)
				{
					// Each total that does not match marks its control field as an error and logs
					// it with the field's position and the computed text. Any mismatch also marks
					// the whole control record as an error.
					if (!field.IsValid)
					{
						field.Field.AnalyzeState = eObjectState.Error;
						analyzeContext.LogObjectAnalyzeError(
							this, 
							rec, rec.FieldIndex(field.Field), 
							field.LogMessage, 
							field.CalculatedText,
							false);
						ret = false;
					}
				}
				if (!ret)
				{
					Control.AnalyzeState = eObjectState.Error;
				}
			}
		}

		public bool ExecutePickItem(AnalyzeContext analyzeContext, ref int bundle, ref int item, long code, bool useAbsolute)
		{
			bool ret = false;
			int saveBundle = bundle;
			// bundle and item are 1-based counters taken down as matching children are passed. A
			// bundle value of 0 picks from credit items held directly; otherwise item is counted
			// within the chosen bundle.
			if (bundle == 0)
			{
				foreach (x9EnumerableObject child in components)
				{
					x9CreditItem chld = child as x9CreditItem;
					if (chld != null)
					{
						// If the count runs out first, for example item 3 with only two credit
						// items, item is left at 1 and false is returned, so the caller can go on
						// counting in the next cash letter.
						if (--item == 0)
						{
							ret = chld.ExecutePickItem(analyzeContext, code);
							break;
						}
					}
				}
			}
			else
			{
				foreach (x9EnumerableObject child in components)
				{
					x9Bundle chld = child as x9Bundle;
					if (chld != null)
					{
						if (--bundle == 0)
						{
							ret = chld.ExecutePickItem(analyzeContext, ref item, code, useAbsolute);
							break;
						}
					}
				}
			}
			// With useAbsolute, bundle keeps the amount it was taken down by for the caller.
			// Otherwise it is restored, but item stays decremented either way.
			if (!useAbsolute)
			{
				bundle = saveBundle;
			}
			return ret;
		}
	}
}
