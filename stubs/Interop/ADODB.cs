// Stand-in for ADO (ADODB) as the database updater uses it, over Mono.Data.Sqlite: the .mdb and the Excel .mse (tables named like the sheets) are SQLite files.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Text.RegularExpressions;
using Mono.Data.Sqlite;

namespace ADODB
{
    public enum CursorTypeEnum
    {
        adOpenKeyset = 1
    }

    public enum LockTypeEnum
    {
        adLockOptimistic = 3
    }

    public class Connection
    {
        internal SqliteConnection Sqlite;

        public string Provider { get; set; }

        public int State
        {
            get { return Sqlite == null ? 0 : 1; }
        }

        /// <summary>Takes a file path (Provider set before) or a Jet connection string, whose Data Source is opened.</summary>
        public void Open(string connectionString)
        {
            // Provider is never read here; ADO would hand the connection string to that provider,
            // while this stub only looks for a Data Source part or takes the whole string as a
            // file path.
            string file = connectionString;
            foreach (string part in connectionString.Split(';'))
            {
                string[] pair = part.Split(new[] { '=' }, 2);
                if (pair.Length == 2 && pair[0].Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase))
                    file = pair[1];
            }
            file = file.Trim().Replace('\\', '/');
            if (!File.Exists(file))
                throw new FileNotFoundException("Could not find file '" + file + "'.", file);
            Sqlite = new SqliteConnection("Data Source=" + file);
            Sqlite.Open();
        }

        public void Close()
        {
            if (Sqlite != null)
                Sqlite.Dispose();
            Sqlite = null;
        }
    }

    public class Recordset
    {
        private SqliteConnection connection;
        private string table;
        private List<object[]> rows;
        private int position;
        private object[] newRow;

        public Fields Fields { get; private set; }

        public int State
        {
            get { return rows == null ? 0 : 1; }
        }

        public bool EOF
        {
            get { return position >= rows.Count; }
        }

        /// <summary>A select reads all its rows; any other statement runs and leaves the recordset closed, as ADO does.</summary>
        public void Open(string source, Connection activeConnection, CursorTypeEnum cursorType, LockTypeEnum lockType = 0)
        {
            // cursorType and lockType are ignored here: every selected row is read into memory at
            // once, whereas ADO opens the cursor and locking that these arguments ask for.
            connection = activeConnection.Sqlite;
            string sql = Regex.Replace(source, @"^\s*delete\s+\*\s+from\b", "delete from", RegexOptions.IgnoreCase);
            using (SqliteCommand command = new SqliteCommand(sql, connection))
            {
                if (!Regex.IsMatch(sql, @"^\s*select\b", RegexOptions.IgnoreCase))
                {
                    command.ExecuteNonQuery();
                    return;
                }
                using (SqliteDataReader reader = command.ExecuteReader())
                {
                    string[] names = new string[reader.FieldCount];
                    for (int i = 0; i < names.Length; i++)
                        names[i] = reader.GetName(i);
                    rows = new List<object[]>();
                    while (reader.Read())
                    {
                        object[] row = new object[names.Length];
                        reader.GetValues(row);
                        rows.Add(row);
                    }
                    Fields = new Fields(this, names);
                }
            }
            table = Regex.Match(sql, @"\bfrom\s+(\[[^\]]*\]|\w+)", RegexOptions.IgnoreCase).Groups[1].Value;
            position = 0;
        }

        public void MoveFirst()
        {
            position = 0;
        }

        public void MoveNext()
        {
            position++;
        }

        public void AddNew()
        {
            newRow = new object[Fields.Count];
        }

        /// <summary>Inserts the row begun by AddNew with the fields that were set.</summary>
        public void Update()
        {
            List<string> columns = new List<string>();
            List<string> values = new List<string>();
            using (SqliteCommand command = new SqliteCommand(connection))
            {
                for (int i = 0; i < newRow.Length; i++)
                {
                    if (newRow[i] == null)
                        continue;
                    columns.Add("[" + Fields[i].Name + "]");
                    values.Add("@p" + i);
                    command.Parameters.AddWithValue("@p" + i, newRow[i]);
                }
                command.CommandText = "insert into " + table + " (" + string.Join(", ", columns) + ") values (" + string.Join(", ", values) + ")";
                command.ExecuteNonQuery();
            }
            newRow = null;
        }

        public void Close()
        {
            rows = null;
            Fields = null;
            newRow = null;
        }

        internal object GetValue(int index)
        {
            if (newRow != null)
                return newRow[index] ?? DBNull.Value;
            if (EOF)
                throw new InvalidOperationException("Either BOF or EOF is True, or the current record has been deleted.");
            return rows[position][index];
        }

        /// <summary>
        /// Values can only be set between AddNew and Update here, since newRow is otherwise null;
        /// ADO also lets Update save edits to the current record.
        /// </summary>
        internal void SetValue(int index, object value)
        {
            newRow[index] = value ?? DBNull.Value;
        }
    }

    public class Fields : IEnumerable
    {
        private readonly Field[] fields;

        internal Fields(Recordset recordset, string[] names)
        {
            fields = new Field[names.Length];
            for (int i = 0; i < names.Length; i++)
                fields[i] = new Field(recordset, i, names[i]);
        }

        internal int Count
        {
            get { return fields.Length; }
        }

        /// <summary>By name (case-insensitive) or by position.</summary>
        public Field this[object index]
        {
            get
            {
                string name = index as string;
                if (name == null)
                    return fields[Convert.ToInt32(index)];
                foreach (Field field in fields)
                    if (field.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
                        return field;
                throw new IndexOutOfRangeException("Item cannot be found in the collection corresponding to the requested name or ordinal.");
            }
        }

        public IEnumerator GetEnumerator()
        {
            return fields.GetEnumerator();
        }
    }

    public class Field
    {
        private readonly Recordset recordset;
        private readonly int index;

        internal Field(Recordset recordset, int index, string name)
        {
            this.recordset = recordset;
            this.index = index;
            Name = name;
        }

        public string Name { get; private set; }

        public object Value
        {
            get { return recordset.GetValue(index); }
            set { recordset.SetValue(index, value); }
        }
    }
}
