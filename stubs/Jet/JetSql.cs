// Stand-in for the Jet database engine's SQL dialect: turns the Jet SQL the code gives (inline or saved) into
// SQL that SQLite runs, and lists its parameters in the order Jet binds them.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text;

namespace System.Data.OleDb
{
	internal enum JetTokenKind { Word, Name, Text, Number, Symbol, Parameter }

	internal sealed class JetToken
	{
		public JetTokenKind Kind;
		public string Text;
		public JetToken(JetTokenKind kind, string text) { Kind = kind; Text = text; }
		public bool Is(string word) { return (Kind == JetTokenKind.Word || Kind == JetTokenKind.Symbol) && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase); }
	}

	/// <summary>
	/// One translated statement: the SQLite text, the parameter names in binding order, and for
	/// SELECT ... INTO the new table and the SELECT that fills it.
	/// </summary>
	internal sealed class JetStatement
	{
		public string Sql;
		public List<string> Parameters = new List<string>();
		public string IntoTable;
	}

	internal static class JetSql
	{
		private static readonly HashSet<string> ExpressionStarts = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
		{ "SELECT", "SET", "WHERE", "AND", "OR", "NOT", "BY", "ON", "HAVING", "DISTINCT", "AS", "FROM", "WHEN", "THEN", "ELSE", "CASE", "IN", "LIKE", "BETWEEN", "IS", "VALUES" };

		public static List<JetToken> Tokenize(string sql)
		{
			var tokens = new List<JetToken>();
			int i = 0;
			while (i < sql.Length)
			{
				char c = sql[i];
				if (char.IsWhiteSpace(c)) { i++; continue; }
				if (c == '-' && i + 1 < sql.Length && sql[i + 1] == '-')
				{
					int end = sql.IndexOf('\n', i);
					i = end < 0 ? sql.Length : end + 1;
					continue;
				}
				// Jet always reads double-quoted text as a string literal. Here, quoted text that
				// matches a column name gives that column instead.
				if (c == '"')
				{
					// left as SQLite reads it: a name, or else a string
					int end = sql.IndexOf('"', i + 1);
					while (end > 0 && end + 1 < sql.Length && sql[end + 1] == '"') end = sql.IndexOf('"', end + 2);
					if (end < 0) end = sql.Length - 1;
					tokens.Add(new JetToken(JetTokenKind.Word, sql.Substring(i, end - i + 1)));
					i = end + 1;
				}
				else if (c == '\'')
				{
					var sb = new StringBuilder();
					i++;
					while (i < sql.Length)
					{
						if (sql[i] == c)
						{
							if (i + 1 < sql.Length && sql[i + 1] == c) { sb.Append(c); i += 2; continue; }
							i++;
							break;
						}
						sb.Append(sql[i++]);
					}
					tokens.Add(new JetToken(JetTokenKind.Text, sb.ToString()));
				}
				else if (c == '[' || c == '`')
				{
					char close = c == '[' ? ']' : '`';
					int end = sql.IndexOf(close, i + 1);
					if (end < 0) end = sql.Length;
					tokens.Add(new JetToken(JetTokenKind.Name, sql.Substring(i + 1, end - i - 1)));
					i = end + 1;
				}
				else if (char.IsDigit(c) || (c == '.' && i + 1 < sql.Length && char.IsDigit(sql[i + 1]) && (tokens.Count == 0 || tokens[tokens.Count - 1].Kind == JetTokenKind.Symbol)))
				{
					int start = i;
					while (i < sql.Length && (char.IsLetterOrDigit(sql[i]) || sql[i] == '.')) i++;
					tokens.Add(new JetToken(JetTokenKind.Number, sql.Substring(start, i - start)));
				}
				else if (char.IsLetter(c) || c == '_' || c == '@')
				{
					int start = i++;
					while (i < sql.Length && (char.IsLetterOrDigit(sql[i]) || sql[i] == '_' || sql[i] == '$')) i++;
					string word = sql.Substring(start, i - start);
					if (word[0] == '@')
						tokens.Add(new JetToken(JetTokenKind.Parameter, word.Substring(1)));
					else
						tokens.Add(new JetToken(JetTokenKind.Word, word));
				}
				else if (c == '?')
				{
					tokens.Add(new JetToken(JetTokenKind.Parameter, ""));
					i++;
				}
				else
				{
					string two = i + 1 < sql.Length ? sql.Substring(i, 2) : "";
					if (two == "<>" || two == "<=" || two == ">=" || two == "!=" || two == "||")
					{
						tokens.Add(new JetToken(JetTokenKind.Symbol, two));
						i += 2;
					}
					else
					{
						// Characters Jet gives a meaning to are not translated here. Each # of a
						// date literal such as #1/2/2000# is emitted as a bare symbol, and Jet's &
						// string concatenation goes through as SQLite's bitwise AND.
						tokens.Add(new JetToken(JetTokenKind.Symbol, c.ToString()));
						i++;
					}
				}
			}
			return tokens;
		}

		/// <summary>
		/// Translates one Jet statement. Names in bareParameters are parameters (Jet takes any name it
		/// cannot resolve as one); "?" are unnamed parameters. Parameters are bound in the order of the
		/// PARAMETERS clause, or else in the order they first appear.
		/// </summary>
		public static JetStatement Translate(string jetSql, ICollection<string> bareParameters)
		{
			List<JetToken> tokens = Tokenize(jetSql);
			var statement = new JetStatement();
			var names = new List<string>();
			// PARAMETERS a Text, b DateTime; declares the order
			if (tokens.Count > 0 && tokens[0].Is("PARAMETERS"))
			{
				int semi = tokens.FindIndex(t => t.Is(";"));
				bool expectName = true;
				for (int k = 1; k < semi; k++)
				{
					if (expectName && (tokens[k].Kind == JetTokenKind.Word || tokens[k].Kind == JetTokenKind.Name))
					{
						names.Add(tokens[k].Text);
						expectName = false;
					}
					else if (tokens[k].Is(",")) expectName = true;
				}
				tokens.RemoveRange(0, semi + 1);
			}
			while (tokens.Count > 0 && tokens[tokens.Count - 1].Is(";"))
				tokens.RemoveAt(tokens.Count - 1);

			var parameterSet = new HashSet<string>(bareParameters, StringComparer.OrdinalIgnoreCase);
			foreach (string n in names) parameterSet.Add(n);
			int unnamed = 0;
			for (int k = 0; k < tokens.Count; k++)
			{
				JetToken t = tokens[k];
				bool qualified = k > 0 && (tokens[k - 1].Is(".") || tokens[k - 1].Is("!"));
				if (t.Kind == JetTokenKind.Parameter && t.Text == "")
					t.Text = "__" + (++unnamed).ToString(CultureInfo.InvariantCulture);
				else if ((t.Kind == JetTokenKind.Word || t.Kind == JetTokenKind.Name) && !qualified && parameterSet.Contains(t.Text)
					&& !(k + 1 < tokens.Count && (tokens[k + 1].Is(".") || tokens[k + 1].Is("!") || tokens[k + 1].Is("("))))
					t.Kind = JetTokenKind.Parameter;
				else
					continue;
				if (!names.Exists(n => string.Equals(n, t.Text, StringComparison.OrdinalIgnoreCase)))
					names.Add(t.Text);
			}
			statement.Parameters = names;

			if (tokens.Count > 1 && tokens[0].Is("DELETE"))
			{
				// DELETE * FROM t, DELETE t.* FROM t
				int from = tokens.FindIndex(t => t.Is("FROM"));
				if (from > 1) tokens.RemoveRange(1, from - 1);
			}
			else if (tokens.Count > 0 && tokens[0].Is("SELECT"))
			{
				int into = TopLevelIndex(tokens, 0, "INTO");
				if (into > 0 && into + 1 < tokens.Count)
				{
					statement.IntoTable = tokens[into + 1].Text;
					tokens.RemoveRange(into, 2);
				}
			}
			else if (tokens.Count > 0 && tokens[0].Is("UPDATE"))
				tokens = UpdateJoin(tokens);

			statement.Sql = Emit(tokens, 0, tokens.Count);
			return statement;
		}

		private static int TopLevelIndex(List<JetToken> tokens, int start, string word)
		{
			int depth = 0;
			for (int k = start; k < tokens.Count; k++)
			{
				if (tokens[k].Is("(")) depth++;
				else if (tokens[k].Is(")")) depth--;
				else if (depth == 0 && tokens[k].Is(word)) return k;
			}
			return -1;
		}

		/// <summary>
		/// UPDATE a x INNER JOIN (b INNER JOIN c ON ..) ON cond SET x.f = .. WHERE w becomes
		/// UPDATE a AS x SET f = .. FROM (b INNER JOIN c ON ..) WHERE (cond) AND (w).
		/// </summary>
		private static List<JetToken> UpdateJoin(List<JetToken> tokens)
		{
			int set = TopLevelIndex(tokens, 0, "SET");
			int join = TopLevelIndex(tokens, 0, "JOIN");
			if (set < 0) return tokens;
			if (join < 0 || join > set)
			{
				UnqualifyAssignments(tokens, set);
				return tokens;
			}
			int targetEnd = join - 1;
			while (targetEnd > 1 && (tokens[targetEnd].Is("INNER") || tokens[targetEnd].Is("LEFT") || tokens[targetEnd].Is("RIGHT") || tokens[targetEnd].Is("OUTER"))) targetEnd--;
			var result = new List<JetToken> { tokens[0], tokens[1] };
			if (targetEnd >= 2)
			{
				result.Add(new JetToken(JetTokenKind.Word, "AS"));
				result.Add(tokens[targetEnd]);
			}
			var froms = new List<List<JetToken>>();
			var conditions = new List<List<JetToken>>();
			int k = join + 1;
			while (k < set)
			{
				int on = TopLevelIndex(tokens, k, "ON");
				int next = TopLevelIndex(tokens, on, "JOIN");
				if (next < 0 || next > set) next = set;
				int condEnd = next;
				if (next < set)
					while (tokens[condEnd - 1].Is("INNER") || tokens[condEnd - 1].Is("LEFT") || tokens[condEnd - 1].Is("RIGHT") || tokens[condEnd - 1].Is("OUTER")) condEnd--;
				froms.Add(tokens.GetRange(k, on - k));
				conditions.Add(tokens.GetRange(on + 1, condEnd - on - 1));
				k = next == set ? set : next + 1;
			}
			UnqualifyAssignments(tokens, set);
			int where = TopLevelIndex(tokens, set, "WHERE");
			result.AddRange(tokens.GetRange(set, (where < 0 ? tokens.Count : where) - set));
			result.Add(new JetToken(JetTokenKind.Word, "FROM"));
			for (int f = 0; f < froms.Count; f++)
			{
				if (f > 0) result.Add(new JetToken(JetTokenKind.Symbol, ","));
				result.AddRange(froms[f]);
			}
			result.Add(new JetToken(JetTokenKind.Word, "WHERE"));
			for (int f = 0; f < conditions.Count; f++)
			{
				if (f > 0) result.Add(new JetToken(JetTokenKind.Word, "AND"));
				result.Add(new JetToken(JetTokenKind.Symbol, "("));
				result.AddRange(conditions[f]);
				result.Add(new JetToken(JetTokenKind.Symbol, ")"));
			}
			if (where >= 0)
			{
				result.Add(new JetToken(JetTokenKind.Word, "AND"));
				result.Add(new JetToken(JetTokenKind.Symbol, "("));
				result.AddRange(tokens.GetRange(where + 1, tokens.Count - where - 1));
				result.Add(new JetToken(JetTokenKind.Symbol, ")"));
			}
			return result;
		}

		/// <summary>SQLite takes the columns that SET assigns unqualified: SET t.a = 1 becomes SET a = 1.</summary>
		private static void UnqualifyAssignments(List<JetToken> tokens, int set)
		{
			int end = TopLevelIndex(tokens, set, "WHERE");
			if (end < 0) end = tokens.Count;
			int depth = 0;
			for (int s = set + 1; s + 2 < end; s++)
			{
				if (tokens[s].Is("(")) depth++;
				else if (tokens[s].Is(")")) depth--;
				bool lhs = depth == 0 && (s == set + 1 || tokens[s - 1].Is(","));
				if (lhs && tokens[s + 1].Is(".") && tokens[s + 2].Kind != JetTokenKind.Symbol)
				{
					tokens.RemoveRange(s, 2);
					end -= 2;
				}
			}
		}

		public static string Quote(string name)
		{
			return "`" + name.Replace("`", "``") + "`";
		}

		private static string Emit(List<JetToken> tokens, int start, int end)
		{
			var sb = new StringBuilder();
			JetToken previous = null;
			for (int k = start; k < end; k++)
			{
				JetToken t = tokens[k];
				string text;
				switch (t.Kind)
				{
					case JetTokenKind.Text:
						text = "'" + t.Text.Replace("'", "''") + "'";
						break;
					case JetTokenKind.Parameter:
						text = "@" + ParameterName(t.Text);
						break;
					case JetTokenKind.Name:
						if (t.Text.TrimStart().StartsWith("SELECT ", StringComparison.OrdinalIgnoreCase))
						{
							// Jet's derived table [SELECT ...]. AS alias
							List<JetToken> inner = Tokenize(t.Text);
							text = "(" + Emit(inner, 0, inner.Count) + ")";
							if (k + 1 < end && tokens[k + 1].Is(".")) k++;
						}
						else if (t.Text.IndexOf('.') > 0 && t.Text.IndexOf(' ') < 0)
							text = string.Join(".", Array.ConvertAll(t.Text.Split('.'), Quote));
						else
							text = Quote(t.Text);
						break;
					case JetTokenKind.Word:
						bool qualified = previous != null && (previous.Is(".") || previous.Is("!"));
						if (!qualified && (t.Is("True") || t.Is("False")))
							text = t.Is("True") ? "-1" : "0";
						else if (t.Is("desc") && (qualified || previous == null || previous.Kind == JetTokenKind.Symbol && previous.Text != ")" || previous.Kind == JetTokenKind.Word && ExpressionStarts.Contains(previous.Text)))
							text = Quote(t.Text);
						else
							text = t.Text;
						break;
					default:
						// Jet's bang: table!column
						text = t.Is("!") ? "." : t.Text;
						break;
				}
				bool tight = previous != null && (previous.Is(".") || previous.Is("!") || previous.Is("(") || t.Is(".") || t.Is("!") || t.Is(",") || t.Is(")"));
				if (sb.Length > 0 && !tight) sb.Append(' ');
				sb.Append(text);
				previous = t;
			}
			return sb.ToString();
		}

		/// <summary>SQLite parameter names take letters, digits and underscores only.</summary>
		public static string ParameterName(string name)
		{
			var sb = new StringBuilder("p_");
			foreach (char c in name) sb.Append(char.IsLetterOrDigit(c) || c == '_' ? c : '_');
			return sb.ToString();
		}

		/// <summary>
		/// The value as stored: Jet's booleans are -1 and 0, and dates, also culture date strings, are
		/// kept in one sortable form so that comparisons in queries hold.
		/// </summary>
		public static object StoredValue(object value)
		{
			if (value == null) return DBNull.Value;
			if (value is bool) return (bool)value ? -1 : 0;
			if (value is DateTime) return ((DateTime)value).ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
			// A decimal is stored as a double, so digits beyond about fifteen significant ones are
			// lost. Jet's Currency and Decimal columns keep them exactly.
			if (value is decimal) return (double)(decimal)value;
			string text = value as string;
			DateTime date;
			if (text != null && text.Length >= 6 && !char.IsWhiteSpace(text[0]) && DateTime.TryParseExact(text, DatePatterns(), CultureInfo.CurrentCulture, DateTimeStyles.AllowWhiteSpaces, out date))
				return date.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture);
			// an amount formatted with thousands separators ("1,234.00") is a number to Jet
			NumberFormatInfo n = CultureInfo.CurrentCulture.NumberFormat;
			double amount;
			if (text != null && System.Text.RegularExpressions.Regex.IsMatch(text, "^-?\\d{1,3}(" + System.Text.RegularExpressions.Regex.Escape(n.NumberGroupSeparator)
				+ "\\d{3})+(" + System.Text.RegularExpressions.Regex.Escape(n.NumberDecimalSeparator) + "\\d+)?$") && double.TryParse(text, NumberStyles.Number, n, out amount))
				return amount;
			return value;
		}

		private static string[] DatePatterns()
		{
			DateTimeFormatInfo f = CultureInfo.CurrentCulture.DateTimeFormat;
			return new[] { f.LongDatePattern, f.ShortDatePattern, f.LongDatePattern + " " + f.LongTimePattern,
				f.ShortDatePattern + " " + f.ShortTimePattern, f.ShortDatePattern + " " + f.LongTimePattern, f.LongDatePattern + " " + f.ShortTimePattern };
		}
	}
}
