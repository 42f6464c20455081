using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;

namespace x9View
{
	/// <summary>
	/// Base of the objects of an X9 file (file, cash letter, bundle, item...). Its components hold
	/// its records and child objects in file order; its calculated totals are checked against its
	/// control record.
	/// </summary>
	public class x9Obj : x9EnumerableObject
	{
		protected List<x9EnumerableObject> components = new List<x9EnumerableObject>();
		protected List<x9Value> calculatedFields = new List<x9Value>();
		protected ObjectState m_myState = new ObjectState(eObjectState.Valid);
		protected bool isDeleted = false;

		private x9Obj m_parent;
		private StandardsVersion m_standardsLevel;
		private int m_index = 0;
		private BaseRecord m_header = null;
		private bool m_isDirty = false;
		private bool m_isSelected = false;

		public x9Obj(x9Obj parent, StandardsVersion _versionToUse)
		{
			m_parent = parent;
			m_standardsLevel = _versionToUse;
		}

		/// <summary>
		/// 1-based position among the objects of its kind.
		/// </summary>
		public int Index
		{
			get { return m_index; }
			protected set { m_index = value; }
		}

		public StandardsVersion StandardsLevel
		{
			get { return m_standardsLevel; }
		}

		public x9Obj Parent
		{
			get { return m_parent; }
			internal set { m_parent = value; }
		}

		public eObjectState AnalyzeState
		{
			get { return m_myState; }
			set { m_myState.Set(value); }
		}

		public bool IsDirty
		{
			get { return m_isDirty; }
			set { m_isDirty = value; }
		}

		public virtual bool IsRemovable
		{
			get { return false; }
		}

		/// <summary>
		/// The record that opens the object.
		/// </summary>
		public virtual BaseRecord Header
		{
			get { return m_header; }
			set { m_header = value; }
		}

		/// <summary>
		/// The record that states the object's totals; null when it has none.
		/// </summary>
		public virtual BaseRecord Control
		{
			get { return null; }
		}

		public virtual bool IsActionable
		{
			get { return false; }
		}

		public virtual x9CashLetter CashLetter
		{
			get { return (m_parent != null) ? m_parent.CashLetter : null; }
		}

		public virtual string Name
		{
			get { return ""; }
		}

		/// <summary>
		/// True when the object was changed, deleted or restored, or one of its records or children
		/// was modified.
		/// </summary>
		public virtual bool IsModified
		{
			get
			{
				if (m_isDirty || isDeleted)
				{
					return true;
				}
				BaseRecord head = Header;
				if (head != null && !components.Contains(head) && head.IsModified)
				{
					return true;
				}
				foreach (x9EnumerableObject eObj in components)
				{
					BaseRecord rec = eObj as BaseRecord;
					x9Obj chld = eObj as x9Obj;
					if ((rec != null && rec.IsModified) || (chld != null && chld.IsModified))
					{
						return true;
					}
				}
				return false;
			}
		}

		public virtual bool IsDeleted
		{
			get { return isDeleted; }
			set { isDeleted = value; }
		}

		/// <summary>
		/// Selection spreads to every child object. A deleted object ignores selection changes.
		/// </summary>
		public virtual bool IsSelected
		{
			get { return m_isSelected; }
			set
			{
				if (!this.IsDeleted)
				{
					m_isSelected = value;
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

		public virtual bool HasSelectedChildren
		{
			get
			{
				if (!this.IsDeleted)
				{
					foreach (x9EnumerableObject child in components)
					{
						x9Obj chld = child as x9Obj;
						if (chld != null && (chld.IsSelected || chld.HasSelectedChildren))
						{
							return true;
						}
					}
				}
				return false;
			}
		}

		/// <summary>
		/// The number of selected items in the object.
		/// </summary>
		public virtual int SelectedItems
		{
			get
			{
				int ret = 0;
				if (!this.IsDeleted)
				{
					foreach (x9EnumerableObject child in components)
					{
						x9Item it = child as x9Item;
						if (it != null)
						{
							if (it.IsSelected)
							{
								ret++;
							}
						}
						else
						{
							x9Obj chld = child as x9Obj;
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

		/// <summary>
		/// Validates the object's records and, with doChildren, analyzes its children that are not
		/// deleted; then checks its totals.
		/// </summary>
		public virtual void Analyze(AnalyzeContext analyzeContext, bool doChildren)
		{
			m_myState.Reset();
			analyzeContext.CurrentObject = this;

			// An item keeps its detail record outside its components.
			BaseRecord head = Header;
			if (head != null && !components.Contains(head))
			{
				head.Analyze(analyzeContext);
			}

			foreach (x9EnumerableObject eObj in components)
			{
				BaseRecord rec = eObj as BaseRecord;
				if (rec != null)
				{
					rec.Analyze(analyzeContext);
				}
				else
				{
					x9Obj chld = eObj as x9Obj;
					if (doChildren && chld != null && !chld.IsDeleted)
					{
						chld.Analyze(analyzeContext, true);
						analyzeContext.CurrentObject = this;
					}
				}
			}

			CheckTotals(analyzeContext);
		}

		/// <summary>
		/// Renumbers the child objects from the context's counters.
		/// </summary>
		public virtual void ReIndex(ParseContext pc)
		{
			foreach (x9EnumerableObject eObj in components)
			{
				x9Obj chld = eObj as x9Obj;
				if (chld != null)
				{
					chld.ReIndex(pc);
				}
			}
		}

		/// <summary>
		/// Marks a child object deleted; a record is taken out of the components.
		/// </summary>
		public virtual void Delete(x9EnumerableObject eObj)
		{
			x9Obj chld = eObj as x9Obj;
			if (chld != null)
			{
				chld.IsDeleted = true;
			}
			else if (components.Remove(eObj))
			{
				this.IsDirty = true;
				ModifyTotals(0, 0, 0, 0, 0, 0, 0, 0, -1);
			}
		}

		/// <summary>
		/// Takes the object's records from recList starting at idx and leaves idx past them.
		/// </summary>
		public virtual void Parse(RecordArrayList recList, ref int idx, ArrayList itemList, ParseContext parseContext)
		{
			components.Add(recList[idx++]);
		}

		/// <summary>
		/// Writes the object's records and children in file order.
		/// </summary>
		public virtual void Write(MyBinaryWriter wrt, Stream fsRead, SaveContext saveContext)
		{
			BaseRecord head = Header;
			if (head != null && !components.Contains(head))
			{
				wrt.WriteRecord(head, fsRead);
			}

			foreach (x9EnumerableObject eObj in components)
			{
				BaseRecord rec = eObj as BaseRecord;
				if (rec != null)
				{
					wrt.WriteRecord(rec, fsRead);
				}
				else
				{
					x9Obj chld = eObj as x9Obj;
					if (chld != null)
					{
						chld.Write(wrt, fsRead, saveContext);
					}
				}
			}
		}

		/// <summary>
		/// Applies changes of the counts and amounts (after a delete, restore or update) and passes
		/// them to the parent.
		/// </summary>
		public virtual void ModifyTotals(int cashLetters, int bundles, int creditItems, long creditAmount,
			int debitItems, long debitAmount, long micrAmount, int images, int records)
		{
			if (m_parent != null)
			{
				m_parent.ModifyTotals(cashLetters, bundles, creditItems, creditAmount, debitItems, debitAmount, micrAmount, images, records);
			}
		}

		/// <summary>
		/// Logs each calculated total that its control field does not state.
		/// </summary>
		public virtual void CheckTotals(AnalyzeContext analyzeContext)
		{
			if (!this.IsDeleted)
			{
				foreach (x9Value field in this.calculatedFields)
				{
					if (!field.IsValid)
					{
						BaseRecord rec = field.Field.Parent;
						field.Field.AnalyzeState = eObjectState.Error;
						rec.AnalyzeState = eObjectState.Error;
						analyzeContext.LogObjectAnalyzeError(this, rec, rec.FieldIndex(field.Field),
							field.LogMessage, field.CalculatedText, false);
					}
				}
			}
		}

		/// <summary>
		/// The number of records among the components, and the header when it is kept outside them.
		/// </summary>
		protected int OwnRecordCount
		{
			get
			{
				BaseRecord head = Header;
				int ret = (head != null && !components.Contains(head)) ? 1 : 0;
				foreach (x9EnumerableObject eObj in components)
				{
					if (eObj is BaseRecord)
					{
						ret++;
					}
				}
				return ret;
			}
		}

		/// <summary>
		/// yyyyMMdd as a short date; other text is returned as it is.
		/// </summary>
		protected string FormatDate(string date)
		{
			DateTime dt;
			if (date != null && DateTime.TryParseExact(date, "yyyyMMdd", null, System.Globalization.DateTimeStyles.None, out dt))
			{
				return dt.ToShortDateString();
			}
			return date;
		}

		/// <summary>
		/// HHmm as a short time; other text is returned as it is.
		/// </summary>
		protected string FormatTime(string time)
		{
			DateTime dt;
			if (time != null && DateTime.TryParseExact(time, "HHmm", null, System.Globalization.DateTimeStyles.None, out dt))
			{
				return dt.ToShortTimeString();
			}
			return time;
		}
	}
}
