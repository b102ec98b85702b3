/*
 * Turns C template files stored as assembly resources into generated device sources. A transformer
 * loads an XML list of template files into a CTransformerInfo. For each entry, CSourceProcessor
 * loads the template through PBTemplate and scans its marker comments (an INFO header, one-line
 * DEFINE sections and multi-line CODE blocks) into fSourceFileData. It then applies profile- or
 * settings-specific edits through a CTextEditor and overridable hooks and strips the marker lines,
 * and the transformer writes the result under the project folder. Scanning an index must precede
 * changing it, since both use the same fSourceFileData slot.
 */
namespace EVTARIX.CommonLib
{
	using System;
	using System.Collections.Specialized;
	using System.Windows.Forms;
	using System.IO;
	using System.Globalization;
	using System.Reflection;
	using System.Resources;
	using System.Text;
	using System.Text.RegularExpressions;
	using System.Xml;
	using  EVTARIX.CommonLib;




	/// <summary>
	/// Keeps one SourceFileData per template, indexed by the entry's position in
	/// fTransformerInfo.Items. The Replace and Insert hooks are empty here, so apart from
	/// ChangeAppName and marker removal the edits come from overriding classes.
	/// </summary>
	public class CSourceProcessor
	{
		/// <summary>
		/// Source of the template names read by ScanSourceFileData; it should be the same instance
		/// the transformers fill, so that index i names the same file on both sides.
		/// </summary>
		protected CTransformerInfo fTransformerInfo;
		protected string fFileName;

		public CSourceProcessor(CTransformerInfo transformerinfo)
		{
			fTransformerInfo = transformerinfo;
		}

		/// <summary>
		/// Fixed capacities: a file index of 64 or more, a 65th define section or a 129th code
		/// block overflows its array, and the exception ends the scan in ScanSourceFileData's
		/// catch.
		/// </summary>
		private const int MAX_NUM_FILES    = 64;
		private const int MAX_NUM_DEFINES  = 64;
		private const int MAX_NUM_CODEBLOCKS  = 128;
		protected int fNumLinesInserted = 0;

		protected SourceFileData [] fSourceFileData  = new SourceFileData[MAX_NUM_FILES];

		public class SourceFileData
		{
			public struct INFO_t
			{
				public string ToolName;
				public string Version;
				public string Filename;
				public string Type;
			}

			public struct DEFINE_t
			{
				/// <summary>
				/// Zero-based index of the #define line itself, the line after the start marker.
				/// </summary>
				public int Line;
				public string OldName;
				/// <summary>
				/// NewName and NewValue start empty; CreateDefine builds the output line from them.
				/// </summary>
				public string NewName;
				public string OldValue;
				public string NewValue;
			}

			public struct CODE_t
			{
				/// <summary>
				/// Zero-based index of the line holding the start marker, not of the first code
				/// line.
				/// </summary>
				public int Line;
				/// <summary>
				/// Text from after the start marker's line break up to the end marker; its first
				/// line is the block name.
				/// </summary>
				public string Block;
				public string Name;
				public string Type;
			}

			public string SourceText;
			public INFO_t Info = new INFO_t();
			public DEFINE_t[] Defines = new DEFINE_t[MAX_NUM_DEFINES];
			public CODE_t[]   Code    = new CODE_t[MAX_NUM_CODEBLOCKS];
		}

		/// <summary>
		/// Rebuilds the slot from a fresh copy of the template, so each call discards an earlier
		/// scan of that index and any edits made from it. Any exception from loading or scanning is
		/// caught and shown, leaving the slot with whatever the earlier steps filled in; the result
		/// is false either way.
		/// </summary>
		public bool ScanSourceFileData(int file_index)
		{
			try
			{

			string filename = fTransformerInfo.Items[file_index].Name;
			fSourceFileData[file_index] = new SourceFileData();

			// get file contents
			PBTemplate template = new PBTemplate();
			fSourceFileData[file_index].SourceText = template.GetSource(filename);

			// scan INFO section
			ScanSourceFile_INFO(file_index);
			// Each scan reads only SourceText and fills its own fields, but an exception in one
			// skips those after it.
			ScanSourceFile_DEFINE(file_index);
			ScanSourceFile_CODE(file_index);

			}
			catch
			{
				MessageBox.Show("Problem with source file scan.","Error",MessageBoxButtons.OK,MessageBoxIcon.Error);
			}

			return false;
		}

		private const string INFO_START = "///F8W_INFO_START";
		private const string INFO_END = "///F8W_INFO_END";
		/// <summary>
		/// Without RegexOptions.Singleline the dot stops at '\n', so both markers must be on the
		/// same line and group 1 is the text between them.
		/// </summary>
		private const string INFO_REGEX =    @"///F8W_INFO_START(.*)///F8W_INFO_END";

		/// <summary>
		/// Returns true only when no INFO header is found, after a warning; with several headers
		/// the first wins. Info.Type set here later chooses the edits in ChangeSourceFileData.
		/// </summary>
		protected bool ScanSourceFile_INFO(int file_index)
		{
			Regex regexp = new Regex(CSourceProcessor.INFO_REGEX);
			Match match = regexp.Match(fSourceFileData[file_index].SourceText);
			if (match.Success)
			{
				SourceFileData.INFO_t data = Parse_INFO(match.Groups[1].Value);
				fSourceFileData[file_index].Info = data;
			}
			else
			{
				MessageBox.Show("Regexp INFO eval failed","Warning",MessageBoxButtons.OK,MessageBoxIcon.Warning);
				return true;
			}
			return false;
		}

		/// <summary>
		/// Expects at least four comma-separated fields in the order tool, version, file name,
		/// type, each trimmed; e.g. ' T, x, GenericApp.h, h ' gives Type 'h'. Fewer fields throw
		/// IndexOutOfRangeException; extra fields are ignored.
		/// </summary>
		protected SourceFileData.INFO_t Parse_INFO(string capture)
		{
			SourceFileData.INFO_t info;
			capture.Trim();
			string [] split = capture.Split(",".ToCharArray());
			info.ToolName = split[0].Trim();
			info.Version = split[1].Trim();
			info.Filename = split[2].Trim();
			info.Type = split[3].Trim();
			return info;
		}


		private const string DEFINE_START		= "///F8W_DEFINE_START";
		private const string DEFINE_END		= "///F8W_DEFINE_END";
		/// <summary>
		/// The dot cannot cross '\n' but [^\r] can, so each group ends by eating a line break: for
		/// '///F8W_DEFINE_START\r\n#define NAME VALUE\r\n///F8W_DEFINE_END', group 1 is '\r\n' and
		/// group 2 is '#define NAME VALUE\r\n'. With markers on their own lines, a section
		/// therefore holds exactly one line.
		/// </summary>
		private const string DEFINE_REGEX     = @"///F8W_DEFINE_START(.*[^\r])(.*[^\r])///F8W_DEFINE_END";



		/// <summary>
		/// Walks every match in text order, filling Defines from index 0; it always returns false.
		/// </summary>
		protected bool ScanSourceFile_DEFINE(int file_index)
		{
			Regex regexp = new Regex(CSourceProcessor.DEFINE_REGEX);
			Match match = regexp.Match(fSourceFileData[file_index].SourceText);

			int i = 0;
			while (match.Success)
			{

				fSourceFileData[file_index].Defines[i] = Parse_DEFINE(match.Groups[2].Value);
				// Skips the start marker and its CR LF pair to reach the first character of the
				// #define line; since that is a line start, ToLine yields that line's zero-based
				// index.
				int position = match.Index + DEFINE_START.Length + 2;
				fSourceFileData[file_index].Defines[i++].Line = CTextEditor.ToLine(fSourceFileData[file_index].SourceText,position);
				match = match.NextMatch();
			}
			return false;
		}

		/// <summary>
		/// Split() with no separators breaks on whitespace, and the empty pieces from runs of
		/// spaces or the trailing CR LF are dropped, so '#define NAME  VALUE\r\n' yields '#define',
		/// 'NAME', 'VALUE'. A fourth token overflows extract and throws; with fewer than three,
		/// OldName or OldValue stays null.
		/// </summary>
		protected SourceFileData.DEFINE_t Parse_DEFINE(string capture)
		{
			// first split on spaces
			SourceFileData.DEFINE_t define;
			string [] split = capture.Split();
			string [] extract = new string [3]; // garbage, name, value
			int j = 0;
			int k = 0;
			for(;j<split.Length;j++)
			{
				if (split[j] != "")
				{
					extract[k++] = split[j];
				}
			}
			define.Line = 0;
			define.OldName = extract[1];
			define.OldValue = extract[2];
			define.NewName = "";
			define.NewValue = "";

			return define;
		}

		// regular expression approach had troubles with missing view
		// file when having more than one match
		// Using the IndexOf approach instead

		private const string CODE_START = "///F8W_CODE_START";
		private const string CODE_END = "///F8W_CODE_END";
		private const string CODE_REGEX =  @"///F8W_CODE_START(?<block>.*)///F8W_CODE_END";



		/// <summary>
		/// Pairs each start marker with the next end marker and resumes searching after that end
		/// marker, so blocks cannot nest. A start without an end gives end -1, a negative length,
		/// and Substring throws.
		/// </summary>
		protected bool ScanSourceFile_CODE(int file_index)
		{
			string file  = fSourceFileData[file_index].SourceText;
			string[] block = new string[MAX_NUM_CODEBLOCKS];

			// find start
			int start = file.IndexOf(CODE_START);
			int end = 0;
			int i = 0;
			while (start != -1)
			{
				end = file.IndexOf(CODE_END,start);
				// The block begins at start + 19 (marker plus CR LF). CODE_START is two characters
				// longer than CODE_END, so the length end - start - 15 - 4 equals end - (start +
				// 19) and the block runs exactly up to the end marker, keeping the line break
				// before it.
				block[i] = file.Substring(start + CODE_START.Length + 2,end - start - CODE_END.Length - 4);
				fSourceFileData[file_index].Code[i].Name = GetBlockName(block[i]);
				fSourceFileData[file_index].Code[i].Block = block[i];
				// Taken from the marker's own position; when the marker begins its line this is
				// that line's zero-based index.
				fSourceFileData[file_index].Code[i++].Line = CTextEditor.ToLine(file,start);
				start = file.IndexOf(CODE_START,end + CODE_END.Length);
			}
			return false;
		}

		/// <summary>
		/// The name is the block's first line up to the first '\r', with any leading '/' characters
		/// removed, since TrimStart treats the string as a set of characters. A block without '\r'
		/// makes IndexOf return -1 and Substring throw.
		/// </summary>
		private string GetBlockName(string block)
		{
			string name;
			name = block.Substring(0,block.IndexOf('\r'));

			// Kludge to fix CSW problem
			name = name.TrimStart(@"///".ToCharArray());
			// end Kludge

			return name;
		}

		protected SourceFileData.CODE_t Parse_CODE(string capture)
		{
			SourceFileData.CODE_t code;

			code.Block = "nothing";
			code.Line = 0;
			code.Name = "nothing";
			code.Type = "nothing";

			return code;
		}

		/// <summary>
		/// Works on the slot filled by ScanSourceFileData for the same index; without it the slot
		/// is null and this throws. The branch follows the type from the template's INFO header,
		/// not info.Type, and any other header type leaves the text unchanged apart from renaming.
		/// </summary>
		public string ChangeSourceFileData(int file_index, UserProf profile, CTransformerInfo.Item_t info)
		{
			string file;
			CTextEditor editor = new CTextEditor(fSourceFileData[file_index].SourceText);

			if (fSourceFileData[file_index].Info.Type == "h")
			{
				ChangeDefines(file_index, profile, editor);
			}

			if (fSourceFileData[file_index].Info.Type == "c")
			{
				ChangeCode(file_index, profile, editor);
			}

			// should only do this for first file GenericApp.c
			if (info.TransformerType == "User")
			{
				// Runs after the define and code hooks, so names in text they inserted are renamed
				// too.
				ChangeAppName(file_index, profile, editor);
			}

			file = editor.m_Edited;
			return file;
		}

		/// <summary>
		/// Same flow as the UserProf overload but without renaming.
		/// </summary>
		public string ChangeSourceFileData(int file_index, ZigBeeProf profile, CTransformerInfo.Item_t info)
		{
			string file;
			CTextEditor editor = new CTextEditor(fSourceFileData[file_index].SourceText);

			if (fSourceFileData[file_index].Info.Type == "h")
			{
				ChangeDefines(file_index, profile, editor);
			}

			if (fSourceFileData[file_index].Info.Type == "c")
			{
				ChangeCode(file_index, profile, editor);
			}

			file = editor.m_Edited;
			return file;
		}

		/// <summary>
		/// For 'c' templates both the define and code hooks run, defines first; 'h' templates get
		/// only the define hooks.
		/// </summary>
		public string ChangeSourceFileData(int file_index, ProjectSettings_t settings, CTransformerInfo.Item_t info)
		{
			string file;
			CTextEditor editor = new CTextEditor(fSourceFileData[file_index].SourceText);

			if (fSourceFileData[file_index].Info.Type == "h")
			{
				ChangeDefines(file_index, settings, editor);
			}

			if (fSourceFileData[file_index].Info.Type == "c")
			{
				ChangeDefines(file_index, settings, editor);
				ChangeCode(file_index, settings, editor);
			}

			file = editor.m_Edited;
			return file;
		}

		/// <summary>
		/// Case-sensitive replacement of three spellings over the whole edited text: with Name
		/// 'Lamp', 'GenericAppTask' becomes 'LampTask', 'GENERICAPP_X' becomes 'LAMP_X' and
		/// 'genericAppY' becomes 'LampY'; other casings stay as they are.
		/// </summary>
		protected void ChangeAppName(int file_index, UserProf profile, CTextEditor editor)
		{
			string file = editor.m_Edited.Replace("GenericApp", profile.Name);
			file = file.Replace("GENERICAPP",profile.Name.ToUpper());
			file = file.Replace("genericApp",profile.Name);
			editor.m_Edited = file;
		}

		/// <summary>
		/// In all three overloads replacement runs before insertion, so an insert hook sees text
		/// already changed by the replace hook.
		/// </summary>
		protected void ChangeDefines(int file_index, UserProf profile, CTextEditor editor)
		{
			ReplaceDefines(file_index, profile, editor);
			InsertDefines(file_index, profile, editor);
		}
		protected void ChangeDefines(int file_index, ZigBeeProf profile, CTextEditor editor)
		{
			ReplaceDefines(file_index, profile, editor);
			InsertDefines(file_index, profile, editor);
		}
		protected void ChangeDefines(int file_index, ProjectSettings_t settings, CTextEditor editor)
		{
			ReplaceDefines(file_index, settings, editor);
			InsertDefines(file_index, settings, editor);
		}

		/// <summary>
		/// Empty extension points for overriding classes, which get the editor holding the working
		/// copy of the template.
		/// </summary>
		public virtual void ReplaceDefines(int file_index, UserProf profile, CTextEditor editor){}
		public virtual void ReplaceDefines(int file_index, ZigBeeProf profile, CTextEditor editor){}
		public virtual void ReplaceDefines(int file_index, ProjectSettings_t settings, CTextEditor editor){}

		public virtual void InsertDefines(int file_index, UserProf profile, CTextEditor editor){}
		public virtual void InsertDefines(int file_index, ZigBeeProf profile, CTextEditor editor){}
		public virtual void InsertDefines(int file_index, ProjectSettings_t settings, CTextEditor editor){}


		/// <summary>
		/// Builds one CR LF-terminated line from the new fields, e.g. NewName 'NAME' and NewValue
		/// '3' give '#define NAME 3\r\n'; empty fields leave stray spaces.
		/// </summary>
		protected string CreateDefine(SourceFileData.DEFINE_t define)
		{
			string source = "#define ";
			source += define.NewName;
			source += " ";
			source += define.NewValue;
			source += "\r\n";
			return source;
		}

		/// <summary>
		/// Replace runs before insert. m_DeltaLines holds the net lines added or removed since the
		/// editor was made, the offset between scan-time Line values and lines of the edited text;
		/// only this overload zeroes it first.
		/// </summary>
		protected void ChangeCode(int file_index, UserProf profile, CTextEditor editor)
		{
			editor.m_DeltaLines = 0;
			ReplaceCode(file_index, profile, editor);
			InsertCode(file_index, profile, editor);
		}
		protected void ChangeCode(int file_index, ZigBeeProf profile, CTextEditor editor)
		{
			ReplaceCode(file_index, profile, editor);
			InsertCode(file_index, profile, editor);
		}
		/// <summary>
		/// Uses the hook overloads without a profile argument, so the settings are not passed to
		/// them.
		/// </summary>
		protected void ChangeCode(int file_index, ProjectSettings_t settings, CTextEditor editor)
		{
			ReplaceCode(file_index, editor);
			InsertCode(file_index, editor);
		}

		public virtual void ReplaceCode(int file_index, UserProf profile, CTextEditor editor){}
		public virtual void ReplaceCode(int file_index, ZigBeeProf profile, CTextEditor editor){}
		public virtual void ReplaceCode(int file_index, CTextEditor editor){}

		public virtual void InsertCode(int file_index, UserProf profile, CTextEditor editor){}
		public virtual void InsertCode(int file_index, ZigBeeProf profile, CTextEditor editor){}
		public virtual void InsertCode(int file_index, CTextEditor editor){}

		protected string CreateCode(SourceFileData.CODE_t code)
		{
			string source = "\r\n";
			return source;
		}

		/// <summary>
		/// Deletes every line containing one of the three tags, one line per pass, searching again
		/// from the start after each deletion. Each tag is expected at the start of its line, where
		/// ToLine gives that line's own zero-based index for Delete.
		/// </summary>
		public string CleanSourceFile(string text)
		{
			CTextEditor editor;
			editor = new CTextEditor(text);
			int position;

			// clean up special tag lines
			while ((position = editor.m_Edited.IndexOf("///F8W")) != -1)
			{
				editor.Delete(editor.ToLine(position));
			}

			while ((position = editor.m_Edited.IndexOf("///CODEBLOCK")) != -1)
			{
				editor.Delete(editor.ToLine(position));
			}

			while ((position = editor.m_Edited.IndexOf("///INNERBLOCK")) != -1)
			{
				editor.Delete(editor.ToLine(position));
			}

			return editor.m_Edited;
		}
	}

	/// <summary>
	/// Loads template text from the string resources named EVTARIX.Commonlib.Templates in this
	/// assembly, keyed by the template's file name.
	/// </summary>
	public sealed class PBTemplate
	{
	public PBTemplate()
	{
	}

	/// <summary>
	/// Only names listed in the switch are looked up; any other name, a missing resource or a
	/// swallowed exception leaves result null, and the INFO scan then throws on the null text
	/// inside ScanSourceFileData's catch.
	/// </summary>
	public string GetSource(string filename)
	{
		string result = null;
		ResourceManager rm = new ResourceManager("EVTARIX.Commonlib.Templates", Assembly.GetExecutingAssembly());

		try
		{
			switch (filename)
			{
				case "GenericApp.c":
					result = rm.GetString("GenericApp.c",CultureInfo.CurrentCulture);
					break;
				case "GenericApp.h":
					result = rm.GetString("GenericApp.h",CultureInfo.CurrentCulture);
					break;
				case "OSAL_GenericApp.c":
					result = rm.GetString("OSAL_GenericApp.c",CultureInfo.CurrentCulture);
					break;
				case "DLC03395_App.h":
					result = rm.GetString("DLC03395_App.h",CultureInfo.CurrentCulture);
					break;
				case "DRC03392_App.h":
					result = rm.GetString("DRC03392_App.h",CultureInfo.CurrentCulture);
					break;
				case "LSM02080_App.h":
					result = rm.GetString("LSM02080_App.h",CultureInfo.CurrentCulture);
					break;
				case "NLMEDE.h":
					result = rm.GetString("NLMEDE.h",CultureInfo.CurrentCulture);
					break;
				case "nwk_globals.h":
					result = rm.GetString("nwk_globals.h",CultureInfo.CurrentCulture);
					break;
				case "OS03393_App.h":
					result = rm.GetString("OS03393_App.h",CultureInfo.CurrentCulture);
					break;
				case "SLC03394_App.h":
					result = rm.GetString("SLC03394_App.h",CultureInfo.CurrentCulture);
					break;
				case "SRC03391_App.h":
					result = rm.GetString("SRC03391_App.h",CultureInfo.CurrentCulture);
					break;
				case "ZDApp.c":
					result = rm.GetString("ZDApp.c",CultureInfo.CurrentCulture);
					break;
				case "ZDApp.h":
					result = rm.GetString("ZDApp.h",CultureInfo.CurrentCulture);
					break;
			}
		}
		catch
		{
		}

			return result;
		}
	}



	/// <summary>
	/// Line-oriented editing of a working copy (fEdited) of the text it was built with, which
	/// fOriginal keeps unless reassigned. Lines are zero-based and split at '\n' only, so a
	/// preceding '\r' stays part of the line. Cut and Copy fill a one-slot buffer for the
	/// buffer-taking Paste overloads; fPosition is the caret those without a line use, and
	/// fDeltaLines accumulates the net lines added or removed.
	/// </summary>
	public class CTextEditor
	{
		protected string fOriginal;
		protected string fEdited;
		private int fPosition = 0;
		protected int fDeltaLines = 0;

		public CTextEditor(string text)
		{
			fEdited = fOriginal = text;
			fBuffer = null;
		}

		public int m_Position
		{
			get
			{
				return fPosition;
			}
		}

		public string m_Original
		{
			get
			{
				return fOriginal;
			}
			set
			{
				fOriginal = value;
			}
		}

		public string m_Edited
		{
			get
			{
				return fEdited;
			}
			set
			{
				fEdited = value;
			}
		}

		public int m_DeltaLines
		{
			get
			{
				return fDeltaLines;
			}
			set
			{
				fDeltaLines = value;
			}
		}

		/// <summary>
		/// Removes a character range into the buffer, leaves the caret where the range began and
		/// lowers fDeltaLines by the number of '\n' removed; cutting 'a\nb\n' subtracts 2.
		/// </summary>
		public string Cut(int start, int length)
		{
			fBuffer = fEdited.Substring(start,length);
			fEdited = fEdited.Remove(start,length);
			fPosition = start;
			fDeltaLines -= LineCount(fBuffer);
			return fBuffer;
		}
		/// <summary>
		/// Removes one whole line with its break, from the start of the line to the start of the
		/// next, and lowers fDeltaLines by one.
		/// </summary>
		public string Cut(int line)
		{
			int length = ToPosition(line+1) - ToPosition(line);
			int start  = ToPosition(line);
			fBuffer = fEdited.Substring(start,length);
			fEdited = fEdited.Remove(start,length);
			fPosition = start;
			fDeltaLines -= 1;
			return fBuffer;
		}
		public string Copy(int line, int num)
		{
			for(int i=0;i<num;i++)
			{
				int length = ToPosition(line+1) - ToPosition(line);
				int start  = ToPosition(line);
				fBuffer = fEdited.Substring(start,length);
			}
			return fBuffer;
		}

		/// <summary>
		/// Puts one whole line, with its break, into the buffer without changing the text or the
		/// caret.
		/// </summary>
		public string Copy(int line)
		{
			int length = ToPosition(line+1) - ToPosition(line);
			int start  = ToPosition(line);
			fBuffer = fEdited.Substring(start,length);
			return fBuffer;
		}

		/// <summary>
		/// Inserts at the start of the given line, so the text lands before that line and needs its
		/// own line break to stay separate. The caret moves past the text and fDeltaLines rises by
		/// its '\n' count.
		/// </summary>
		public void Paste(int line, string text, bool overwrite)
		{
			int pos  = ToPosition(line);;
			fEdited = fEdited.Insert(pos,text);
			fPosition = pos + text.Length;
			fDeltaLines += LineCount(text);
		}

		/// <summary>
		/// Inserts the buffer from the last Cut or Copy; before either has run fBuffer is null and
		/// Insert throws.
		/// </summary>
		public void Paste(int line, bool overwrite)
		{
			int pos  = ToPosition(line);;
			fEdited = fEdited.Insert(pos,fBuffer);
			fPosition = pos + fBuffer.Length;
			fDeltaLines += LineCount(fBuffer);
		}

		/// <summary>
		/// Inserts the buffer at the caret and advances the caret, so repeated calls append in
		/// order.
		/// </summary>
		public void Paste(bool overwrite)
		{
			fEdited = fEdited.Insert(fPosition,fBuffer);
			fPosition += fBuffer.Length;
			fDeltaLines += LineCount(fBuffer);
		}

		public void Paste(string text, bool overwrite)
		{
			fEdited = fEdited.Insert(fPosition,text);
			fPosition += text.Length;
			fDeltaLines += LineCount(text);
		}

		/// <summary>
		/// Removes the same span as Cut(line) without keeping it.
		/// </summary>
		public   void Delete(int line)
		{
			int length = ToPosition(line+1) - ToPosition(line);
			int start  = ToPosition(line);
			fEdited = fEdited.Remove(start,length);
			fDeltaLines -= 1;
		}

		/// <summary>
		/// Removing at the same index num times deletes num consecutive lines, since each removal
		/// shifts the next line up to that index.
		/// </summary>
		public void Delete(int line, int num)
		{
			for(int i=0;i<num;i++)
			{
				int length = ToPosition(line+1) - ToPosition(line);
				int start  = ToPosition(line);
				fEdited = fEdited.Remove(start,length);
			}
			fDeltaLines -= num;
		}

		// private functions

		private int GotoLine(int line)
		{
			fPosition = fEdited.IndexOf("\n",0,line) + 1;
			return fPosition;
		}

		private int ToPosition(int line)
		{
			int position = 0;
			while(line-- != 0)
			{
				while((position < fEdited.Length -1) && fEdited[position++] != '\n'){};
				position++;
			}
			if (position == 0) position = 1; // bug in fEdited
			return position -1;
		}

		/// <summary>
		/// Counts the '\n' characters before position, plus one when the character just before it
		/// is not '\n'. At a line start that is the zero-based line index: in 'ab\ncd', position 3
		/// gives 1, while position 4, inside that line, gives 2; position 0 gives 0.
		/// </summary>
		public int ToLine(int position)
		{
			int line = 0;
			if (position != 0)
			{
				string text = fEdited.Substring(0,position);
				int end = 0;
				while (end < position)
				{
					while ((text[end] != '\n') && (end < (text.Length - 1)))
					{end++;}
					line++;
					end++;
				}
				return line;
			}
			return 0;
		}

		/// <summary>
		/// Static form of the same count for any text, used by the scans on the unedited
		/// SourceText.
		/// </summary>
		public static int ToLine(string text, int position)
		{
			int line = 0;
			int end = 0;
			if (position != 0)
			{
				text = text.Substring(0,position);
				while (end < position)
				{
					while ((text[end] != '\n') && (end < text.Length - 1))
					{end++;}
					line++;
					end++;
				}
			}
			return line;
		}

		/// <summary>
		/// Counts '\n' characters, so a fragment without a line break counts as zero lines and
		/// leaves fDeltaLines unchanged.
		/// </summary>
		private int LineCount(string text)
		{
			int position = 0;
			int length   = text.Length;
			int nrlines  = 0;

			while (position != length)
			{
				if (text[position++] == '\n') nrlines++;
			}

			return nrlines;
		}

		private int LineCount(string text, int start, int length)
		{

			int getposition = start;
			int stoposition = getposition + length;
			int nrlines    = 0;

			while (getposition != stoposition)
			{
				if (text[getposition++] == '\n') nrlines++;
			}

			return nrlines;
		}


		/// <summary>
		/// Last text taken by Cut or Copy; null until one of them runs.
		/// </summary>
		private string fBuffer;
	}


	/// <summary>
	/// Generates one set of source files per buildable user profile; the template list is loaded
	/// into the shared CTransformerInfo during construction, so it is ready before Transform.
	/// </summary>
	public class CUserTransformer
	{
		public CUserTransformer(CProject project, CSourceProcessor data, CTransformerInfo info, string filename)
		{
			fProject = project;
			fSourceProcessor = data;
			fTransformerInfo = info;
			InitTransformer(filename);
		}

		/// <summary>
		/// Changes the process current directory to the output folder as a side effect. Every
		/// template is rescanned for every profile, so each profile starts from the unedited
		/// resource text rather than from another profile's output.
		/// </summary>
		public bool Transform(CProjectContent content)
		{
			// create new directory
			Directory.CreateDirectory(fProject.m_ProjectFolder + "\\UserDeviceFiles");
			Directory.SetCurrentDirectory(fProject.m_ProjectFolder + "\\UserDeviceFiles");

			string path;
			TextWriter txt;
			int i;
			string file;
			foreach (UserProf profile in content.fProjectData.UserProfileColl)
			{
				if (profile.Buildable)
				{
					// Stops at the first entry whose Name is null, so entries after a FILE element
					// without a Name attribute are not processed.
					for(i = 0;fTransformerInfo.Items[i].Name != null; i++)
					{
						// The processor reads the file name from its own CTransformerInfo, so
						// index i refers to the same template only when that is the instance
						// filled here.
						fSourceProcessor.ScanSourceFileData(i);
						file =  fSourceProcessor.ChangeSourceFileData(i,profile, fTransformerInfo.Items[i]);
						file = fSourceProcessor.CleanSourceFile(file);
						// create new file
						if (fTransformerInfo.Items[i].Name ==  "OSAL_GenericApp.c")
						{ path = fProject.m_ProjectFolder + "\\UserDeviceFiles\\" + "OSAL_" + profile.Name + ".c";}
						else
						{ path = fProject.m_ProjectFolder + "\\UserDeviceFiles\\" + profile.Name + "." + fTransformerInfo.Items[i].Type;}
						// File.CreateText overwrites a file of the same name; profile 'Lamp' with
						// Type 'h' writes Lamp.h, while the OSAL template becomes OSAL_Lamp.c.
						txt = File.CreateText(path);
						txt.Write(file);
						txt.Close();
					}
				}
			}
			return false;
		}


		/// <summary>
		/// Reads the XML list with external resolution disabled, then copies it into
		/// fTransformerInfo. Any failure, including a parse error or a missing Version element,
		/// shows the same message and leaves whatever was copied before it.
		/// </summary>
		private void InitTransformer(string filename)
		{
			try
			{
				StreamReader file = File.OpenText(filename);
				string info = file.ReadToEnd();
				file.Close();
				XmlDocument doc = new XmlDocument();
				doc.XmlResolver = null;
				doc.LoadXml(info);
				GetTransformerInfo(doc);
			}
			catch
			{
				MessageBox.Show("File not found", "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
			}
		}
		/// <summary>
		/// Version comes from the first Version element's first attribute only when it is named
		/// Value; with no Version element anodelist[0] is null and the throw skips the FILE
		/// elements. Each FILE element fills the next Items slot in document order from its Name,
		/// Type, TransformerType and Makefile attributes; j counts elements, so one lacking Name
		/// still takes a slot.
		/// </summary>
		private bool GetTransformerInfo(XmlDocument doc)
		{
			XmlNodeList anodelist;
			XmlAttributeCollection attriblist;

			// get version number
			anodelist=doc.GetElementsByTagName("Version");
			if (anodelist[0].Attributes[0].Name == "Value")
			{
				fTransformerInfo.Version = anodelist[0].Attributes[0].Value;
			}

			anodelist=doc.GetElementsByTagName("FILE");
			int j = 0;
			foreach (XmlNode filer in anodelist)
			{
				attriblist = filer.Attributes;
				foreach(XmlAttribute attribute in attriblist)
				{
					if (attribute.Name == "Name")
					{
						fTransformerInfo.Items[j].Name = attribute.Value;
					}
					else if (attribute.Name == "Type")
					{
						fTransformerInfo.Items[j].Type = attribute.Value;
					}
					else if (attribute.Name == "TransformerType")
					{
						fTransformerInfo.Items[j].TransformerType = attribute.Value;
					}
					else if (attribute.Name == "Makefile")
					{
						fTransformerInfo.Items[j].Makefile = attribute.Value;
					}
				}
				j++;
			}
			return false;
		}
		protected CProject fProject;
		protected CSourceProcessor fSourceProcessor;
		protected CTransformerInfo fTransformerInfo;
	}



	/// <summary>
	/// Generates one header per buildable ZigBee profile whose name matches a known device.
	/// </summary>
	public class CZigBeeTransformer
	{
		public CZigBeeTransformer(CProject project, CSourceProcessor data, CTransformerInfo info, string filename)
		{
			fProject = project;
			fSourceProcessor = data;
			fTransformerInfo = info;
			InitTransformer(filename);
		}

		public bool Transform(CProjectContent content)
		{
			// create new directory
			Directory.CreateDirectory(fProject.m_ProjectFolder + "\\ZigBee Device Files");
			Directory.SetCurrentDirectory(fProject.m_ProjectFolder + "\\ZigBee Device Files");

			//delete all previous files
			string[] filepaths = Directory.GetFiles(fProject.m_ProjectFolder + "\\ZigBee Device Files");
			int i;
			// Every file already in the folder is deleted first, so headers from profiles no
			// longer present do not remain.
			if (filepaths != null)
			{
				for (i = 0; i<filepaths.Length; i++)
				{File.Delete(filepaths[i]);}
			}

			// Maps a template file name to the profile that fills it; profile names outside the
			// six listed are ignored. Two profiles with the same listed name add the same key
			// twice, which ListDictionary.Add rejects with an ArgumentException.
			ListDictionary profDic = new ListDictionary();

			foreach (ZigBeeProf profile in content.fProjectData.ZigBeeProfileColl)
			{
				switch (profile.Name)
				{
					case "Dimmer Load Controller":
						profDic.Add("DLC03395_App.h", profile);
						break;
					case "Dimmer Remote Control":
						profDic.Add("DRC03392_App.h", profile);
						break;
					case "Light Sensor Monochromatic":
						profDic.Add("LSM02080_App.h", profile);
						break;
					case "Occupancy Sensor":
						profDic.Add("OS03393_App.h", profile);
						break;
					case "Switch Load Controller":
						profDic.Add("SLC03394_App.h", profile);
						break;
					case "Switch Remote Control":
						profDic.Add("SRC03391_App.h", profile);
						break;
				}
			}

			TextWriter txt;
			string file;
			ZigBeeProf zigProfile;
			for(i = 0;fTransformerInfo.Items[i].Name != null; i++)
			{
				// The indexer returns null for a template no profile maps to, so those templates,
				// including any .c entries, are skipped.
				zigProfile = (ZigBeeProf)profDic[fTransformerInfo.Items[i].Name];
				if (zigProfile != null && zigProfile.Buildable)
				{
					fSourceProcessor.ScanSourceFileData(i);
					file =  fSourceProcessor.ChangeSourceFileData(i, zigProfile, fTransformerInfo.Items[i]);
					file = fSourceProcessor.CleanSourceFile(file);
					// create new file
					string device = fProject.m_ProjectFolder + "\\ZigBee Device Files\\" + zigProfile.Name + "." + fTransformerInfo.Items[i].Type;
					// Output is named after the profile, e.g. 'Occupancy Sensor' with Type 'h'
					// writes 'Occupancy Sensor.h'.
					txt = File.CreateText(device);
					txt.Write(file);
					txt.Close();
				}
			}
			return false;
		}


		private void InitTransformer(string filename)
		{
			try
			{
				StreamReader file = File.OpenText(filename);
				string info = file.ReadToEnd();
				file.Close();
				XmlDocument doc = new XmlDocument();
				doc.XmlResolver = null;
				doc.LoadXml(info);
				GetTransformerInfo(doc);
			}
			catch
			{
				MessageBox.Show("File not found", "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
			}
		}
		/// <summary>
		/// Same reading as in CUserTransformer; the attribute names are distinct, so the separate
		/// if tests give the same result as an else-if chain.
		/// </summary>
		private bool GetTransformerInfo(XmlDocument doc)
		{
			XmlNodeList anodelist;
			XmlAttributeCollection attriblist;

			// get version number
			anodelist=doc.GetElementsByTagName("Version");
			if (anodelist[0].Attributes[0].Name == "Value")
			{
				fTransformerInfo.Version = anodelist[0].Attributes[0].Value;
			}

			anodelist=doc.GetElementsByTagName("FILE");
			int j = 0;
			foreach (XmlNode filer in anodelist)
			{
				attriblist = filer.Attributes;
				foreach(XmlAttribute attribute in attriblist)
				{
					if (attribute.Name == "Name")
					{
						fTransformerInfo.Items[j].Name = attribute.Value;
					}
					if (attribute.Name == "Type")
					{
						fTransformerInfo.Items[j].Type = attribute.Value;
					}
					if (attribute.Name == "TransformerType")
					{
						fTransformerInfo.Items[j].TransformerType = attribute.Value;
					}
					else if (attribute.Name == "Makefile")
					{
						fTransformerInfo.Items[j].Makefile = attribute.Value;
					}
				}
				j++;
			}
			return false;
		}
		protected CProject fProject;
		protected CSourceProcessor fSourceProcessor;
		protected CTransformerInfo fTransformerInfo;

	}


	/// <summary>
	/// Applies the project settings to every template in its list and writes each under its own
	/// template file name.
	/// </summary>
	public class CDeviceTransformer
	{
		public CDeviceTransformer(CProject project, CSourceProcessor data, CTransformerInfo info, string filename)
		{
			fProject = project;
			fSourceProcessor = data;
			fTransformerInfo = info;
			InitTransformer(filename);
		}

		public bool Transform(CProjectContent content)
		{
			// create new directory
			Directory.CreateDirectory(fProject.m_ProjectFolder + "\\Device Settings Files");
			Directory.SetCurrentDirectory(fProject.m_ProjectFolder + "\\Device Settings Files");

			// go through file list and write files
		{

			TextWriter txt;
			int i;
			// No profile filter applies here and old files are not deleted first; regenerating
			// overwrites files of the same name.
			for(i = 0;fTransformerInfo.Items[i].Name != null; i++)
			{
				fSourceProcessor.ScanSourceFileData(i);
				string file =  fSourceProcessor.ChangeSourceFileData(i, content.fProjectData.ProjectSettings, fTransformerInfo.Items[i]);
				file = fSourceProcessor.CleanSourceFile(file);
				// create new file
				string device = fProject.m_ProjectFolder + "\\Device Settings Files\\" + fTransformerInfo.Items[i].Name;
				txt = File.CreateText(device);
				txt.Write(file);
				txt.Close();
			}
		}
			return false;
		}


		private void InitTransformer(string filename)
		{
			try
			{
				StreamReader file = File.OpenText(filename);
				string info = file.ReadToEnd();
				file.Close();
				XmlDocument doc = new XmlDocument();
				doc.XmlResolver = null;
				doc.LoadXml(info);
				GetTransformerInfo(doc);
			}
			catch
			{
				MessageBox.Show("Transformer file error", "Error", MessageBoxButtons.OK, MessageBoxIcon.Stop);
			}
		}
		private bool GetTransformerInfo(XmlDocument doc)
		{
			XmlNodeList anodelist;
			XmlAttributeCollection attriblist;

			// get version number
			anodelist=doc.GetElementsByTagName("Version");
			if (anodelist[0].Attributes[0].Name == "Value")
			{
				fTransformerInfo.Version = anodelist[0].Attributes[0].Value;
			}

			anodelist=doc.GetElementsByTagName("FILE");
			int j = 0;
			foreach (XmlNode filer in anodelist)
			{
				attriblist = filer.Attributes;
				foreach(XmlAttribute attribute in attriblist)
				{
					if (attribute.Name == "Name")
					{
						fTransformerInfo.Items[j].Name = attribute.Value;
					}
					else if (attribute.Name == "Type")
					{
						fTransformerInfo.Items[j].Type = attribute.Value;
					}
					else if (attribute.Name == "TransformerType")
					{
						fTransformerInfo.Items[j].TransformerType = attribute.Value;
					}
					else if (attribute.Name == "Makefile")
					{
						fTransformerInfo.Items[j].Makefile = attribute.Value;
					}
				}
				j++;
			}
			return false;
		}
		protected CProject fProject;
		protected CSourceProcessor fSourceProcessor;
		protected CTransformerInfo fTransformerInfo;

	}
}
