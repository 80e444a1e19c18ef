// Stand-in for the phone suite SDK's PriviZo.SDK.Utility: the host's folders, INI files and SQLite.
using System;
using System.Collections.Generic;
using System.Data;
using System.Data.SQLite;
using System.IO;
using System.Linq;

namespace PriviZo.SDK.Utility
{
    // The host's folder and the folders and files that lie in it; each folder ends with a separator.
    public static class Folder
    {
        private static readonly string Separator = Path.DirectorySeparatorChar.ToString();

        public static string AppFolder
        {
            get { return AppDomain.CurrentDomain.BaseDirectory.TrimEnd(Path.DirectorySeparatorChar) + Separator; }
        }

        public static string DllsFolder { get { return AppFolder + "Dlls" + Separator; } }
        public static string BackupFolder { get { return AppFolder + "Backup" + Separator; } }
        public static string TempFolder { get { return AppFolder + "Temp" + Separator; } }
        public static string ConfigIniFile { get { return AppFolder + "Config.ini"; } }

        public static void CheckFolder()
        {
            foreach (string folder in new[] { DllsFolder, BackupFolder, TempFolder }) Directory.CreateDirectory(folder);
        }
    }

    // INI files of [section] and key=value lines; sections and keys match in any case.
    public static class IniClass
    {
        private static bool IsSection(string line, string section)
        {
            string trimmed = line.Trim();
            return trimmed.StartsWith("[") && trimmed.EndsWith("]")
                && string.Equals(trimmed.Substring(1, trimmed.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase);
        }

        private static bool IsKey(string line, string key)
        {
            int equals = line.IndexOf('=');
            return equals > 0 && string.Equals(line.Substring(0, equals).Trim(), key, StringComparison.OrdinalIgnoreCase);
        }

        // "" for a missing file, section or key.
        public static string GetIniSectionKey(string section, string key, string file)
        {
            if (!File.Exists(file)) return "";
            bool inSection = false;
            foreach (string line in File.ReadAllLines(file))
            {
                if (line.Trim().StartsWith("[")) inSection = IsSection(line, section);
                else if (inSection && IsKey(line, key)) return line.Substring(line.IndexOf('=') + 1).Trim();
            }
            return "";
        }

        // Creates the file and the section as needed, and keeps the other keys.
        public static void SetIniSectionKey(string section, string key, string value, string file)
        {
            List<string> lines = File.Exists(file) ? File.ReadAllLines(file).ToList() : new List<string>();
            int start = lines.FindIndex(l => IsSection(l, section));
            if (start < 0)
            {
                lines.Add("[" + section + "]");
                lines.Add(key + "=" + value);
            }
            else
            {
                int end = lines.FindIndex(start + 1, l => l.Trim().StartsWith("["));
                if (end < 0) end = lines.Count;
                int at = lines.FindIndex(start + 1, end - start - 1, l => IsKey(l, key));
                if (at < 0) lines.Insert(end, key + "=" + value);
                else lines[at] = key + "=" + value;
            }
            File.WriteAllLines(file, lines);
        }
    }

    public static class SQLiteClass
    {
        public static SQLiteConnection GetSQLiteConnectionFromFile(string file)
        {
            return new SQLiteConnection("Data Source=" + file);
        }

        // The query's rows; on an error an empty table, with the error's message in message.
        public static DataTable ExecuteSQL(string sql, SQLiteConnection connection, ref string message)
        {
            DataTable table = new DataTable();
            try
            {
                if (connection.State != ConnectionState.Open) connection.Open();
                using (SQLiteCommand command = new SQLiteCommand(sql, connection))
                using (SQLiteDataReader reader = command.ExecuteReader())
                {
                    table.Load(reader);
                }
            }
            catch (Exception e)
            {
                message = e.Message;
            }
            return table;
        }
    }
}
