// Stand-in for System.Data.OleDb.OleDbException (Jet 4.0 provider): what the Jet stand-in throws when SQLite rejects a statement or the database.
using System.Runtime.InteropServices;

namespace System.Data.OleDb
{
    public sealed class OleDbException : ExternalException
    {
        internal OleDbException(string message, Exception inner) : base(message, inner)
        {
        }
    }
}
