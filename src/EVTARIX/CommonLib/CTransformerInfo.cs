/*
 * Holds a version string and a fixed table of 32 item records, each made of five strings.
 */
namespace EVTARIX.CommonLib
{
	using System;

    public class CTransformerInfo{
		// Constants.
		private const int MAX_NUM_FILES = 32;

		// Data Elements.
		public string Version;

		public struct Item_t
		{
			public string Version;
			public string Name;
			public string Type;
			public string TransformerType;
			public string Makefile;
		}

		/// <summary>
		/// All 32 slots exist from construction, and any slot not filled in keeps null strings.
		/// </summary>
		public Item_t[] Items = new Item_t[MAX_NUM_FILES];
    }

}
