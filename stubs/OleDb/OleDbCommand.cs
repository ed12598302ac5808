// Stand-in for System.Data.OleDb.OleDbCommand (Jet 4.0 provider) over Mono.Data.Sqlite: runs the given Jet SQL, with the Jet dialect it uses translated.
using System.Collections.Generic;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public class OleDbCommand
    {
        private readonly string commandText;
        private readonly OleDbConnection connection;

        public OleDbCommand(string cmdText, OleDbConnection connection)
        {
            commandText = cmdText;
            this.connection = connection;
        }

        public OleDbDataReader ExecuteReader()
        {
            if (connection == null || connection.Sqlite == null)
                throw new InvalidOperationException("ExecuteReader requires an open and available Connection.");
            SqliteCommand command = new SqliteCommand(Translate(commandText), connection.Sqlite);
            try
            {
                return new OleDbDataReader(command, command.ExecuteReader(), connection);
            }
            catch (SqliteException e)
            {
                command.Dispose();
                throw new OleDbException(e.Message, e);
            }
        }

        /// <summary>
        /// Jet finds Table.Field in a saved query that shows that table's field; a view shows it under the field's name
        /// only. So a qualifier that names no table of the FROM clause is dropped. String literals are left as they are.
        /// </summary>
        private static string Translate(string sql)
        {
            HashSet<string> sources = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            foreach (Match match in Regex.Matches(sql, @"\b(?:from|join)\s+\[?(\w+)", RegexOptions.IgnoreCase))
                sources.Add(match.Groups[1].Value);
            return Regex.Replace(sql, @"'(?:[^']|'')*'|\b([A-Za-z_]\w*)\.(?=[A-Za-z_\[])",
                match => match.Groups[1].Success && !sources.Contains(match.Groups[1].Value) ? "" : match.Value);
        }
    }
}
