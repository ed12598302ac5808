using System;
using System.Data;
using System.Data.OleDb;

namespace sellaro.dal
{
	/// <summary>
	/// This is a Standard Data Access for all operations which does not require any join operations.
	/// </summary>
	public class StdDataAccess
	{
		/// <summary>
		/// |DataDirectory| is resolved at runtime from the AppDomain data directory, so the
		/// database file is located relative to it under Data.
		/// </summary>
		string connectionString = @"Provider=Microsoft.Jet.OLEDB.4.0;Data Source=|DataDirectory|\Data\NordaZa.mdb;Persist Security Info=True";
		OleDbConnection connection = null;
	
		/// <summary>
		/// This is a constructor method for StdDataAccess class
		/// </summary>
		public StdDataAccess()
		{
		}

		/// <summary>
		/// This method gets the total count of the records for a given table
		/// </summary>
		///
		/// <param name="strTableName">
		/// strTableName ::  The name of the table
		/// </param>
		public int getCount(String strTableName)
		{			
			int count = 0;
			// The table name is wrapped in brackets and any closing bracket is doubled, so a name
			// containing "]" stays a single identifier; a null name becomes "[]".
			string strQuery = "SELECT COUNT(*) FROM [" + (strTableName ?? "").Replace("]", "]]") + "]";

			OleDbCommand countCommand = new OleDbCommand(strQuery, connection);
			// The command uses the shared connection, so openConnection must already have been
			// called.
			OleDbDataReader dataReader = countCommand.ExecuteReader();
			// COUNT(*) always returns exactly one row, so the result of Read is not checked.
			dataReader.Read();
			count = dataReader.GetInt32(0);
			dataReader.Close();
			
			return count;
		}

		/// <summary>
		/// This method checks if the database connection is still available
		/// </summary>
		public bool isConnected()
		{
			// Any state other than Closed, including Connecting or Broken, is reported as
			// connected.
			return (connection == null || connection.State == ConnectionState.Closed) ? false : true;
		}

		/// <summary>
		/// This method opens database connection
		/// </summary>
		public void openConnection()
		{
			//create connection
			connection = new OleDbConnection(connectionString);
			// Every call creates a new connection and replaces the field, so calling this twice
			// without closing leaves the earlier connection open.
			connection.Open();

		}

		/// <summary>
		/// This method closes the opened database connection
		/// </summary>
		public void closeConnection()
		{
			connection.Close();
		}

		/// <summary>
		/// This method gets the reader object for the given query
		/// </summary>
		/// <param name="strQuery">
		/// strQuery :: The query which needs to be executed
		/// </param>
		public OleDbDataReader getDataReader(string strQuery)
		{
			OleDbCommand command = new OleDbCommand(strQuery, connection);
			// The caller owns the returned reader and must close it before running another command
			// on this connection.
			OleDbDataReader reader = command.ExecuteReader();
			return reader;
		}
	}
}
