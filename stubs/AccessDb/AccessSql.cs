// Part of the stand-in for the desktop-database engine behind the DSN ZalleviaMES: rewrites one statement of
// its SQL dialect into MariaDB's ([name], [t]![c], #date#, culture date text, DELETE * FROM, TOP n, IIf,
// DateDiff/DateAdd, Nz, & and + concatenation, the reserved word Release, INSERT INTO t (c) SELECT * FROM s).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Text;

namespace AccessDb
{
    public static class AccessSql
    {
        enum K { Str, Date, Ident, Num, Punct, Raw, Group }

        class Node
        {
            public string Pre = "";
            public K Kind;
            public string Text;
            public bool Quoted;
            public List<Node> Kids;
            public string ClosePre = "";
            public bool Is(string word) => Kind == K.Ident && !Quoted && string.Equals(Text, word, StringComparison.OrdinalIgnoreCase);
            public bool IsPunct(string p) => Kind == K.Punct && Text == p;
        }

        static readonly HashSet<string> SegmentWords = new HashSet<string>(StringComparer.OrdinalIgnoreCase)
        {
            "SELECT", "DISTINCT", "FROM", "WHERE", "AND", "OR", "NOT", "ON", "AS", "SET", "ORDER", "GROUP", "BY",
            "HAVING", "VALUES", "JOIN", "INNER", "LEFT", "RIGHT", "OUTER", "UNION", "ALL", "INTO", "INSERT",
            "UPDATE", "DELETE", "IS", "IN", "LIKE", "BETWEEN", "ASC", "DESC", "LIMIT"
        };
        static readonly HashSet<string> Boundaries = new HashSet<string> { ",", ";", "=", "<>", "<", ">", "<=", ">=", "!=" };
        static readonly HashSet<string> Reserved = new HashSet<string>(StringComparer.OrdinalIgnoreCase) { "Release" };
        /// <summary>
        /// For DateDiff, Access treats "w" as a count of weeks between the dates, but this map
        /// turns it into TIMESTAMPDIFF(DAY, …), which counts days; for DateAdd, Access's "w" adds
        /// days, as it does here.
        /// </summary>
        static readonly Dictionary<string, string> Units = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase)
        {
            { "yyyy", "YEAR" }, { "q", "QUARTER" }, { "m", "MONTH" }, { "y", "DAY" }, { "d", "DAY" }, { "w", "DAY" },
            { "ww", "WEEK" }, { "h", "HOUR" }, { "n", "MINUTE" }, { "s", "SECOND" }
        };

        /// <summary>Rewrites one statement; returns it unchanged when it can't be read.</summary>
        public static string Rewrite(string sql, Func<string, List<string>> columns)
        {
            try
            {
                List<Node> nodes = Nest(Tokenize(sql), out string tail);
                if (nodes == null) return sql;
                Transform(nodes);
                InsertSelectStar(nodes, columns);
                var sb = new StringBuilder();
                Emit(nodes, sb);
                return sb.Append(tail).ToString();
            }
            catch (Exception)
            {
                return sql;
            }
        }

        static List<Node> Tokenize(string s)
        {
            var list = new List<Node>();
            int i = 0;
            while (i < s.Length)
            {
                int ws = i;
                while (i < s.Length && char.IsWhiteSpace(s[i])) i++;
                if (i >= s.Length) { list.Add(new Node { Pre = s.Substring(ws), Kind = K.Raw, Text = "" }); break; }
                var n = new Node { Pre = s.Substring(ws, i - ws) };
                char ch = s[i];
                int start = i;
                if (ch == '\'' || ch == '"' || ch == '`')
                {
                    i++;
                    while (i < s.Length && !(s[i] == ch && (i + 1 >= s.Length || s[i + 1] != ch))) i += s[i] == ch ? 2 : 1;
                    i++;
                    n.Kind = ch == '`' ? K.Raw : K.Str;
                    n.Text = s.Substring(start, Math.Min(i, s.Length) - start);
                }
                else if (ch == '[' && s.IndexOf(']', i) > i)
                {
                    i = s.IndexOf(']', i) + 1;
                    n.Kind = K.Ident; n.Quoted = true; n.Text = s.Substring(start + 1, i - start - 2);
                }
                else if (ch == '#' && s.IndexOf('#', i + 1) > i && ParseDate(s.Substring(i + 1, s.IndexOf('#', i + 1) - i - 1)) != null)
                {
                    i = s.IndexOf('#', i + 1) + 1;
                    n.Kind = K.Date; n.Text = s.Substring(start + 1, i - start - 2);
                }
                else if (ch == '/' && i + 1 < s.Length && s[i + 1] == '*')
                {
                    int end = s.IndexOf("*/", i + 2, StringComparison.Ordinal);
                    i = end < 0 ? s.Length : end + 2;
                    n.Kind = K.Raw; n.Text = s.Substring(start, i - start);
                }
                else if (ch == '-' && i + 1 < s.Length && s[i + 1] == '-')
                {
                    int end = s.IndexOf('\n', i);
                    i = end < 0 ? s.Length : end;
                    n.Kind = K.Raw; n.Text = s.Substring(start, i - start);
                }
                else if (char.IsLetter(ch) || ch == '_' || ch == '@' || ch == '$')
                {
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '_' || s[i] == '@' || s[i] == '$')) i++;
                    n.Kind = K.Ident; n.Text = s.Substring(start, i - start);
                }
                else if (char.IsDigit(ch) || (ch == '.' && i + 1 < s.Length && char.IsDigit(s[i + 1]) && !PrevIsName(list)))
                {
                    while (i < s.Length && (char.IsLetterOrDigit(s[i]) || s[i] == '.')) i++;
                    n.Kind = K.Num; n.Text = s.Substring(start, i - start);
                }
                else
                {
                    string two = i + 1 < s.Length ? s.Substring(i, 2) : "";
                    i += two == "<>" || two == "<=" || two == ">=" || two == "!=" ? 2 : 1;
                    n.Kind = K.Punct; n.Text = s.Substring(start, i - start);
                }
                list.Add(n);
            }
            return list;
        }

        static bool PrevIsName(List<Node> list) => list.Count > 0 && (list[list.Count - 1].Kind == K.Ident || list[list.Count - 1].IsPunct(")"));

        // Parentheses become groups; unbalanced text is left alone (null).
        static List<Node> Nest(List<Node> flat, out string tail)
        {
            tail = "";
            var stack = new Stack<Node>();
            var root = new Node { Kind = K.Group, Kids = new List<Node>() };
            Node cur = root;
            foreach (Node n in flat)
            {
                if (n.IsPunct("("))
                {
                    var g = new Node { Pre = n.Pre, Kind = K.Group, Kids = new List<Node>() };
                    cur.Kids.Add(g);
                    stack.Push(cur);
                    cur = g;
                }
                else if (n.IsPunct(")"))
                {
                    if (stack.Count == 0) return null;
                    cur.ClosePre = n.Pre;
                    cur = stack.Pop();
                }
                else if (n.Kind == K.Raw && n.Text == "") tail = n.Pre;
                else cur.Kids.Add(n);
            }
            return stack.Count == 0 ? root.Kids : null;
        }

        static void Transform(List<Node> l)
        {
            foreach (Node n in l)
                if (n.Kind == K.Group) Transform(n.Kids);
            for (int i = 0; i < l.Count; i++)
            {
                Node n = l[i];
                Node next = i + 1 < l.Count ? l[i + 1] : null;
                bool afterDot = i > 0 && l[i - 1].IsPunct(".");
                if (n.IsPunct("!") && i > 0 && l[i - 1].Kind == K.Ident && next != null && next.Kind == K.Ident)
                    n.Text = ".";
                else if (n.Kind == K.Date)
                    SetIso(n, ParseDate(n.Text).Value);
                else if (n.Kind == K.Str && n.Text.StartsWith("'"))
                {
                    DateTime? d = ParseCultureDate(n.Text.Substring(1, n.Text.Length - 2).Replace("''", "'"));
                    if (d != null) SetIso(n, d.Value);
                }
                else if (n.Is("DELETE") && next != null && next.IsPunct("*"))
                    l.RemoveAt(i + 1);
                else if (n.Is("SELECT"))
                    TopToLimit(l, i);
                else if (n.Kind == K.Ident && !afterDot && next != null && next.Kind == K.Group)
                    Function(n, next.Kids);
                else if (n.Kind == K.Ident && !n.Quoted && !afterDot && Reserved.Contains(n.Text))
                    n.Quoted = true;
            }
            Concatenation(l);
        }

        static void SetIso(Node n, DateTime d)
        {
            n.Kind = K.Str;
            n.Text = "'" + d.ToString("yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture) + "'";
        }

        static void TopToLimit(List<Node> l, int select)
        {
            int t = select + 1;
            if (t < l.Count && l[t].Is("DISTINCT")) t++;
            if (t + 1 >= l.Count || !l[t].Is("TOP") || l[t + 1].Kind != K.Num) return;
            string count = l[t + 1].Text;
            l.RemoveRange(t, 2);
            int end = t;
            while (end < l.Count && !l[end].IsPunct(";")) end++;
            // Access's TOP n under ORDER BY also returns rows that tie with the n-th one, while
            // the LIMIT n written here stops at exactly n rows.
            l.Insert(end, new Node { Pre = " ", Kind = K.Raw, Text = "LIMIT " + count });
        }

        static void Function(Node name, List<Node> args)
        {
            if (name.Is("IIf")) name.Text = "IF";
            else if (name.Is("Nz")) name.Text = "IFNULL";
            else if ((name.Is("DateDiff") || name.Is("DateAdd")) && args.Count > 1 && args[0].Kind == K.Str && args[1].IsPunct(",")
                && Units.TryGetValue(args[0].Text.Trim('\'', '"'), out string unit))
            {
                name.Text = name.Is("DateDiff") ? "TIMESTAMPDIFF" : "TIMESTAMPADD";
                args[0].Kind = K.Raw;
                args[0].Text = unit;
            }
        }

        // a & b & c -> CONCAT_WS('', a, b, c); 'x' + y -> CONCAT('x', y); per segment between commas,
        // comparisons and keywords.
        static void Concatenation(List<Node> l)
        {
            int start = 0;
            for (int i = 0; i <= l.Count; i++)
            {
                bool boundary = i == l.Count
                    || (l[i].Kind == K.Punct && Boundaries.Contains(l[i].Text))
                    || (l[i].Kind == K.Ident && !l[i].Quoted && SegmentWords.Contains(l[i].Text) && !(i > 0 && l[i - 1].IsPunct(".")));
                if (!boundary) continue;
                int len = i - start;
                string op = null;
                for (int j = start; j < i; j++)
                {
                    if (l[j].IsPunct("&")) { op = "&"; break; }
                    if (l[j].IsPunct("+") && ((j > start && l[j - 1].Kind == K.Str) || (j + 1 < i && l[j + 1].Kind == K.Str))) op = "+";
                }
                if (op != null)
                {
                    var args = new List<Node>();
                    if (op == "&") args.Add(new Node { Kind = K.Str, Text = "''" });
                    bool comma = op == "&";
                    string pre = l[start].Pre;
                    l[start].Pre = "";
                    for (int j = start; j < i; j++)
                    {
                        if (l[j].IsPunct(op)) { comma = true; continue; }
                        if (comma) args.Add(new Node { Kind = K.Punct, Text = "," });
                        comma = false;
                        args.Add(l[j]);
                    }
                    var call = new List<Node>
                    {
                        new Node { Pre = pre, Kind = K.Ident, Text = op == "&" ? "CONCAT_WS" : "CONCAT" },
                        new Node { Kind = K.Group, Kids = args }
                    };
                    l.RemoveRange(start, len);
                    l.InsertRange(start, call);
                    i = start + call.Count;
                }
                start = i + 1;
            }
        }

        // INSERT INTO t (c) SELECT * FROM s ... -> the columns both tables have, by name, in t's order.
        static void InsertSelectStar(List<Node> l, Func<string, List<string>> columns)
        {
            if (l.Count < 8 || !l[0].Is("INSERT") || !l[1].Is("INTO") || l[2].Kind != K.Ident || l[3].Kind != K.Group
                || !l[4].Is("SELECT") || !l[5].IsPunct("*") || !l[6].Is("FROM") || l[7].Kind != K.Ident) return;
            List<string> source = columns(l[7].Text);
            List<string> shared = columns(l[2].Text).Where(c => source.Contains(c, StringComparer.OrdinalIgnoreCase)).ToList();
            if (shared.Count == 0) return;
            string list = string.Join(", ", shared.Select(c => "`" + c.Replace("`", "``") + "`"));
            l[3].Kids = new List<Node> { new Node { Kind = K.Raw, Text = list } };
            l[5].Kind = K.Raw;
            l[5].Text = list;
        }

        static void Emit(List<Node> l, StringBuilder sb)
        {
            foreach (Node n in l)
            {
                sb.Append(n.Pre);
                if (n.Kind == K.Group)
                {
                    sb.Append('(');
                    Emit(n.Kids, sb);
                    sb.Append(n.ClosePre).Append(')');
                }
                else if (n.Kind == K.Ident && n.Quoted)
                    sb.Append('`').Append(n.Text.Replace("`", "``")).Append('`');
                else
                    sb.Append(n.Text);
            }
        }

        static readonly string[] DateParts = { "M/d/yyyy", "M/d/yy", "yyyy-M-d" };
        static readonly string[] TimeParts = { "", " H:m:s", " H:m", " h:m:s tt", " h:m tt", " H:m:s.FFFFFFF", " h:m:s.FFFFFFF tt" };
        static readonly string[] LiteralFormats = DateParts.SelectMany(d => TimeParts.Select(t => d + t)).ToArray();

        static DateTime? ParseDate(string text)
        {
            return DateTime.TryParseExact(text.Trim(), LiteralFormats, CultureInfo.InvariantCulture, DateTimeStyles.AllowInnerWhite, out DateTime d)
                ? d : (DateTime?)null;
        }

        // A quoted value in the general date format of the running culture (then en-US, then invariant).
        static DateTime? ParseCultureDate(string text)
        {
            if (text.Length < 6 || !char.IsDigit(text[0])) return null;
            foreach (CultureInfo c in new[] { CultureInfo.CurrentCulture, CultureInfo.GetCultureInfo("en-US"), CultureInfo.InvariantCulture })
            {
                DateTimeFormatInfo f = c.DateTimeFormat;
                string[] formats = { f.ShortDatePattern + " " + f.LongTimePattern, f.ShortDatePattern + " " + f.ShortTimePattern, f.ShortDatePattern };
                if (DateTime.TryParseExact(text, formats, c, DateTimeStyles.None, out DateTime d)) return d;
            }
            return null;
        }
    }
}
