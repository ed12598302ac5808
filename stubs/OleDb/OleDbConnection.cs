// Stand-in for System.Data.OleDb.OleDbConnection (Jet 4.0 provider) over Mono.Data.Sqlite: the .mdb that the connection string names is an SQLite file, built on first open from the SQL text beside it.
using System.Collections.Generic;
using System.IO;
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public class OleDbConnection
    {
        private static readonly object buildLock = new object();
        private readonly string file;
        internal SqliteConnection Sqlite;
        internal readonly List<OleDbDataReader> Readers = new List<OleDbDataReader>();

        public OleDbConnection(string connectionString)
        {
            file = DataSource(connectionString);
        }

        public ConnectionState State
        {
            get { return Sqlite == null ? ConnectionState.Closed : ConnectionState.Open; }
        }

        public void Open()
        {
            try
            {
                Build();
                SqliteConnection sqlite = new SqliteConnection("Data Source=" + file + ";FailIfMissing=True");
                sqlite.Open();
                Sqlite = sqlite;
            }
            catch (SqliteException e)
            {
                throw new OleDbException(e.Message, e);
            }
        }

        /// <summary>Readers still open on the connection are closed with it, as Jet does.</summary>
        public void Close()
        {
            foreach (OleDbDataReader reader in Readers.ToArray())
                reader.Close();
            if (Sqlite != null)
                Sqlite.Dispose();
            Sqlite = null;
        }

        /// <summary>Data Source as Jet resolves it: |DataDirectory| is the AppDomain's DataDirectory, else the application's base folder.</summary>
        private static string DataSource(string connectionString)
        {
            string source = "";
            foreach (string part in connectionString.Split(';'))
            {
                string[] pair = part.Split(new[] { '=' }, 2);
                if (pair.Length == 2 && pair[0].Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase))
                    source = pair[1].Trim();
            }
            string dataDirectory = AppDomain.CurrentDomain.GetData("DataDirectory") as string;
            if (string.IsNullOrEmpty(dataDirectory))
                dataDirectory = AppDomain.CurrentDomain.BaseDirectory;
            return Path.GetFullPath(source.Replace("|DataDirectory|", dataDirectory).Replace('\\', '/'));
        }

        /// <summary>Builds the database file from the *.sql files of its folder, in name order, when it is missing or older than they are.</summary>
        private void Build()
        {
            string folder = Path.GetDirectoryName(file);
            string[] scripts = Directory.Exists(folder) ? Directory.GetFiles(folder, "*.sql") : new string[0];
            Array.Sort(scripts, StringComparer.Ordinal);
            lock (buildLock)
            {
                DateTime built = File.Exists(file) ? File.GetLastWriteTimeUtc(file) : DateTime.MinValue;
                if (!Array.Exists(scripts, script => File.GetLastWriteTimeUtc(script) > built))
                {
                    if (built == DateTime.MinValue)
                        throw new OleDbException("Could not find file '" + file + "'.", null);
                    return;
                }
                string temporary = file + ".building";
                File.Delete(temporary);
                using (SqliteConnection sqlite = new SqliteConnection("Data Source=" + temporary))
                {
                    sqlite.Open();
                    using (SqliteTransaction transaction = sqlite.BeginTransaction())
                    {
                        foreach (string script in scripts)
                            using (SqliteCommand command = new SqliteCommand(File.ReadAllText(script), sqlite, transaction))
                                command.ExecuteNonQuery();
                        transaction.Commit();
                    }
                }
                File.Delete(file);
                File.Move(temporary, file);
            }
        }
    }
}
