using System;
using Microsoft.Win32;

namespace x9View
{
	/// <summary>
	/// Settings kept in the registry under HKEY_CURRENT_USER\Software\x9View\keyName
	/// (Mono keeps the registry in files). An int is stored as a number, any other value as its text.
	/// </summary>
	public class AppRegistry
	{
		private string m_keyName;

		public AppRegistry(string keyName)
		{
			m_keyName = "Software\\x9View\\" + keyName;
		}

		/// <summary>
		/// Returns null when the key or the value does not exist.
		/// </summary>
		public object GetValue(string name)
		{
			using (RegistryKey key = Registry.CurrentUser.OpenSubKey(m_keyName))
			{
				return (key == null) ? null : key.GetValue(name);
			}
		}

		/// <summary>
		/// Creates the key when it does not exist yet.
		/// </summary>
		public void SetValue(string name, object value)
		{
			using (RegistryKey key = Registry.CurrentUser.CreateSubKey(m_keyName))
			{
				key.SetValue(name, value);
			}
		}
	}
}
