using System;

namespace x9View
{
	/// <summary>
	/// Options of a save.
	/// </summary>
	public class SaveContext
	{
		private bool m_onlySelected = false;
		private bool m_updateTotals = false;

		public SaveContext()
		{
		}

		/// <summary>
		/// Writes only selected objects and the objects that hold them.
		/// </summary>
		public bool OnlySelected
		{
			get { return m_onlySelected; }
			set { m_onlySelected = value; }
		}

		/// <summary>
		/// Rewrites control fields that disagree with the calculated totals.
		/// </summary>
		public bool UpdateTotals
		{
			get { return m_updateTotals; }
			set { m_updateTotals = value; }
		}
	}
}
