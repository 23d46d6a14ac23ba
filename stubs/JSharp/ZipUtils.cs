// Stand-in for jay.utils.zipping.ZipUtils (a zip helper over the J# java.util.zip types), over
// System.IO.Compression.ZipArchive: creates an archive and adds files to it.
using System.IO;
using System.IO.Compression;
using ZipFile = java.util.zip.ZipFile;
using ZipEntry = java.util.zip.ZipEntry;

namespace jay.utils.zipping
{
	/// <summary>Decides whether an entry already in the archive is kept; null keeps every entry.</summary>
	public delegate bool FilterEntryMethod(ZipEntry e);

	public class ZipUtils
	{
		/// <summary>Writes an archive with no entries at the path, replacing any file there.</summary>
		public static ZipFile CreateEmptyZipFile(string path)
		{
			using (FileStream stream = new FileStream(path, FileMode.Create))
			using (new ZipArchive(stream, ZipArchiveMode.Create))
			{
			}
			return new ZipFile(path);
		}

		/// <summary>
		/// Adds each file under its own name; an entry of the same name, or one the filter refuses,
		/// is dropped first.
		/// </summary>
		public static void UpdateZipFile(ZipFile zipFile, FilterEntryMethod filter, string[] paths)
		{
			using (ZipArchive archive = OpenArchive(zipFile.getName()))
			{
				foreach (ZipArchiveEntry entry in new System.Collections.Generic.List<ZipArchiveEntry>(archive.Entries))
				{
					bool replaced = false;
					foreach (string path in paths)
						if (EntryName(path) == entry.FullName) replaced = true;
					if (replaced || (filter != null && !filter(new ZipEntry(entry.FullName))))
						entry.Delete();
				}

				foreach (string path in paths)
				{
					ZipArchiveEntry entry = archive.CreateEntry(EntryName(path), CompressionLevel.Optimal);
					using (Stream target = entry.Open())
					using (FileStream source = File.OpenRead(path))
						source.CopyTo(target);
				}
			}
		}

		private static ZipArchive OpenArchive(string path)
		{
			return new ZipArchive(new FileStream(path, FileMode.Open, FileAccess.ReadWrite), ZipArchiveMode.Update);
		}

		/// <summary>The file name without its folder; the callers' paths may use either separator.</summary>
		private static string EntryName(string path)
		{
			return path.Substring(path.LastIndexOfAny(new char[] { '\\', '/' }) + 1);
		}
	}
}
