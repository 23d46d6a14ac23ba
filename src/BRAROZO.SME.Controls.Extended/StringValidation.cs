using System;
using System.Globalization;
using System.IO;
using System.Text.RegularExpressions;
using System.Windows.Forms;

namespace BRAROZO.SME.Controls.Extended
{
	/// <summary>
	/// The checks and formats behind the text boxes of this library. Null is read as empty;
	/// the character-set checks pass empty text, the format checks do not.
	/// </summary>
	public class StringValidation
	{
		/// <summary>
		/// Constructor; each box passes itself. No check needs the control.
		/// </summary>
		public StringValidation(Control control)
		{
		}

		#region Character sets

		/// <summary>
		/// Letters (a-z or A-Z) and spaces.
		/// </summary>
		public bool IsAlpha(string value)
		{
			return Matches(value, @"^[a-zA-Z ]*$");
		}

		/// <summary>
		/// Letters, spaces and the characters . , @ -
		/// </summary>
		public bool IsAlphaChar(string value)
		{
			return Matches(value, @"^[a-zA-Z .,@\-]*$");
		}

		/// <summary>
		/// Letters, numbers and spaces.
		/// </summary>
		public bool IsAlphaNumeric(string value)
		{
			return Matches(value, @"^[a-zA-Z0-9 ]*$");
		}

		/// <summary>
		/// Letters, numbers, spaces and the characters . , @
		/// </summary>
		public bool IsAlphaNumericChar(string value)
		{
			return Matches(value, @"^[a-zA-Z0-9 .,@]*$");
		}

		/// <summary>
		/// Letters, numbers, spaces and the characters . -
		/// </summary>
		public bool IsAddress(string value)
		{
			return Matches(value, @"^[a-zA-Z0-9 .\-]*$");
		}

		/// <summary>
		/// Numbers, spaces and the characters ( ) - +
		/// </summary>
		public bool IsTelephone(string value)
		{
			return Matches(value, @"^[0-9 ()+\-]*$");
		}

		/// <summary>
		/// Numbers and the character -
		/// </summary>
		public bool IsWorkNumber(string value)
		{
			return Matches(value, @"^[0-9\-]*$");
		}

		/// <summary>
		/// Empty, or in the form someone@something.com
		/// </summary>
		public bool IsEmail(string value)
		{
			return Matches(value, @"^$|^[a-zA-Z0-9._\-]+@[a-zA-Z0-9\-]+(\.[a-zA-Z0-9\-]+)+$");
		}

		#endregion

		#region Numbers and money

		/// <summary>
		/// A whole number, optionally negative.
		/// </summary>
		public bool IsNumeric(string value)
		{
			return Matches(value, @"^\s*-?[0-9]+\s*$");
		}

		/// <summary>
		/// A decimal number in the current culture, with or without thousands separators and sign.
		/// </summary>
		public bool IsDecimal(string value)
		{
			decimal d;
			return decimal.TryParse(value, NumberStyles.Number, CultureInfo.CurrentCulture, out d);
		}

		/// <summary>
		/// A currency amount in the current culture, with or without the currency symbol.
		/// </summary>
		public bool IsCurrency(string value)
		{
			decimal d;
			return decimal.TryParse(value, NumberStyles.Currency, CultureInfo.CurrentCulture, out d);
		}

		/// <summary>
		/// Formats a number to decimalPlaces, its whole part padded with zeros to leadingZeros
		/// digits. A truncatePlaces above 0 cuts the value to that many places before rounding.
		/// Returns "" when the text is not a number.
		/// </summary>
		public string FormatAsNumber(string value, int decimalPlaces, int leadingZeros, int truncatePlaces)
		{
			decimal d;
			if (!decimal.TryParse(value, NumberStyles.Number, CultureInfo.CurrentCulture, out d))
				return "";
			if (truncatePlaces > 0)
			{
				decimal scale = (decimal)Math.Pow(10, truncatePlaces);
				d = decimal.Truncate(d * scale) / scale;
			}
			d = decimal.Round(d, decimalPlaces, MidpointRounding.AwayFromZero);
			string format = new string('0', Math.Max(1, leadingZeros));
			if (decimalPlaces > 0)
				format += "." + new string('0', decimalPlaces);
			return d.ToString(format, CultureInfo.CurrentCulture);
		}

		/// <summary>
		/// As FormatAsNumber, but returns "" for a negative number too.
		/// </summary>
		public string FormatAsPositiveNumber(string value, int decimalPlaces)
		{
			decimal d;
			if (!decimal.TryParse(value, NumberStyles.Number, CultureInfo.CurrentCulture, out d) || d < 0)
				return "";
			return FormatAsNumber(value, decimalPlaces, 0, 0);
		}

		/// <summary>
		/// Formats an amount as currency; blank is zero. Throws FormatException for other text.
		/// </summary>
		public string FormatAsCurrency(string value)
		{
			if (value == null || value.Trim() == "")
				return (new decimal(0)).ToString("C");
			return FormatCurrencyAsDecimal(value).ToString("C");
		}

		/// <summary>
		/// The amount in a currency text. Throws FormatException when it is not one.
		/// </summary>
		public decimal FormatCurrencyAsDecimal(string value)
		{
			return decimal.Parse(value, NumberStyles.Currency, CultureInfo.CurrentCulture);
		}

		#endregion

		#region Bank and card numbers

		/// <summary>
		/// A bank account number: 1 to 8 numbers.
		/// </summary>
		public bool IsAccountNo(string value)
		{
			return Matches(value, @"^[0-9]{1,8}$");
		}

		/// <summary>
		/// The account number padded with leading zeros to 8 numbers.
		/// </summary>
		public string FormatAsAccountNo(string value)
		{
			return value.Trim().PadLeft(8, '0');
		}

		/// <summary>
		/// A sort code: six numbers, as 123456 or 12-34-56.
		/// </summary>
		public bool IsSortCode(string value)
		{
			return Matches(value, @"^[0-9]{2}-?[0-9]{2}-?[0-9]{2}$");
		}

		/// <summary>
		/// The six numbers of a sort code in the form 12-34-56.
		/// </summary>
		public string FormatSortCode(string value)
		{
			string digits = Regex.Replace(value, "[^0-9]", "");
			return digits.Substring(0, 2) + "-" + digits.Substring(2, 2) + "-" + digits.Substring(4, 2);
		}

		/// <summary>
		/// A building society account or roll number: up to 18 letters, numbers, spaces or
		/// the characters &amp; ' * , . - ( )
		/// </summary>
		public bool IsBSocAccountNo(string value)
		{
			return Matches(value, @"^[a-zA-Z0-9 &'*,.\-()]{1,18}$");
		}

		/// <summary>
		/// A card number: numbers, separated by spaces or the character -
		/// </summary>
		public bool IsCreditCardNo(string value)
		{
			return Matches(value, @"^[0-9][0-9 \-]*$");
		}

		#endregion

		#region Payroll

		/// <summary>
		/// A National Insurance number in the form AB123456X.
		/// </summary>
		public bool IsNINumber(string value)
		{
			return Matches(value, @"^[a-zA-Z]{2}[0-9]{6}[a-zA-Z]$");
		}

		/// <summary>
		/// A contracted-out number of the type given ("E" or "S"): the letter, 7 numbers and a
		/// letter. An ECON is in the range E3000000A-E3999999Z.
		/// </summary>
		public bool IsCONType(string value, string conType)
		{
			string pattern = conType.ToUpper() == "E" ? "^E3[0-9]{6}[A-Z]$" : "^" + conType + "[0-9]{7}[A-Z]$";
			return Matches((value ?? "").ToUpper(), pattern);
		}

		/// <summary>
		/// A tax code under the rules from 2005: an amount with suffix L, P, T, V or Y, K with an
		/// amount, F with an amount, BR, D0, D1, NT or 0T; each may start with S.
		/// </summary>
		public bool IsTaxCode(string value)
		{
			return Matches(value, @"^S?([0-9]{1,4}[LPTVY]|[KF][0-9]{1,4}|BR|D[01]|NT|0T)$");
		}

		/// <summary>
		/// A tax code under the rules before 2005, which also allow the suffixes A and H.
		/// </summary>
		public bool IsTaxCode2004(string value)
		{
			return Matches(value, @"^S?([0-9]{1,4}[LPTVYAH]|[KF][0-9]{1,4}|BR|D[01]|NT|0T)$");
		}

		/// <summary>
		/// A tax district: three numbers in the range 001 to 999.
		/// </summary>
		public bool IsTaxDistrict(string value)
		{
			return Matches(value, "^[0-9]{3}$") && value != "000";
		}

		#endregion

		#region Addresses and files

		/// <summary>
		/// A UK postcode in one of the formats AN NAA, ANN NAA, AAN NAA, AANN NAA, ANA NAA,
		/// AANA NAA.
		/// </summary>
		public bool IsPostCode(string value)
		{
			return Matches((value ?? "").ToUpper(), "^[A-Z]{1,2}[0-9][A-Z0-9]? [0-9][A-Z]{2}$");
		}

		/// <summary>
		/// The file exists.
		/// </summary>
		public bool IsValidFilePath(string value)
		{
			return File.Exists(value);
		}

		/// <summary>
		/// The directory exists.
		/// </summary>
		public bool IsValidDirectoryPath(string value)
		{
			return Directory.Exists(value);
		}

		#endregion

		private static bool Matches(string value, string pattern)
		{
			return Regex.IsMatch(value ?? "", pattern);
		}
	}
}
