/*
 * Defines the serialisable project model written to project files and the tree nodes that display
 * it. Data classes hold names, IDs, direction and nested lists, with typed CollectionBase wrappers
 * for each list. Each TreeNode subclass keeps its data object in Tag and shows its Name.
 * ProjectData.Clone supplies CProject's clean-state copy.
 */
using System;
using System.ComponentModel;
using System.Collections;
using System.Windows.Forms;
using System.Runtime.Serialization.Formatters.Binary;

namespace EVTARIX.CommonLib
{
	// ----------------------------------------------------
	public sealed class AttributeNode : TreeNode
	{
		/// <summary>
		/// Tag holds a reference to the Attribute itself, so edits reached through the node change
		/// the project data; the one-argument form uses image 1.
		/// </summary>
		public AttributeNode (Attribute attrib, int imageindex)
			{
			this.Tag			= attrib;
			this.Text			= attrib.Name;
			this.SelectedImageIndex	= imageindex;
			this.ImageIndex		= imageindex;
			}

		public AttributeNode (Attribute attrib)
			{
			this.Tag			= attrib;
			this.Text			= attrib.Name;
			this.SelectedImageIndex	= 1;
			this.ImageIndex		= 1;
			}
	}

	// ----------------------------------------------------
	[Serializable]
	public sealed class Attribute
	{
		#region // public members

		/// <summary>
		/// The binary formatter writes every field of these serialisable types, so renaming or
		/// retyping a field changes what older project files can load.
		/// </summary>
		public string			Name;
		public ushort			ID;
		public eTransType		TransType;
		public string			DataType;
		/// <summary>
		/// Because DataValue is an object, whatever it holds must also be a type the project-file
		/// binder allows.
		/// </summary>
		public object			DataValue;

		#endregion

		#region // publice methods

		public Attribute (string name)
			{
			this.Name		= name;
			}

		#endregion
	}

	// ----------------------------------------------------
	public sealed class ClusterNode : TreeNode
	{
		#region // privates

		private const int		MAX_ATTRIBUTES	= 256;

		#endregion

		#region // publics

		public eTransType		TransType;

		#endregion

		#region // constructors

		public ClusterNode (Cluster cl)
			{
			this.Tag				= cl;
			this.Text				= cl.Name;

			int index;
			// Image index follows direction: IN gives 3, OUT gives 4, and NONE or any other value
			// gives 0.
			switch (cl.TransType)
				{
				case eTransType.IN:
					index	= 3;
					break;
				case eTransType.OUT:
					index	= 4;
					break;
				default:
					index	= 0;
					break;
				}
			this.SelectedImageIndex		= index;
			this.ImageIndex				= index;
			}

		#endregion
	}

	// ----------------------------------------------------
	[Serializable]
	public sealed class Cluster
	{
		#region // publics

		public string					Name;
		public byte						ID;
		public string					ServiceType;
		public eTransType				TransType;
		public AttributeCollection		Attributes;

		#endregion

		#region // constructors

		public Cluster (string name)
			{
			Name		= name;
			Attributes	= new AttributeCollection();
			// New clusters start with no direction and an empty attribute list.
			TransType	= eTransType.NONE;
			}

		#endregion
	}

	// ----------------------------------------------------
	public sealed class UserProfNode : TreeNode
	{
		public UserProfNode (UserProf profile, int imageindex)
			{
			this.Tag					= profile;
			this.Text					= profile.Name;
			this.SelectedImageIndex		= imageindex;
			this.ImageIndex				= imageindex;
			}

		public UserProfNode (UserProf profile)
			{
			this.Tag					= profile;
			this.Text					= profile.Name;
			this.SelectedImageIndex		= 2;
			this.ImageIndex				= 2;
			}
	}

	// ----------------------------------------------------
	[Serializable]
	public sealed class UserProf
	{
		#region // publics

		public string				Name;
		public SimpleDescription_t	SimpleDescription;
		public ClusterCollection	Clusters;
		public bool					Buildable;

		#endregion

		#region // constructors

		public UserProf (string name)
			{
			Name			= name;
			// New profiles are not Buildable, so CProject's buildable checks ignore them until one
			// is marked.
			Buildable		= false;
			Clusters		= new ClusterCollection();
			}

		#endregion
	}

	// ----------------------------------------------------
	[Serializable]
	public sealed class ClusterWorkshop
	{
		#region // publics

		public string					Name;
		public ClusterCollection		Clusters;

		#endregion
	}
    
	// ----------------------------------------------------
	[Serializable]
	public sealed class ZigBeeProf
	{
		#region // publics

		public string				Name;
		public SimpleDescription_t	SimpleDescription;
		public bool					Buildable;

		#endregion

		#region // constructors

		public ZigBeeProf (string name)
			{
			Name			= name;
			Buildable		= false;
			}

		#endregion
	}

	// ----------------------------------------------------
	[Serializable]
	public sealed class ProjectData : ICloneable
	{
		#region // publics

		public ClusterWorkshop				ClusterWorkshop;
		public ZigBeeProfileCollection		ZigBeeProfileColl;
		public UserProfileCollection		UserProfileColl;
		public ProjectSettings_t			ProjectSettings;

		/// <summary>
		/// Deep copy by a binary round trip through memory, so nested collections come back as new
		/// objects too.
		/// </summary>
		public object Clone()
		{
			// use reflection to serialise to binary
			BinaryFormatter binaryFormatter		= new BinaryFormatter ();
			binaryFormatter.AssemblyFormat		= System.Runtime.Serialization.Formatters.FormatterAssemblyStyle.Simple;
			binaryFormatter.FilterLevel			= System.Runtime.Serialization.Formatters.TypeFilterLevel.Full;

			System.IO.MemoryStream memoryStream = new System.IO.MemoryStream ();
			binaryFormatter.Serialize (memoryStream, this);
			memoryStream.Flush();
			// Position must return to 0, or Deserialize would start reading at the end of the
			// stream.
			memoryStream.Position = 0;

			// and then back again
			return binaryFormatter.Deserialize (memoryStream);
		}
		#endregion

		public override bool Equals(object obj)
		{
			ProjectData objData = (ProjectData) obj;
			return true;
		}

		public override int GetHashCode()
		{
			return base.GetHashCode ();
		}

	}

	// ----------------------------------------------------
	[Serializable]
	public sealed class ZigBeeProfileCollection : System.Collections.CollectionBase
	{
		/// <summary>
		/// Typed view over the base list; an index outside 0 to Count minus 1 throws, and the same
		/// holds for the three collections below.
		/// </summary>
		public ZigBeeProf this [ int index ]
			{
			get
				{
				return((ZigBeeProf) List[index]);
				}
			set
				{
				List[index] = value;
				}
			}

		/// <summary>
		/// Appends at the end and does not reject duplicates.
		/// </summary>
		public void Add (ZigBeeProf profile)
			{
			List.Add(profile);
			}

		public void Remove (ZigBeeProf profile)
			{
			List.Remove(profile);
			}
	}

	// ----------------------------------------------------
	[Serializable]
	public sealed class UserProfileCollection : System.Collections.CollectionBase
	{
		public UserProf this [ int index ]
			{
			get
				{
				return((UserProf) List[index]);
				}
			set
				{
				List[index] = value;
				}
			}

		public void Add (UserProf profile)
			{
			List.Add(profile);
			}

		public void Remove (UserProf profile)
			{
			List.Remove(profile);
			}
	}

	// ----------------------------------------------------
	[Serializable]
	public sealed class ClusterCollection : System.Collections.CollectionBase
	{
		public Cluster this [ int index ]
			{
			get
				{
				return((Cluster) List[index]);
				}
			set
				{
				List[index] = value;
				}
			}

		public void Add (Cluster cl)
			{
			List.Add(cl);
			}
		public void Remove (Cluster cl)
			{
			List.Remove(cl);
			}
	}

	// ----------------------------------------------------
	[Serializable]
	public sealed class AttributeCollection : System.Collections.CollectionBase
	{
		public Attribute this [ int index ]
			{
				get
					{
					return((Attribute) List[index]);
					}
				set
					{
					List[index] = value;
					}
			}

		public void Add (Attribute attrib)
			{
			List.Add(attrib);
			}

		public void Remove (Attribute attrib)
			{
			List.Remove(attrib);
			}
	}
}
