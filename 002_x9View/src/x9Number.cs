using System;

namespace x9View
{
	/// <summary>
	/// A calculated count, such as the items in a bundle.
	/// </summary>
	public class x9Number : x9Value
	{
		private int m_calculatedValue = 0;

		public x9Number(LogMessage logMessage) : base(logMessage)
		{
		}

		public int CalculatedValue
		{
			get { return m_calculatedValue; }
			set { m_calculatedValue = value; }
		}

		/// <summary>
		/// The count stated in the control record.
		/// </summary>
		public int Value
		{
			get { return (int)StatedLong; }
		}

		protected override long CalculatedLong
		{
			get { return m_calculatedValue; }
		}
	}
}
