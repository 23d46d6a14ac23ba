// Stand-in for the record selection of CrystalDecisions.CrystalReports.Engine (Crystal Reports runtime):
// a selection formula in the forms the program and the placeholder layouts write: a field
// ({table.column}) or parameter ({?name}) compared (=, <>, <, <=, >, >=) with, or looked for IN a list
// ([a, b]) of, a field, a parameter, a number, 'text' or "text", True or False, or a date (cdate(#...#),
// cdate("..."), cdate(year, month, day)), joined by AND, OR, NOT and brackets. A comparison with an empty
// (null) value selects nothing.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace CrystalDecisions.CrystalReports.Engine
{
	internal sealed class SelectionFormula
	{
		/// <summary>A part of the formula, worked out on one record (a field's value by table and column).</summary>
		private delegate object Part(Func<string, string, object> field);

		private readonly string text;
		private readonly Func<string, object> parameter;
		private readonly Part formula;
		private int at;

		internal SelectionFormula(string text, Func<string, object> parameter)
		{
			this.text = text;
			this.parameter = parameter;
			formula = Or();
			Skip();
			if (at < text.Length)
				throw Unexpected();
		}

		/// <summary>Whether the record whose fields the function gives is selected.</summary>
		internal bool Selects(Func<string, string, object> field)
		{
			return Convert.ToBoolean(formula(field));
		}

		private Part Or()
		{
			Part left = And();
			while (Word("OR"))
			{
				Part first = left, second = And();
				left = f => Convert.ToBoolean(first(f)) || Convert.ToBoolean(second(f));
			}
			return left;
		}

		private Part And()
		{
			Part left = Not();
			while (Word("AND"))
			{
				Part first = left, second = Not();
				left = f => Convert.ToBoolean(first(f)) && Convert.ToBoolean(second(f));
			}
			return left;
		}

		private Part Not()
		{
			if (!Word("NOT"))
				return Comparison();
			Part operand = Not();
			return f => !Convert.ToBoolean(operand(f));
		}

		private Part Comparison()
		{
			Part left = Value();
			if (Word("IN"))
			{
				Expect('[');
				List<Part> items = new List<Part> { Value() };
				for (Skip(); at < text.Length && text[at] == ','; Skip())
				{
					at++;
					items.Add(Value());
				}
				Expect(']');
				return f => items.Exists(item => Compares(left(f), "=", item(f)));
			}
			Skip();
			string op = null;
			foreach (string candidate in new[] { "<>", "<=", ">=", "=", "<", ">" })
				if (string.CompareOrdinal(text, at, candidate, 0, candidate.Length) == 0)
				{
					op = candidate;
					break;
				}
			if (op == null)
				return left;
			at += op.Length;
			Part right = Value();
			return f => Compares(left(f), op, right(f));
		}

		private Part Value()
		{
			Skip();
			if (at >= text.Length)
				throw Unexpected();
			char c = text[at];
			if (c == '(')
			{
				at++;
				Part inner = Or();
				Expect(')');
				return inner;
			}
			if (c == '{')
			{
				int end = text.IndexOf('}', at);
				if (end < 0)
					throw Unexpected();
				string name = text.Substring(at + 1, end - at - 1).Trim();
				at = end + 1;
				if (name.StartsWith("?"))
				{
					object value = parameter(name.Substring(1));
					return f => value;
				}
				int dot = name.IndexOf('.');
				string table = name.Substring(0, Math.Max(dot, 0)), column = name.Substring(dot + 1);
				return f => f(table, column);
			}
			if (c == '\'' || c == '"')
			{
				string quoted = Quoted();
				return f => quoted;
			}
			if (c == '#')
			{
				DateTime date = DateTime.Parse(Between('#', '#'), CultureInfo.CurrentCulture);
				return f => date;
			}
			if (char.IsDigit(c) || c == '-' || c == '.')
			{
				int start = at++;
				while (at < text.Length && (char.IsDigit(text[at]) || text[at] == '.'))
					at++;
				decimal number = decimal.Parse(text.Substring(start, at - start), NumberStyles.Number, CultureInfo.InvariantCulture);
				return f => number;
			}
			if (Word("True"))
				return f => true;
			if (Word("False"))
				return f => false;
			if (Word("cdate"))
			{
				Expect('(');
				Skip();
				DateTime date;
				if (at < text.Length && char.IsDigit(text[at]))
				{
					int year = Convert.ToInt32(Value()(null));
					Expect(',');
					int month = Convert.ToInt32(Value()(null));
					Expect(',');
					date = new DateTime(year, month, Convert.ToInt32(Value()(null)));
				}
				else
					date = DateTime.Parse(at < text.Length && text[at] == '#' ? Between('#', '#') : Quoted(), CultureInfo.CurrentCulture);
				Expect(')');
				return f => date;
			}
			throw Unexpected();
		}

		/// <summary>Text in single or double quotes, a doubled quote standing for one.</summary>
		private string Quoted()
		{
			char quote = text[at];
			string value = "";
			while (true)
			{
				value += Between(quote, quote);
				if (at < text.Length && text[at] == quote)
					value += quote;
				else
					return value;
			}
		}

		private string Between(char open, char close)
		{
			int end = text.IndexOf(close, at + 1);
			if (text[at] != open || end < 0)
				throw Unexpected();
			string inside = text.Substring(at + 1, end - at - 1);
			at = end + 1;
			return inside;
		}

		private bool Word(string word)
		{
			Skip();
			int end = at + word.Length;
			if (end > text.Length || string.Compare(text, at, word, 0, word.Length, StringComparison.OrdinalIgnoreCase) != 0
				|| (end < text.Length && (char.IsLetterOrDigit(text[end]) || text[end] == '_')))
				return false;
			at = end;
			return true;
		}

		private void Expect(char c)
		{
			Skip();
			if (at >= text.Length || text[at] != c)
				throw Unexpected();
			at++;
		}

		private void Skip()
		{
			while (at < text.Length && char.IsWhiteSpace(text[at]))
				at++;
		}

		private Exception Unexpected()
		{
			return new FormatException("The record selection formula cannot be read at position " + (at + 1) + ": " + text);
		}

		/// <summary>
		/// Dates compare as dates, True/False as such, two texts as text ignoring case, the rest as
		/// numbers; a comparison with an empty value is false.
		/// </summary>
		internal static bool Compares(object a, string op, object b)
		{
			if (a == null || b == null || a == DBNull.Value || b == DBNull.Value)
				return false;
			int order;
			if (a is DateTime || b is DateTime)
				order = Convert.ToDateTime(a, CultureInfo.CurrentCulture).CompareTo(Convert.ToDateTime(b, CultureInfo.CurrentCulture));
			else if (a is bool || b is bool)
				order = Convert.ToBoolean(a, CultureInfo.CurrentCulture).CompareTo(Convert.ToBoolean(b, CultureInfo.CurrentCulture));
			else if (a is string && b is string)
				order = string.Compare((string)a, (string)b, StringComparison.CurrentCultureIgnoreCase);
			else
				order = Convert.ToDecimal(a, CultureInfo.CurrentCulture).CompareTo(Convert.ToDecimal(b, CultureInfo.CurrentCulture));
			switch (op)
			{
				case "=": return order == 0;
				case "<>": return order != 0;
				case "<": return order < 0;
				case "<=": return order <= 0;
				case ">": return order > 0;
				default: return order >= 0;
			}
		}
	}
}
