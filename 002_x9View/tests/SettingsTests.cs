/*
 * Reads app.config, the brand file and its image beside the program, and round-trips window and
 * column layout through the registry. Then starts and stops the debug and file logs. Tests that
 * change shared state undo it in a finally block: the brand file text is restored and the registry
 * key is deleted.
 */
using System;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Microsoft.Win32;
using x9View;
using Xunit;

namespace x9View.Tests
{
	/// <summary>
	/// app.config and the brand file, window and column layout in the registry, and the log.
	/// </summary>
	public class SettingsTests
	{
		[Fact]
		public void AppSettingsAndBrandInfo_ReadAppConfigBrandFileAndResources()
		{
			Assert.Equal("BrandInfo.xml", AppSettings.GetAppSetting("Brand.File"));
			// An absent key returns the default given.
			Assert.Equal(7, AppSettings.GetAppSetting("No.Such.Key", 7));

			var brand = new BrandInfo();
			Assert.Equal("x9View", brand.GetBrandSetting("title", "none"));
			Assert.Equal("X9 image cash letter file viewer", brand.GetBrandSetting("description"));
			// An absent brand key returns null.
			Assert.Null(brand.GetBrandSetting("nosuchkey"));
		}

		[Fact]
		public void BrandImage_IsLoadedFromBesideTheProgram()
		{
			string brandFile = System.IO.Path.Combine(AppSettings.GetAppPath(), "BrandInfo.xml");
			string shipped = System.IO.File.ReadAllText(brandFile);
			try
			{
				using (var bmp = new Bitmap(3, 2))
					bmp.Save(System.IO.Path.Combine(AppSettings.GetAppPath(), "logo.png"), System.Drawing.Imaging.ImageFormat.Png);
				// A 3 by 2 PNG is saved beside the program, and a logo element naming it is added
				// after the title.
				System.IO.File.WriteAllText(brandFile, shipped.Replace("</title>", "</title><logo>logo.png</logo>"));

				Image logo = new BrandInfo().GetBrandSetting("logo", (Image)null);
				Assert.Equal(new Size(3, 2), logo.Size);
			}
			finally
			{
				// The shipped brand text is written back even if the test fails.
				System.IO.File.WriteAllText(brandFile, shipped);
			}
		}

		[Fact]
		public void WindowPositionAndLogColumn_AreReadBackFromTheRegistry()
		{
			// A new key name per run keeps runs apart, and it is deleted under HKCU
			// Software\x9View at the end.
			string key = "Tests" + Guid.NewGuid().ToString("N");
			try
			{
				var pos = new WindowPosition { m_state = FormWindowState.Maximized, m_location = new Point(10, 20), m_size = new Size(300, 200), m_hSep = 5, m_vSep = 6 };
				pos.Write(new AppRegistry(key + "\\Window"));
				var col = new LogColumn(LogColumn.m_guidAmount, 3, "Amount", true, 80, 2, SortOrder.Descending);
				col.Write(new AppRegistry(key + "\\Column"));

				var pos2 = new WindowPosition();
				Assert.True(pos2.Read(new AppRegistry(key + "\\Window")));
				Assert.Equal(new object[] { FormWindowState.Maximized, new Point(10, 20), new Size(300, 200), 5, 6 },
					new object[] { pos2.m_state, pos2.m_location, pos2.m_size, pos2.m_hSep, pos2.m_vSep });
				var col2 = new LogColumn();
				Assert.True(col2.Read(new AppRegistry(key + "\\Column")));
				Assert.Equal(new object[] { LogColumn.m_guidAmount, 3, "Amount", true, 80, 2, SortOrder.Descending },
					new object[] { col2.m_guid, col2.m_displayIndex, col2.m_title, col2.m_visible, col2.m_width, col2.m_sortIndex, col2.m_sortOrder });

				// Read returns false when the key was never written.
				Assert.False(new WindowPosition().Read(new AppRegistry(key + "\\None")));
			}
			finally
			{
				Registry.CurrentUser.DeleteSubKeyTree("Software\\x9View\\" + key, false);
			}
		}

		[Fact]
		public void Log_StartPrintStop_WritesToTheDebugOutput()
		{
			var debug = new System.IO.StringWriter();
			var listener = new System.Diagnostics.TextWriterTraceListener(debug);
			System.Diagnostics.Debug.Listeners.Add(listener);
			try
			{
				Log.Print("{0}", "not started");
				Log.Start(LogType.Debug);
				Log.Print("{0} {1}", "started", 1);
				// A format that names an argument not given throws, even after Start.
				Assert.Throws<FormatException>(() => Log.Print("{1}", "bad format"));
				Log.Stop();
				Log.Print("{0}", "stopped");
			}
			finally
			{
				System.Diagnostics.Debug.Listeners.Remove(listener);
			}
			// Only the line printed between Start and Stop reaches the debug output.
			Assert.Equal("started 1" + Environment.NewLine, debug.ToString());
		}

		[Fact]
		public void FileLog_AppendsEveryMessageQueuedBeforeStop()
		{
			string path = System.IO.Path.GetTempFileName();
			System.IO.File.WriteAllText(path, "before" + Environment.NewLine);
			// The file already holds "before", so the log appends to it.
			Log.Start(LogType.File, path);
			Log.Print("{0}", "one");
			Log.Print("{0}", "two");
			Log.LogException(new InvalidOperationException("three"));
			Log.Stop();

			string[] lines = System.IO.File.ReadAllLines(path);
			System.IO.File.Delete(path);
			// The file is read straight after Stop, so every line printed before Stop must be
			// written by then. An exception is written as an empty line, then "Exception ---",
			// then its message.
			Assert.Equal(new[] { "before", "one", "two", "", "Exception ---", "three" }, lines.Take(6));
		}
	}
}
