using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace MiteRio
{
	/// <summary>
	/// Settings files (ini: [section] and key=value lines) and file paths. Sections and keys are
	/// matched without regard to case. Files are written in UTF-8; a file that is not valid
	/// UTF-8 is read as Shift-JIS. Backslashes in paths are taken as directory separators.
	/// </summary>
	public static class Com05
	{
		private static readonly object m_IniLock = new object();

		/// <summary>
		/// Reads one value. Returns 0 when the key is found, 15 when the file, section or key is
		/// missing (the value is then ""), -255 when the file can't be read.
		/// </summary>
		public static int Com05_IniGet(string PI_Path, string PI_Section, string PI_Key, ref string PO_Value)
		{
			PO_Value = "";
			try
			{
				List<string> lines = ReadIniLines(PI_Path);
				int idx = FindKey(lines, PI_Section, PI_Key, out _);
				if (idx < 0)
				{
					return 15;
				}
				string line = lines[idx];
				PO_Value = line.Substring(line.IndexOf('=') + 1).Trim();
				return 0;
			}
			catch (Exception)
			{
				return -255;
			}
		}

		/// <summary>
		/// Writes one value, adding the section and key when they are missing and keeping every
		/// other line. Returns 0, or -255 when the file can't be written.
		/// </summary>
		public static int Com05_IniSet(string PI_Path, string PI_Section, string PI_Key, string PI_Value)
		{
			try
			{
				lock (m_IniLock)
				{
					string path = LocalPath(PI_Path);
					List<string> lines = ReadIniLines(path);
					string entry = PI_Key + "=" + PI_Value;
					int sectionEnd;
					int idx = FindKey(lines, PI_Section, PI_Key, out sectionEnd);
					if (idx >= 0)
					{
						lines[idx] = entry;
					}
					else if (sectionEnd >= 0)
					{
						lines.Insert(sectionEnd, entry);
					}
					else
					{
						lines.Add("[" + PI_Section + "]");
						lines.Add(entry);
					}
					string dir = Path.GetDirectoryName(path);
					if (!string.IsNullOrEmpty(dir))
					{
						Directory.CreateDirectory(dir);
					}
					File.WriteAllText(path, string.Join("\r\n", lines) + "\r\n", new UTF8Encoding(false));
				}
				return 0;
			}
			catch (Exception)
			{
				return -255;
			}
		}

		/// <summary>Joins a folder and a file name into PO_FullPath.</summary>
		public static int Com05_PathBuild(string PI_Dir, string PI_File, ref string PO_FullPath)
		{
			PO_FullPath = Path.Combine(LocalPath(PI_Dir), LocalPath(PI_File));
			return 0;
		}

		/// <summary>
		/// Returns 0 when the file exists, 15 when it does not; with PI_ShowMsg the missing file is
		/// also reported in a message box.
		/// </summary>
		public static int Com05_CheckFileExist(string PI_Path, bool PI_ShowMsg)
		{
			if (File.Exists(LocalPath(PI_Path)))
			{
				return 0;
			}
			if (PI_ShowMsg)
			{
				MessageBox.Show("ファイルが見つかりません。\r\n" + PI_Path, "ファイル確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
			}
			return 15;
		}

		/// <summary>The path with backslashes turned into this system's separator.</summary>
		internal static string LocalPath(string PI_Path)
		{
			return (PI_Path ?? "").Replace('\\', Path.DirectorySeparatorChar);
		}

		private static List<string> ReadIniLines(string PI_Path)
		{
			string path = LocalPath(PI_Path);
			List<string> lines = new List<string>();
			if (!File.Exists(path))
			{
				return lines;
			}
			byte[] bytes = File.ReadAllBytes(path);
			string text;
			try
			{
				text = new UTF8Encoding(false, true).GetString(bytes);
			}
			catch (DecoderFallbackException)
			{
				text = Encoding.GetEncoding(932).GetString(bytes);
			}
			text = text.TrimStart('\uFEFF');
			lines.AddRange(text.Replace("\r\n", "\n").Split('\n'));
			while (lines.Count > 0 && lines[lines.Count - 1].Trim() == "")
			{
				lines.RemoveAt(lines.Count - 1);
			}
			return lines;
		}

		/// <summary>
		/// Index of the key's line in the section, or -1. PO_SectionEnd is the index after the
		/// section's last entry (where a new key goes), or -1 when the section is missing.
		/// </summary>
		private static int FindKey(List<string> PI_Lines, string PI_Section, string PI_Key, out int PO_SectionEnd)
		{
			PO_SectionEnd = -1;
			bool inSection = false;
			for (int i = 0; i < PI_Lines.Count; i++)
			{
				string line = PI_Lines[i].Trim();
				if (line.StartsWith("[") && line.EndsWith("]"))
				{
					if (inSection)
					{
						return -1;
					}
					inSection = string.Equals(line.Substring(1, line.Length - 2).Trim(), PI_Section, StringComparison.OrdinalIgnoreCase);
					if (inSection)
					{
						PO_SectionEnd = i + 1;
					}
					continue;
				}
				if (!inSection || line == "" || line.StartsWith(";"))
				{
					continue;
				}
				PO_SectionEnd = i + 1;
				int eq = line.IndexOf('=');
				if (eq > 0 && string.Equals(line.Substring(0, eq).Trim(), PI_Key, StringComparison.OrdinalIgnoreCase))
				{
					return i;
				}
			}
			return -1;
		}
	}
}
