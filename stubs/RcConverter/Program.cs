// Stand-in for the device's file converter (RcConverter.exe) that 010_MelbeFen runs on G2L, G2A and
// G2O files. The device's own file formats are not in the repository, so this program reads a plain
// text form of them (described in the README):
//   line 1   "GT-DATA <kind>", kind one of G2A SystemAlarm, G2A UserAlarm, G2O, G2L
//   line 2   the column names, tab-separated
//   then     one record a line, tab-separated; in a G2A file a COMMENT cell "#<n>" is comment n of
//            the project, taken from the project's comment column
// and a plain text project file (.gtxs): line 1 "GTXS", then tab-separated lines "USER\t<name>",
// "PASSWORD\t<password>" (the project's login; none: the project opens without login) and
// "COMMENT\t<n>\t<text of column 1>\t<text of column 2>...".
// It writes the records as Unicode text (UTF-16 with byte order mark) to
// <temp folder>\<input file name>.txt: line 1 the report file type (G2ASystemAlarm, G2AUserAlarm,
// G2O, G2L), line 2 the column names, then the records. Its answer on standard output is one of the
// texts the tool tests, in English or, with a Japanese language, in Japanese.
// Usage: RcConverter.exe "<file>" /project:"<gtxs>" /user:"<user>" /password:"<password>" /column:<n> /lang:<language>
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;

namespace RcConverter
{
    public static class Program
    {
        private static bool japanese;

        public static int Main(string[] args)
        {
            if (args.Length < 1)
            {
                Console.WriteLine("Usage: RcConverter.exe \"<file>\" /project:\"<gtxs>\" /user:\"<user>\" /password:\"<password>\" /column:<n> /lang:<language>");
                return 2;
            }

            string input = args[0];
            string project = Option(args, "project");
            string language = Option(args, "lang");
            japanese = new[] { "ja", "ja-JP", "Japanese", "日本語" }.Contains(language, StringComparer.OrdinalIgnoreCase);
            int.TryParse(Option(args, "column"), out int column);

            if (!File.Exists(input))
            {
                return Fail("File does not exist", "ファイルが存在しません", input);
            }

            string extension = Path.GetExtension(input).TrimStart('.');
            Dictionary<string, string[]> comments = null;
            if (extension.Equals("G2A", StringComparison.OrdinalIgnoreCase))
            {
                string[] projectLines = File.Exists(project) ? File.ReadAllLines(project) : new string[0];
                if (projectLines.Length == 0 || projectLines[0].Trim() != "GTXS")
                {
                    return Fail("Failed to retrieve project settings", "プロジェクト設定の取得に失敗しました", project);
                }

                Dictionary<string, string[]> entries = projectLines.Skip(1).Select(l => l.Split('\t')).Where(f => f.Length > 1 && f[0] != "COMMENT")
                    .GroupBy(f => f[0]).ToDictionary(g => g.Key, g => g.First());
                if (entries.ContainsKey("USER") && (entries["USER"][1] != Option(args, "user") || !entries.ContainsKey("PASSWORD") || entries["PASSWORD"][1] != Option(args, "password")))
                {
                    return Fail("Project user name or password is incorrect", "プロジェクトのユーザー名またはパスワードが正しくありません", project);
                }

                comments = projectLines.Skip(1).Select(l => l.Split('\t')).Where(f => f.Length > 2 && f[0] == "COMMENT")
                    .GroupBy(f => f[1]).ToDictionary(g => g.Key, g => g.First());
            }

            // The data is checked after the project, so that an empty trial file still tests the project.
            string[] lines = File.ReadAllLines(input);
            string[] kind = lines.Length > 1 ? lines[0].Split(' ') : new string[0];
            string type = kind.Length > 1 && kind[0] == "GT-DATA" && kind[1].Equals(extension, StringComparison.OrdinalIgnoreCase) ? string.Concat(kind.Skip(1)) : string.Empty;
            if (!new[] { "G2ASystemAlarm", "G2AUserAlarm", "G2O", "G2L" }.Contains(type))
            {
                return Fail("Invalid project data", "プロジェクトデータが不正です", input);
            }

            string[] header = lines[1].Split('\t');
            var output = new List<string> { type, lines[1] };
            int commentIndex = Array.IndexOf(header, "COMMENT");
            foreach (string line in lines.Skip(2).Where(l => l.Length > 0))
            {
                string[] cells = line.Split('\t');
                if (cells.Length != header.Length)
                {
                    return Fail("Invalid project data", "プロジェクトデータが不正です", input);
                }

                if (comments != null && commentIndex >= 0 && cells[commentIndex].StartsWith("#"))
                {
                    // Comment n in the chosen column; a missing comment or column leaves the cell empty.
                    cells[commentIndex] = comments.TryGetValue(cells[commentIndex].Substring(1), out string[] texts) && column >= 1 && column + 1 < texts.Length
                        ? texts[column + 1] : string.Empty;
                }

                output.Add(string.Join("\t", cells));
            }

            string text = Path.Combine(Path.GetTempPath(), Path.GetFileName(input) + ".txt");
            try
            {
                File.WriteAllLines(text, output, Encoding.Unicode);
            }
            catch (Exception ex) when (ex is IOException || ex is UnauthorizedAccessException)
            {
                return Fail("Failed to create Unicode text file", "Unicodeテキストファイルの作成に失敗しました", text);
            }

            Console.WriteLine((japanese ? "変換が完了しました" : "Conversion completed") + ": " + text);
            return 0;
        }

        /// <summary>The value of /name:value, or empty.</summary>
        private static string Option(string[] args, string name)
        {
            string prefix = "/" + name + ":";
            return args.Skip(1).Where(a => a.StartsWith(prefix, StringComparison.OrdinalIgnoreCase)).Select(a => a.Substring(prefix.Length)).FirstOrDefault() ?? string.Empty;
        }

        private static int Fail(string english, string japaneseText, string path)
        {
            Console.WriteLine((japanese ? japaneseText : english) + ": " + path);
            return 1;
        }
    }
}
