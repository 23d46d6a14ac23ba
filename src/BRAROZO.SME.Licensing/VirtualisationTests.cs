using System;
using System.IO;

namespace BRAROZO.SME.Licensing
{
    /// <summary>
    /// Checks whether Windows redirects writes in a directory to the per-user VirtualStore folder.
    /// </summary>
    public class VirtualisationTests
    {


        /// <summary>
        /// Test for windows virtualisation of the specified directory
        /// </summary>
        /// <param name="directory">Physical directory to test for (must include drive letter without trailing slash e.g C:\Documents and Settings)</param>
        /// <returns>True if virtualisation is enabled</returns>
        /// <remarks>The virtual store is located in subfolder VirtualStore\{removed drive letter to directory}</remarks>
        public static bool TestVirtualisation(string directory)
        {
            bool virtualisationEnabled = false;
            string newFile = "";

            // A failed write counts as virtualisation being on, because a process without write
            // access would be redirected there.
            try
            {
                newFile = CreateNewFile(directory);
            }
            catch (Exception)
            {
                //Generally there will be access denied exceptions due to not having administrator access
                virtualisationEnabled = true;
            }
            finally
            {
                // The drive letter is stripped from the path, for example "C:\Program Files\App"
                // becomes "\Program Files\App" under LocalApplicationData\VirtualStore. If the
                // write failed, newFile is empty and this path names the folder itself, so
                // File.Exists returns false.
                string virtualStoreFile = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) +
                                            @"\VirtualStore" +
                                            directory.Substring(directory.IndexOf(':') + 1) +
                                            @"\" + newFile;

                if (File.Exists(virtualStoreFile))
                    virtualisationEnabled = true;

                // The test file is deleted from both places, since it may have landed in either
                // one.
                try
                {
                    File.Delete(directory + @"\" + newFile);
                    File.Delete(virtualStoreFile);
                }
                catch (Exception)
                {
                    //Ignore any exceptions when cleaning up in case of lack of access rights
                }
            }


            return virtualisationEnabled;

        }

        /// <summary>
        /// Create a new file in the specified directory and return the file name
        /// </summary>
        private static string CreateNewFile(string directory)
        {
            //Get a guid for a name that should not clash
            Guid g = Guid.NewGuid();
            // The GUID gives the test file a name that should not clash with existing files.
            string fileName = g.ToString();

            // FileMode.Create overwrites any file that already has the same name.
            FileStream fileOut = new FileStream(directory + @"\" + fileName, FileMode.Create);

            fileOut.WriteByte(65);
            fileOut.Close();

            return fileName;
        }


    }
}
