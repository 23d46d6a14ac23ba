/*
 * Tests the formatted text boxes by setting Text and reading back the normalised value. The cases
 * are: money with a trailing minus and with rounding or truncation, account numbers padded to
 * eight digits, sort codes split into pairs, number boxes with leading zeros, and directory paths.
 * Two tests go beyond Text. The postcode box's protected OnLeave is invoked by reflection to show
 * that Leave still fires when the box is empty. StringValidation.IsEmail is checked with null, a
 * full address, and an address with no dot in its domain.
 */
using BRAROZO.SME.Controls.Extended;
using System.Windows.Forms;
using Xunit;

namespace FinApp.Tests
{
    public class ControlsExtendedTests
    {
        [Fact]
        public void MoneyBoxTakesTheInvoiceFormatsAndKeepsItsValueForText()
        {
            var box = new MoneyBox();
            // The trailing minus and the thousands separator are read as -1234, which is shown
            // with a leading minus and two places.
            box.Text = "1,234.00-";
            Assert.Equal("-1234.00", box.Text);
            box.Text = "12.345";
            // A third decimal place is rounded by default: 12.345 becomes 12.35.
            Assert.Equal("12.35", box.Text);
            // With TruncatePlaces at 2 the extra digit is cut off, so 12.349 becomes 12.34, not
            // 12.35.
            box.TruncatePlaces = 2;
            box.Text = "12.349";
            Assert.Equal("12.34", box.Text);
            // Text that is not a number is ignored, and the last good value stays.
            box.Text = "abc";
            Assert.Equal("12.34", box.Text);
        }

        [Fact]
        public void BankBoxesFormatAccountNumberAndSortCode()
        {
            var account = new AccountNoBox();
            // Spaces are trimmed and the five digits are padded with three zeros to make eight.
            account.Text = " 12345 ";
            Assert.Equal("00012345", account.Text);
            var sortCode = new SortCodeBox();
            sortCode.Text = "123456";
            Assert.Equal("12-34-56", sortCode.Text);
        }

        [Fact]
        public void NumberBoxFallsBackToNullTextForNonNumbers()
        {
            var box = new NumberBox();
            // With LeadingZeros at 4, 42 is padded to 0042.
            box.LeadingZeros = 4;
            box.Text = "42";
            Assert.Equal("0042", box.Text);
            // A non-number falls back to 0, where the money box keeps its previous value instead.
            box.Text = "4x";
            Assert.Equal("0", box.Text);
        }

        [Fact]
        public void DirectoryPathBoxClearsWhenGivenEmptyText()
        {
            var box = new DirectoryPathBox();
            box.Text = System.IO.Path.GetTempPath();
            Assert.True(box.DirectoryExists);
            // Empty text clears the box, and DirectoryExists then turns false.
            box.Text = "";
            Assert.Equal("", box.Text);
            Assert.False(box.DirectoryExists);
        }

        [Fact]
        public void PostcodeBoxLeftEmptyStillRaisesLeave()
        {
            var box = new PostcodeBox();
            int left = 0;
            box.Leave += (s, e) => left++;
            // OnLeave is protected, so it is invoked through reflection while the box holds no
            // text.
            typeof(PostcodeBox).GetMethod("OnLeave", System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic)
                .Invoke(box, new object[] { System.EventArgs.Empty });
            Assert.Equal(1, left);
        }

        [Fact]
        public void ContactSaveAcceptsBlankEmailAndRejectsOneWithoutDomain()
        {
            var check = new StringValidation(new Form());
            // A null e-mail counts as valid, so a contact can be saved without one.
            Assert.True(check.IsEmail(null));
            Assert.True(check.IsEmail("someone@something.com"));
            Assert.False(check.IsEmail("someone@something"));
        }
    }
}
