/*
 * Turns each user profile of a CProject into an editor-ready firmware project. It copies a sample
 * from the stack installation, renames it after the profile and rewrites the project file and
 * makefile paths. Those paths then point into the installation and the project's UserDeviceFiles
 * folder, and finally an editor is launched. CreateOutput runs CreateFiles, ChangeProjectFile,
 * ChangeMakefile and OpenIDE in that order, each keyed on the upper-cased company name.
 * f_dest_folder is shared state: CreateFiles sets it per profile and OpenIDE reads it, so both
 * must run for the same profile in that order.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.IO.Ports;
using System.Windows.Forms;
using System.Xml;
using Microsoft.Win32;

namespace EVTARIX.CommonLib
{
	// ----------------------------------------------------
	public sealed class CMake
	{
		#region // vars

		/// <summary>
		/// Uninstall key whose InstallLocation value gives the folder of the editor that OpenIDE
		/// starts.
		/// </summary>
		const string PN_REGKEY = "SOFTWARE\\Microsoft\\Windows\\CurrentVersion\\Uninstall\\{52CF142B-7B0E-41E7-98F5-B834122523E7}_is1";

		string f_company;
		string f_type;
		CProject f_project;
		
		string f_cc_source_folder;
		string f_fs_source_folder;
		string f_at_source_folder;

		string f_dest_folder = null;

		#endregion

		#region // publics

		public CMake(string company, string type, CProject project)
			{
			f_company = company;
			f_type = type;
			f_project = project;
			// The install folder is appended to without a separator, so these three paths are only
			// valid if it already ends in one.
			string ti_install_folder = CGlobalSettings.m_ZStackInstallFolder;
			f_cc_source_folder = ti_install_folder + "Projects\\Samples\\GenericApp\\CC2420DB";
			f_fs_source_folder = ti_install_folder + "Projects\\Samples\\GenericApp\\MC13192";
			f_at_source_folder = ti_install_folder + "Projects\\Samples\\GenericApp\\ATM128";
			}

		public bool CreateOutput()
			{
			bool result = false;
			if (CUtils.CheckForZStack() == false)
				return result;
			// result ends up as the outcome of the most recent OpenIDE call. A profile that fails
			// an earlier step leaves it unchanged, and an empty profile list returns false.
			foreach (UserProf p in f_project.fProjectContent.fProjectData.UserProfileColl)
				{
				if (CreateFiles(p))
					{
					string proj_name = ChangeProjectFile(p);
					if (proj_name != null)
						if (ChangeMakefile(p))
							result = OpenIDE(proj_name);
					}
				}
			return result;
			}

		#endregion

		#region // privates

		/// <summary>
		/// Only the first company case adds the f_type subfolder on both the source and destination
		/// sides. An unreadable source folder returns false.
		/// </summary>
		private bool CreateFiles(UserProf profile)
			{
			const string GENERIC_APP = "GenericApp";
			bool result;
			string source_folder = null;
			switch (f_company.ToUpper())
				{
				case "PRIREVEX":
					source_folder = f_cc_source_folder + "\\" + f_type;
					f_dest_folder = f_project.m_ProjectFolder + "\\" + profile.Name + "\\" + f_type;
					result = true;
					break;

				case "FREESCALE":
					source_folder = f_fs_source_folder;
					f_dest_folder = f_project.m_ProjectFolder + "\\" + profile.Name;
					result = true;
					break;

				case "ATMEL":
					source_folder = f_at_source_folder;
					f_dest_folder = f_project.m_ProjectFolder + "\\" + profile.Name;
					result = true;
					break;

				default:
					result = false;
					break;
				}

			Directory.CreateDirectory(f_dest_folder);

			string[] files;
			try
				{
				files = Directory.GetFiles(source_folder);
				}
			catch
				{
				return false;
				}

			foreach (string f in files)
				{
				string source_filename = f;
				// Each file name is made relative, then every GenericApp in the full destination
				// path becomes the profile name, e.g. GenericApp.c for profile Lamp becomes
				// Lamp.c; existing files are overwritten.
				string filename = source_filename.Replace(source_folder + "\\", "");
				string destination_filename = f_dest_folder + "\\" + filename;
				destination_filename = destination_filename.Replace(GENERIC_APP, profile.Name);
				System.IO.File.Copy(source_filename, destination_filename, true);
				}
			return result;
			}

		/// <summary>
		/// Only the first company case rewrites a project file. Any other company gets null, which
		/// stops CreateOutput's chain for that profile.
		/// </summary>
		private string ChangeProjectFile(UserProf profile)
			{
			string proj_name = null;
			switch (f_company.ToUpper())
				{
				case "PRIREVEX":
					proj_name = CC_ChangeProjectFile(profile);
					break;
				}
			return proj_name;
			}

		/// <summary>
		/// Starts the editor with the quoted path f_dest_folder plus proj_name; any registry or
		/// launch failure returns false.
		/// </summary>
		private bool OpenIDE(string proj_name)
			{
			switch (f_company.ToUpper())
				{
				case "PRIREVEX":
					try
						{
						RegistryKey key = Registry.LocalMachine.OpenSubKey(PN_REGKEY);
						string pn_path = (string)key.GetValue("InstallLocation") + "pn.exe";
						Process.Start(pn_path, "\"" + f_dest_folder + "\\" + proj_name + "\"");
						}
					catch
						{
						return false;
						}
					return true;

				case "FREESCALE":
					return true;

				case "ATMEL":
					MessageBox.Show("Atmel AutoMake not enabled", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
					return false;

				default:
					return false;
				}
			}

		private bool ChangeMakefile(UserProf profile)
			{
			switch (f_company.ToUpper())
				{
				case "PRIREVEX":
					return CC_ChangeMakefile(profile);
				case "FREESCALE":
					return true;
				case "ATMEL":
					return false;
				default:
					return false;
				}
			}

		/// <summary>
		/// Changes the process working directory to the profile's type folder so the relative file
		/// name resolves there. That file exists only once CreateFiles has copied and renamed the
		/// sample. The name is profile, dash, first letter of f_type: profile Lamp with type Router
		/// gives Lamp-R.pnproj. The returned name stays relative and OpenIDE joins it to
		/// f_dest_folder.
		/// </summary>
		private string CC_ChangeProjectFile(UserProf profile)
			{
			string filename;

			string path = f_project.m_ProjectFolder + "\\" + profile.Name + "\\" + f_type;
			Directory.SetCurrentDirectory(path);

			string proj_name = profile.Name;
			string separator = "-";
			char dev = f_type[0];
			filename = proj_name + separator + dev.ToString() + ".pnproj";

			StreamReader pn_file = File.OpenText(filename);
			string pn_content = pn_file.ReadToEnd();
			pn_file.Close();

			XmlDocument pn_doc = new XmlDocument();
			// With no resolver set, loading fetches no external entities or DTDs.
			pn_doc.XmlResolver = null;
			pn_doc.LoadXml(pn_content);

			XmlNodeList projects = pn_doc.GetElementsByTagName("Project");
			XmlAttributeCollection project_attribs = projects[0].Attributes;
			// Renames the first attribute of the first Project element, e.g. to Lamp-Router.
			project_attribs[0].Value = profile.Name + "-" + f_type;

			XmlNodeList folders = pn_doc.GetElementsByTagName("Folder");
			foreach (XmlNode folder in folders)
				{
				for (int i = 0; i < folder.Attributes.Count; i++)
					{
					if (folder.Attributes[i].Name != "name")
						continue;

					if (folder.Attributes[i].Value == "Application")
						{
						// application files live in the user's project folder
						foreach (XmlNode item in folder.ChildNodes)
							{
							for (int j = 0; j < item.Attributes.Count; j++)
								{
								if (item.Attributes[j].Name == "path")
									{
									// GenericApp is renamed first, then the relative Source prefix
									// is redirected to the project's UserDeviceFiles folder.
									item.Attributes[j].Value = item.Attributes[j].Value.Replace("GenericApp", profile.Name);
									item.Attributes[j].Value = item.Attributes[j].Value.Replace("..\\..\\Source", f_project.m_ProjectFolder + "\\UserDeviceFiles");
									}
								}
							}
						continue;
						}

					// all other files stay in the Z-Stack installation
					foreach (XmlNode item in folder.ChildNodes)
						{
						for (int j = 0; j < item.Attributes.Count; j++)
							{
							// The five-level relative prefix is swapped for the absolute install
							// folder, which supplies its own trailing separator.
							if (item.Attributes[j].Name == "path")
								item.Attributes[j].Value = item.Attributes[j].Value.Replace("..\\..\\..\\..\\..\\", CGlobalSettings.m_ZStackInstallFolder);
							}
						}
					}
				}

			// A null encoding makes the writer emit UTF-8, overwriting the project file in place.
			XmlTextWriter output_file = new XmlTextWriter(filename, null);
			pn_doc.Save(output_file);
			output_file.Close();

			return filename;
			}

        /// <summary>
        /// Placeholders become absolute install and UserDeviceFiles paths, and escaped slashes
        /// collapse to plain ones. The makeavr include is repointed into the installation. The
        /// makef8w include line is replaced by that file's own text after the same substitutions.
        /// I/O errors propagate as exceptions.
        /// </summary>
        private bool CC_ChangeMakefile(UserProf profile)
			{
			string folder = f_project.m_ProjectFolder + "\\" + profile.Name + "\\" + f_type;
			Directory.SetCurrentDirectory(folder);

			StreamReader make_file = File.OpenText(folder + "\\makefile");
			string make_content = make_file.ReadToEnd();
			make_content = make_content.Replace("GenericApp", profile.Name);
			make_content = make_content.Replace("$(DIR_F8W)", CGlobalSettings.m_ZStackInstallFolder);
			make_content = make_content.Replace("\\/", "/");
			make_content = make_content.Replace("$(DIR_APP)", f_project.m_ProjectFolder + "\\UserDeviceFiles");
			make_content = make_content.Replace("include ../../../../Tools/CC2420DB/makeavr", "include " + CGlobalSettings.m_ZStackInstallFolder + "Projects\\Tools\\CC2420DB\\makeavr");
			make_file.Close();

			StreamReader f8w_file = File.OpenText(CGlobalSettings.m_ZStackInstallFolder + "Projects\\Tools\\CC2420DB\\makef8w");
			string f8w_content = f8w_file.ReadToEnd();
			f8w_content = f8w_content.Replace("$(DIR_F8W)", CGlobalSettings.m_ZStackInstallFolder);
			f8w_content = f8w_content.Replace("\\/", "/");
			f8w_content = f8w_content.Replace("$(DIR_APP)", f_project.m_ProjectFolder + "\\UserDeviceFiles");
			// Inlining comes after all makefile substitutions, so the inserted text is touched
			// only by its own replacements.
			make_content = make_content.Replace("include ../../../../Tools/CC2420DB/makef8w", f8w_content);
			f8w_file.Close();

			// Append set to false truncates, so the makefile is fully replaced by the rewritten
			// text.
			StreamWriter output_file = new StreamWriter(folder + "\\makefile", false);
			output_file.Write(make_content);
			output_file.Close();

			return true;
			}       
		#endregion

	}
}
