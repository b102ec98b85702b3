/*
 * Holds one project: its path, a folder derived from that path, the content being edited and a
 * FileStream kept open on the project file between saves. The constructor either creates the file
 * or opens and deserialises it, and sets m_IsValid only when that step succeeds. The parameterless
 * Save reuses the stream left by Open, New or Save(pathname), and Dispose closes it. Methods
 * returning bool report failure as true.
 */
using System;
using System.Collections;
using System.IO;
using System.Windows.Forms;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters;
using System.Runtime.Serialization.Formatters.Binary;

namespace EVTARIX.CommonLib
{
	// ----------------------------------------------------
	public class CProject : IDisposable
	{
		#region // publics

		public CProjectContent		fProjectContent;
		public FileStream			fFileStream;

		#endregion

		#region // privates

		private string			fProjectPathName;
		private string			fProjectFolder;
		/// <summary>
		/// Snapshot taken right after a successful Open and compared against the live data by
		/// m_ProjectCleanState.
		/// </summary>
		private ProjectData		fProjectDataOriginal	= new ProjectData();
		private bool			fUserProfBuildable		= false;
		private bool			fZigBeeProfBuildable	= false;
		private bool			fIsValid				= false;

		#endregion

		#region // properties

		public string m_ProjectFolder
			{
			get
				{
				return fProjectFolder;
				}
			set
				{
				fProjectFolder = value;
				}
			}

		public string m_ProjectPathName
			{
			get
				{
				return fProjectPathName;
				}
			set
				{
				fProjectPathName = value;
				}
			}

		/// <summary>
		/// Recomputed on every get: true if any user profile is Buildable, false for none or an
		/// empty collection.
		/// </summary>
		public bool m_UserProfBuildable
			{
			get
				{
				fUserProfBuildable = false;
				foreach (UserProf profile in fProjectContent.fProjectData.UserProfileColl)
					{
					if (profile.Buildable)
						fUserProfBuildable = true;
					}
				return fUserProfBuildable;
				}
			}

		/// <summary>
		/// Same scan as m_UserProfBuildable, over the ZigBee profiles.
		/// </summary>
		public bool m_ZigBeeProfBuildable
			{
			get
				{
				fZigBeeProfBuildable = false;
				foreach (ZigBeeProf profile in fProjectContent.fProjectData.ZigBeeProfileColl)
					{
					if (profile.Buildable)
						fZigBeeProfBuildable = true;
					}
				return fZigBeeProfBuildable;
				}
			}

		public bool m_ProjectCleanState
			{
			get
				{
				if (fProjectDataOriginal.Equals(fProjectContent.fProjectData))
					return true;
				return false;
				}
			}

		public bool m_IsValid
			{
			get
				{
				return fIsValid;
				}
			set
				{
				fIsValid = value;
				}
			}

		#endregion

		#region // constructors

		public CProject (string pathname, PROJECT_TYPE type, string extension)
			{
			fProjectPathName	= pathname;
			// Strips a trailing extension to name the project folder, e.g. C:\work\demo.prj with
			// .prj gives C:\work\demo; a path without that ending is used as is.
			fProjectFolder		= pathname.EndsWith(extension) ? pathname.Substring(0, pathname.Length - extension.Length) : pathname;
			fProjectContent		= new CProjectContent();

			if (type == PROJECT_TYPE.PROJECT_NEW)
				{
				New();
				return;
				}

			if (type == PROJECT_TYPE.PROJECT_OPEN)
				{
				// Open returns true on failure, so validity is set only on success.
				bool failed = Open();
				if (!failed)
					m_IsValid = true;
				}
			}

		#endregion

		#region // public methods

		public bool Build (CSourceProcessor sourceprocessor, CTransformerInfo transformerinfo, string filename)
			{
			// Output lands in the application install folder, so CGlobalSettings.m_InstallFolder
			// must be set before building.
			string outputfile = CGlobalSettings.m_InstallFolder + "\\" + filename;

			// Dispatch compares full type-name strings, so a renamed or moved processor class
			// matches no branch and nothing is transformed.
			if (sourceprocessor.GetType().ToString() == "EVTARIX.Configurator.CZigBeeProfilesSourceProcessor")
				{
				CZigBeeTransformer transformer = new CZigBeeTransformer(this, sourceprocessor, transformerinfo, outputfile);
				transformer.Transform(fProjectContent);
				}
			else if (sourceprocessor.GetType().ToString() == "EVTARIX.CommonLib.CUserProfilesSourceProcessor")
				{
				CUserTransformer transformer = new CUserTransformer(this, sourceprocessor, transformerinfo, outputfile);
				transformer.Transform(fProjectContent);
				}

			if (sourceprocessor.GetType().ToString() == "EVTARIX.Configurator.CDeviceSourceProcessor")
				{
				CDeviceTransformer transformer = new CDeviceTransformer(this, sourceprocessor, transformerinfo, outputfile);
				transformer.Transform(fProjectContent);
				}

			return false;
			}

		public bool Save (string pathname)
			{
			try
				{
				// The previous stream is closed first; FileMode.Create then creates or truncates
				// the target, and the new stream stays open for later Save() calls.
				if (fFileStream != null)
					fFileStream.Close();
				fFileStream = new FileStream(pathname, FileMode.Create);
				}
			catch
				{
				MessageBox.Show("File already in use.", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return true;
				}

			BinaryFormatter binaryFormatter		= new BinaryFormatter();
			binaryFormatter.AssemblyFormat		= FormatterAssemblyStyle.Simple;
			binaryFormatter.FilterLevel			= TypeFilterLevel.Full;
			binaryFormatter.Serialize(fFileStream, fProjectContent.fProjectData);

			// Updated only after serialising, so a failed open keeps the old path.
			fProjectPathName = pathname;
			return false;
			}

		public bool Save ()
			{
			// Rewinds the stream kept open earlier and writes from the start; with no stream open
			// this throws.
			fFileStream.Seek(0, SeekOrigin.Begin);

			BinaryFormatter binaryFormatter		= new BinaryFormatter();
			binaryFormatter.AssemblyFormat		= FormatterAssemblyStyle.Simple;
			binaryFormatter.FilterLevel			= TypeFilterLevel.Full;
			binaryFormatter.Serialize(fFileStream, fProjectContent.fProjectData);

			return false;
			}

		public void Dispose ()
			{
			if (fFileStream != null)
				fFileStream.Close();
			}

		#endregion

		#region // private methods

		private bool Open ()
			{
			try
				{
				fFileStream = new FileStream(fProjectPathName, FileMode.Open);
				}
			catch
				{
				MessageBox.Show("Cannot open project file", "Error", MessageBoxButtons.OK, MessageBoxIcon.Error);
				return true;
				}

			BinaryFormatter binaryFormatter		= new BinaryFormatter();
			binaryFormatter.AssemblyFormat		= FormatterAssemblyStyle.Simple;
			binaryFormatter.FilterLevel			= TypeFilterLevel.Full;
			binaryFormatter.Binder				= new ProjectBinder();

			try
				{
				fProjectContent.fProjectData	= (ProjectData) binaryFormatter.Deserialize(fFileStream);
				// Deep copy used as the clean-state baseline.
				fProjectDataOriginal			= (ProjectData) fProjectContent.fProjectData.Clone();
				}
			catch
				{
				MessageBox.Show("Invalid project file format", "Warning", MessageBoxButtons.OK, MessageBoxIcon.Warning);
				return true;
				}

			return false;
			}

		private bool New ()
			{
			// OpenOrCreate reuses an existing file instead of failing.
			fFileStream	= new FileStream(fProjectPathName, FileMode.OpenOrCreate);
			m_IsValid	= true;
			return false;
			}

		#endregion

		#region // types

		// A project file may name only the program's own types and plain values; any other type
		// in the file is refused before it is made.
		private sealed class ProjectBinder : SerializationBinder
			{
			/// <summary>
			/// Resolves by full assembly name first, then by simple name, so a file written by
			/// another build of the same assembly still binds. Anything unresolved or rejected by
			/// IsAllowed throws, which Open reports as an invalid format.
			/// </summary>
			public override Type BindToType (string assemblyName, string typeName)
				{
				Type type = Type.GetType(typeName + ", " + assemblyName) ?? Type.GetType(typeName + ", " + new System.Reflection.AssemblyName(assemblyName).Name);
				if (type == null || !IsAllowed(type))
					throw new SerializationException("Type not allowed in a project file: " + typeName);
				return type;
				}

			/// <summary>
			/// Arrays are judged by element type, e.g. int[] passes as a primitive. A type passes
			/// if its assembly is neither the core library nor in the global assembly cache.
			/// Core-library types pass only as primitives, enums, string, decimal, DateTime or
			/// ArrayList.
			/// </summary>
			private static bool IsAllowed (Type type)
				{
				if (type.IsArray)
					return IsAllowed(type.GetElementType());
				if (type.Assembly != typeof(object).Assembly && !type.Assembly.GlobalAssemblyCache)
					return true;
				return type.IsPrimitive || type.IsEnum || type == typeof(string) || type == typeof(decimal) || type == typeof(DateTime) || type == typeof(ArrayList);
				}
			}

		public enum PROJECT_TYPE : int
			{
			PROJECT_NEW		= 0,
			PROJECT_OPEN	= 1,
			}

		#endregion
	}
}
