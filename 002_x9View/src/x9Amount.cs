using System;

namespace x9View
{
	/// <summary>
	/// A calculated amount in cents, such as a bundle's total amount.
	/// </summary>
	public class x9Amount : x9Value
	{
		private long m_calculatedValue = 0;

		public x9Amount(LogMessage logMessage) : base(logMessage)
		{
		}

		public long CalculatedValue
		{
			get { return m_calculatedValue; }
			set { m_calculatedValue = value; }
		}

		protected override long CalculatedLong
		{
			get { return m_calculatedValue; }
		}
	}
}
