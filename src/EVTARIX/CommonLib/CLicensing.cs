/*
 * Sealed class with only an empty parameterless constructor; it holds no state and does no work.
 */
using System.Windows.Forms;
using System.Runtime.Serialization.Formatters.Binary;
using System.Security.Cryptography;

namespace EVTARIX.CommonLib
{
	// ----------------------------------------------------
	public sealed class CLicensing
	{
		#region // public members

		public CLicensing ()
			{
			// empty
			}

		#endregion
	}
}
