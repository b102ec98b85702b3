/*
 * Wraps a project's ProjectData and fills it with defaults on creation. A new project starts with
 * empty cluster, user-profile and ZigBee-profile collections and a fixed network configuration.
 */
namespace EVTARIX.CommonLib
{
	// ----------------------------------------------------
	public class CProjectContent
	{
		#region // publics

		public		ProjectData			fProjectData	= new ProjectData();

		#endregion

		public CProjectContent ()
			{
			SetDefault ();
			}

		/// <summary>
		/// Virtual, and called from the base constructor, so an override runs before a subclass's
		/// own constructor body.
		/// </summary>
		public virtual void SetDefault ()
			{
			fProjectData.ClusterWorkshop				= new ClusterWorkshop();
			fProjectData.ClusterWorkshop.Clusters		= new ClusterCollection();
			fProjectData.UserProfileColl				= new UserProfileCollection();
			fProjectData.ZigBeeProfileColl				= new ZigBeeProfileCollection();
			fProjectData.ProjectSettings.AutoMake		= false;
			fProjectData.ProjectSettings.TargetEnvironmentType	= TARGET_ENV_TYPE.GENERIC;
			fProjectData.ProjectSettings.CF.BeaconOrder			= 15;
			fProjectData.ProjectSettings.CF.ChannelList			= 0x0800;
			fProjectData.ProjectSettings.CF.LogicalDeviceType		= eLogicalDeviceType.COORDINATOR;
			fProjectData.ProjectSettings.CF.MaxChildNodes			= 5;
			fProjectData.ProjectSettings.CF.MaxNetworkDepth		= 5;
			fProjectData.ProjectSettings.CF.MaxNumDevices			= 16;
			fProjectData.ProjectSettings.CF.MaxTableSize			= 16;
			fProjectData.ProjectSettings.CF.NetworkMode			= eNetworkMode.MESH;
			fProjectData.ProjectSettings.CF.PAN_ID				= 16383;
			fProjectData.ProjectSettings.CF.PhysicalDeviceType		= ePhysicalDeviceType.FFD;
			fProjectData.ProjectSettings.CF.StartMode				= eStartMode.JOIN;
			// Copies the beacon order just set, so both start at 15.
			fProjectData.ProjectSettings.CF.SuperFrameOrder		= fProjectData.ProjectSettings.CF.BeaconOrder;
			}
	}
}
