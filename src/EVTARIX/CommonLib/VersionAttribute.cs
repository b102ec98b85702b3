/*
 * Attribute usable on any target that stores an application name and a list of version strings
 * behind read-only properties; the array is kept as passed.
 */
namespace EVTARIX.CommonLib
{
	[System.AttributeUsage(System.AttributeTargets.All)]
	public sealed class VersionAttribute : System.Attribute
	{
		#region // fields

		string fApp;
		string[] fVersions;

		#endregion

		#region // public methods

		public VersionAttribute (string app, string[] versions)
			{
			fApp = app;
			fVersions = versions;
			}

		#endregion

		#region public properties

		public string m_App
			{
			get {
				return fApp;
				}
			}

		public string[] m_Versions
			{
			get {
				return fVersions;
				}
			}

		#endregion
	}
}
