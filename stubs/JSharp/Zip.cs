// Stand-in for java.util.zip.ZipFile and java.util.zip.ZipEntry (J# runtime, vjslib): a zip archive
// named by its path, and an entry named inside it.
namespace java.util.zip
{
	public class ZipFile
	{
		private readonly string name;

		public ZipFile(string name)
		{
			this.name = name;
		}

		/// <summary>The path of the archive.</summary>
		public string getName()
		{
			return name;
		}
	}

	public class ZipEntry
	{
		private readonly string name;

		public ZipEntry(string name)
		{
			this.name = name;
		}

		/// <summary>The name of the entry inside the archive.</summary>
		public string getName()
		{
			return name;
		}
	}
}
