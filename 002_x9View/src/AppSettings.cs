using System;
using System.Configuration;

namespace x9View
{
    /// <summary>
    /// C# class wrapper for access to the appSettings section of app.config
    /// </summary>
    public class AppSettings
    {
        /// <summary>
        /// Constructor
        /// </summary>
        public AppSettings()
        {
        }
  
        /// <summary>
        /// Get the AppSetting entry for the specified key from the app.config file
        /// </summary>
        /// <param name="key">Key of the entry.</param>
        public static string GetAppSetting(string key)
        {
            // A missing key yields an empty string rather than null, so callers can test Length
            // without a null check.
            if (ConfigurationManager.AppSettings[key] == null) {
                return string.Empty;
            } else {
                return ConfigurationManager.AppSettings[key];
            }
        }

        /// <summary>
        /// Get the AppSetting entry for the specified key from the app.config file
        /// </summary>
        /// <param name="key">Key of the entry.</param>
        /// <param name="DefaultValue">The value to return if key is not found</param>
        public static string GetAppSetting(string key, string DefaultValue)
        {
            // Only a missing key selects the default; a key present with an empty value returns
            // the empty string.
            if (ConfigurationManager.AppSettings[key] == null) {
                return DefaultValue;
            } else {
                return ConfigurationManager.AppSettings[key];
            }
        }

        /// <summary>
        /// Get the AppSetting entry as an integer for the specified key from the
        /// app.config file.
        /// </summary>
        /// <param name="key">Key of the entry.</param>
        /// <param name="DefaultValue">The value to return if key is not found</param>
        public static int GetAppSetting(string key, int DefaultValue)
        {
            int ival;
            // TryParse fails on a missing key as well as on non-numeric or out-of-range text, so
            // all of these give the default.
            if (int.TryParse(ConfigurationManager.AppSettings[key], out ival) == false)
                ival = DefaultValue;
            return ival;
        }

        /// <summary>
        /// Get the path to the directory containing the executing application
        /// </summary>
        public static string GetAppPath()
        {
            // The directory comes from the executing assembly's location, not the current working
            // directory, so it stays fixed whatever folder the program was started from.
            return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
        }

        /// <summary>
        /// Start an application to view the specified file
        /// </summary>
        /// <param name="filename">Name of the file to display</param>
        public static void ProcessStart(string filename)
        {
            try {
                // Null or empty names are ignored; otherwise the shell opens the file with its
                // default associated application.
                if (filename != null && filename.Length > 0)
                    System.Diagnostics.Process.Start(filename);
            } catch (Exception e) {
                Log.LogException(e);
            }
        }

        private static void ExceptionHandling(Exception e, String key, String DefaultValue)
        {
        }
    }
}
