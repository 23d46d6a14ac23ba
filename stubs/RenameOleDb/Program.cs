// Build tool (no stand-in): copies a System.Data.dll with its System.Data.OleDb namespace renamed.
using System;
using System.IO;
using Mono.Cecil;

namespace RenameOleDb
{
	internal static class Program
	{
		private const string OleDbNamespace = "System.Data.OleDb";
		private const string RenamedNamespace = "System.Data.OleDbRenamed";

		/// <summary>
		/// RenameOleDb source.dll destination.dll: several builds may run this at once, so the copy is
		/// written to a file of its own and then moved into place; one already there is kept.
		/// </summary>
		private static int Main(string[] args)
		{
			if (args.Length != 2)
			{
				Console.Error.WriteLine("usage: RenameOleDb source.dll destination.dll");
				return 2;
			}
			string destination = Path.GetFullPath(args[1]);
			Directory.CreateDirectory(Path.GetDirectoryName(destination));
			string temporary = destination + "." + Guid.NewGuid().ToString("N") + ".tmp";
			var resolver = new DefaultAssemblyResolver();
			resolver.AddSearchDirectory(Path.GetDirectoryName(Path.GetFullPath(args[0])));
			using (AssemblyDefinition assembly = AssemblyDefinition.ReadAssembly(args[0], new ReaderParameters { AssemblyResolver = resolver }))
			{
				foreach (TypeDefinition type in assembly.MainModule.Types)
					if (type.Namespace == OleDbNamespace)
						type.Namespace = RenamedNamespace;
				assembly.Write(temporary);
			}
			try
			{
				File.Move(temporary, destination);
			}
			catch (IOException)
			{
				if (!File.Exists(destination))
					throw;
				File.Delete(temporary);
			}
			return 0;
		}
	}
}
