// Stand-in for System.Data.OleDb.OleDbDataReader (Jet 4.0 provider) over Mono.Data.Sqlite, reading as Jet does: integers come as Int32, and a column read off a row throws InvalidOperationException.
using Mono.Data.Sqlite;

namespace System.Data.OleDb
{
    public class OleDbDataReader
    {
        private SqliteCommand command;
        private SqliteDataReader reader;
        private readonly OleDbConnection connection;
        private bool onRow;

        internal OleDbDataReader(SqliteCommand command, SqliteDataReader reader, OleDbConnection connection)
        {
            this.command = command;
            this.reader = reader;
            this.connection = connection;
            connection.Readers.Add(this);
        }

        public object this[int ordinal]
        {
            get { return Value(ordinal); }
        }

        public object this[string name]
        {
            get
            {
                CheckRow();
                return Value(reader.GetOrdinal(name));
            }
        }

        public bool Read()
        {
            if (reader == null)
                throw new InvalidOperationException("Invalid attempt to call Read when reader is closed.");
            try
            {
                onRow = reader.Read();
            }
            catch (SqliteException e)
            {
                throw new OleDbException(e.Message, e);
            }
            return onRow;
        }

        public int GetInt32(int ordinal)
        {
            object value = Value(ordinal);
            if (value is int)
                return (int)value;
            throw new InvalidCastException("Specified cast is not valid.");
        }

        public void Close()
        {
            if (reader == null)
                return;
            reader.Close();
            command.Dispose();
            connection.Readers.Remove(this);
            reader = null;
            command = null;
            onRow = false;
        }

        private void CheckRow()
        {
            if (!onRow)
                throw new InvalidOperationException("No data exists for the row/column.");
        }

        /// <summary>Jet 4.0 has no 64-bit integer: SQLite's integers come back as Int32.</summary>
        private object Value(int ordinal)
        {
            CheckRow();
            if (ordinal < 0 || ordinal >= reader.FieldCount)
                throw new IndexOutOfRangeException("Index was outside the bounds of the array.");
            object value = reader.GetValue(ordinal);
            // An integer outside the Int32 range stays Int64 here, a value that a Jet 4.0 column
            // could not hold.
            if (value is long && (long)value >= int.MinValue && (long)value <= int.MaxValue)
                return (int)(long)value;
            return value;
        }
    }
}
