/*
 * Exposes named application settings as static read-only properties, each reading its key from
 * ConfigurationSettings.AppSettings afresh on every access, with no caching, so a missing key
 * comes back as null. GetMonth picks one of twelve per-month RunAtTime keys from a month number.
 */
using System.Configuration;

namespace renrilio.GaldeBex.CommonLib
{
	public class Common
	{
		/// <summary>
		/// The private constructor blocks instances; every member is static.
		/// </summary>
		private Common()
		{
		}
		public static string RunAtTime
		{
			get
			{
				return ConfigurationSettings.AppSettings["RunAtTime"];
			}
		}
		public static string LocalFolder
		{
			get
			{
				return ConfigurationSettings.AppSettings["LocalFolder"];
			}
		}
		/// <summary>
		/// Reads the key SqlConn, not a key matching the property name.
		/// </summary>
		public static string myConnString
		{
			get
			{
				return ConfigurationSettings.AppSettings["SqlConn"];
			}
		}
		public static string SourceInterfaceNode
		{
			get
			{
				return ConfigurationSettings.AppSettings["SourceInterfaceNode"];
			}
		}
		public static string COMNameOfTrg
		{
			get
			{
				return ConfigurationSettings.AppSettings["COMNameOfTrg"];
			}
		}
		public static string COMNameOfDat
		{
			get
			{
				return ConfigurationSettings.AppSettings["COMNameOfDat"];
			}
		}
		public static string COMState
		{
			get
			{
				return ConfigurationSettings.AppSettings["COMState"];
			}
		}
		public static string ForecastState
		{
			get
			{
				return ConfigurationSettings.AppSettings["ForecastState"];
			}
		}
		public static string SalesState
		{
			get
			{
				return ConfigurationSettings.AppSettings["SalesState"];
			}
		}
		public static string InventoryState
		{
			get
			{
				return ConfigurationSettings.AppSettings["InventoryState"];
			}
		}
		/// <summary>
		/// The month number is 1-based; the key suffixes are not uniform, so 3 reads RunAtTimeMar,
		/// 6 reads RunAtTimeJune and 9 reads RunAtTimeSept.
		/// </summary>
		public static string GetMonth(int i)
		{
			switch(i)
			{
				case 1:
					return ConfigurationSettings.AppSettings["RunAtTimeJan"];
				case 2:
					return ConfigurationSettings.AppSettings["RunAtTimeFeb"];
				case 3:
					return ConfigurationSettings.AppSettings["RunAtTimeMar"];
				case 4:
					return ConfigurationSettings.AppSettings["RunAtTimeApr"];
				case 5:
					return ConfigurationSettings.AppSettings["RunAtTimeMay"];
				case 6:
					return ConfigurationSettings.AppSettings["RunAtTimeJune"];
				case 7:
					return ConfigurationSettings.AppSettings["RunAtTimeJuly"];
				case 8:
					return ConfigurationSettings.AppSettings["RunAtTimeAug"];
				case 9:
					return ConfigurationSettings.AppSettings["RunAtTimeSept"];
				case 10:
					return ConfigurationSettings.AppSettings["RunAtTimeOct"];
				case 11:
					return ConfigurationSettings.AppSettings["RunAtTimeNov"];
				case 12:
					return ConfigurationSettings.AppSettings["RunAtTimeDec"];
				// Any number outside 1 to 12, including 0, returns an empty string, while a listed
				// month whose key is absent returns null.
				default :
					return "";
			}
		}
	}
}
