using System;
using System.IO;
using System.Collections;

namespace x9View
{
	/// <summary>
	/// Box: the bundles that a type 75 box summary record closes. Its bundles are not counted as
	/// the cash letter's bundles; the 75 states how many there are.
	/// </summary>
	public class x9Box : x9Obj
	{
		protected x9Number m_bundleCount;

		public x9Box(x9Obj parent, int _idx, StandardsVersion _versionToUse) : base(parent, _versionToUse)
		{
			Index = _idx;

			m_bundleCount = new x9Number(LogMessage.CalculatedValue_BundlesInBox);
			this.calculatedFields.Add(m_bundleCount);
		}

		public x9Number BundleCount { get { return m_bundleCount; } }

		/// <summary>
		/// The 75 record; it follows the box's bundles and states their count.
		/// </summary>
		public BaseRecord BoxSummary
		{
			set
			{
				Header = value;
				components.Add(value);
				m_bundleCount.Field = ((Record75)value).BoxBundleCountField;
			}
		}

		/// <summary>
		/// Takes the bundle into the box.
		/// </summary>
		public void Add(x9Bundle bundle)
		{
			bundle.Parent = this;
			components.Add(bundle);
			m_bundleCount.CalculatedValue += 1;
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
						int factor = (isDeleted) ? (-1) : 1;
						parent.ModifyTotals(0, 0, 0, 0, 0, 0, 0, 0, OwnRecordCount*factor);
					}
				}
			}
		}

		/// <summary>
		/// Counts the box's bundles and passes the rest up; the cash letter does not count them.
		/// </summary>
		public override void ModifyTotals(int cashLetters, int bundles, int creditItems, long creditAmount,
			int debitItems, long debitAmount, long micrAmount, int images, int records)
		{
			m_bundleCount.CalculatedValue += bundles;

			base.ModifyTotals(cashLetters, 0, creditItems, creditAmount, debitItems, debitAmount, micrAmount, images, records);
		}

		public override void Write(MyBinaryWriter wrt, Stream fsRead, SaveContext saveContext)
		{
			if (this.IsDeleted || ((saveContext.OnlySelected && !IsSelected) && !HasSelectedChildren))
			{
				return;
			}

			if (saveContext.UpdateTotals && !m_bundleCount.IsValid)
			{
				this.IsDirty = true;
				Header.IsDirty = true;
				m_bundleCount.Update();
			}

			base.Write(wrt, fsRead, saveContext);
		}
	}
}
