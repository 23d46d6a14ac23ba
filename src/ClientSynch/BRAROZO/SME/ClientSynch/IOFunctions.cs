using System;
using System.IO;

namespace BRAROZO.SME.ClientSynch
{
	/// <summary>
	/// Path helpers for the export files. The paths are Windows paths, so either separator ends a
	/// folder name.
	/// </summary>
	public class IOFunctions
	{
		private static readonly char[] _separators = new char[] {'\\', '/'};

		/// <summary>
		/// The folder part of a path, without the last separator; "" when the path names no folder.
		/// </summary>
		public static string FileDirectory(string filePath)
		{
			int last = filePath.LastIndexOfAny(_separators);
			if (last < 0) return "";
			return filePath.Substring(0, last);
		}

		/// <summary>
		/// The file name part of a path, with its extension.
		/// </summary>
		public static string FileName(string filePath)
		{
			return filePath.Substring(filePath.LastIndexOfAny(_separators) + 1);
		}

		/// <summary>
		/// True when the folder the file is to be written in exists.
		/// </summary>
		public static bool ValidateFileDirectory(string filePath)
		{
			return Directory.Exists(FileDirectory(filePath));
		}
	}
}
