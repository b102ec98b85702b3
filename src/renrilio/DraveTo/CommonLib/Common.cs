/*
 * Exposes named settings from the appSettings section of the running application's configuration
 * file as static read-only properties. Each getter looks its key up again on every access, so
 * nothing is cached here, and GetMonth picks a per-month run-time setting from a month number.
 */
namespace renrilio.DraveTo.CommonLib
{
	public class Common
	{
		/// <summary>
		/// The private constructor stops instances from being created, so every member is reached
		/// through the class name.
		/// </summary>
		private Common()
		{
		}
		//configuration keys
		// using properties to store the values read from the app.config of Utility Service/ Utility Mon
		public static string RunAtTime
		{
			get
			{
				// The AppSettings indexer returns null when the key is absent, so callers get null
				// rather than an error for any missing setting below.
				return System.Configuration.ConfigurationSettings.AppSettings["RunAtTime"];
			}
		}
		public static string LocalFolder
		{
			get
			{
				return System.Configuration.ConfigurationSettings.AppSettings["LocalFolder"];
			}
		}
		public static string myConnString
		{
			get
			{
				// The SQL connection string comes from the appSettings key "SqlConn", not from the
				// connectionStrings section.
				return System.Configuration.ConfigurationSettings.AppSettings["SqlConn"];
			}
		}
		public static string SourceInterfaceNode
		{
			get
			{
				return System.Configuration.ConfigurationSettings.AppSettings["SourceInterfaceNode"];
			}
		}
		public static string COMNameOfTrg
		{
			get
			{
				return System.Configuration.ConfigurationSettings.AppSettings["COMNameOfTrg"];
			}
		}
		public static string COMNameOfDat
		{
			get
			{
				return System.Configuration.ConfigurationSettings.AppSettings["COMNameOfDat"];
			}
		}
		public static string COMState
		{
			get
			{
				return System.Configuration.ConfigurationSettings.AppSettings["COMState"];
			}
		}

		public static string SalesState
		{
			get
			{
				return System.Configuration.ConfigurationSettings.AppSettings["SalesState"];
			}
		}
		public static string InventoryState
		{
			get
			{
				return System.Configuration.ConfigurationSettings.AppSettings["InventoryState"];
			}
		}
		public static string GetMonth(int i)
		{
			// The month number is expected to be 1 to 12, as DateTime.Month gives; for example 9
			// reads the key "RunAtTimeSept".
			switch(i)
			{
				case 1:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeJan"];
				case 2:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeFeb"];
				case 3:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeMar"];
				case 4:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeApr"];
				case 5:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeMay"];
				case 6:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeJune"];
				case 7:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeJuly"];
				case 8:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeAug"];
				case 9:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeSept"];
				case 10:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeOct"];
				case 11:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeNov"];
				case 12:
					return System.Configuration.ConfigurationSettings.AppSettings["RunAtTimeDec"];
			}
			// Any number outside 1 to 12, such as 0 or 13, returns an empty string, while a month
			// whose key is missing returns null.
			return "";
		}
	}
}
