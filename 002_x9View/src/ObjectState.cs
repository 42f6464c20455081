namespace x9View
{
	public class ObjectState
	{
		private eObjectState m_defaultState;
		private eObjectState m_state;

		public ObjectState(ObjectState r)
		{
			m_defaultState = r.m_defaultState;
			m_state = r.m_state;
		}

		/// <summary>
		/// Starts as Valid regardless of defaultState; defaultState is applied only by Reset.
		/// </summary>
		public ObjectState(eObjectState defaultState)
		{
			m_state = eObjectState.Valid;
			m_defaultState = defaultState;
		}

		public void Reset()
		{
			m_state = m_defaultState;
		}

		public static implicit operator eObjectState(ObjectState s)
		{
			return s.m_state;
		}

		/// <summary>
		/// The state only moves toward worse: Undefined or Valid accept any new state, Warning can
		/// only become Error, and Error never changes. Reset is the only way back.
		/// </summary>
		public void Set(eObjectState newState)
		{
			if ((m_state == eObjectState.Undefined) ||
				(m_state == eObjectState.Valid))
				m_state = newState;
			else if ((m_state == eObjectState.Warning) &&
				(newState == eObjectState.Error))
				m_state = newState;
		}
	}
}
