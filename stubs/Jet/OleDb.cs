// Stand-in for the Jet OLE DB provider (Microsoft.Jet.OLEDB.4.0), which exists only on Windows.
// Compiled as source into the parts that open Access files, so the compiler takes these types over
// System.Data's own (warning CS0436). The "Access database" is a SQLite file on the same path,
// worked through System.Data.SQLite; the Access SQL the code sends is translated here, and
// parameters are bound by position, as OLE DB does.
namespace System.Data.OleDb
{
    using System.Data.Common;
    using System.Data.SQLite;
    using System.IO;
    using System.Text;
    using System.Text.RegularExpressions;

    public sealed class OleDbConnection : DbConnection
    {
        private SQLiteConnection _inner;

        static OleDbConnection()
        {
            SQLiteFunction.RegisterFunction(typeof(JetClng));
            SQLiteFunction.RegisterFunction(typeof(JetIsNumeric));
        }

        public OleDbConnection(string connectionString)
        {
            ConnectionString = connectionString;
        }

        internal SQLiteConnection Inner { get { return _inner; } }
        public override string ConnectionString { get; set; }
        public override string Database { get { return ""; } }
        public override string DataSource { get { return JetSql.DataSource(ConnectionString); } }
        public override string ServerVersion { get { return "04.00.0000"; } }
        public override ConnectionState State { get { return _inner == null ? ConnectionState.Closed : _inner.State; } }

        public override void Open()
        {
            // Jet never creates the database file: a missing file is an error.
            if (!File.Exists(DataSource))
                throw new OleDbException("Could not find file '" + DataSource + "'.", JetSql.E_FAIL);
            _inner = new SQLiteConnection("Data Source=" + DataSource + ";FailIfMissing=True");
            _inner.Open();
        }

        public override void Close()
        {
            if (_inner != null) _inner.Close();
            _inner = null;
        }

        public override void ChangeDatabase(string databaseName) { throw new NotSupportedException(); }
        /// <summary>
        /// The isolation level is ignored in this stub and SQLite's default transaction is begun;
        /// OleDb hands the level to the provider.
        /// </summary>
        protected override DbTransaction BeginDbTransaction(IsolationLevel isolationLevel) { return _inner.BeginTransaction(); }
        protected override DbCommand CreateDbCommand() { return new OleDbCommand { Connection = this }; }
    }

    public sealed class OleDbCommand : DbCommand
    {
        private readonly SQLiteCommand _inner = new SQLiteCommand();
        private OleDbConnection _connection;

        public override string CommandText { get; set; }
        public override int CommandTimeout { get; set; }
        public override CommandType CommandType { get; set; }
        public override bool DesignTimeVisible { get; set; }
        public override UpdateRowSource UpdatedRowSource { get; set; }
        protected override DbConnection DbConnection { get { return _connection; } set { _connection = (OleDbConnection)value; } }
        protected override DbParameterCollection DbParameterCollection { get { return _inner.Parameters; } }
        protected override DbTransaction DbTransaction { get { return _inner.Transaction; } set { _inner.Transaction = (SQLiteTransaction)value; } }

        public override void Cancel() { _inner.Cancel(); }
        /// <summary>
        /// Prepare does nothing here, where OleDb prepares the command on the provider and needs an
        /// open connection.
        /// </summary>
        public override void Prepare() { }
        /// <summary>
        /// Parameters made here are SQLiteParameter objects, where OleDb gives OleDbParameter, so
        /// OleDb-only members such as OleDbType are absent.
        /// </summary>
        protected override DbParameter CreateDbParameter() { return new SQLiteParameter(); }
        protected override DbDataReader ExecuteDbDataReader(CommandBehavior behavior) { return Run(() => _inner.ExecuteReader(behavior)); }
        public override int ExecuteNonQuery() { return Run(() => _inner.ExecuteNonQuery()); }
        public override object ExecuteScalar() { return Run(() => _inner.ExecuteScalar()); }

        private T Run<T>(Func<T> execute)
        {
            _inner.Connection = _connection.Inner;
            _inner.CommandText = JetSql.Translate(CommandText);
            // OLE DB binds by position: the n-th placeholder takes the n-th parameter, whatever its name.
            for (int i = 0; i < _inner.Parameters.Count; i++)
                _inner.Parameters[i].ParameterName = "@p" + i;
            try
            {
                return execute();
            }
            catch (SQLiteException ex)
            {
                // The error code is picked from SQLite's message text and no Errors collection is
                // filled, whereas OleDb's exception carries the provider's own HRESULT and error
                // records.
                throw new OleDbException(ex.Message, ex.Message.Contains("no such table") ? JetSql.DB_E_NOTABLE : ex.Message.Contains("syntax error") ? JetSql.DB_E_ERRORSINCOMMAND : JetSql.E_FAIL);
            }
        }
    }

    /// <summary>
    /// Only the members of DbDataAdapter exist in this stub: there is no constructor taking a
    /// command or connection, and there are no OleDb-typed commands or RowUpdated events, all of
    /// which OleDb's adapter has.
    /// </summary>
    public sealed class OleDbDataAdapter : DbDataAdapter
    {
    }

    public sealed class OleDbException : DbException
    {
        internal OleDbException(string message, int errorCode) : base(message, errorCode) { }
    }

    [SQLiteFunction(Name = "clng", Arguments = 1, FuncType = FunctionType.Scalar)]
    internal sealed class JetClng : SQLiteFunction
    {
        public override object Invoke(object[] args)
        {
            return args[0] is DBNull ? (object)DBNull.Value : Convert.ToInt64(Convert.ToDouble(args[0], Globalization.CultureInfo.InvariantCulture));
        }
    }

    [SQLiteFunction(Name = "isnumeric", Arguments = 1, FuncType = FunctionType.Scalar)]
    internal sealed class JetIsNumeric : SQLiteFunction
    {
        public override object Invoke(object[] args)
        {
            double valor;
            return !(args[0] is DBNull) && double.TryParse(Convert.ToString(args[0], Globalization.CultureInfo.InvariantCulture), Globalization.NumberStyles.Any, Globalization.CultureInfo.InvariantCulture, out valor);
        }
    }

    /// <summary>
    /// Turns the Access SQL the parts send into SQLite's dialect.
    /// </summary>
    internal static class JetSql
    {
        internal const int E_FAIL = -2147467259;
        internal const int DB_E_NOTABLE = -2147217865;
        internal const int DB_E_ERRORSINCOMMAND = -2147217900;

        internal static string DataSource(string connectionString)
        {
            DbConnectionStringBuilder builder = new DbConnectionStringBuilder { ConnectionString = connectionString };
            // Windows paths as the code writes them, on this system's separator.
            return builder["Data Source"].ToString().Replace('\\', Path.DirectorySeparatorChar);
        }

        internal static string Translate(string sql)
        {
            sql = Placeholders(sql);
            if (Regex.IsMatch(sql, @"^\s*create\s+table", RegexOptions.IgnoreCase))
            {
                sql = Regex.Replace(sql, @"\s+WITH\s+COMPRESSION", "", RegexOptions.IgnoreCase);
                sql = Regex.Replace(sql, @"\bMEMO\b", "TEXT", RegexOptions.IgnoreCase);
                sql = Regex.Replace(sql, @"\b(TEXT\b(\(\d+\))?)", "$1 COLLATE NOCASE", RegexOptions.IgnoreCase);
                // Jet stores No in a Yes/No column when a row gives none.
                sql = Regex.Replace(sql, @"\bBIT\s+NOT\s+NULL\b(?!\s+DEFAULT)", "BIT NOT NULL DEFAULT 0", RegexOptions.IgnoreCase);
                // GenGUID(): a new GUID for each row.
                sql = Regex.Replace(sql, @"\bGenGUID\(\)", "(lower(hex(randomblob(16))))", RegexOptions.IgnoreCase);
            }
            return Selects(sql.Trim().TrimEnd(';'));
        }

        // "@name" and "?" placeholders become @p0, @p1... in order of appearance.
        private static string Placeholders(string sql)
        {
            int n = 0;
            return Regex.Replace(sql, @"'[^']*'|@[\w]+|\?", m => m.Value.StartsWith("'") ? m.Value : "@p" + n++);
        }

        // "select top N ..." becomes "select ... limit N"; a parenthesised select standing as a
        // member of a UNION becomes "select * from (...)", which SQLite accepts.
        private static string Selects(string sql)
        {
            StringBuilder result = new StringBuilder();
            int i = 0;
            while (i < sql.Length)
            {
                if (sql[i] == '\'')
                {
                    int fim = sql.IndexOf('\'', i + 1);
                    result.Append(sql, i, fim - i + 1);
                    i = fim + 1;
                }
                else if (sql[i] == '(' && Regex.IsMatch(sql.Substring(i + 1), @"^\s*select\b", RegexOptions.IgnoreCase))
                {
                    int fim = Closing(sql, i);
                    bool membro = result.ToString().Trim().Length == 0 || Regex.IsMatch(result.ToString(), @"\bunion(\s+all)?\s*$", RegexOptions.IgnoreCase);
                    result.Append(membro ? "select * from (" : "(").Append(Selects(sql.Substring(i + 1, fim - i - 1))).Append(')');
                    i = fim + 1;
                }
                else
                {
                    result.Append(sql[i]);
                    i++;
                }
            }
            Match top = Regex.Match(result.ToString(), @"^\s*select\s+top\s+(\d+)\s+", RegexOptions.IgnoreCase);
            return top.Success ? "select " + result.ToString().Substring(top.Length) + " limit " + top.Groups[1].Value : result.ToString();
        }

        private static int Closing(string sql, int open)
        {
            int depth = 0;
            for (int i = open; i < sql.Length; i++)
            {
                if (sql[i] == '\'') i = sql.IndexOf('\'', i + 1);
                else if (sql[i] == '(') depth++;
                else if (sql[i] == ')' && --depth == 0) return i;
            }
            throw new OleDbException("Syntax error in query expression.", DB_E_ERRORSINCOMMAND);
        }
    }
}
