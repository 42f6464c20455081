using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;

namespace x9View
{
	/// <summary>
	/// An X9 file: the type 01 header, its cash letters and the type 99 control. It reads the
	/// records of a file, keeps the file open for the image data left in it, and keeps the file
	/// totals that are checked against the 99 record.
	/// </summary>
	public class x9File : x9Obj
	{
		private static string currency = "USD";

		protected x9Number m_cashLetterCount;
		protected x9Number m_recordCount;
		protected x9Number m_itemCount;
		protected x9Amount m_totalAmount;

		private BaseRecord FileHeader = null;
		private Record99 FileControl = null;

		private string m_fileName = null;
		private FileStream m_fileStream = null;
		private bool m_ebcdic = false;
		private ByteOrder m_byteOrder = ByteOrder.Undefined;
		private RecordArrayList m_records = null;
		private Dictionary<BaseRecord, int> m_positions = null;
		private ArrayList m_items = new ArrayList();

		public x9File(StandardsVersion _versionToUse) : base(null, _versionToUse)
		{
			m_cashLetterCount = new x9Number(LogMessage.CalculatedValue_CashLettersInFile);
			this.calculatedFields.Add(m_cashLetterCount);

			m_recordCount = new x9Number(LogMessage.CalculatedValue_RecordsInFile);
			this.calculatedFields.Add(m_recordCount);

			m_itemCount = new x9Number(LogMessage.CalculatedValue_ItemsInFile);
			this.calculatedFields.Add(m_itemCount);

			m_totalAmount = new x9Amount(LogMessage.CalculatedValue_TotalAmountInFile);
			this.calculatedFields.Add(m_totalAmount);
		}

		/// <summary>
		/// The currency label shown after amounts; a cash letter with Fed work type 91 sets "CDN".
		/// </summary>
		public static string Currency
		{
			get { return currency; }
			set { currency = value; }
		}

		/// <summary>
		/// False: the file is read from a local path.
		/// </summary>
		public bool IsServer
		{
			get { return false; }
		}

		/// <summary>
		/// The open file, from which image data is read.
		/// </summary>
		public FileStream FileStream
		{
			get { return m_fileStream; }
		}

		public string FileName
		{
			get { return m_fileName; }
		}

		public x9Number CashLetterCount { get { return m_cashLetterCount; } }
		public x9Number RecordCount { get { return m_recordCount; } }
		public x9Number ItemCount { get { return m_itemCount; } }
		public x9Amount TotalAmount { get { return m_totalAmount; } }

		/// <summary>
		/// Every item and credit item of the file in file order.
		/// </summary>
		public ArrayList Items
		{
			get { return m_items; }
		}

		public x9CashLetter[] CashLetters
		{
			get
			{
				ArrayList retList = new ArrayList();
				foreach (x9EnumerableObject eObj in components)
				{
					x9CashLetter cl = eObj as x9CashLetter;
					if (cl != null)
					{
						retList.Add(cl);
					}
				}

				x9CashLetter[] ret = new x9CashLetter[retList.Count];
				retList.CopyTo(ret);

				return ret;
			}
		}

		public override BaseRecord Header
		{
			get { return this.FileHeader; }
		}

		public override BaseRecord Control
		{
			get { return this.FileControl; }
		}

		public override string Name
		{
			get { return Path.GetFileName(m_fileName); }
		}

		/// <summary>
		/// Opens the file, reads its records and parses them; parse errors go to parseContext.
		/// The file stays open until Close.
		/// </summary>
		public void Open(string fileName, ParseContext parseContext)
		{
			m_fileName = fileName;
			m_fileStream = new FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.Read);

			Currency = "USD";

			m_records = ReadRecords(parseContext);
			parseContext.TotalRecords = m_records.Count;

			int idx = 0;
			Parse(m_records, ref idx, m_items, parseContext);

			m_positions = new Dictionary<BaseRecord, int>();
			for (int i = 0; i < m_records.Count; i++)
			{
				m_positions[m_records[i]] = i + 1;
			}
		}

		public void Close()
		{
			if (m_fileStream != null)
			{
				m_fileStream.Close();
				m_fileStream = null;
			}
		}

		/// <summary>
		/// Writes the file to fileName in its code page, as saveContext says.
		/// </summary>
		public void Save(string fileName, SaveContext saveContext)
		{
			// Not FileMode.Create: Mono truncates before it refuses a file that is open, such as this
			// one; the file is emptied only once it could be opened.
			using (FileStream fs = new FileStream(fileName, FileMode.OpenOrCreate, FileAccess.Write, FileShare.None))
			{
				fs.SetLength(0);
				MyBinaryWriter wrt = new MyBinaryWriter(fs, m_ebcdic);
				Write(wrt, m_fileStream, saveContext);
				wrt.Flush();
			}
		}

		/// <summary>
		/// Reads every record: a 4-byte length (big-endian, or little-endian when the first length
		/// only reads so), then the record in the code page its 01 record shows.
		/// </summary>
		private RecordArrayList ReadRecords(ParseContext parseContext)
		{
			RecordArrayList recList = new RecordArrayList();
			long fileLength = m_fileStream.Length;
			byte[] lenBytes = new byte[4];
			long pos = 0;

			while (pos + 4 <= fileLength)
			{
				m_fileStream.Position = pos;
				ReadFully(lenBytes, 4);

				long lenBig = ((long)lenBytes[0] << 24) | ((long)lenBytes[1] << 16) | ((long)lenBytes[2] << 8) | lenBytes[3];
				long lenLittle = ((long)lenBytes[3] << 24) | ((long)lenBytes[2] << 16) | ((long)lenBytes[1] << 8) | lenBytes[0];
				if (m_byteOrder == ByteOrder.Undefined)
				{
					m_byteOrder = (lenBig > 0 && pos + 4 + lenBig <= fileLength) ? ByteOrder.Big : ByteOrder.Little;
				}
				long len = (m_byteOrder == ByteOrder.Big) ? lenBig : lenLittle;

				if (len <= 0 || pos + 4 + len > fileLength)
				{
					parseContext.LogParseError(this, null, 0, LogMessage.EOF, false);
					break;
				}

				byte[] data = new byte[len];
				ReadFully(data, (int)len);

				if (recList.Count == 0)
				{
					// "01" reads F0 F1 in EBCDIC.
					m_ebcdic = (data[0] >= 0xF0 && data[0] <= 0xF9);
				}

				BaseRecord rec = BaseRecord.GetRecord(RecordType(data), StandardsLevel, false);
				rec.Load(data, m_ebcdic, pos + 4, this);
				recList.Add(rec);

				pos += 4 + len;
			}

			return recList;
		}

		private void ReadFully(byte[] buffer, int count)
		{
			int done = 0;
			while (done < count)
			{
				int n = m_fileStream.Read(buffer, done, count - done);
				if (n <= 0)
				{
					throw new EndOfStreamException();
				}
				done += n;
			}
		}

		/// <summary>
		/// The record type: its first two characters.
		/// </summary>
		private string RecordType(byte[] data)
		{
			char[] type = new char[2];
			for (int i = 0; i < 2; i++)
			{
				int b = (i < data.Length) ? (int)data[i] : ' ';
				if (m_ebcdic)
				{
					b = (b >= 0xF0 && b <= 0xF9) ? '0' + (b - 0xF0) : '?';
				}
				type[i] = (char)b;
			}
			return new string(type);
		}

		public override void Parse(RecordArrayList recList, ref int idx, ArrayList itemList, ParseContext parseContext)
		{
			BaseRecord record;

			if (idx < recList.Count && recList[idx].RecordNumber == 1)
			{
				FileHeader = recList[idx++];
			}
			else
			{
				FileHeader = BaseRecord.GetRecord("01", StandardsLevel, true);
				recList.Insert(idx++, FileHeader);

				parseContext.LogParseError(this, FileHeader, 0, LogMessage.MissingRecord, false);
				parseContext.TotalRecords += 1;
			}
			components.Add(FileHeader);

			bool rollback = false;

			while (!rollback && idx < recList.Count)
			{
				record = recList[idx];

				switch (record.RecordNumber)
				{
					case 10:
						m_cashLetterCount.CalculatedValue += 1;
						x9CashLetter cl = new x9CashLetter(this, parseContext.CashLetterIndex, StandardsLevel);
						components.Add(cl);
						cl.Parse(recList, ref idx, itemList, parseContext);

						m_itemCount.CalculatedValue += cl.ItemCount.CalculatedValue;
						m_totalAmount.CalculatedValue += cl.TotalAmount.CalculatedValue;
						break;

					// A record of a cash letter came before its 10 record. A generated 10 is
					// inserted without advancing, so the next pass parses it as the missing cash
					// letter.
					case 20:
					case 25:
					case 26:
					case 27:
					case 28:
					case 31:
					case 32:
					case 33:
					case 34:
					case 35:
					case 40:
					case 41:
					case 50:
					case 52:
					case 54:
					case 61:
					case 66:
					case 70:
					case 75:
					case 85:
					case 90:
						record = BaseRecord.GetRecord("10", StandardsLevel, true);
						recList.Insert(idx, record);

						parseContext.LogParseError(this, record, 0, LogMessage.MissingRecord, false);
						parseContext.TotalRecords += 1;
						break;

					case 99:
						this.FileControl = (Record99)record;
						components.Add(record);
						rollback = true;
						idx++;
						break;

					default:
						idx++;
						components.Add(record);
						break;
				}
			}

			// The records ran out before the 99 record: a generated one is appended.
			if (this.FileControl == null)
			{
				this.FileControl = (Record99)BaseRecord.GetRecord("99", StandardsLevel, true);
				components.Add(FileControl);

				recList.Add(FileControl);

				parseContext.LogParseError(this, this.FileControl, 0, LogMessage.MissingRecord, false);
				parseContext.TotalRecords += 1;

				idx++;
			}

			m_recordCount.CalculatedValue = recList.Count;

			m_cashLetterCount.Field = FileControl.CashLetterCountField;
			m_recordCount.Field = FileControl.TotalRecordCountField;
			m_itemCount.Field = FileControl.TotalItemCountField;
			m_totalAmount.Field = FileControl.FileTotalAmountField;

			// A generated control record is filled from the calculated totals.
			if (FileControl.IsGenerated)
			{
				foreach (x9Value fld in this.calculatedFields)
				{
					fld.Update();
				}
			}

			parseContext.RecordsProcessed = idx;
		}

		public override void ModifyTotals(int cashLetters, int bundles, int creditItems, long creditAmount,
			int debitItems, long debitAmount, long micrAmount, int images, int records)
		{
			// The file total amount follows debit amounts only, as the cash letters' do.
			m_cashLetterCount.CalculatedValue += cashLetters;
			m_itemCount.CalculatedValue += (creditItems + debitItems);
			m_totalAmount.CalculatedValue += debitAmount;
			m_recordCount.CalculatedValue += records;
		}

		public override void Write(MyBinaryWriter wrt, Stream fsRead, SaveContext saveContext)
		{
			if (saveContext.UpdateTotals)
			{
				foreach (x9Value fld in this.calculatedFields)
				{
					if (!fld.IsValid)
					{
						this.IsDirty = true;
						this.FileControl.IsDirty = true;
						fld.Update();
					}
				}
			}

			base.Write(wrt, fsRead, saveContext);
		}

		/// <summary>
		/// The record's 1-based position in the file; 0 when it is not found.
		/// </summary>
		internal int RecordPosition(BaseRecord rec)
		{
			int pos = 0;
			if (m_positions != null)
			{
				m_positions.TryGetValue(rec, out pos);
			}
			else if (m_records != null)
			{
				for (int i = 0; i < m_records.Count; i++)
				{
					if (m_records[i] == rec)
					{
						pos = i + 1;
						break;
					}
				}
			}
			return pos;
		}
	}
}
