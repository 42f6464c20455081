using System;

namespace x9View
{
	/// <summary>
	/// A total calculated while the file is parsed, bound to the control record field that states
	/// it, so the two can be compared.
	/// </summary>
	public abstract class x9Value
	{
		private FieldData m_field = null;
		private LogMessage m_logMessage;
		private bool m_doValidation = true;

		protected x9Value(LogMessage logMessage)
		{
			m_logMessage = logMessage;
		}

		/// <summary>
		/// The control record field holding the stated value; null when the layout has no such field.
		/// </summary>
		public FieldData Field
		{
			get { return m_field; }
			set { m_field = value; }
		}

		/// <summary>
		/// The message logged when the calculated and the stated value disagree.
		/// </summary>
		public LogMessage LogMessage
		{
			get { return m_logMessage; }
		}

		public bool DoValidation
		{
			get { return m_doValidation; }
			set { m_doValidation = value; }
		}

		/// <summary>
		/// True when the field states the calculated value, when validation is off, or when there is
		/// no field to compare with.
		/// </summary>
		public bool IsValid
		{
			get
			{
				if (!m_doValidation || m_field == null)
				{
					return true;
				}

				long stated;
				return long.TryParse(m_field.Text.Trim(), out stated) && stated == CalculatedLong;
			}
		}

		public string CalculatedText
		{
			get { return CalculatedLong.ToString(); }
		}

		/// <summary>
		/// Writes the calculated value into the field, zero filled to the field's width.
		/// </summary>
		public void Update()
		{
			if (m_field != null)
			{
				m_field.Text = CalculatedLong.ToString().PadLeft(m_field.Text.Length, '0');
			}
		}

		protected abstract long CalculatedLong { get; }

		/// <summary>
		/// The field's value; 0 when there is no field or its text is not a number.
		/// </summary>
		protected long StatedLong
		{
			get
			{
				long ret = 0;
				if (m_field != null && !long.TryParse(m_field.Text.Trim(), out ret))
				{
					ret = 0;
				}
				return ret;
			}
		}
	}
}
