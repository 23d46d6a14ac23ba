/*
 * Checks that a file name is cut from a path after its last backslash or colon, or kept whole when
 * neither appears. It also checks that an upgrade failure's message for the user names the file
 * when one is given and otherwise speaks of "this datafile".
 */
using BRAROZO.SME.Financials.CustomExceptions;
using Xunit;

namespace FinApp.Tests
{
    public class CustomExceptionsTests
    {
        [Theory]
        [InlineData(@"C:\Data\Books.mdb", "Books.mdb")]
        [InlineData("C:Books.mdb", "Books.mdb")]
        [InlineData("Books.mdb", "Books.mdb")]
        public void FileNameIsTakenAfterTheLastBackslashOrColon(string path, string expected)
        {
            Assert.Equal(expected, FinancialsException.ExtractFilenameFromConnectionString(path));
        }

        [Fact]
        public void UpgradeMessageNamesTheFileAndOnlyTheVersionsGiven()
        {
            // With null as the first argument, only "2.1" appears in the expected message, on a
            // single version line.
            var e = new UpgradeException(null, "2.1", "Books.mdb");
            Assert.Equal("Sorry, datafile \"Books.mdb\" has failed to upgrade successfully.\n\n"
                + "Bookkeping version 2.1\n\nPlease restart Bookkeeping and try again.", e.UserFriendlyErrorMessage);
            Assert.StartsWith("Sorry, this datafile has failed", new UpgradeException("1", "2", null).UserFriendlyErrorMessage);
        }
    }
}
