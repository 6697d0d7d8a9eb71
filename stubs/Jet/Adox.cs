// Stand-ins for the ADODB and ADOX COM libraries, which exist only on Windows. They work on the
// same SQLite file as the Jet stand-in (OleDb.cs): ADOX reads the catalogue from the file, and a
// column's "Jet OLEDB:Allow Zero Length" set to False becomes triggers that refuse an empty string.
namespace ADODB
{
    public class Connection
    {
        internal string DataSource;

        /// <summary>
        /// UserID, Password and Options are ignored in this stub, and only the Data Source of the
        /// connection string is used; ADODB passes them to the provider.
        /// </summary>
        public void Open(string ConnectionString, string UserID, string Password, int Options)
        {
            DataSource = System.Data.OleDb.JetSql.DataSource(ConnectionString);
            if (!System.IO.File.Exists(DataSource))
                throw new System.Runtime.InteropServices.COMException("Could not find file '" + DataSource + "'.", System.Data.OleDb.JetSql.E_FAIL);
        }

        public void Close()
        {
            DataSource = null;
        }
    }

    public class ConnectionClass : Connection
    {
    }
}

namespace ADOX
{
    using System.Data.SQLite;

    public class Catalog
    {
        public object ActiveConnection { get; set; }

        public Tables Tables { get { return new Tables(((ADODB.Connection)ActiveConnection).DataSource); } }
    }

    public class CatalogClass : Catalog
    {
    }

    public class Tables
    {
        private readonly string _arquivo;

        internal Tables(string arquivo) { _arquivo = arquivo; }

        public Table this[string nome]
        {
            get
            {
                if (Consultar(_arquivo, "select count(*) from sqlite_master where type = 'table' and name = @p0 collate nocase", nome) == 0)
                    throw new System.Runtime.InteropServices.COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", unchecked((int)0x800A0CC1));
                return new Table { Columns = new Columns(_arquivo, nome) };
            }
        }

        internal static long Consultar(string arquivo, string sql, params object[] valores)
        {
            using (SQLiteConnection conexao = new SQLiteConnection("Data Source=" + arquivo + ";FailIfMissing=True"))
            {
                conexao.Open();
                SQLiteCommand comando = new SQLiteCommand(sql, conexao);
                for (int i = 0; i < valores.Length; i++)
                    comando.Parameters.AddWithValue("@p" + i, valores[i]);
                return System.Convert.ToInt64(comando.ExecuteScalar());
            }
        }
    }

    public class Table
    {
        public Columns Columns { get; internal set; }
    }

    public class Columns
    {
        private readonly string _arquivo;
        private readonly string _tabela;

        internal Columns(string arquivo, string tabela) { _arquivo = arquivo; _tabela = tabela; }

        public Column this[string nome]
        {
            get
            {
                if (Tables.Consultar(_arquivo, "select count(*) from pragma_table_info(@p0) where name = @p1 collate nocase", _tabela, nome) == 0)
                    throw new System.Runtime.InteropServices.COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", unchecked((int)0x800A0CC1));
                return new Column { Properties = new Properties(_arquivo, _tabela, nome) };
            }
        }
    }

    public class Column
    {
        public Properties Properties { get; internal set; }
    }

    public class Properties
    {
        private readonly string _arquivo;
        private readonly string _tabela;
        private readonly string _coluna;

        internal Properties(string arquivo, string tabela, string coluna) { _arquivo = arquivo; _tabela = tabela; _coluna = coluna; }

        public Property this[string nome]
        {
            get
            {
                // Only this one property exists in this stub, and any other name throws
                // item-not-found, while a Jet column in ADOX carries many more provider
                // properties.
                if (nome != "Jet OLEDB:Allow Zero Length")
                    throw new System.Runtime.InteropServices.COMException("Item cannot be found in the collection corresponding to the requested name or ordinal.", unchecked((int)0x800A0CC1));
                return new Property(_arquivo, _tabela, _coluna);
            }
        }
    }

    public class Property
    {
        private readonly string _arquivo;
        private readonly string _tabela;
        private readonly string _coluna;

        internal Property(string arquivo, string tabela, string coluna) { _arquivo = arquivo; _tabela = tabela; _coluna = coluna; }

        /// <summary>
        /// Value can only be set here, and setting it rewrites the table's triggers at once; ADOX's
        /// Property.Value can also be read.
        /// </summary>
        public object Value
        {
            set
            {
                string gatilho = "[azl " + _tabela + " " + _coluna;
                string sql = "drop trigger if exists " + gatilho + " i]; drop trigger if exists " + gatilho + " u];";
                if (!System.Convert.ToBoolean(value))
                {
                    string recusa = " when NEW.[" + _coluna + "] = '' begin select raise(abort, 'Field ''" + _tabela + "." + _coluna + "'' cannot be a zero-length string.'); end;";
                    sql += "create trigger " + gatilho + " i] before insert on [" + _tabela + "]" + recusa
                         + "create trigger " + gatilho + " u] before update on [" + _tabela + "]" + recusa;
                }
                using (SQLiteConnection conexao = new SQLiteConnection("Data Source=" + _arquivo + ";FailIfMissing=True"))
                {
                    conexao.Open();
                    new SQLiteCommand(sql, conexao).ExecuteNonQuery();
                }
            }
        }
    }
}
