/*
 * Static helpers that read installation paths and the proxy auto-config URL from the Windows
 * registry. They also hold the application's install folder for the rest of the program. The stack
 * folder and each application folder sit under a key built from RootFolder(), so that one string
 * ties all per-version paths together. Read must run before m_InstallFolder holds anything, unless
 * a caller sets it directly.
 */
using Microsoft.Win32;
using System.Windows.Forms;

namespace EVTARIX.CommonLib
{
	// ----------------------------------------------------
	public sealed class CGlobalSettings
	{
		#region // private members

		/// <summary>
		/// Set only by Read or the m_InstallFolder setter; it stays null until one of them runs.
		/// </summary>
		static private string fInstallFolder;

		#endregion

		#region // public members

		/// <summary>
		///		Z-Stack installation directory.
		/// </summary>
		static public string	m_ZStackInstallFolder
			{
			// Reads the registry afresh on every get and has no catch, so a missing key or value
			// reaches the caller as an exception. Callers append paths directly onto this value,
			// so the stored path must end in a separator.
			get
				{
				RegistryKey pathskey	= Registry.LocalMachine.OpenSubKey ("SOFTWARE\\CalteZa\\" + RootFolder() + "\\Z-Stack\\Paths");
				return	pathskey.GetValue ("Install").ToString();
				}
			}
		/// <summary>
		///		Assembly path and filename.
		/// </summary>
		static public string	m_InstallFolder
			{
			get
				{
				return	fInstallFolder;
				}
			set
				{
				fInstallFolder	= value;
				}
			}

		static public string RootFolder()
			{
			return	"ZStack-Apps-1.1.0";
			}

        /// <summary>
        /// Returns an empty string after showing an error box when the key or value cannot be read.
        /// </summary>
        static public string ReadLicensePath()
        {
            string result = "";
            try
            {
                RegistryKey licensekey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\CalteZa\\");
                result = licensekey.GetValue("LicensePath").ToString();
                licensekey.Close();
            }
            catch
            {
                MessageBox.Show("Invalid installation", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }

            return result;
        }

        /// <summary>
        /// Returns true on failure, after an error box, and false on success; on failure
        /// fInstallFolder keeps its earlier value.
        /// </summary>
        static public bool Read(string appname)
        {
            try
            {
                RegistryKey pathskey = Registry.LocalMachine.OpenSubKey("SOFTWARE\\CalteZa\\" +
                    RootFolder() + "\\" + appname + "\\Paths");

                fInstallFolder = pathskey.GetValue("Install").ToString();
                pathskey.Close();
            }
            catch
            {
                MessageBox.Show("Invalid installation\nContact Vendor", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
                return true;
            }

            return false;
        }

		/// <summary>
		/// Reads the current user's proxy auto-config URL; any failure, such as the value being
		/// absent, is swallowed and yields an empty string.
		/// </summary>
		static public string ReadPacUri()
			{
            string result = "";
            try
                {
                RegistryKey key = Registry.CurrentUser.OpenSubKey ("SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Internet Settings");
                result = key.GetValue("AutoConfigURL").ToString();
                key.Close();
		        }
			catch
				{ }

			return	result;
			}

		#endregion
	}
}
