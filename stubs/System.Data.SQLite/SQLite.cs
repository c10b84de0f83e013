// Stand-in for System.Data.SQLite (SQLiteConnection, SQLiteCommand, SQLiteDataReader, SQLiteDataAdapter):
// a thin layer under the names the callers use that hands every call on to Mono's Mono.Data.Sqlite.
using System.Data.Common;
using Mono.Data.Sqlite;

namespace System.Data.SQLite
{
    public sealed class SQLiteConnection : IDisposable
    {
        internal readonly SqliteConnection Inner;
        private bool mKeyed;

        public SQLiteConnection() { Inner = new SqliteConnection(); }

        public string ConnectionString
        {
            get { return Inner.ConnectionString; }
            set { Inner.ConnectionString = value; }
        }

        public ConnectionState State { get { return Inner.State; } }

        /// <summary>Opens the database (keyed with the password given to SetPassword, if any).</summary>
        public void Open() { WithCipher(Inner.Open); }

        public void Close() { Inner.Close(); }

        public void Dispose() { Inner.Dispose(); }

        /// <summary>Keys a database before Open. An empty password means no key.</summary>
        public void SetPassword(string password)
        {
            if (string.IsNullOrEmpty(password)) return;
            WithCipher(() => Inner.SetPassword(password));
            mKeyed = true;
        }

        /// <summary>Re-keys an open database. An empty password on a database without a key changes nothing.</summary>
        public void ChangePassword(string newPassword)
        {
            if (string.IsNullOrEmpty(newPassword) && !mKeyed) return;
            WithCipher(() => Inner.ChangePassword(newPassword));
            mKeyed = !string.IsNullOrEmpty(newPassword);
        }

        // The machine's libsqlite3 may be built without encryption (no sqlite3_key/sqlite3_rekey):
        // then the database is not keyed, and the caller learns so instead of getting plain text.
        private static void WithCipher(Action action)
        {
            try { action(); }
            catch (EntryPointNotFoundException ex)
            {
                throw new NotSupportedException("This SQLite library has no encryption: a password cannot be set.", ex);
            }
        }
    }

    public sealed class SQLiteCommand : IDisposable
    {
        internal readonly SqliteCommand Inner;
        private readonly SQLiteParameterCollection mParameters;

        public SQLiteCommand(SQLiteConnection connection) : this(null, connection) { }

        public SQLiteCommand(string commandText, SQLiteConnection connection)
        {
            Inner = new SqliteCommand(commandText, connection == null ? null : connection.Inner);
            mParameters = new SQLiteParameterCollection(Inner.Parameters);
        }

        public string CommandText
        {
            get { return Inner.CommandText; }
            set { Inner.CommandText = value; }
        }

        public SQLiteParameterCollection Parameters { get { return mParameters; } }

        public int ExecuteNonQuery() { return Inner.ExecuteNonQuery(); }

        public object ExecuteScalar() { return Inner.ExecuteScalar(); }

        public SQLiteDataReader ExecuteReader() { return new SQLiteDataReader(Inner.ExecuteReader()); }

        public void Dispose() { Inner.Dispose(); }
    }

    public sealed class SQLiteParameterCollection
    {
        private readonly SqliteParameterCollection mInner;

        internal SQLiteParameterCollection(SqliteParameterCollection inner) { mInner = inner; }

        public DbParameter AddWithValue(string parameterName, object value)
        {
            return mInner.AddWithValue(parameterName, value);
        }
    }

    public sealed class SQLiteDataReader : IDisposable
    {
        private readonly SqliteDataReader mInner;

        internal SQLiteDataReader(SqliteDataReader inner) { mInner = inner; }

        public bool HasRows { get { return mInner.HasRows; } }

        public bool Read() { return mInner.Read(); }

        public int GetOrdinal(string name) { return mInner.GetOrdinal(name); }

        public bool IsDBNull(int ordinal) { return mInner.IsDBNull(ordinal); }

        public object GetValue(int ordinal) { return mInner.GetValue(ordinal); }

        public int GetInt32(int ordinal) { return mInner.GetInt32(ordinal); }

        public double GetDouble(int ordinal) { return mInner.GetDouble(ordinal); }

        public string GetString(int ordinal) { return mInner.GetString(ordinal); }

        public void Close() { mInner.Close(); }

        public void Dispose() { mInner.Dispose(); }
    }

    public sealed class SQLiteDataAdapter : IDisposable
    {
        private readonly SqliteDataAdapter mInner;

        public SQLiteDataAdapter(SQLiteCommand selectCommand) { mInner = new SqliteDataAdapter(selectCommand.Inner); }

        public int Fill(DataSet dataSet) { return mInner.Fill(dataSet); }

        public void Dispose() { mInner.Dispose(); }
    }
}
