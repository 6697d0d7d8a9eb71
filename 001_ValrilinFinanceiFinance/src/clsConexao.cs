/*
 * Reads and writes the finance data of one of two stores behind one set of static methods: a Jet
 * (Access) database with one entries table per account, or a SQLite database with a single
 * Lancamento table. GetConexao opens and caches one shared connection and records which provider
 * is active. Every data method then branches on that provider, builds its SQL on the shared
 * command, parameter and adapter fields, and maps the rows into clsConta, clsLancamento,
 * clsPlanoContas, clsCentroCusto, clsBanco and clsPais objects. Records read from Access come back
 * marked Sincronizado, and most Save methods skip synced records on Access and write new ones into
 * the Access tables. GetConexao must return a connection before the data methods are used, because
 * most of them dereference it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.OleDb;
using System.Data;
using ADODB;
using ADOX;
using System.IO;
using System.Windows.Forms;
using System.Data.SQLite;

namespace Valrilin.Finance.iFinance
{
    /// <summary>
    /// Every member is static, so the connection, the provider type, the paths and the scratch
    /// command objects are shared by the whole process. A provider switch through GetConexao
    /// changes how every later call behaves. Each method replaces _objCmd before using it, so a
    /// command built in one method must run before another method of this class is called.
    /// </summary>
    class clsConexao
    {
        #region Propriedades Locais
        /// <summary>
        /// The active provider. It starts as Access and is changed only by GetConexao; every other
        /// method reads it to pick its SQL and its row mapping.
        /// </summary>
        private static eTipoConexao _tipoConexao = eTipoConexao.Access;
        /// <summary>
        /// The single cached connection, reached through ObjConexao. It stays open between calls.
        /// GetConexao builds a new one only after this is set to null, and FecharBD closes and
        /// drops it.
        /// </summary>
        private static IDbConnection _objConexao = null;
        /// <summary>
        /// The pending transaction, or null. BeginTrans keeps at most one, and CommitTrans and
        /// RollBackTrans reset it to null in every case.
        /// </summary>
        private static IDbTransaction _objTransacao = null;
        /// <summary>
        /// The Access database password read from the key file. Null means it has not been looked
        /// up yet. An empty string means no key file was found, so the connection string gets no
        /// password. Nothing resets it, so the first lookup holds for the rest of the process.
        /// </summary>
        private static string _SenhaBDAccess = null;
        /// <summary>
        /// The logged-in user name. It is written into the Observação of entries saved to Access
        /// and into InfoContas when CriarConta registers an account.
        /// </summary>
        private static string _Usuario;
        /// <summary>
        /// Cache for the attachments folder. The CaminhoAnexos getter fills it from
        /// GetDirCaminhoAnexos while it is null or empty.
        /// </summary>
        private static string _CaminhoAnexos;
        /// <summary>
        /// Directory of the Access file, set by GetConexao when it opens an Access connection.
        /// GetDirCaminhoAnexos builds its default Anexos path from it.
        /// </summary>
        private static string _CaminhoBDFinance;
        /// <summary>
        /// Directory of the SQLite file, set by GetConexao when it opens a SQLite connection.
        /// SalvarLancamento looks there for lanc_&lt;id&gt; attachment folders.
        /// </summary>
        private static string _CaminhoBDIFinance;
        /// <summary>
        /// Device name written into the Observação text of entries saved to Access.
        /// </summary>
        private static string _NomeDispositivo;
        /// <summary>
        /// Reset to 0 each time a SQLite connection object is built.
        /// </summary>
        private static long _IdLancamentoCounter = 0;
        /// <summary>
        /// Scratch command shared by all methods. Each method assigns a fresh command from the
        /// connection before using it. The command therefore stays valid only until the next call
        /// into this class, and that includes the nested lookups many methods make while mapping
        /// rows.
        /// </summary>
        private static IDbCommand _objCmd;
        /// <summary>
        /// Scratch parameter. Each parameter is created, filled and added to the command before
        /// this field is reused for the next one.
        /// </summary>
        private static IDbDataParameter _objParam;
        /// <summary>
        /// Provider-specific data adapter (OleDb or SQLite), created by GetConexao together with
        /// the connection. Queries set its SelectCommand and fill a fresh DataSet. GetTabelaBD
        /// replaces it with a new OleDb adapter.
        /// </summary>
        private static IDbDataAdapter _objDa;
        #endregion

        #region enum
        /// <summary>
        /// Selects the SQL dialect, tables and row mapping the methods use. Access keeps one
        /// entries table per account and stores plans and cost centres by name. SQLite keeps a
        /// single Lancamento table keyed by IdConta and links records by numeric ids.
        /// </summary>
        public enum eTipoConexao
        {
            Access,
            SQLite
        } 
        #endregion Enum

        #region Publicos
        public static string NomeDispositivo
        {
            get { return _NomeDispositivo; }
            set { _NomeDispositivo = value; }
        }
        /// <summary>
        /// Define e obtém o caminho do BD do iFinance onde estarão as informações de anexos e fotos dos comprovantes
        /// </summary>
        public static string CaminhoBDIFinance
        {
            get { return _CaminhoBDIFinance; }
            set { _CaminhoBDIFinance = value; }
        }
        /// <summary>
        /// Define e obtém o caminho do BD do Finance
        /// </summary>
        public static string CaminhoBDFinance
        {
            get { return _CaminhoBDFinance; }
            set { _CaminhoBDFinance = value; }
        }
        /// <summary>
        /// Define e obtém o caminho do diretório de Anexos
        /// </summary>
        public static string CaminhoAnexos
        {
            get
            {
                // Resolved lazily: while the cached value is null or empty, the getter asks
                // GetDirCaminhoAnexos. On Access that reads the configured folder and creates it
                // if needed. On SQLite it returns null, so every read repeats the lookup and
                // yields null.
                if (_CaminhoAnexos == null || _CaminhoAnexos.Equals(""))
                {
                    _CaminhoAnexos = GetDirCaminhoAnexos();
                }
                return _CaminhoAnexos;
            }
            set { _CaminhoAnexos = value; }
        }
        /// <summary>
        /// Define e obtém o nome do usuario logado
        /// </summary> 
        public static string Usuario
        {
            get { return _Usuario; }
            set { _Usuario = value; }
        }
        /// <summary>
        /// Define e obtém o objeto a conexão ativa com o BD
        /// </summary>
        static IDbConnection ObjConexao
        {
            get { return clsConexao._objConexao; }
            set { clsConexao._objConexao = value; }
        }
        #endregion

        /// <summary>
        /// On Access, SalvarLancamento runs its insert and the id and GUID lookups around it in this
        /// transaction. Other commands run outside it.
        /// </summary>
        public static void BeginTrans()
        {
            // A second BeginTrans while one is pending is ignored, so nested callers share the
            // outer transaction and the first CommitTrans or RollBackTrans ends it for all of
            // them. OleDb refuses to run a command on a connection with a pending local
            // transaction unless the command's Transaction is set. Until the transaction ends,
            // Access therefore runs only the commands that attach _objTransacao.
            if (_objTransacao == null)
            {
                // Needs an open connection, so GetConexao must already have returned a non-null
                // connection.
                _objTransacao = ObjConexao.BeginTransaction();
            }
        }

        public static void CommitTrans()
        {
            // With no pending transaction this only leaves the field null.
            if (_objTransacao != null)
            {
                _objTransacao.Commit();
            }
            // Cleared after the commit so the next BeginTrans starts a new transaction instead of
            // reusing a finished one.
            _objTransacao = null;
        }

        public static void RollBackTrans()
        {
            // Cleared whether or not a rollback ran, so a later BeginTrans starts a new
            // transaction.
            if (_objTransacao != null)
            {
                _objTransacao.Rollback();
            }
            _objTransacao = null;
        }
        /// <summary>
        /// Retornar um objeto do tipo Connection com a conexão ativa com o BD
        /// </summary>
        /// <param name="CaminhoBD">Caminho completo do arquivo *.bco que será usado como BD. É só setar uma vez apenas, depois da primeira chamada o objeto desse método irá guardar** a conexão até que a aplicação seja encerrada</param>
        /// <returns>Objeto do tipo Connection</returns>
        public static IDbConnection GetConexao(string CaminhoBD, eTipoConexao TipoConexao)
        {
            // Returns the cached connection, building and opening it on first use or after a
            // provider switch, or null if anything throws. CaminhoBD is read only when a
            // connection object is built or reopened. A later call with another path, for the same
            // provider and while the connection is open, still returns the old connection.
            try
            {

                // Switching provider closes and drops the cached object, so the next block builds
                // a connection for the new type.
                if (TipoConexao != _tipoConexao)
                {
                    FecharBD();
                    ObjConexao = null;
                }

                // Recorded before the connection is built, so the provider branches below and
                // every later method use the same dialect.
                _tipoConexao = TipoConexao;

                // A connection object is built only when none is cached. An existing one is reused
                // whether it is open or closed.
                if (ObjConexao == null)
                {
                    if (_tipoConexao == eTipoConexao.Access)
                    {
                        // The password is looked up once per process, and later Access connections
                        // reuse it even for a different database file.
                        if (_SenhaBDAccess == null)
                        {
                            // The key file path comes from the database path: the dots are removed
                            // from the file name and .cdb is appended. Example: C:\dados\fin.bco
                            // has the name fin.bco, which becomes finbco, so the key file is
                            // C:\dados\finbco.cdb. Replace acts on every occurrence of the file
                            // name within the full path.
                            FileInfo Arquivo = new FileInfo(CaminhoBD);
                            String CaminhoChave = Arquivo.FullName.Replace(Arquivo.Name, Arquivo.Name.Replace(".", "")) + ".cdb";

                            // Without a key file the database is opened with no password.
                            if (File.Exists(CaminhoChave))
                            {
                                // The key file is itself a Jet database with a fixed password. It
                                // is opened through the shared connection field only long enough
                                // to read the real password.
                                ObjConexao = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + CaminhoChave + ";Jet OLEDB:Database Password=<KEY_DB_PASSWORD>");
                                ObjConexao.Open();
                                _objCmd = ObjConexao.CreateCommand();
                                _objCmd.CommandText = "select senha from SenhaDB";
                                // The first column of the first SenhaDB row becomes the password.
                                // If the table has no rows, ExecuteScalar returns null, ToString
                                // throws, and the catch below returns null.
                                _SenhaBDAccess = _objCmd.ExecuteScalar().ToString();
                                // Closed before the field is overwritten with the real database
                                // connection below.
                                ObjConexao.Close();
                            }
                            else
                            {
                                _SenhaBDAccess = "";
                            }
                        }
                        // Jet connection string with the password appended only when one was
                        // found. The OleDb adapter created next is the one every Access query
                        // fills through.
                        ObjConexao = new OleDbConnection("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + CaminhoBD + (_SenhaBDAccess.Equals("") ? "" : ";Jet OLEDB:Database Password=" + _SenhaBDAccess));
                        _objDa = new OleDbDataAdapter();
                    }
                    else
                    {
                        // SQLite takes the path straight into Data Source and needs no password.
                        // It gets its own adapter type.
                        ObjConexao = new SQLiteConnection("Data Source=" + CaminhoBD);
                        _objDa = new SQLiteDataAdapter();
                        _IdLancamentoCounter = 0;
                    }
                }
                // A new or closed connection is opened here; an open one is returned untouched.
                // The path fields below are therefore set only when a connection is opened.
                if (ObjConexao.State != System.Data.ConnectionState.Open)
                {
                    // The opened file's directory is stored per provider. Access sets
                    // CaminhoBDFinance, which the default attachments folder is built from. SQLite
                    // sets CaminhoBDIFinance, where attachment folders of newly saved entries are
                    // searched.
                    FileInfo ArquivoInfo = new FileInfo(CaminhoBD);
                    if (_tipoConexao == eTipoConexao.Access)
                    {
                        CaminhoBDFinance = ArquivoInfo.DirectoryName;
                    }
                    else
                    {
                        CaminhoBDIFinance = ArquivoInfo.DirectoryName;
                    }
                    ObjConexao.Open();
                }
                return ObjConexao;
            }
            catch (Exception)
            {
                // A connection that failed, or the key file's, is not kept for the next call.
                if (ObjConexao != null) ObjConexao.Close();
                ObjConexao = null;
                // Callers get null instead of an exception, so they must check the result before
                // using the other methods.
                return null;
            }

        }
        /// <summary>
        /// Retorna a lista de divisão do lancamento passado
        /// </summary>
        /// <param name="objLancamento">Objeto de lancamento que deseja saber a divisao</param>
        /// <returns>List&lt;clsDivisao&gt;</returns>
        public static List<clsDivisao> GetDivisaoByLancamento(clsLancamento objLancamento)
        {
            // Split rows exist only for Access entries with a nonzero IdSplit. Entries without one
            // get null rather than an empty list, and that includes the Saldo Anterior line, whose
            // IDSPLIT is 0.
            if (objLancamento.IdSplit == 0 && _tipoConexao == eTipoConexao.Access)
            {
                return null;
            }
            else
            {
                _objCmd = ObjConexao.CreateCommand();
                DataSet ds = new DataSet();
                List<clsDivisao> _ListaDivisao = new List<clsDivisao>();

                if (_tipoConexao == eTipoConexao.Access)
                {
                    // All parts of one split share the same ID, so this returns every part of the
                    // entry's split. @IdSplit is the only parameter, so OleDb's positional binding
                    // matches it directly.
                    _objCmd.CommandText = "select Descrição,Valor,Tipo,Projeto from Split b where ID = @IdSplit";
                    _objParam = _objCmd.CreateParameter();
                    _objParam.ParameterName = "@IdSplit";
                    _objParam.Value = objLancamento.IdSplit;
                    _objCmd.Parameters.Add(_objParam);
                }
                else
                {
                    // Only the Access Split table is queried. On SQLite the method returns null
                    // before any query runs.
                    return null;
                }

                _objDa.SelectCommand = _objCmd;
                _objDa.Fill(ds);

                // A split id with no rows gives an empty list, not null.
                if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
                {
                    clsDivisao objDivisao;
                    foreach (DataRow objRow in ds.Tables[0].Rows)
                    {
                        objDivisao = new clsDivisao();
                        if (_tipoConexao == eTipoConexao.Access)
                        {
                            // Projeto and Tipo hold names, so the cost centre and the plan are
                            // resolved by name, and blank values leave them null. Each lookup
                            // replaces the shared command, which does not disturb this loop
                            // because Fill has already copied all rows into ds.
                            if (!objRow["Projeto"].ToString().Trim().Equals(""))
                            {
                                objDivisao.CentroDeCusto = clsCentroCusto.GetCentroCustoByNome(objRow["Projeto"].ToString());
                            }
                            if (!objRow["Tipo"].ToString().Trim().Equals(""))
                            {
                                objDivisao.PlanoDeContas = clsPlanoContas.GetPlanoContasByNome(objRow["Tipo"].ToString());
                            }
                            objDivisao.DescricaoInterna = objRow["Descrição"].ToString();
                            // Every part gets the split's shared ID, not an id of its own.
                            objDivisao.IdDivisao = objLancamento.IdSplit;
                            objDivisao.Lancamento = objLancamento;
                            // ToString and double.Parse both use the current culture, so the
                            // stored number round-trips. An empty Valor throws.
                            objDivisao.Valor = double.Parse(objRow["Valor"].ToString());
                            // Parts read from Access are marked synced. SalvarDivisao copies this
                            // flag as it is when it writes them to SQLite.
                            objDivisao.Sincronizado = true;
                        }
                        else
                        {
                            if (!objRow["IdItemCentroDeCusto"].ToString().Trim().Equals(""))
                            {
                                objDivisao.CentroDeCusto = clsCentroCusto.GetCentroCustoByNome(objRow["IdItemCentroDeCusto"].ToString());
                            }
                            if (!objRow["IdItemPlanoDeContas"].ToString().Trim().Equals(""))
                            {
                                objDivisao.PlanoDeContas = clsPlanoContas.GetPlanoContasByNome(objRow["IdItemPlanoDeContas"].ToString());
                            }
                            objDivisao.DescricaoInterna = objRow["Descricao"].ToString();
                            objDivisao.IdDivisao = long.Parse(objRow["IdDivisao"].ToString());
                            objDivisao.Lancamento = objLancamento;
                            objDivisao.Valor = double.Parse(objRow["Valor"].ToString());
                            objDivisao.Sincronizado = bool.Parse(objRow["Sincronizado"].ToString());
                        }

                        _ListaDivisao.Add(objDivisao);
                    }
                }
                return _ListaDivisao;
            }
        }
        /// <summary>
        /// Salva uma divisão no BD
        /// </summary>
        /// <param name="objDivisao">Objeto do tipo clsDivisao com as informações preenchidas</param>
        public static void SalvarDivisao(clsDivisao objDivisao)
        {
            // On Access nothing is written, whether the division is synced or not. Only SQLite
            // inserts a Divisao row.
            if (objDivisao.Sincronizado && _tipoConexao == eTipoConexao.Access)
            {
                return;
            }
            else if (_tipoConexao == eTipoConexao.Access)
            {
                return;
            }
            else
            {
                _objCmd = ObjConexao.CreateCommand();
                // The parent entry must already have its SQLite IdLancamento, so SalvarLancamento
                // has to run for it first; SalvarLancamento reads max(IdLancamento) back after its
                // insert for this purpose. SQLite binds parameters by name, so the order in which
                // they are added below does not matter.
                _objCmd.CommandText = "insert into Divisao (IdLancamento, IdItemPlanoDeContas, IdItemCentroDeCusto, Valor, Descricao, Sincronizado) values (@IdLancamento, @IdItemPlanoDeContas, @IdItemCentroDeCusto, @Valor, @Descricao, @Sincronizado)";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@IdLancamento";
                _objParam.Value = objDivisao.Lancamento.IdLancamento;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@IdItemPlanoDeContas";
                // A missing plan or cost centre is stored as NULL, not as 0.
                if (objDivisao.PlanoDeContas != null)
                {
                    _objParam.Value = objDivisao.PlanoDeContas.IdItemPlanoContas;
                }
                else
                {
                    _objParam.Value = DBNull.Value;
                }
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@IdItemCentroDeCusto";
                if (objDivisao.CentroDeCusto != null)
                {
                    _objParam.Value = objDivisao.CentroDeCusto.IdCentroCusto;
                }
                else
                {
                    _objParam.Value = DBNull.Value;
                }
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Valor";
                _objParam.Value = objDivisao.Valor;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Descricao";
                _objParam.Value = objDivisao.DescricaoInterna;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Sincronizado";
                // The flag is stored exactly as the object carries it.
                _objParam.Value = objDivisao.Sincronizado;
                _objCmd.Parameters.Add(_objParam);

                _objCmd.ExecuteNonQuery();
            }
        }
        /// <summary>
        /// Retorna a lista de lancamentos da conta passada
        /// </summary>
        /// <param name="Conta">Objeto da conta que deseja saber os lancamentos</param>
        /// <param name="DataInicio">Data de inicio para filtrar os dados</param>
        /// <param name="DataFim">Data final para filtrar os dados</param>
        /// <param name="NaoSincronizados">Busca por lançamentos somente não sincronizados</param>
        /// <returns>List&lt;clsLancamento&gt;</returns>
        public static List<clsLancamento> GetLancamentosByConta(clsConta Conta, DateTime DataInicio, DateTime DataFim, bool NaoSincronizados)
        {
            // Entries are loaded into a DataSet and mapped row by row, with each entry's split
            // parts attached. On SQLite the query selects by account and, when NaoSincronizados is
            // set, by the sync flag.
            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();
            List<clsLancamento> _ListaLancamento = new List<clsLancamento>();
            clsConta objConta = Conta;

            if (_tipoConexao == eTipoConexao.Access)
            {
                // The first half returns every row dated on or after the start date. The second
                // half takes the single latest row before that date and turns it into a Saldo
                // Anterior line whose Crédito is that row's running balance. The outer order by 2
                // sorts on Data, so the balance line comes first. Example: with entries on days 5,
                // 8 and 12 and DataInicio on day 8, the result is a Saldo Anterior line carrying
                // day 5's balance, followed by days 8 and 12.
                _objCmd.CommandText = "(select b.Projeto,b.Data,b.Entrada,b.Descrição,b.Tipo,b.Débito,b.Crédito, b.IDSPLIT from [" + objConta.NomeTabelaBD + "] b where b.data >= @dataInicio order by b.data, b.id) UNION ALL (select top 1 ' ', a.Data, a.Entrada, 'Saldo Anterior', ' ', null, a.saldo, 0 from [" + objConta.NomeTabelaBD + "] a where a.data <  @dataInicioSaldo order by a.data desc, a.id desc ) order by 2";
            }
            else
            {
                _objCmd.CommandText = "select IdLancamento, IdItemPlanoDeContas, IdItemCentroDeCusto, Descricao, Valor, Sincronizado, Data, DataEntrada from Lancamento where IdConta = @idConta ";
                if (NaoSincronizados)
                {
                    // The leading and trailing spaces keep the appended clause separate from the
                    // text around it.
                    _objCmd.CommandText += " and not Sincronizado ";
                }
                _objCmd.CommandText += "order by data, IdLancamento";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@idConta";
                _objParam.Value = objConta.IdConta;
                _objCmd.Parameters.Add(_objParam);
            }

            // Truncates DataInicio to midnight by formatting it as dd/MM/yyyy and parsing it back.
            // The round trip depends on the current culture reading the day first. Example: 15:30
            // on the 8th becomes 00:00 on the 8th.
            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@dataInicio";
            _objParam.Value = DateTime.Parse(DataInicio.ToString("dd/MM/yyyy") + " 00:00:00");
            _objCmd.Parameters.Add(_objParam);

            // OleDb binds parameters by position. @dataInicio must be added before
            // @dataInicioSaldo, matching the order in which the two date placeholders appear in
            // the query text.
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@dataInicioSaldo";
                _objParam.Value = DateTime.Parse(DataInicio.ToString("dd/MM/yyyy") + " 00:00:00");
                _objCmd.Parameters.Add(_objParam);
            }

            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                clsLancamento objLancamento;
                foreach (DataRow objRow in ds.Tables[0].Rows)
                {
                    objLancamento = new clsLancamento();
                    if (_tipoConexao == eTipoConexao.Access)
                    {
                        // Access rows carry names, not ids. Projeto is resolved to a cost centre
                        // and Tipo to a plan by name, each through a new query on the shared
                        // command.
                        if (!objRow["Projeto"].ToString().Trim().Equals(""))
                        {
                            objLancamento.CentroCusto = clsCentroCusto.GetCentroCustoByNome(objRow["Projeto"].ToString());
                        }

                        objLancamento.Conta = objConta;
                        // Data is parsed from its string form in the current culture.
                        objLancamento.Data = DateTime.Parse(objRow["Data"].ToString());
                        // A blank Entrada leaves DataEntrada at its default value.
                        if (!objRow["Entrada"].ToString().Trim().Equals(""))
                        {
                            objLancamento.DataEntrada = DateTime.Parse(objRow["Entrada"].ToString());
                        }
                        objLancamento.Descricao = objRow["Descrição"].ToString();
                        if (!objRow["Tipo"].ToString().Trim().Equals(""))
                        {
                            objLancamento.PlanoContas = clsPlanoContas.GetPlanoContasByNome(objRow["Tipo"].ToString());
                        }
                        // Everything read from Access counts as synced, so SalvarLancamento on
                        // Access skips these entries.
                        objLancamento.Sincronizado = true;
                        // Débito and Crédito are separate columns holding amounts without sign. A
                        // debit becomes a negative Valor and a credit a positive one. Example:
                        // Débito 50 gives -50, and Crédito 120 gives 120. When both are empty,
                        // Valor keeps its default. The Saldo Anterior line has a NULL Débito, so
                        // its balance arrives as a credit, and it is negative when the balance is.
                        if (!objRow["Débito"].ToString().Equals(""))
                        {
                            objLancamento.Valor = -1 * double.Parse(objRow["Débito"].ToString());
                        }
                        else if (!objRow["Crédito"].ToString().Equals(""))
                        {
                            objLancamento.Valor = double.Parse(objRow["Crédito"].ToString());
                        }
                        long idSplit = 0;
                        // IDSPLIT is a DOUBLE column. A NULL value, or text that is not a plain
                        // integer, fails TryParse and becomes 0.
                        if (long.TryParse(objRow["IDSPLIT"].ToString(), out idSplit))
                        {
                            objLancamento.IdSplit = idSplit;
                        }
                        else
                        {
                            objLancamento.IdSplit = 0;
                        }
                    }
                    else
                    {
                        // SQLite rows carry ids, so the plan and cost centre are resolved by id
                        // and left null when their column is empty.
                        objLancamento.IdLancamento = long.Parse(objRow["IdLancamento"].ToString());
                        if (!objRow["IdItemCentroDeCusto"].ToString().Equals(""))
                        {
                            objLancamento.CentroCusto = clsCentroCusto.GetCentroCustoById(long.Parse(objRow["IdItemCentroDeCusto"].ToString()));
                        }
                        else
                        {
                            objLancamento.CentroCusto = null;
                        }
                        objLancamento.Conta = objConta;
                        objLancamento.Data = DateTime.Parse(objRow["Data"].ToString());
                        // DataEntrada is parsed without a fallback on SQLite, so an empty value
                        // throws.
                        objLancamento.DataEntrada = DateTime.Parse(objRow["DataEntrada"].ToString());
                        objLancamento.Descricao = objRow["Descricao"].ToString();
                        if (!objRow["IdItemPlanoDeContas"].ToString().Equals(""))
                        {
                            objLancamento.PlanoContas = clsPlanoContas.GetPlanoContasById(long.Parse(objRow["IdItemPlanoDeContas"].ToString()));
                        }
                        else
                        {
                            objLancamento.PlanoContas = null;
                        }
                        objLancamento.Sincronizado = bool.Parse(objRow["Sincronizado"].ToString());
                        objLancamento.Valor = double.Parse(objRow["Valor"].ToString());

                    }
                    // Split parts are attached to each entry. This call replaces the shared
                    // command, which is harmless here because the rows are already in ds.
                    objLancamento.ListaDivisao = GetDivisaoByLancamento(objLancamento);
                    _ListaLancamento.Add(objLancamento);
                }
            }
            return _ListaLancamento;
        }
        /// <summary>
        /// Salva um lançamento no BD
        /// </summary>
        /// <param name="objLancamento">Objeto do tipo clsLancamento com as informações preenchidas</param>
        public static void SalvarLancamento(clsLancamento objLancamento)
        {
            // Access entries that are already synced are not written again. On SQLite every call
            // inserts a row, even for a synced entry.
            if (objLancamento.Sincronizado && _tipoConexao == eTipoConexao.Access)
            {
                return;
            }
            // On Access the next per-day id is read inside the pending transaction, if there is
            // one, so the max lookup and the insert see the same data. On SQLite this returns -1,
            // and the insert does not use it.
            int Id = GetProximoIdLanc(objLancamento.Conta, objLancamento.Data);
            _objCmd = ObjConexao.CreateCommand();
            if (_tipoConexao == eTipoConexao.Access)
            {
                // The Access insert lists ten columns, and OleDb binds placeholders by position.
                // The parameters must therefore be added in exactly this order: the six
                // Access-only ones here, then @Data, @Descricao, @DataEntrada and @IdCadastro
                // after the branch. ID_Tabela_Business receives @IdCadastro, which is 0.
                _objCmd.CommandText = "insert into [" + objLancamento.Conta.NomeTabelaBD + "] (Id, Débito, Crédito, Tipo, Projeto, Observação, Data, Descrição, Entrada, ID_Tabela_Business) VALUES (@Id, @Débito, @Crédito, @Tipo, @Projeto, @Observação, @Data, @Descricao, @DataEntrada, @IdCadastro)";
                // Attaching the pending transaction lets this insert run while BeginTrans is
                // active. With no transaction pending, the field is null and the command runs on
                // its own.
                _objCmd.Transaction = _objTransacao;

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Id";
                _objParam.Value = Id;
                _objCmd.Parameters.Add(_objParam);

                // Positive values go to Crédito. Zero and negative values go to Débito as a
                // positive amount. Example: Valor 80 writes Crédito 80 and a NULL Débito; Valor
                // -25.5 writes Débito 25.5 and a NULL Crédito; Valor 0 writes Débito 0.
                if (objLancamento.Valor > 0)
                {
                    _objParam = _objCmd.CreateParameter();
                    _objParam.ParameterName = "@Débito";
                    _objParam.Value = DBNull.Value;
                    _objCmd.Parameters.Add(_objParam);

                    _objParam = _objCmd.CreateParameter();
                    _objParam.ParameterName = "@Crédito";
                    _objParam.Value = objLancamento.Valor;
                    _objCmd.Parameters.Add(_objParam);
                }
                else
                {
                    _objParam = _objCmd.CreateParameter();
                    _objParam.ParameterName = "@Débito";
                    _objParam.Value = objLancamento.Valor * -1;
                    _objCmd.Parameters.Add(_objParam);

                    _objParam = _objCmd.CreateParameter();
                    _objParam.ParameterName = "@Crédito";
                    _objParam.Value = DBNull.Value;
                    _objCmd.Parameters.Add(_objParam);
                }

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Tipo";
                // Access stores the plan and cost centre as their description text.
                // SalvarPlanoContas and SalvarCentroCusto store that same description as Sigla, so
                // GetPlanoContasByNome and GetCentroCustoByNome find it again when the entry is
                // read back.
                if (objLancamento.PlanoContas != null)
                {
                    _objParam.Value = objLancamento.PlanoContas.Descricao;
                }
                else
                {
                    _objParam.Value = DBNull.Value;
                }
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Projeto";
                if (objLancamento.CentroCusto != null)
                {
                    _objParam.Value = objLancamento.CentroCusto.Descricao;
                }
                else
                {
                    _objParam.Value = DBNull.Value;
                }
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Observação";
                // Records where the entry came from: the device name, the current local time
                // formatted as day/month/year hour:minute, and the user. A null device or user
                // name is concatenated as empty text.
                _objParam.Value = "Importado de " + NomeDispositivo + " em " + DateTime.Now.ToString("dd/MM/yyyy HH:mm") + " por " + Usuario;
                _objCmd.Parameters.Add(_objParam);
            }
            else
            {
                // The SQLite insert uses named parameters. IdLancamento is not in the column list,
                // so the database assigns it, and tipo is always written as NULL.
                _objCmd.CommandText = "insert into Lancamento (IdConta, IdCadastro, IdItemPlanoDeContas, IdItemCentroDeCusto, Descricao, Valor, Sincronizado, Data, DataEntrada, tipo) VALUES (@IdConta, @IdCadastro, @IdItemPlanoDeContas, @IdItemCentroDeCusto, @Descricao, @Valor, @Sincronizado, @Data, @DataEntrada, @tipoLanc)";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@IdConta";
                _objParam.Value = objLancamento.Conta.IdConta;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@IdItemPlanoDeContas";
                if (objLancamento.PlanoContas != null)
                {
                    _objParam.Value = objLancamento.PlanoContas.IdItemPlanoContas;
                }
                else
                {
                    _objParam.Value = DBNull.Value;
                }
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@IdItemCentroDeCusto";
                if (objLancamento.CentroCusto != null)
                {
                    _objParam.Value = objLancamento.CentroCusto.IdCentroCusto;
                }
                else
                {
                    _objParam.Value = DBNull.Value;
                }
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Valor";
                _objParam.Value = objLancamento.Valor;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Sincronizado";
                // SQLite rows are always stored as synced, whatever flag the object carries.
                _objParam.Value = true;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@tipoLanc";
                _objParam.Value = DBNull.Value;
                _objCmd.Parameters.Add(_objParam);
            }

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@Data";
            // Drops the time part by round-tripping through yyyy-MM-dd, so Data always matches the
            // day key that GetProximoIdLanc and GetIdHexa use.
            _objParam.Value = DateTime.Parse(objLancamento.Data.ToString("yyyy-MM-dd"));
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@Descricao";
            _objParam.Value = objLancamento.Descricao;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@DataEntrada";
            // DataEntrada keeps its time part.
            _objParam.Value = objLancamento.DataEntrada;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@IdCadastro";
            // Shared by both branches: Access stores it in ID_Tabela_Business and SQLite in
            // IdCadastro.
            _objParam.Value = 0;
            _objCmd.Parameters.Add(_objParam);

            _objCmd.ExecuteNonQuery();

            // Only Access entries with a positive IdLancamento look for an attachment folder. The
            // source folder is named lanc_<IdLancamento>, and the target is named after the new
            // row's IDHexaDecimal.
            if (_tipoConexao == eTipoConexao.Access && objLancamento.IdLancamento > 0)
            {
                // Reads the GUID that Jet generated for the new row, since IDHexaDecimal defaults
                // to GenGUID() in the schema CriarConta creates. The row is found by the id and
                // the truncated date that were just inserted.
                objLancamento.IdHexaDecimal = GetIdHexa(Id, DateTime.Parse(objLancamento.Data.ToString("yyyy-MM-dd")), objLancamento.Conta.NomeTabelaBD);
                // Example: for IdLancamento 42, if CaminhoBDIFinance contains lanc_42, its
                // *_thumb.png files are deleted first. The folder is then passed to
                // clsUtil.MoveDirectory with CaminhoAnexos plus the GUID as the target.
                if (Directory.Exists(CaminhoBDIFinance + @"\lanc_" + objLancamento.IdLancamento))
                {
                    foreach (string arquivo in Directory.GetFiles(CaminhoBDIFinance + @"\lanc_" + objLancamento.IdLancamento, "*_thumb.png"))
                    {
                        File.Delete(arquivo);
                    }
                    clsUtil.MoveDirectory(CaminhoBDIFinance + @"\lanc_" + objLancamento.IdLancamento, CaminhoAnexos + @"\" + objLancamento.IdHexaDecimal, true);
                }
            }
            else if (_tipoConexao == eTipoConexao.SQLite)
            {
                // SQLite assigns the id on insert, and the largest IdLancamento is read back as
                // this entry's id. That holds only if nothing else inserted a row in between.
                _objCmd = ObjConexao.CreateCommand();
                _objCmd.CommandText = "select max(IdLancamento) from Lancamento";
                objLancamento.IdLancamento = long.Parse(_objCmd.ExecuteScalar().ToString());
            }

            // Marks the object synced for both providers, so a second SalvarLancamento on Access
            // skips it.
            objLancamento.Sincronizado = true;
        }
        /// <summary>
        /// Retorna o plano de contas usando o Id do plano de contas
        /// </summary>
        /// <param name="IdPlanoContas">Id do plano de contas desejado</param>
        /// <returns>clsPlanoContas</returns>
        public static clsPlanoContas GetPlanoContasById(long IdPlanoContas)
        {
            // Access plans have no numeric ids (the readers give them -1), so lookup by id works
            // only on SQLite, and Access returns null.
            if (_tipoConexao == eTipoConexao.Access)
            {
                return null;
            }

            clsPlanoContas objPlanoContas = new clsPlanoContas();
            objPlanoContas.IdItemPlanoContas = IdPlanoContas;

            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();

            _objCmd.CommandText = "select IdItemPlanoDeContas, IdPai, Descricao, Tipo, Icone, Posicao, Pagina, Sincronizado from ItemPlanoDeContas where IdItemPlanoDeContas = @idPlanoContas";

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@idPlanoContas";
            _objParam.Value = IdPlanoContas;
            _objCmd.Parameters.Add(_objParam);

            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                // Sincronizado, Pagina, Posicao and Tipo are parsed without fallbacks, so an empty
                // value in any of them throws. Tipo is cast straight to the enum, so the stored
                // number must match an eTipoPlanoContas value.
                objPlanoContas.Sincronizado = bool.Parse(ds.Tables[0].Rows[0]["Sincronizado"].ToString());
                objPlanoContas.Descricao = ds.Tables[0].Rows[0]["Descricao"].ToString();
                objPlanoContas.Icone = ds.Tables[0].Rows[0]["Icone"].ToString();
                objPlanoContas.Pagina = int.Parse(ds.Tables[0].Rows[0]["Pagina"].ToString());
                objPlanoContas.Posicao = int.Parse(ds.Tables[0].Rows[0]["Posicao"].ToString());
                objPlanoContas.TipoPlanoContas = (clsPlanoContas.eTipoPlanoContas)int.Parse(ds.Tables[0].Rows[0]["Tipo"].ToString());
                // Parents are loaded recursively by IdPai, one query per level, until a row
                // without an IdPai is reached.
                string strPai = ds.Tables[0].Rows[0]["IdPai"].ToString();
                if (strPai != null && !strPai.Equals(""))
                {
                    objPlanoContas.Pai = GetPlanoContasById(long.Parse(strPai));
                }
            }
            else
            {
                // An id with no matching row gives null.
                objPlanoContas = null;
            }
            return objPlanoContas;
        }
        /// <summary>
        /// Retorna o plano de contas usando o Nome do plano de contas para comparar com a Sigla do iFinance ou descrição com a entrada "Despesa - " ou receita. Esta entrada é para facilitar a importação entre os softwares
        /// </summary>
        /// <param name="Nome">Nome do plano de contas</param>
        /// <returns>clsPlanoContas</returns>
        public static clsPlanoContas GetPlanoContasByNome(string Nome)
        {
            // Finds a plan by its short name: by Sigla in CCTIPOS on Access, and by Descricao on
            // SQLite. The returned object keeps Nome as its Descricao, and the result is null when
            // nothing matches.
            clsPlanoContas objPlanoContas = new clsPlanoContas();
            objPlanoContas.Descricao = Nome;
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd = ObjConexao.CreateCommand();
                DataSet dsx = new DataSet();
                // Before the lookup, every CCTIPOS row without a Sigla is given one, so that every
                // row can be found by its short name. This runs on every call on Access, including
                // the recursive calls for parents.
                _objCmd.CommandText = "select Nome, Sigla from CCTIPOS where Sigla = '' or Sigla is null";

                _objDa.SelectCommand = _objCmd;
                _objDa.Fill(dsx);

                if (dsx != null && dsx.Tables != null && dsx.Tables[0] != null && dsx.Tables[0].Rows.Count > 0)
                {
                    dsx.Tables[0].AsEnumerable().ToList().ForEach(objRow =>
                        {
                            _objCmd = ObjConexao.CreateCommand();
                            _objCmd.CommandText = "update CCTIPOS set Sigla = @sigla where Nome = @nome";

                            _objParam = _objCmd.CreateParameter();
                            _objParam.ParameterName = "@sigla";
                            // The new Sigla is the last segment of Nome after splitting at the
                            // character with code 14, which is the character SalvarPlanoContas
                            // writes in place of |. Example: a Nome of A, that character, then B
                            // gets Sigla B. A Nome without that character keeps its whole text as
                            // Sigla.
                            _objParam.Value = objRow["Nome"].ToString().Split('\u000E').Last();
                            _objCmd.Parameters.Add(_objParam);

                            _objParam = _objCmd.CreateParameter();
                            _objParam.ParameterName = "@nome";
                            // Rows are matched by their full Nome, so rows sharing a Nome all
                            // receive the same Sigla.
                            _objParam.Value = objRow["Nome"].ToString();
                            _objCmd.Parameters.Add(_objParam);
                            _objCmd.ExecuteNonQuery();
                        });                   
                }
            }
            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select Nome, Sigla, IconeiFinance, PaginaiFinance, PosicaoiFinance from CCTIPOS where Sigla = @nomePlanoContas";
            }
            else
            {
                _objCmd.CommandText = "select IdItemPlanoDeContas, IdPai, Descricao, Tipo, Icone, Posicao, Pagina, Sincronizado from ItemPlanoDeContas where Descricao = @nomePlanoContas";
            }

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@nomePlanoContas";
            _objParam.Value = Nome;
            _objCmd.Parameters.Add(_objParam);


            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            // When several rows share the Sigla or Descricao, only the first one returned is used.
            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                if (_tipoConexao == eTipoConexao.Access)
                {
                    objPlanoContas.Sincronizado = true;
                    // -1 marks a plan that came from Access and has no numeric id.
                    objPlanoContas.IdItemPlanoContas = -1;
                    // Empty page and position values fall back to 0.
                    if (ds.Tables[0].Rows[0]["PaginaiFinance"].ToString().Equals(""))
                    {
                        objPlanoContas.Pagina = 0;
                    }
                    else
                    {
                        objPlanoContas.Pagina = int.Parse(ds.Tables[0].Rows[0]["PaginaiFinance"].ToString());
                    }
                    if (ds.Tables[0].Rows[0]["PosicaoiFinance"].ToString().Equals(""))
                    {
                        objPlanoContas.Posicao = 0;
                    }
                    else
                    {
                        objPlanoContas.Posicao = int.Parse(ds.Tables[0].Rows[0]["PosicaoiFinance"].ToString());
                    }
                    // On this path a Nome starting with Despesa gives a Despesa plan and anything
                    // else gives a Receita. Unlike GetPlanosContas, there is no Transferencia case
                    // here.
                    if (ds.Tables[0].Rows[0]["Nome"].ToString().StartsWith("Despesa"))
                    {
                        objPlanoContas.TipoPlanoContas = clsPlanoContas.eTipoPlanoContas.Despesa;
                    }
                    else
                    {
                        objPlanoContas.TipoPlanoContas = clsPlanoContas.eTipoPlanoContas.Receita;
                    }
                    // DataRow column lookup falls back to a case-insensitive match, so
                    // iconeifinance reads the IconeiFinance column.
                    objPlanoContas.Icone = ds.Tables[0].Rows[0]["iconeifinance"].ToString();

                    // clsUtil.RetornaPai receives the full Nome and the short name. A non-empty
                    // result is treated as the parent's short name and resolved by a recursive
                    // call, which runs the Sigla backfill again.
                    string Pai = clsUtil.RetornaPai(ds.Tables[0].Rows[0]["Nome"].ToString(), Nome);
                    if (Pai != null && !Pai.Equals(""))
                    {
                        objPlanoContas.Pai = GetPlanoContasByNome(Pai);
                    }
                }
                else
                {
                    objPlanoContas.Sincronizado = bool.Parse(ds.Tables[0].Rows[0]["Sincronizado"].ToString());
                    objPlanoContas.IdItemPlanoContas = long.Parse(ds.Tables[0].Rows[0]["IdItemPlanoDeContas"].ToString());
                    objPlanoContas.Icone = ds.Tables[0].Rows[0]["Icone"].ToString();
                    objPlanoContas.Pagina = int.Parse(ds.Tables[0].Rows[0]["Pagina"].ToString());
                    objPlanoContas.Posicao = int.Parse(ds.Tables[0].Rows[0]["Posicao"].ToString());
                    objPlanoContas.TipoPlanoContas = (clsPlanoContas.eTipoPlanoContas)int.Parse(ds.Tables[0].Rows[0]["Tipo"].ToString());

                    // On SQLite, RetornaPai receives the IdPai text instead, and its result is
                    // parsed as the parent id.
                    string Pai = clsUtil.RetornaPai(ds.Tables[0].Rows[0]["IdPai"].ToString(), Nome);
                    if (Pai != null && !Pai.Equals(""))
                    {
                        objPlanoContas.Pai = GetPlanoContasById(long.Parse(Pai));
                    }
                }
            }
            else
            {
                objPlanoContas = null;
            }
            return objPlanoContas;
        }
        /// <summary>
        /// Retorna uma lista de planos de contas
        /// </summary>
        /// <returns>List&lt;clsPlanoContas&gt;</returns>
        public static List<clsPlanoContas> GetPlanosContas()
        {
            // Loads every plan. Access rows come ordered by Nome; SQLite rows come in whatever
            // order the table returns them.
            List<clsPlanoContas> ListaPlanoContas = new List<clsPlanoContas>();
            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select Nome, Sigla, IconeiFinance, PaginaiFinance, PosicaoiFinance from CCTIPOS order by Nome";
            }
            else
            {
                _objCmd.CommandText = "select IdItemPlanoDeContas, IdPai, Descricao, Tipo, Icone, Posicao, Pagina, Sincronizado from ItemPlanoDeContas";
            }

            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                clsPlanoContas objPlanoContas;
                foreach (DataRow objRow in ds.Tables[0].Rows)
                {
                    objPlanoContas = new clsPlanoContas();

                    if (_tipoConexao == eTipoConexao.Access)
                    {
                        objPlanoContas.Sincronizado = true;
                        // Descricao is reduced to the last level of the hierarchical Nome by
                        // clsUtil.RetornaUltimoNivel, which matches the Sigla form that name
                        // lookups use.
                        objPlanoContas.Descricao = clsUtil.RetornaUltimoNivel(objRow["Nome"].ToString());
                        objPlanoContas.IdItemPlanoContas = -1;
                        if (objRow["PaginaiFinance"].ToString().Equals(""))
                        {
                            objPlanoContas.Pagina = 0;
                        }
                        else
                        {
                            objPlanoContas.Pagina = int.Parse(objRow["PaginaiFinance"].ToString());
                        }
                        if (objRow["PosicaoiFinance"].ToString().Equals(""))
                        {
                            objPlanoContas.Posicao = 0;
                        }
                        else
                        {
                            objPlanoContas.Posicao = int.Parse(objRow["PosicaoiFinance"].ToString());
                        }
                        // The Nome prefix picks the type: Despesa, Receita, and Transferencia for
                        // anything else.
                        if (objRow["Nome"].ToString().StartsWith("Despesa"))
                        {
                            objPlanoContas.TipoPlanoContas = clsPlanoContas.eTipoPlanoContas.Despesa;
                        }
                        else if (objRow["Nome"].ToString().StartsWith("Receita"))
                        {
                            objPlanoContas.TipoPlanoContas = clsPlanoContas.eTipoPlanoContas.Receita;
                        }
                        else
                        {
                            objPlanoContas.TipoPlanoContas = clsPlanoContas.eTipoPlanoContas.Transferencia;
                        }
                        objPlanoContas.Icone = objRow["iconeifinance"].ToString();

                        string Pai = clsUtil.RetornaPai(objRow["Nome"].ToString(), objPlanoContas.Descricao);
                        if (Pai != null && !Pai.Equals(""))
                        {
                            // Parents already built in this list are reused by Descricao, and only
                            // missing parents are queried. When several plans share a Descricao,
                            // the first one built wins.
                            IEnumerable<clsPlanoContas> lstPlanoContas = ListaPlanoContas.Where(t => t.Descricao == Pai);
                            if (lstPlanoContas == null || lstPlanoContas.Count() == 0)
                            {
                                // A parent not yet in the list gets its own object from
                                // GetPlanoContasByNome. That object is separate from the one this
                                // loop builds later for the same row.
                                objPlanoContas.Pai = GetPlanoContasByNome(Pai);
                            }
                            else
                            {
                                objPlanoContas.Pai = lstPlanoContas.ElementAt(0);
                            }
                        }
                    }
                    else
                    {
                        objPlanoContas.Sincronizado = bool.Parse(objRow["Sincronizado"].ToString());
                        objPlanoContas.Descricao = objRow["Descricao"].ToString();
                        objPlanoContas.IdItemPlanoContas = long.Parse(objRow["IdItemPlanoDeContas"].ToString());
                        objPlanoContas.Icone = objRow["Icone"].ToString();
                        objPlanoContas.Pagina = int.Parse(objRow["Pagina"].ToString());
                        objPlanoContas.Posicao = int.Parse(objRow["Posicao"].ToString());
                        objPlanoContas.TipoPlanoContas = (clsPlanoContas.eTipoPlanoContas)int.Parse(objRow["Tipo"].ToString());

                        string Pai = objRow["IdPai"].ToString();
                        if (Pai != null && !Pai.Equals(""))
                        {
                            // The same reuse by id on SQLite. Pai is parsed again for each element
                            // compared.
                            IEnumerable<clsPlanoContas> lstPlanoContas = ListaPlanoContas.Where(t => t.IdItemPlanoContas == long.Parse(Pai));
                            if (lstPlanoContas == null || lstPlanoContas.Count() == 0)
                            {
                                objPlanoContas.Pai = GetPlanoContasById(long.Parse(Pai));
                            }
                            else
                            {
                                objPlanoContas.Pai = lstPlanoContas.ElementAt(0);
                            }
                        }
                    }

                    ListaPlanoContas.Add(objPlanoContas);
                }
            }
            return ListaPlanoContas;
        }
        /// <summary>
        /// Salva um plano de contas no BD
        /// </summary>
        /// <param name="objPlanoContas">Objeto do tipo clsPlanoContas com as informações preenchidas</param>
        public static void SalvarPlanoContas(clsPlanoContas objPlanoContas)
        {
            // A synced Access plan already exists in CCTIPOS, so only its icon, page and position
            // are refreshed.
            if (objPlanoContas.Sincronizado && _tipoConexao == eTipoConexao.Access)
            {
                AtualizarIconePlanoContas(objPlanoContas);
                return;
            }

            _objCmd = ObjConexao.CreateCommand();
            if (_tipoConexao == eTipoConexao.Access)
            {
                // OleDb binds the six placeholders by position: Nome and Cond2 here, then icon,
                // page and position after the branch, and finally @descPlanoContas. That last one
                // fills the @descCentroCusto slot, so Sigla receives the Descricao.
                _objCmd.CommandText = "insert into CCTIPOS (Nome, Cond2, IconeiFinance, PaginaiFinance, PosicaoiFinance, Sigla) VALUES (@nomeCentroCusto, @cond2CentroCusto, @iconePlanoContas, @paginaPlanoContas, @posicaoPlanoContas, @descCentroCusto)";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@nomeCentroCusto";
                // Nome is the object's ToString with every | replaced by the character with code
                // 14, the character GetPlanoContasByNome splits on. Example: a ToString of A B|C
                // becomes A B, then code 14, then C.
                _objParam.Value = objPlanoContas.ToString().Replace("|", "" + (char)14 + "");
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@cond2CentroCusto";
                // Cond2 is the same text with spaces replaced by the character with code 254 and |
                // replaced by !. Example: A B|C becomes A, then code 254, then B!C.
                _objParam.Value = objPlanoContas.ToString().Replace(" ", "" + (char)254 + "").Replace("|", "!");
                _objCmd.Parameters.Add(_objParam);
            }
            else
            {
                // On SQLite the parent is stored by id, so a parent must be saved, and have its
                // id, before its children are.
                _objCmd.CommandText = "insert into ItemPlanoDeContas (IdPai, Descricao, Tipo, Icone, Posicao, Pagina, Sincronizado) VALUES (@IdPai, @descPlanoContas, @tipoPlanoContas, @iconePlanoContas, @posicaoPlanoContas, @paginaPlanoContas, @Sincronizado)";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@IdPai";
                if (objPlanoContas.Pai != null)
                {
                    _objParam.Value = objPlanoContas.Pai.IdItemPlanoContas;
                }
                else
                {
                    _objParam.Value = DBNull.Value;
                }
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@tipoPlanoContas";
                // The enum value is bound directly, and the readers cast the stored integer back
                // to it.
                _objParam.Value = objPlanoContas.TipoPlanoContas;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Sincronizado";
                _objParam.Value = objPlanoContas.Sincronizado;
                _objCmd.Parameters.Add(_objParam);
            }

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@iconePlanoContas";
            _objParam.Value = objPlanoContas.Icone;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@paginaPlanoContas";
            _objParam.Value = objPlanoContas.Pagina;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@posicaoPlanoContas";
            _objParam.Value = objPlanoContas.Posicao;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@descPlanoContas";
            _objParam.Value = objPlanoContas.Descricao;
            _objCmd.Parameters.Add(_objParam);

            _objCmd.ExecuteNonQuery();
            // Marked synced only after the insert has run without throwing.
            objPlanoContas.Sincronizado = true;
            if (_tipoConexao == eTipoConexao.SQLite)
            {
                // SQLite generates the id, which is read back by looking the plan up by Descricao.
                // Two plans with the same description resolve to the first one found.
                objPlanoContas.IdItemPlanoContas = clsConexao.GetPlanoContasByNome(objPlanoContas.Descricao).IdItemPlanoContas;
            }
        }
        /// <summary>
        /// Atualiza o ícone informado para o plano de contas passado
        /// </summary>
        /// <param name="objPlanoContas">Objeto do plano de contas</param>
        public static void AtualizarIconePlanoContas(clsPlanoContas objPlanoContas)
        {
            // Only Access stores icon data, on the CCTIPOS row, and on SQLite this call does
            // nothing. The row is matched by Sigla, which holds the plan's Descricao.
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd = ObjConexao.CreateCommand();
                // OleDb binds by position, so the fourth parameter, named @descPlanoContas, fills
                // @descCentroCusto in the where clause.
                _objCmd.CommandText = "update CCTIPOS set IconeiFinance = @iconePlanoContas, PaginaiFinance = @paginaPlanoContas, PosicaoiFinance = @posicaoPlanoContas where Sigla = @descCentroCusto";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@iconePlanoContas";
                _objParam.Value = objPlanoContas.Icone;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@paginaPlanoContas";
                _objParam.Value = objPlanoContas.Pagina;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@posicaoPlanoContas";
                _objParam.Value = objPlanoContas.Posicao;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@descPlanoContas";
                _objParam.Value = objPlanoContas.Descricao;
                _objCmd.Parameters.Add(_objParam);

                _objCmd.ExecuteNonQuery();
            }
            else
            {
            }
        }
        /// <summary>
        /// Retorna a lista de correntistas cadastrados
        /// </summary>
        /// <returns>List&lt;clsCorrentista&gt;</returns>
        public static List<clsCorrentista> GetCorrentistas()
        {
            // Only Access has account holders here. On SQLite the list comes back empty.
            List<clsCorrentista> lstRetorno = new List<clsCorrentista>();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd = ObjConexao.CreateCommand();
                clsCorrentista objCorrentista;
                DataSet ds = new DataSet();
                // Holders are the Cadastro rows linked to class 3 in Classes.
                _objCmd.CommandText = "select cd.Nome, cd.Id_Tabela from Cadastro cd inner join Classes cl on cd.Id_Tabela = cl.Id_Tabela where cl.id_class = 3";

                _objDa.SelectCommand = _objCmd;
                _objDa.Fill(ds);

                if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
                {
                    foreach (DataRow objRow in ds.Tables[0].Rows)
                    {
                        objCorrentista = new clsCorrentista();
                        objCorrentista.NomeCorrentista = objRow["Nome"].ToString();
                        // Id_Tabela must be numeric, or long.Parse throws.
                        objCorrentista.IdCorrentista = long.Parse(objRow["Id_Tabela"].ToString());
                        lstRetorno.Add(objCorrentista);
                    }
                }
            }
            return lstRetorno;
        }
        /// <summary>
        /// Retorna o centro de custo usando o Id do centro de custo
        /// </summary>
        /// <param name="IdCentroCusto">Id do centro de custo desejado</param>
        /// <returns>clsCentroCusto</returns>
        public static clsCentroCusto GetCentroCustoById(long IdCentroCusto)
        {
            // Access cost centres have no numeric ids, so this lookup works only on SQLite.
            if (_tipoConexao == eTipoConexao.Access)
            {
                return null;
            }

            clsCentroCusto objCentroCusto = new clsCentroCusto();
            objCentroCusto.IdCentroCusto = IdCentroCusto;

            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();

            _objCmd.CommandText = "select IdItemCentroCusto, IdPai, Descricao, Padrao, Sincronizado from ItemCentroDeCusto where IdItemCentroCusto = @idCentroCusto";

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@idCentroCusto";
            _objParam.Value = IdCentroCusto;
            _objCmd.Parameters.Add(_objParam);

            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                objCentroCusto.Sincronizado = bool.Parse(ds.Tables[0].Rows[0]["Sincronizado"].ToString());
                objCentroCusto.Descricao = ds.Tables[0].Rows[0]["Descricao"].ToString();
                // Padrao and Sincronizado must parse as booleans. The parent is then loaded
                // recursively by IdPai, one query per level.
                objCentroCusto.Padrao = bool.Parse(ds.Tables[0].Rows[0]["Padrao"].ToString());
                string strPai = ds.Tables[0].Rows[0]["IdPai"].ToString();
                if (strPai != null && !strPai.Equals(""))
                {
                    objCentroCusto.Pai = GetCentroCustoById(long.Parse(strPai));
                }
            }
            else
            {
                objCentroCusto = null;
            }
            return objCentroCusto;
        }
        /// <summary>
        /// Retorna o centro de custo usando o Nome do centro de custo para comparar com a sigla
        /// </summary>
        /// <param name="Nome">Nome do centro de custo</param>
        /// <returns>clsCentroCusto</returns>
        public static clsCentroCusto GetCentroCustoByNome(string Nome)
        {
            // Finds a cost centre by its short name: by Sigla in CCPROJETO on Access, and by
            // Descricao on SQLite. The result is null when nothing matches and the first row when
            // several do.
            clsCentroCusto objCentroCusto = new clsCentroCusto();
            objCentroCusto.Descricao = Nome;
            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select Nome, Sigla from CCPROJETO where Sigla = @nomeCentroCusto";
            }
            else
            {
                _objCmd.CommandText = "select IdItemCentroCusto, IdPai, Descricao, Padrao, Sincronizado from ItemCentroDeCusto where Descricao = @nomeCentroCusto";
            }

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@nomeCentroCusto";
            _objParam.Value = Nome;
            _objCmd.Parameters.Add(_objParam);

            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {

                if (_tipoConexao == eTipoConexao.Access)
                {
                    objCentroCusto.Sincronizado = true;
                    // Access centres get -1 as their id and are never the default.
                    objCentroCusto.IdCentroCusto = -1;
                    objCentroCusto.Padrao = false;
                    // The parent's short name comes from clsUtil.RetornaPai applied to the full
                    // Nome, and it is resolved by a recursive name lookup.
                    string Pai = clsUtil.RetornaPai(ds.Tables[0].Rows[0]["Nome"].ToString(), Nome);
                    if (Pai != null && !Pai.Equals(""))
                    {
                        objCentroCusto.Pai = GetCentroCustoByNome(Pai);
                    }
                }
                else
                {
                    objCentroCusto.Sincronizado = bool.Parse(ds.Tables[0].Rows[0]["Sincronizado"].ToString());
                    objCentroCusto.IdCentroCusto = long.Parse(ds.Tables[0].Rows[0]["IdItemCentroCusto"].ToString());
                    objCentroCusto.Padrao = bool.Parse(ds.Tables[0].Rows[0]["Padrao"].ToString());

                    string Pai = ds.Tables[0].Rows[0]["IdPai"].ToString();
                    if (Pai != null && !Pai.Equals(""))
                    {
                        // On SQLite the IdPai column is used directly as the parent id.
                        objCentroCusto.Pai = GetCentroCustoById(long.Parse(Pai));
                    }
                }
            }
            else
            {
                objCentroCusto = null;
            }
            return objCentroCusto;
        }
        /// <summary>
        /// Retorna uma lista de Centros de Custo
        /// </summary>
        /// <returns>List&lt;clsCentroCusto&gt;</returns>
        public static List<clsCentroCusto> GetCentrosCusto()
        {
            // Builds every cost centre and reuses parents already built in this call. Access rows
            // come ordered by Nome.
            List<clsCentroCusto> ListaCentroCusto = new List<clsCentroCusto>();
            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select Nome, Sigla from CCPROJETO order by Nome";
            }
            else
            {
                _objCmd.CommandText = "select IdItemCentroCusto, IdPai, Descricao, Padrao, Sincronizado from ItemCentroDeCusto";
            }
            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                clsCentroCusto objCentroCusto;
                foreach (DataRow objRow in ds.Tables[0].Rows)
                {
                    objCentroCusto = new clsCentroCusto();

                    if (_tipoConexao == eTipoConexao.Access)
                    {
                        objCentroCusto.Sincronizado = true;
                        objCentroCusto.IdCentroCusto = -1;
                        // The same last-level reduction of Nome as for plans, giving the short
                        // name that name lookups compare against Sigla.
                        objCentroCusto.Descricao = clsUtil.RetornaUltimoNivel(objRow["Nome"].ToString());
                        objCentroCusto.Padrao = false;
                        string Pai = clsUtil.RetornaPai(objRow["Nome"].ToString(), objCentroCusto.Descricao);
                        if (Pai != null && !Pai.Equals(""))
                        {
                            // When names repeat, the first matching Descricao wins. A parent not
                            // yet built is fetched with its own query, as a separate object.
                            IEnumerable<clsCentroCusto> lstCentroCusto = ListaCentroCusto.Where(t => t.Descricao == Pai);
                            if (lstCentroCusto == null || lstCentroCusto.Count() == 0)
                            {
                                objCentroCusto.Pai = GetCentroCustoByNome(Pai);
                            }
                            else
                            {
                                objCentroCusto.Pai = lstCentroCusto.ElementAt(0);
                            }
                        }
                    }
                    else
                    {
                        objCentroCusto.Sincronizado = bool.Parse(objRow["Sincronizado"].ToString());
                        objCentroCusto.IdCentroCusto = long.Parse(objRow["IdItemCentroCusto"].ToString());
                        objCentroCusto.Descricao = objRow["Descricao"].ToString();
                        objCentroCusto.Padrao = bool.Parse(objRow["Padrao"].ToString());

                        string Pai = objRow["IdPai"].ToString();
                        if (Pai != null && !Pai.Equals(""))
                        {
                            // On SQLite the parent is matched by id. Pai is parsed again for each
                            // element compared.
                            IEnumerable<clsCentroCusto> lstCentroCusto = ListaCentroCusto.Where(t => t.IdCentroCusto == long.Parse(Pai));
                            if (lstCentroCusto == null || lstCentroCusto.Count() == 0)
                            {
                                objCentroCusto.Pai = GetCentroCustoById(long.Parse(Pai));
                            }
                            else
                            {
                                objCentroCusto.Pai = lstCentroCusto.ElementAt(0);
                            }
                        }
                    }

                    ListaCentroCusto.Add(objCentroCusto);
                }
            }
            return ListaCentroCusto;
        }
        /// <summary>
        /// Salva um centro de custo no BD
        /// </summary>
        /// <param name="objCentroCusto">Objeto do tipo clsCentroCusto com as informações preenchidas</param>
        public static void SalvarCentroCusto(clsCentroCusto objCentroCusto)
        {
            // Synced Access centres already exist and are left untouched.
            if (objCentroCusto.Sincronizado && _tipoConexao == eTipoConexao.Access)
            {
                return;
            }

            _objCmd = ObjConexao.CreateCommand();
            if (_tipoConexao == eTipoConexao.Access)
            {
                // OleDb binds positionally: Nome and Cond2 here, then @descCentroCusto after the
                // branch for Sigla.
                _objCmd.CommandText = "insert into CCPROJETO (Nome, Cond2, Sigla) VALUES (@nomeCentroCusto, @cond2CentroCusto, @descCentroCusto)";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@nomeCentroCusto";
                // The same encoding as SalvarPlanoContas: in Nome, | becomes the character with
                // code 14; in Cond2, spaces become code 254 and | becomes !.
                _objParam.Value = objCentroCusto.ToString().Replace("|", "" + (char)14 + "");
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@cond2CentroCusto";
                _objParam.Value = objCentroCusto.ToString().Replace(" ", "" + (char)254 + "").Replace("|", "!");
                _objCmd.Parameters.Add(_objParam);

            }
            else
            {
                // The parent must already have its SQLite id, so parents are saved before their
                // children.
                _objCmd.CommandText = "insert into ItemCentroDeCusto (IdPai, Descricao, Padrao, Sincronizado) VALUES (@IdPai, @descCentroCusto, @padraoCentroCusto, @Sincronizado)";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@IdPai";
                if (objCentroCusto.Pai != null)
                {
                    _objParam.Value = objCentroCusto.Pai.IdCentroCusto;
                }
                else
                {
                    _objParam.Value = DBNull.Value;
                }
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@padraoCentroCusto";
                _objParam.Value = objCentroCusto.Padrao;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Sincronizado";
                _objParam.Value = objCentroCusto.Sincronizado;
                _objCmd.Parameters.Add(_objParam);
            }

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@descCentroCusto";
            _objParam.Value = objCentroCusto.Descricao;
            _objCmd.Parameters.Add(_objParam);

            _objCmd.ExecuteNonQuery();
            objCentroCusto.Sincronizado = true;
            if (_tipoConexao == eTipoConexao.SQLite)
            {
                // The generated id is read back by Descricao, so duplicate descriptions resolve to
                // the first match.
                objCentroCusto.IdCentroCusto = clsConexao.GetCentroCustoByNome(objCentroCusto.Descricao).IdCentroCusto;
            }
        }
        /// <summary>
        /// Retorna o próximo ID disponível de conta
        /// </summary>
        /// <returns>int com o Id</returns>
        public static int GetProximoIdConta()
        {
            // Access only: the next BCONTAS id is max+1. On an empty table max returns NULL, whose
            // text is empty, so the result is 1. Example: ids 1, 2 and 7 give 8. SQLite gets -1.
            _objCmd = ObjConexao.CreateCommand();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select max(ID) from BCONTAS";
                string strMaxId = _objCmd.ExecuteScalar().ToString();
                if (strMaxId.Equals(""))
                {
                    return 1;
                }
                else
                {
                    return int.Parse(strMaxId) + 1;
                }
            }
            else
            {
                return -1;
            }
        }
        /// <summary>
        /// Retorna o Id Hexacimal de um lancamento
        /// </summary>
        /// <param name="Id">Id do lancamento no BD</param>
        /// <returns>string</returns>
        public static string GetIdHexa(long Id, DateTime Data, string NomeTabelaConta)
        {
            // Reads IDHexaDecimal from the single Access row identified by Id and date, which
            // together form the table's primary key. Data must have no time part to match, which
            // is why SalvarLancamento truncates it before calling.
            DataSet ds = new DataSet();
            _objCmd = ObjConexao.CreateCommand();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select IDHexaDecimal from [" + NomeTabelaConta + "] where Id = @Id and data = @data";
                // Joins the pending transaction, so the row just inserted inside it is visible and
                // OleDb accepts the command.
                _objCmd.Transaction = _objTransacao;

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Id";
                _objParam.Value = Id;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@data";
                _objParam.Value = Data;
                _objCmd.Parameters.Add(_objParam);

                _objDa.SelectCommand = _objCmd;
                _objDa.Fill(ds);

                if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
                {
                    DataRow objRow = ds.Tables[0].Rows[0];
                    // Returns the GUID's string form. The result is null when no row matches, and
                    // always null on SQLite.
                    return objRow[0].ToString();
                }
                else
                {
                    return null;
                }
            }
            else
            {
                return null;
            }
        }
        /// <summary>
        /// Retorna o diretório de Anexos
        /// </summary>
        /// <returns>string</returns>
        public static string GetDirCaminhoAnexos()
        {
            // On Access this returns the folder configured in DirAnexosFinanceViewer of padrao, or
            // else Anexos under the Access database's directory, and creates it if it is missing.
            // On SQLite it returns null.
            DataSet ds = new DataSet();
            _objCmd = ObjConexao.CreateCommand();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select DirAnexosFinanceViewer from padrao";
                _objDa.SelectCommand = _objCmd;
                _objDa.Fill(ds);
                string strRetorno = "";
                if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
                {
                    DataRow objRow = ds.Tables[0].Rows[0];
                    strRetorno = objRow[0].ToString();
                }

                if (strRetorno.Equals(""))
                {
                    // Example: a CaminhoBDFinance of C:\dados gives C:\dados\Anexos. If no Access
                    // connection has been opened yet, CaminhoBDFinance is null and the result is
                    // just \Anexos.
                    strRetorno = CaminhoBDFinance + @"\Anexos";
                }
                if (!Directory.Exists(strRetorno))
                {
                    // Created here so callers can move files into it straight away.
                    Directory.CreateDirectory(strRetorno);
                }
                return strRetorno;
            }
            else
            {
                return null;
            }
        }
        /// <summary>
        /// Retorna o próximo id disponível de lançamento na tabela informada
        /// </summary>
        /// <param name="objConta">Objeto da conta</param>
        /// <param name="Data">Data do lançamento</param>
        /// <returns>int com o Id</returns>
        public static int GetProximoIdLanc(clsConta objConta, DateTime Data)
        {
            // Entries are keyed by date and ID, so ids are numbered per day. Example: if the day
            // already holds ids 1 to 3, the next id is 4; an empty day starts at 1. SQLite returns
            // -1.
            _objCmd = ObjConexao.CreateCommand();
            if (_tipoConexao == eTipoConexao.Access)
            {
                // The time part is dropped so the comparison matches the stored day key.
                Data = DateTime.Parse(Data.ToString("yyyy-MM-dd"));
                _objCmd.CommandText = "select max(ID) from [" + objConta.NomeTabelaBD + "] where data = @data";
                // Runs inside the pending transaction so that, in SalvarLancamento, the lookup and
                // the insert share one unit of work.
                _objCmd.Transaction = _objTransacao;

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@data";
                _objParam.Value = Data;
                _objCmd.Parameters.Add(_objParam);

                string strMaxId = _objCmd.ExecuteScalar().ToString();
                if (strMaxId.Equals(""))
                {
                    return 1;
                }
                else
                {
                    return int.Parse(strMaxId) + 1;
                }
            }
            else
            {
                return -1;
            }
        }
        /// <summary>
        /// Retorna a conta usando o Id da Conta
        /// </summary>
        /// <param name="IdConta">Id da conta desejada</param>
        /// <returns>clsConta</returns>
        public static clsConta GetContaById(long IdConta)
        {
            // Always returns an object. When no row matches, it is a new clsConta with nothing
            // filled in, unlike GetContaByNome, which returns null.
            clsConta objConta = new clsConta();
            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();
            if (_tipoConexao == eTipoConexao.Access)
            {
                // Closed accounts are excluded on Access. The join converts both TipoConta columns
                // with clng before comparing them.
                _objCmd.CommandText = "select b.Id, b.Agência, b.CodAgência, b.Conta, b.Saldo, b.TipoConta, b.DataSaldo, b.Banco, b.Moeda, b.cod_ban, b.dig_ver_ag, b.dig_ver_cc, t.TipoConta as NomeTipo from BCONTAS b inner join TipoConta t on clng(b.TipoConta) = clng(t.ID) where b.Encerrada = false and b.Id = @Id";
            }
            else
            {
                _objCmd.CommandText = "select idConta, idBanco, IdPais, IdCorrentista, NomeConta, NumAgencia, DigAgencia, NumConta, DigConta, Saldo, DataSaldo, TipoConta, DiaVencimento, Sincronizado from Conta where idConta = @Id";
            }
            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@Id";
            _objParam.Value = IdConta;
            _objCmd.Parameters.Add(_objParam);

            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                DataRow objRow = ds.Tables[0].Rows[0];
                if (_tipoConexao == eTipoConexao.Access)
                {
                    objConta.Sincronizado = true;
                    objConta.IdConta = long.Parse(objRow["Id"].ToString());
                    // On Access the account's display name lives in the Agência column.
                    objConta.Nome = objRow["Agência"].ToString();
                    // Access type codes: 4 is Caixa, 2 Cartao, 0 Corrente, 16 TesouroDireto and 1
                    // Poupanca. Other codes fall back on the type name from TipoConta: the CDB,
                    // FUNDO or ACAO prefixes, or an account name starting with one of the listed
                    // spellings of AÇÃO or AÇÕES. Anything else becomes Outros.
                    if (objRow["TipoConta"].ToString().Equals("4"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Caixa;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("2"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Cartao;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("0"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Corrente;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("16"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.TesouroDireto;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("1"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Poupanca;
                    }
                    else
                    {
                        if (objRow["NomeTipo"].ToString().ToUpper().Trim().StartsWith("CDB"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.CDB;
                        }
                        else if (objRow["NomeTipo"].ToString().ToUpper().Trim().StartsWith("FUNDO"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Fundos;
                        }
                        else if (objRow["NomeTipo"].ToString().ToUpper().Trim().StartsWith("ACAO") || objConta.Nome.ToUpper().Trim().StartsWith("AÇÃO") || objConta.Nome.ToUpper().Trim().StartsWith("AÇAO") || objConta.Nome.ToUpper().Trim().StartsWith("ACOES") || objConta.Nome.ToUpper().Trim().StartsWith("AÇOES") || objConta.Nome.ToUpper().Trim().StartsWith("AÇÕES"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Acoes;
                        }
                        else
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Outros;                            
                        }                        
                    }
                    // An empty or unparsable DataSaldo throws here. GetContaByNome and GetContas
                    // fall back to today instead.
                    objConta.DataSaldo = DateTime.Parse(objRow["DataSaldo"].ToString());
                    // IdCorrentista is fixed at 1 for Access accounts.
                    objConta.IdCorrentista = 1;
                    // The Moeda text is resolved through clsPais.GetPaisByNome.
                    objConta.Pais = clsPais.GetPaisByNome(objRow["Moeda"].ToString());
                    objConta.NomeTabelaBD = clsConta.GetTabelaBD(objConta);
                    objConta.Sincronizado = true;
                    if (objRow["Saldo"].ToString().Trim().Equals(""))
                    {
                        objConta.Saldo = 0;
                    }
                    else
                    {
                        objConta.Saldo = double.Parse(objRow["Saldo"].ToString());
                    }
                    // Card accounts reuse the bank columns: CodAgência holds the due day and Banco
                    // holds the card operator. The due day must be numeric here, or int.Parse
                    // throws.
                    if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                    {
                        objConta.Banco = null;
                        objConta.DigAgencia = "";
                        objConta.DigConta = "";
                        objConta.DiaVencimento = int.Parse(objRow["CodAgência"].ToString());
                        objConta.Agencia = "";
                        objConta.Conta = objRow["Conta"].ToString();
                        objConta.OperadoraCartao = objRow["Banco"].ToString();
                    }
                    else if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                    {
                        // Cash accounts have no bank. The account number mirrors the name, and the
                        // agency is the literal text Caixa.
                        objConta.Banco = null;
                        objConta.DigAgencia = "";
                        objConta.DigConta = "";
                        objConta.DiaVencimento = 0;
                        objConta.Agencia = "Caixa";
                        objConta.Conta = objConta.Nome;
                        objConta.OperadoraCartao = "";
                    }
                    else
                    {
                        objConta.Banco = null;
                        long lngBanco;
                        // A bank is looked up only when cod_ban is a positive number; otherwise
                        // Banco stays null.
                        if (long.TryParse(objRow["cod_ban"].ToString(), out lngBanco))
                        {
                            if (lngBanco > 0)
                            {
                                objConta.Banco = clsBanco.GetBancoById(lngBanco);
                            }
                        }

                        objConta.DigAgencia = objRow["dig_ver_ag"].ToString();
                        objConta.DigConta = objRow["dig_ver_cc"].ToString();
                        objConta.DiaVencimento = 0;
                        objConta.Agencia = objRow["CodAgência"].ToString();
                        objConta.Conta = objRow["Conta"].ToString();
                        objConta.OperadoraCartao = "";
                    }

                }
                else
                {
                    // SQLite type codes: 1 Caixa, 2 Cartao, 3 Fundos, 4 Poupanca, 5 TesouroDireto,
                    // 6 CDB, 7 Acoes, 8 Outros, and anything else Corrente. SalvarConta writes the
                    // same codes. They differ from the Access codes above; for example, Caixa is 1
                    // here and 4 there.
                    objConta.IdConta = long.Parse(objRow["IdConta"].ToString());
                    if (objRow["TipoConta"].ToString().Equals("1"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Caixa;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("2"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Cartao;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("3"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Fundos;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("4"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Poupanca;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("5"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.TesouroDireto;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("6"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.CDB;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("7"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Acoes;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("8"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Outros;
                    }
                    else
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Corrente;
                    }
                    objConta.DataSaldo = DateTime.Parse(objRow["DataSaldo"].ToString());
                    objConta.IdCorrentista = long.Parse(objRow["IdCorrentista"].ToString());
                    objConta.Nome = objRow["NomeConta"].ToString();
                    objConta.Pais = clsPais.GetPaisById(long.Parse(objRow["IdPais"].ToString()));
                    // Every SQLite entry lives in the single Lancamento table, filtered by
                    // IdConta.
                    objConta.NomeTabelaBD = "Lancamento";
                    objConta.Sincronizado = bool.Parse(objRow["Sincronizado"].ToString());
                    if (objRow["Saldo"].ToString().Trim().Equals(""))
                    {
                        objConta.Saldo = 0;
                    }
                    else
                    {
                        objConta.Saldo = double.Parse(objRow["Saldo"].ToString());
                    }
                    if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                    {
                        objConta.Banco = null;
                        objConta.DigAgencia = "";
                        objConta.DigConta = "";
                        // Card accounts keep the due day in DiaVencimento and the operator in
                        // NumAgencia, matching what SalvarConta writes.
                        objConta.DiaVencimento = int.Parse(objRow["DiaVencimento"].ToString());
                        objConta.Agencia = "";
                        objConta.Conta = objRow["NumConta"].ToString();
                        objConta.OperadoraCartao = objRow["NumAgencia"].ToString();
                    }
                    else if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                    {
                        objConta.Banco = null;
                        objConta.DigAgencia = "";
                        objConta.DigConta = "";
                        objConta.DiaVencimento = 0;
                        objConta.Agencia = "Caixa";
                        objConta.Conta = objConta.Nome;
                        objConta.OperadoraCartao = "";
                    }
                    else
                    {
                        objConta.Banco = null;
                        // An empty or 0 IdBanco means the account has no bank.
                        if (!objRow["IdBanco"].ToString().Trim().Equals(""))
                        {
                            if (!objRow["IdBanco"].ToString().Equals("0"))
                            {
                                objConta.Banco = clsBanco.GetBancoById(long.Parse(objRow["IdBanco"].ToString()));
                            }
                        }
                        
                        
                        objConta.DigAgencia = objRow["DigAgencia"].ToString();
                        objConta.DigConta = objRow["DigConta"].ToString();
                        objConta.DiaVencimento = 0;
                        objConta.Agencia = objRow["NumAgencia"].ToString();
                        objConta.Conta = objRow["NumConta"].ToString();
                        objConta.OperadoraCartao = "";
                    }
                }
            }
            return objConta;
        }
        /// <summary>
        /// Retorna a conta usando o nome da conta
        /// </summary>
        /// <param name="Nome">Nome da Agência da conta</param>
        /// <returns>clsConta</returns>
        public static clsConta GetContaByNome(string Nome)
        {
            // Returns null when no account has this name, and otherwise the first match. On Access
            // the name is compared with the Agência column, and closed accounts are included.
            clsConta objConta = null;
            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select b.Id, b.Agência, b.CodAgência, b.Conta, b.Saldo, b.TipoConta, b.DataSaldo, b.Banco, b.Moeda, b.cod_ban, b.dig_ver_ag, b.dig_ver_cc, t.TipoConta as NomeTipo from BCONTAS b inner join TipoConta t on clng(b.TipoConta) = clng(t.ID) where b.Agência = @nomeConta";
            }
            else
            {
                _objCmd.CommandText = "select idConta, idBanco, IdPais, IdCorrentista, NomeConta, NumAgencia, DigAgencia, NumConta, DigConta, Saldo, DataSaldo, TipoConta, DiaVencimento, Sincronizado from Conta where NomeConta = @nomeConta";
            }
            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@nomeConta";
            _objParam.Value = Nome;
            _objCmd.Parameters.Add(_objParam);

            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                DataRow objRow = ds.Tables[0].Rows[0];
                objConta = new clsConta();
                if (_tipoConexao == eTipoConexao.Access)
                {
                    objConta.Sincronizado = true;
                    objConta.IdConta = long.Parse(objRow["Id"].ToString());
                    objConta.Nome = objRow["Agência"].ToString();
                    if (objRow["TipoConta"].ToString().Equals("4"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Caixa;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("2"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Cartao;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("0"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Corrente;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("16"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.TesouroDireto;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("1"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Poupanca;
                    }
                    else
                    {
                        if (objRow["NomeTipo"].ToString().ToUpper().Trim().StartsWith("CDB"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.CDB;
                        }
                        else if (objRow["NomeTipo"].ToString().ToUpper().Trim().StartsWith("FUNDO"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Fundos;
                        }
                        else if (objRow["NomeTipo"].ToString().ToUpper().Trim().StartsWith("ACAO") || objConta.Nome.ToUpper().Trim().StartsWith("AÇÃO") || objConta.Nome.ToUpper().Trim().StartsWith("AÇAO") || objConta.Nome.ToUpper().Trim().StartsWith("ACOES") || objConta.Nome.ToUpper().Trim().StartsWith("AÇOES") || objConta.Nome.ToUpper().Trim().StartsWith("AÇÕES"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Acoes;
                        }
                        else
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Outros;                            
                        }                        
                    }
                    DateTime DataSaldo;
                    // An unparsable or empty DataSaldo becomes today instead of throwing.
                    if (DateTime.TryParse(objRow["DataSaldo"].ToString(), out DataSaldo))
                    {
                        objConta.DataSaldo = DataSaldo;
                    }
                    else
                    {
                        objConta.DataSaldo = DateTime.Today;
                    }
                    objConta.IdCorrentista = 1;
                    objConta.Pais = clsPais.GetPaisByNome(objRow["Moeda"].ToString());
                    objConta.NomeTabelaBD = clsConta.GetTabelaBD(objConta);
                    objConta.Sincronizado = true;
                    if (objRow["Saldo"].ToString().Trim().Equals(""))
                    {
                        objConta.Saldo = 0;
                    }
                    else
                    {
                        objConta.Saldo = double.Parse(objRow["Saldo"].ToString());
                    }
                    if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                    {
                        objConta.Banco = null;
                        objConta.DigAgencia = "";
                        objConta.DigConta = "";
                        // A non-numeric due day throws here, whereas GetContas falls back to 1.
                        objConta.DiaVencimento = int.Parse(objRow["CodAgência"].ToString());
                        objConta.Agencia = "";
                        objConta.Conta = objRow["Conta"].ToString();
                        objConta.OperadoraCartao = objRow["Banco"].ToString();
                    }
                    else if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                    {
                        objConta.Banco = null;
                        objConta.DigAgencia = "";
                        objConta.DigConta = "";
                        objConta.DiaVencimento = 0;
                        objConta.Agencia = "Caixa";
                        objConta.Conta = objConta.Nome;
                        objConta.OperadoraCartao = "";
                    }
                    else
                    {
                        objConta.Banco = null;
                        long lngBanco;
                        if (long.TryParse(objRow["cod_ban"].ToString(), out lngBanco))
                        {
                            if (lngBanco > 0)
                            {
                                objConta.Banco = clsBanco.GetBancoById(lngBanco);
                            }
                        }

                        objConta.DigAgencia = objRow["dig_ver_ag"].ToString();
                        objConta.DigConta = objRow["dig_ver_cc"].ToString();
                        objConta.DiaVencimento = 0;
                        objConta.Agencia = objRow["CodAgência"].ToString();
                        objConta.Conta = objRow["Conta"].ToString();
                        objConta.OperadoraCartao = "";
                    }

                }
                else
                {
                    // SQLite rows use the same type codes and column mapping as GetContaById.
                    objConta.IdConta = long.Parse(objRow["IdConta"].ToString());
                    if (objRow["TipoConta"].ToString().Equals("1"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Caixa;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("2"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Cartao;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("3"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Fundos;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("4"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Poupanca;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("5"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.TesouroDireto;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("6"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.CDB;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("7"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Acoes;
                    }
                    else if (objRow["TipoConta"].ToString().Equals("8"))
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Outros;
                    }
                    else
                    {
                        objConta.Tipoconta = clsConta.eTipoConta.Corrente;
                    }
                    // DataSaldo is parsed without a fallback on SQLite, so an empty value throws.
                    objConta.DataSaldo = DateTime.Parse(objRow["DataSaldo"].ToString());
                    objConta.IdCorrentista = long.Parse(objRow["IdCorrentista"].ToString());
                    objConta.Nome = objRow["NomeConta"].ToString();
                    objConta.Pais = clsPais.GetPaisById(long.Parse(objRow["IdPais"].ToString()));
                    objConta.NomeTabelaBD = "Lancamento";
                    objConta.Sincronizado = bool.Parse(objRow["Sincronizado"].ToString());
                    if (objRow["Saldo"].ToString().Trim().Equals(""))
                    {
                        objConta.Saldo = 0;
                    }
                    else
                    {
                        objConta.Saldo = double.Parse(objRow["Saldo"].ToString());
                    }
                    if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                    {
                        objConta.Banco = null;
                        objConta.DigAgencia = "";
                        objConta.DigConta = "";
                        objConta.DiaVencimento = int.Parse(objRow["DiaVencimento"].ToString());
                        objConta.Agencia = "";
                        objConta.Conta = objRow["NumConta"].ToString();
                        objConta.OperadoraCartao = objRow["NumAgencia"].ToString();
                    }
                    else if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                    {
                        objConta.Banco = null;
                        objConta.DigAgencia = "";
                        objConta.DigConta = "";
                        objConta.DiaVencimento = 0;
                        objConta.Agencia = "Caixa";
                        objConta.Conta = objConta.Nome;
                        objConta.OperadoraCartao = "";
                    }
                    else
                    {
                        objConta.Banco = null;
                        if (!objRow["IdBanco"].ToString().Trim().Equals(""))
                        {
                            if (!objRow["IdBanco"].ToString().Equals("0"))
                            {
                                objConta.Banco = clsBanco.GetBancoById(long.Parse(objRow["IdBanco"].ToString()));
                            }
                        }
                        
                        objConta.DigAgencia = objRow["DigAgencia"].ToString();
                        objConta.DigConta = objRow["DigConta"].ToString();
                        objConta.DiaVencimento = 0;
                        objConta.Agencia = objRow["NumAgencia"].ToString();
                        objConta.Conta = objRow["NumConta"].ToString();
                        objConta.OperadoraCartao = "";
                    }
                }
            }
            return objConta;
        }
        /// <summary>
        /// Retorna a lista de conta existente
        /// </summary>
        /// <param name="IdCorrentista">Id do cirrentista para filtrar</param>
        /// <returns>List&lt;clsConta&gt;</returns>
        public static List<clsConta> GetContas(long IdCorrentista)
        {
            // Lists accounts. On Access only open accounts are listed, filtered by holder when
            // IdCorrentista is positive. SQLite returns every account whatever IdCorrentista is.
            List<clsConta> lstRetorno = new List<clsConta>();
            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select b.Id, b.Agência, b.CodAgência, b.Conta, b.Saldo, b.TipoConta, b.DataSaldo, b.Banco, b.Moeda, b.cod_ban, b.dig_ver_ag, b.dig_ver_cc, t.TipoConta as NomeTipo from BCONTAS b inner join TipoConta t on clng(b.TipoConta) = clng(t.ID) where b.Encerrada = false ";
                if (IdCorrentista > 0)
                {
                    // The id is appended to the text as a number rather than bound as a parameter.
                    // A 0 or negative id skips the filter.
                    _objCmd.CommandText += " and b.id_correntista = " + IdCorrentista;
                }
            }
            else
            {
                _objCmd.CommandText = "select idConta, idBanco, IdPais, IdCorrentista, NomeConta, NumAgencia, DigAgencia, NumConta, DigConta, Saldo, DataSaldo, TipoConta, DiaVencimento, Sincronizado from Conta";

            }

            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                clsConta objConta;
                foreach (DataRow objRow in ds.Tables[0].Rows)
                {
                    objConta = new clsConta();
                    if (_tipoConexao == eTipoConexao.Access)
                    {
                        objConta.Sincronizado = true;
                        objConta.IdConta = long.Parse(objRow["Id"].ToString());
                        objConta.Nome = objRow["Agência"].ToString();
                        if (objRow["TipoConta"].ToString().Equals("4"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Caixa;
                        }
                        else if (objRow["TipoConta"].ToString().Equals("2"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Cartao;
                        }
                        else if (objRow["TipoConta"].ToString().Equals("0"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Corrente;
                        }
                        else if (objRow["TipoConta"].ToString().Equals("16"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.TesouroDireto;
                        }
                        else if (objRow["TipoConta"].ToString().Equals("1"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Poupanca;
                        }
                        else
                        {
                            if (objRow["NomeTipo"].ToString().ToUpper().Trim().StartsWith("CDB"))
                            {
                                objConta.Tipoconta = clsConta.eTipoConta.CDB;
                            }
                            else if (objRow["NomeTipo"].ToString().ToUpper().Trim().StartsWith("FUNDO"))
                            {
                                objConta.Tipoconta = clsConta.eTipoConta.Fundos;
                            }
                            else if (objRow["NomeTipo"].ToString().ToUpper().Trim().StartsWith("ACAO") || objConta.Nome.ToUpper().Trim().StartsWith("AÇÃO") || objConta.Nome.ToUpper().Trim().StartsWith("AÇAO") || objConta.Nome.ToUpper().Trim().StartsWith("ACOES") || objConta.Nome.ToUpper().Trim().StartsWith("AÇOES") || objConta.Nome.ToUpper().Trim().StartsWith("AÇÕES"))
                            {
                                objConta.Tipoconta = clsConta.eTipoConta.Acoes;
                            }
                            else
                            {
                                objConta.Tipoconta = clsConta.eTipoConta.Outros;
                            }
                        }

                        DateTime DataSaldo;
                        if (DateTime.TryParse(objRow["DataSaldo"].ToString(), out DataSaldo))
                        {
                            objConta.DataSaldo = DataSaldo;
                        }
                        else
                        {
                            objConta.DataSaldo = DateTime.Today;
                        }
                        objConta.IdCorrentista = 1;
                        objConta.Pais = clsPais.GetPaisByNome(objRow["Moeda"].ToString());
                        objConta.NomeTabelaBD = clsConta.GetTabelaBD(objConta);
                        objConta.Sincronizado = true;
                        if (objRow["Saldo"].ToString().Trim().Equals(""))
                        {
                            objConta.Saldo = 0;
                        }
                        else
                        {
                            objConta.Saldo = double.Parse(objRow["Saldo"].ToString());
                        }
                        if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                        {
                            objConta.Banco = null;
                            objConta.DigAgencia = "";
                            objConta.DigConta = "";
                            int intDiaVencimento;
                            // A due day that is not a number falls back to 1.
                            if (int.TryParse(objRow["CodAgência"].ToString(), out intDiaVencimento))
                            {
                                objConta.DiaVencimento = intDiaVencimento;
                            }
                            else
                            {
                                objConta.DiaVencimento = 1;
                            }
                            objConta.Agencia = "";
                            objConta.Conta = objRow["Conta"].ToString();
                            objConta.OperadoraCartao = objRow["Banco"].ToString();
                        }
                        else if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                        {
                            objConta.Banco = null;
                            objConta.DigAgencia = "";
                            objConta.DigConta = "";
                            objConta.DiaVencimento = 0;
                            objConta.Agencia = "Caixa";
                            objConta.Conta = objConta.Nome;
                            objConta.OperadoraCartao = "";
                        }
                        else
                        {
                            objConta.Banco = null;
                            long lngBanco;
                            // A numeric cod_ban is looked up only when it is positive. A
                            // non-numeric cod_ban makes the lookup go by the Banco column's name
                            // instead.
                            if (long.TryParse(objRow["cod_ban"].ToString(), out lngBanco))
                            {
                                if (lngBanco > 0)
                                {
                                    objConta.Banco = clsBanco.GetBancoById(lngBanco);
                                }
                            }
                            else
                            {
                                objConta.Banco = clsBanco.GetBancoByNome(objRow["Banco"].ToString());
                            }
                            // When no bank was found (cod_ban zero, negative or unknown, or the
                            // name not found), a new bank is created. Its id comes from
                            // GetProximaIdBanco, its code is that id as text, and it is passed to
                            // Salvar and then marked synced. Example: with numeric codes up to
                            // 1020, the new bank gets id and code 1021.
                            if (objConta.Banco == null)
                            {
                                clsBanco objBanco = new clsBanco();
                                objBanco.NomeBanco = objRow["Banco"].ToString();
                                objBanco.IdBanco = clsBanco.GetProximaIdBanco();
                                objBanco.CodigoBanco = objBanco.IdBanco.ToString();
                                objBanco.Salvar();
                                objBanco.Sincronizado = true;
                                objConta.Banco = objBanco;
                                // The new bank is added to clsBanco._ListaBancos only when that
                                // list has already been loaded.
                                if (clsBanco._ListaBancos != null)
                                {
                                    clsBanco._ListaBancos.Add(objBanco);
                                }
                            }
                            objConta.DigAgencia = objRow["dig_ver_ag"].ToString();
                            objConta.DigConta = objRow["dig_ver_cc"].ToString();
                            objConta.DiaVencimento = 0;
                            objConta.Agencia = objRow["CodAgência"].ToString();
                            objConta.Conta = objRow["Conta"].ToString();
                            objConta.OperadoraCartao = "";
                        }

                    }
                    else
                    {
                        // SQLite rows use the same type codes and column mapping as GetContaById.
                        objConta.IdConta = long.Parse(objRow["IdConta"].ToString());
                        if (objRow["TipoConta"].ToString().Equals("1"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Caixa;
                        }
                        else if (objRow["TipoConta"].ToString().Equals("2"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Cartao;
                        }
                        else if (objRow["TipoConta"].ToString().Equals("3"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Fundos;
                        }
                        else if (objRow["TipoConta"].ToString().Equals("4"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Poupanca;
                        }
                        else if (objRow["TipoConta"].ToString().Equals("5"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.TesouroDireto;
                        }
                        else if (objRow["TipoConta"].ToString().Equals("6"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.CDB;
                        }
                        else if (objRow["TipoConta"].ToString().Equals("7"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Acoes;
                        }
                        else if (objRow["TipoConta"].ToString().Equals("8"))
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Outros;
                        }
                        else
                        {
                            objConta.Tipoconta = clsConta.eTipoConta.Corrente;
                        }
                        objConta.DataSaldo = DateTime.Parse(objRow["DataSaldo"].ToString());
                        objConta.IdCorrentista = long.Parse(objRow["IdCorrentista"].ToString());
                        objConta.Nome = objRow["NomeConta"].ToString();
                        objConta.Pais = clsPais.GetPaisById(long.Parse(objRow["IdPais"].ToString()));
                        objConta.NomeTabelaBD = "Lancamento";
                        objConta.Sincronizado = bool.Parse(objRow["Sincronizado"].ToString());
                        if (objRow["Saldo"].ToString().Trim().Equals(""))
                        {
                            objConta.Saldo = 0;
                        }
                        else
                        {
                            objConta.Saldo = double.Parse(objRow["Saldo"].ToString());
                        }
                        if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                        {
                            objConta.Banco = null;
                            objConta.DigAgencia = "";
                            objConta.DigConta = "";
                            objConta.DiaVencimento = int.Parse(objRow["DiaVencimento"].ToString());
                            objConta.Agencia = "";
                            objConta.Conta = objRow["NumConta"].ToString();
                            objConta.OperadoraCartao = objRow["NumAgencia"].ToString();
                        }
                        else if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                        {
                            objConta.Banco = null;
                            objConta.DigAgencia = "";
                            objConta.DigConta = "";
                            objConta.DiaVencimento = 0;
                            objConta.Agencia = "Caixa";
                            objConta.Conta = objConta.Nome;
                            objConta.OperadoraCartao = "";
                        }
                        else
                        {
                            objConta.Banco = null;
                            if (!objRow["IdBanco"].ToString().Trim().Equals(""))
                            {
                                if (!objRow["IdBanco"].ToString().Equals("0"))
                                {
                                    objConta.Banco = clsBanco.GetBancoById(long.Parse(objRow["IdBanco"].ToString()));
                                }
                            }

                            objConta.DigAgencia = objRow["DigAgencia"].ToString();
                            objConta.DigConta = objRow["DigConta"].ToString();
                            objConta.DiaVencimento = 0;
                            objConta.Agencia = objRow["NumAgencia"].ToString();
                            objConta.Conta = objRow["NumConta"].ToString();
                            objConta.OperadoraCartao = "";
                        }
                    }

                    lstRetorno.Add(objConta);
                }
            }
            return lstRetorno;
        }
        /// <summary>
        /// Salva uma conta no BD
        /// </summary>
        /// <param name="objConta">Objeto do tipo clsConta com as informações preenchidas</param>
        public static void SalvarConta(clsConta objConta)
        {
            // On Access a synced account is left alone, and an unsynced one goes through
            // CriarConta, which creates its table and BCONTAS row if they are missing. On SQLite
            // each call inserts a Conta row using the object's own IdConta.
            if (objConta.Sincronizado && _tipoConexao == eTipoConexao.Access)
            {
                return;
            }

            if (_tipoConexao == eTipoConexao.Access)
            {
                CriarConta(objConta);
                return;
            }

            _objCmd = ObjConexao.CreateCommand();
            _objCmd.CommandText = "insert into conta (IdConta, IdCorrentista, IdBanco, IdPais, NomeConta, NumConta, NumAgencia, DigConta, DigAgencia, Saldo, DataSaldo, TipoConta, DiaVencimento, Sincronizado) values (@IdConta, @IdCorrentista, @IdBanco, @IdPais, @NomeConta, @NumConta, @NumAgencia, @DigConta, @DigAgencia, @Saldo, @DataSaldo, @TipoConta, @DiaVencimento, @Sincronizado)";

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@IdConta";
            _objParam.Value = objConta.IdConta;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@IdCorrentista";
            _objParam.Value = objConta.IdCorrentista;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@IdBanco";
            if (objConta.Banco != null)
            {
                _objParam.Value = objConta.Banco.IdBanco;
            }
            else
            {
                _objParam.Value = DBNull.Value;
            }
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@IdPais";
            if (objConta.Pais != null)
            {
                _objParam.Value = objConta.Pais.IdPais;
            }
            else
            {
                _objParam.Value = DBNull.Value;
            }
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@NomeConta";
            _objParam.Value = objConta.Nome;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@NumConta";
            _objParam.Value = objConta.Conta;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@NumAgencia";
            // NumAgencia depends on the type: the literal Caixa for cash accounts, the card
            // operator for cards, and the agency otherwise. This matches how the readers map it
            // back.
            if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
            {
                _objParam.Value = "Caixa";
            }
            else if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
            {
                _objParam.Value = objConta.OperadoraCartao;
            }
            else
            {
                _objParam.Value = objConta.Agencia;
            }
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@DigConta";
            // Null or empty check digits are stored as a single space. Example: null becomes empty
            // text, then one space, while 7 stays 7.
            _objParam.Value = objConta.DigConta ?? "";
            _objParam.Value = _objParam.Value.Equals("") ? " " : _objParam.Value;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@DigAgencia";
            _objParam.Value = objConta.DigAgencia ?? "";
            _objParam.Value = _objParam.Value.Equals("") ? " " : _objParam.Value;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@Saldo";
            _objParam.Value = objConta.Saldo;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@DataSaldo";
            _objParam.Value = objConta.DataSaldo;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@TipoConta";
            // The codes mirror the SQLite readers. Corrente, and any type not listed, is written
            // as 0, which the readers map back to Corrente.
            if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
            {
                _objParam.Value = 1;
            }
            else if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
            {
                _objParam.Value = 2;
            }
            else if (objConta.Tipoconta == clsConta.eTipoConta.Fundos)
            {
                _objParam.Value = 3;
            }
            else if (objConta.Tipoconta == clsConta.eTipoConta.Poupanca)
            {
                _objParam.Value = 4;
            }
            else if (objConta.Tipoconta == clsConta.eTipoConta.TesouroDireto)
            {
                _objParam.Value = 5;
            }
            else if (objConta.Tipoconta == clsConta.eTipoConta.CDB)
            {
                _objParam.Value = 6;
            }
            else if (objConta.Tipoconta == clsConta.eTipoConta.Acoes)
            {
                _objParam.Value = 7;
            }
            else if (objConta.Tipoconta == clsConta.eTipoConta.Outros)
            {
                _objParam.Value = 8;
            }
            else
            {
                _objParam.Value = 0;
            }
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@DiaVencimento";
            _objParam.Value = objConta.DiaVencimento;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@Sincronizado";
            _objParam.Value = objConta.Sincronizado;
            _objCmd.Parameters.Add(_objParam);

            _objCmd.ExecuteNonQuery();
        }
        /// <summary>
        /// Retorna o país usando o Id do Pais
        /// </summary>
        /// <param name="IdPais">Id do Pais desejado</param>
        /// <returns>clsPais</returns>
        public static clsPais GetPaisById(long IdPais)
        {
            // Access has no country table: ids 1 to 5 map to a fixed list of names, and any other
            // id gives null. SQLite reads the Pais table and takes columns by position, with 1 as
            // Nome and 2 as Sincronizado.
            clsPais objPais = new clsPais();
            objPais.IdPais = IdPais;
            if (_tipoConexao == eTipoConexao.Access)
            {
                objPais.Sincronizado = true;
                if (IdPais == 1)
                {
                    objPais.Descricao = "Brasil";
                }
                else if (IdPais == 2)
                {
                    objPais.Descricao = "Estados Unidos";
                }
                else if (IdPais == 3)
                {
                    objPais.Descricao = "Alemanha";
                }
                else if (IdPais == 4)
                {
                    objPais.Descricao = "Inglaterra";
                }
                else if (IdPais == 5)
                {
                    objPais.Descricao = "Portugal";
                }
                else
                {
                    objPais = null;
                }
            }
            else
            {
                _objCmd = ObjConexao.CreateCommand();
                DataSet ds = new DataSet();

                _objCmd.CommandText = "select IdPais, Nome, Sincronizado from Pais where IdPais = @idPais";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@idPais";
                _objParam.Value = IdPais;
                _objCmd.Parameters.Add(_objParam);

                _objDa.SelectCommand = _objCmd;
                _objDa.Fill(ds);

                if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
                {
                    objPais.Descricao = ds.Tables[0].Rows[0][1].ToString();
                    objPais.Sincronizado = bool.Parse(ds.Tables[0].Rows[0][2].ToString());
                }
                else
                {
                    objPais = null;
                }
            }
            return objPais;
        }
        /// <summary>
        /// Retorna o país usando o Nome do País como parametro
        /// </summary>
        /// <param name="Nome">Nome do País desejado</param>
        /// <returns>clsPais</returns>
        public static clsPais GetPaisByNome(string Nome)
        {
            // The inverse of GetPaisById. On Access the five fixed names map to ids 1 to 5 by an
            // exact, case-sensitive comparison, and any other name gives null.
            clsPais objPais = new clsPais();
            objPais.Descricao = Nome;
            if (_tipoConexao == eTipoConexao.Access)
            {
                objPais.Sincronizado = true;
                if (Nome == "Brasil")
                {
                    objPais.IdPais = 1;
                }
                else if (Nome == "Estados Unidos")
                {
                    objPais.IdPais = 2;
                }
                else if (Nome == "Alemanha")
                {
                    objPais.IdPais = 3;
                }
                else if (Nome == "Inglaterra")
                {
                    objPais.IdPais = 4;
                }
                else if (Nome == "Portugal")
                {
                    objPais.IdPais = 5;
                }
                else
                {
                    objPais = null;
                }
            }
            else
            {
                _objCmd = ObjConexao.CreateCommand();
                DataSet ds = new DataSet();

                _objCmd.CommandText = "select IdPais, Sincronizado from Pais where Nome = @nomePais";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@nomePais";
                _objParam.Value = Nome;
                _objCmd.Parameters.Add(_objParam);

                _objDa.SelectCommand = _objCmd;
                _objDa.Fill(ds);

                if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
                {
                    objPais.Sincronizado = bool.Parse(ds.Tables[0].Rows[0][1].ToString());
                    objPais.IdPais = long.Parse(ds.Tables[0].Rows[0][0].ToString());
                }
                else
                {
                    objPais = null;
                }
            }
            return objPais;
        }
        /// <summary>
        /// Retorna a lista de país cadastrados
        /// </summary>
        /// <returns>List&lt;clsPais&gt;</returns>
        public static List<clsPais> GetPaises()
        {
            // Access returns the same five fixed countries in id order. SQLite returns every Pais
            // row.
            List<clsPais> lstPais = new List<clsPais>();
            clsPais objPais;
            if (_tipoConexao == eTipoConexao.Access)
            {
                objPais = new clsPais();
                objPais.Descricao = "Brasil";
                objPais.IdPais = 1;
                objPais.Sincronizado = true;
                lstPais.Add(objPais);
                objPais = new clsPais();
                objPais.Descricao = "Estados Unidos";
                objPais.IdPais = 2;
                objPais.Sincronizado = true;
                lstPais.Add(objPais);
                objPais = new clsPais();
                objPais.Descricao = "Alemanha";
                objPais.IdPais = 3;
                objPais.Sincronizado = true;
                lstPais.Add(objPais);
                objPais = new clsPais();
                objPais.Descricao = "Inglaterra";
                objPais.IdPais = 4;
                objPais.Sincronizado = true;
                lstPais.Add(objPais);
                objPais = new clsPais();
                objPais.Descricao = "Portugal";
                objPais.IdPais = 5;
                objPais.Sincronizado = true;
                lstPais.Add(objPais);
            }
            else
            {
                _objCmd = ObjConexao.CreateCommand();
                DataSet ds = new DataSet();

                _objCmd.CommandText = "select Nome, IdPais, Sincronizado from Pais";

                _objDa.SelectCommand = _objCmd;
                _objDa.Fill(ds);

                if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
                {
                    foreach (DataRow row in ds.Tables[0].Rows)
                    {
                        objPais = new clsPais();
                        objPais.Descricao = row["Nome"].ToString();
                        objPais.IdPais = long.Parse(row["IdPais"].ToString());
                        objPais.Sincronizado = bool.Parse(row["Sincronizado"].ToString());
                        lstPais.Add(objPais);
                    }
                }

            }

            return lstPais;
        }
        /// <summary>
        /// Salva um país no BD
        /// </summary>
        /// <param name="objPais">Objeto do tipo clsPais com as informações preenchidas</param>
        public static void SalvarPais(clsPais objPais)
        {
            // Only SQLite stores countries. An unsynced country on Access passes this check, but
            // the insert is built only for SQLite, so nothing is written.
            if (objPais.Sincronizado && _tipoConexao == eTipoConexao.Access)
            {
                return;
            }

            _objCmd = ObjConexao.CreateCommand();
            if (_tipoConexao != eTipoConexao.Access)
            {
                // The id is supplied by the caller, not generated by the database.
                _objCmd.CommandText = "insert into Pais (IdPais, Nome, Sincronizado) VALUES (@idPais, @nomePais, @Sincronizado)";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@idPais";
                _objParam.Value = objPais.IdPais;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@nomePais";
                _objParam.Value = objPais.Descricao;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Sincronizado";
                _objParam.Value = objPais.Sincronizado;
                _objCmd.Parameters.Add(_objParam);

                _objCmd.ExecuteNonQuery();
            }
        }
        /// <summary>
        /// Retorna o banco usando o Id do Banco
        /// </summary>
        /// <param name="IdBanco">Id do Banco desejado</param>
        /// <returns>clsBanco</returns>
        public static clsBanco GetBancoById(long IdBanco)
        {
            // Looks up a bank by id: on Access the id is the cod_ban code, and on SQLite it is the
            // IdBanco column. Both queries return the code, the name and a sync flag in that
            // column order, so the mapping below is shared. Access selects a literal true as the
            // flag.
            clsBanco objBanco = new clsBanco();
            objBanco.IdBanco = IdBanco;
            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select cod_ban, nom_ban, true from BANCOS where cod_ban = @idBanco";
            }
            else
            {
                _objCmd.CommandText = "select CodBanco, Nome, Sincronizado from BANCO where IdBanco = @idBanco";
            }

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@idBanco";
            _objParam.Value = IdBanco;
            _objCmd.Parameters.Add(_objParam);

            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                objBanco.NomeBanco = ds.Tables[0].Rows[0][1].ToString();
                objBanco.CodigoBanco = ds.Tables[0].Rows[0][0].ToString();
                objBanco.Sincronizado = Convert.ToBoolean(ds.Tables[0].Rows[0][2]);
            }
            else
            {
                objBanco = null;
            }
            return objBanco;
        }
        /// <summary>
        /// Retorna o banco usando o Nome do Banco como parametro
        /// </summary>
        /// <param name="Nome">Nome do Banco desejado</param>
        /// <returns>clsBanco</returns>
        public static clsBanco GetBancoByNome(string Nome)
        {
            // Access has no separate bank id, so cod_ban is selected twice and serves as both
            // IdBanco and CodigoBanco.
            clsBanco objBanco = new clsBanco();
            objBanco.NomeBanco = Nome;
            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select cod_ban, cod_ban, true from BANCOS where nom_ban = @nomeBanco";
            }
            else
            {
                _objCmd.CommandText = "select IdBanco, CodBanco, Sincronizado from BANCO where Nome = @nomeBanco";
            }

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@nomeBanco";
            _objParam.Value = Nome;
            _objCmd.Parameters.Add(_objParam);

            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                // int.Parse needs the first column to be numeric, so a non-numeric cod_ban throws.
                objBanco.IdBanco = int.Parse(ds.Tables[0].Rows[0][0].ToString());
                objBanco.CodigoBanco = ds.Tables[0].Rows[0][1].ToString();
                if (_tipoConexao == eTipoConexao.Access)
                {
                    objBanco.Sincronizado = true;
                }
                else
                {
                    objBanco.Sincronizado = bool.Parse(ds.Tables[0].Rows[0][2].ToString());
                }

            }
            else
            {
                objBanco = null;
            }
            return objBanco;
        }
        /// <summary>
        /// Retorna a lista de banco cadastrados
        /// </summary>
        /// <returns>List&lt;clsBanco&gt;</returns>
        public static List<clsBanco> GetBancos()
        {
            // On Access, IdBanco comes from cod_ban through TryParse, and a non-numeric code
            // yields 0.
            List<clsBanco> lstBanco = new List<clsBanco>();
            _objCmd = ObjConexao.CreateCommand();
            DataSet ds = new DataSet();
            if (_tipoConexao == eTipoConexao.Access)
            {
                _objCmd.CommandText = "select nom_ban, cod_ban from BANCOS";
            }
            else
            {
                _objCmd.CommandText = "select IdBanco, Nome, CodBanco, Sincronizado from BANCO";
            }
            _objDa.SelectCommand = _objCmd;
            _objDa.Fill(ds);

            if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
            {
                clsBanco objBanco;
                long lngCodBanco;
                foreach (DataRow objRow in ds.Tables[0].Rows)
                {
                    objBanco = new clsBanco();
                    if (_tipoConexao == eTipoConexao.Access)
                    {
                        // Column name lookup falls back to a case-insensitive match, so Nom_Ban
                        // reads nom_ban.
                        objBanco.NomeBanco = objRow["Nom_Ban"].ToString();
                        long.TryParse(objRow["cod_ban"].ToString(), out lngCodBanco);
                        objBanco.IdBanco = lngCodBanco;
                        objBanco.Sincronizado = true;
                        objBanco.CodigoBanco = objRow["cod_ban"].ToString();
                    }
                    else
                    {
                        objBanco.NomeBanco = objRow["Nome"].ToString();
                        objBanco.IdBanco = long.Parse(objRow["IdBanco"].ToString());
                        objBanco.CodigoBanco = objRow["CodBanco"].ToString();
                        objBanco.Sincronizado = bool.Parse(objRow["Sincronizado"].ToString());

                    }
                    // Banks with id 0 are left out. Example: codes 12 and ABC give ids 12 and 0,
                    // so only the first bank is listed.
                    if (objBanco.IdBanco != 0)
                    {
                        lstBanco.Add(objBanco);
                    }
                }
            }

            return lstBanco;
        }
        /// <summary>
        /// Salva um banco no BD
        /// </summary>
        /// <param name="objBanco">Objeto do tipo clsBanco com as informações preenchidas</param>
        public static void SalvarBanco(clsBanco objBanco)
        {
            // Synced Access banks are skipped.
            if (objBanco.Sincronizado && _tipoConexao == eTipoConexao.Access)
            {
                return;
            }

            _objCmd = ObjConexao.CreateCommand();
            if (_tipoConexao == eTipoConexao.Access)
            {
                // OleDb fills @codBanco and @nomeBanco by position, so they are added last and in
                // that order. On SQLite the extra @idBanco and @Sincronizado parameters are bound
                // by name, so adding them first does not matter.
                _objCmd.CommandText = "insert into BANCOS (cod_ban, nom_ban) VALUES (@codBanco, @nomeBanco)";
            }
            else
            {
                _objCmd.CommandText = "insert into BANCO (IdBanco, CodBanco, Nome, Sincronizado) VALUES (@idBanco, @codBanco, @nomeBanco, @Sincronizado)";

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@idBanco";
                _objParam.Value = objBanco.IdBanco;
                _objCmd.Parameters.Add(_objParam);

                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@Sincronizado";
                _objParam.Value = objBanco.Sincronizado;
                _objCmd.Parameters.Add(_objParam);
            }

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@codBanco";
            _objParam.Value = objBanco.CodigoBanco;
            _objCmd.Parameters.Add(_objParam);

            _objParam = _objCmd.CreateParameter();
            _objParam.ParameterName = "@nomeBanco";
            _objParam.Value = objBanco.NomeBanco;
            _objCmd.Parameters.Add(_objParam);

            _objCmd.ExecuteNonQuery();
        }
        /// <summary>
        /// Apaga todos os dados contidos no banco de dados
        /// </summary>
        public static void LimparBanco()
        {
            // SQLite only: empties each listed table, then runs REINDEX on each. Nothing happens
            // on Access. The statements run one at a time without a transaction, all on the same
            // command object.
            if (_tipoConexao == eTipoConexao.SQLite)
            {
                _objCmd = ObjConexao.CreateCommand();
                _objCmd.CommandText = "delete from Banco";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "delete from Classe";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "delete from Classificacao";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "delete from Conta";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "delete from DivisaoLancamento";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "delete from ItemCentroDeCusto";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "delete from ItemPlanoDeContas";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "delete from Lancamento";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "delete from Divisao";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "delete from Pais";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "delete from Pessoa";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "delete from Usuario";
                _objCmd.ExecuteNonQuery();
                // Indexes are rebuilt only after every table has been emptied.
                _objCmd.CommandText = "reindex Banco";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "reindex Classe";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "reindex Classificacao";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "reindex Conta";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "reindex DivisaoLancamento";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "reindex ItemCentroDeCusto";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "reindex ItemPlanoDeContas";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "reindex Lancamento";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "reindex Divisao";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "reindex Pais";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "reindex Pessoa";
                _objCmd.ExecuteNonQuery();
                _objCmd.CommandText = "reindex Usuario";
                _objCmd.ExecuteNonQuery();
            }
        }
        /// <summary>
        /// Fecha a conexão ativa com o BD
        /// </summary>
        public static void FecharBD()
        {
            // Only an open connection is closed, disposed and dropped. A closed one stays cached,
            // and GetConexao reopens it.
            if (ObjConexao != null && ObjConexao.State == ConnectionState.Open)
            {
                ObjConexao.Close();
                ObjConexao.Dispose();
                ObjConexao = null;
            }
        }
        /// <summary>
        /// Cria uma nova conta para o lançamento no BD
        /// </summary>
        /// <param name="objConta">Objeto do tipo clsConta com as informações preenchidas</param>
        public static void CriarConta(clsConta objConta)
        {
            // Access only, and only with an open connection: makes sure the account has its own
            // entries table and a BCONTAS row, creating whichever is missing. Otherwise nothing
            // happens and no error is raised.
            if (ObjConexao != null && ObjConexao.State == ConnectionState.Open)
            {
                if (_tipoConexao == eTipoConexao.Access)
                {
                    if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                    {
                        // The table name is built from the same parts that GetTabelaBD later reads
                        // back from BCONTAS (Banco + CodAgência + Conta), so they must stay in
                        // sync. Cash accounts use "Conta Caixa" + "Caixa" + the account number.
                        objConta.NomeTabelaBD = clsUtil.TChave("Conta CaixaCaixa" + objConta.Conta);
                    }
                    else if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                    {
                        // Card table names come from the operator, due day and number, the same
                        // parts BCONTAS stores as Banco, CodAgência and Conta.
                        objConta.NomeTabelaBD = clsUtil.TChave(objConta.OperadoraCartao + objConta.DiaVencimento + objConta.Conta);
                    }
                    else
                    {
                        // Bank accounts need a non-null Banco here.
                        objConta.NomeTabelaBD = clsUtil.TChave(objConta.Banco.NomeBanco + objConta.Agencia + objConta.Conta);
                    }
                    // The table is probed with a query. Any exception, such as the table not
                    // existing, counts as absent.
                    bool TabelaJaExiste = false;
                    try
                    {
                        _objCmd = ObjConexao.CreateCommand();
                        _objCmd.CommandText = "Select top 1 id from [" + objConta.NomeTabelaBD + "]";
                        _objCmd.ExecuteScalar();
                        TabelaJaExiste = true;
                    }
                    catch (Exception)
                    {
                        TabelaJaExiste = false;
                    }
                    if (!TabelaJaExiste)
                    {
                        _objCmd = ObjConexao.CreateCommand();
                        // Schema of an account's entries table. The primary key is Data plus ID,
                        // which is why GetProximoIdLanc numbers ids per day. IDHexaDecimal
                        // defaults to a new GUID, which SalvarLancamento reads back to name the
                        // attachment folder.
                        _objCmd.CommandText = "CREATE TABLE [" + objConta.NomeTabelaBD + "] ([Data] DATETIME, [Número] TEXT(15) WITH COMPRESSION, [Descrição] TEXT(50) WITH COMPRESSION, [Débito] DOUBLE, [Crédito] DOUBLE, [Tipo] TEXT(255) WITH COMPRESSION, [Saldo] DOUBLE, [OK] SMALLINT, [ID] LONG, [Projeto] TEXT(255) WITH COMPRESSION, [Vencimento] DATETIME, [Emissão] DATETIME, [Entrada] DATETIME, [Observação] MEMO WITH COMPRESSION, [Atraso] SMALLINT, [IDSPLIT] DOUBLE, [TransACC] LONG, [TransACC_Texto] TEXT(255) WITH COMPRESSION, [NumeroDoc] TEXT(50) WITH COMPRESSION, [AVP] BIT NOT NULL, [ID_Tabela_Business] LONG, [Qtd] DOUBLE, [Id_Unidade] LONG, [FormaPagto] TEXT(50) WITH COMPRESSION, [OverHead] MEMO WITH COMPRESSION, [AgBanco] TEXT(50) WITH COMPRESSION, [ID_Transf] LONG, [Proposta] TEXT(255) WITH COMPRESSION, [Fonte] TEXT(255) WITH COMPRESSION, [OrigemImp] TEXT(255) WITH COMPRESSION, [NumSol] TEXT(25) WITH COMPRESSION, [Responsavel] TEXT(100) WITH COMPRESSION, [CodDes] DOUBLE, [Orig_Id_Tabela_Business] TEXT(1) WITH COMPRESSION, [nos_num_cob] TEXT(25) WITH COMPRESSION, [id_end_bus] LONG, [cod_prod_cob] TEXT(10) WITH COMPRESSION, [cod_tip_cob] TEXT(10) WITH COMPRESSION, [origem_id_cad] TEXT(1) WITH COMPRESSION, [lin_dig] TEXT(100) WITH COMPRESSION, [cod_bar] TEXT(100) WITH COMPRESSION, [tip_transf] TEXT(10) WITH COMPRESSION, [id_tab_pagto] LONG DEFAULT 0, [hist_pagto] TEXT(255) WITH COMPRESSION, [cod_mod] TEXT(3) WITH COMPRESSION, [dscr_mod] TEXT(100) WITH COMPRESSION, [num_bol] LONG, [id_remessa] LONG, [Campanha] TEXT(255) WITH COMPRESSION, [Importado] BIT NOT NULL, [NumDoc] TEXT(15) WITH COMPRESSION, [Hist] BIT NOT NULL, [IDHist] LONG, [AUD] BIT NOT NULL DEFAULT 0, [NumLotePer] LONG, [TipoDeDocumento] LONG, [IDHexaDecimal] UNIQUEIDENTIFIER DEFAULT GenGUID(), CONSTRAINT [IDXDATA] PRIMARY KEY ([Data], [ID]));";
                        _objCmd.ExecuteNonQuery();
                        // Allow Zero Length is set through ADOX rather than in the CREATE TABLE
                        // text. ADOX works over a separate ADODB connection opened with the shared
                        // connection's ConnectionString, so it sees the same file.
                        ADOX.Catalog objCat = new CatalogClass();
                        ADODB.Connection objCon = new ConnectionClass();
                        objCon.Open(ObjConexao.ConnectionString, "", "", 0);
                        objCat.ActiveConnection = objCon;

                        // Text columns set to false reject empty strings, and those set to true
                        // accept them.
                        objCat.Tables[objConta.NomeTabelaBD].Columns["Número"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["Descrição"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["Tipo"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["Projeto"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["Observação"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["TransACC_Texto"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["NumeroDoc"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["FormaPagto"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["OverHead"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["AgBanco"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["Proposta"].Properties["Jet OLEDB:Allow Zero Length"].Value = true;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["Fonte"].Properties["Jet OLEDB:Allow Zero Length"].Value = true;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["OrigemImp"].Properties["Jet OLEDB:Allow Zero Length"].Value = true;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["NumSol"].Properties["Jet OLEDB:Allow Zero Length"].Value = true;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["Responsavel"].Properties["Jet OLEDB:Allow Zero Length"].Value = true;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["Orig_Id_Tabela_Business"].Properties["Jet OLEDB:Allow Zero Length"].Value = true;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["nos_num_cob"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["cod_prod_cob"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["cod_tip_cob"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["origem_id_cad"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["lin_dig"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["cod_bar"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["tip_transf"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["hist_pagto"].Properties["Jet OLEDB:Allow Zero Length"].Value = true;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["cod_mod"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["dscr_mod"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["Campanha"].Properties["Jet OLEDB:Allow Zero Length"].Value = false;
                        objCat.Tables[objConta.NomeTabelaBD].Columns["NumDoc"].Properties["Jet OLEDB:Allow Zero Length"].Value = true;
                        // The ADODB connection is closed before the initial entry is written
                        // through the shared connection.
                        objCon.Close();
                        objCon = null;
                        // Each newly created table gets an unsynced, zero-value Depósito Inicial
                        // entry dated today, written through clsLancamento.Salvar.
                        clsLancamento objLancamento = new clsLancamento();
                        objLancamento.CentroCusto = null;
                        objLancamento.Conta = objConta;
                        objLancamento.PlanoContas = null;
                        objLancamento.Sincronizado = false;
                        objLancamento.Valor = 0;
                        objLancamento.Descricao = "Depósito Inicial";
                        objLancamento.Data = DateTime.Today;
                        objLancamento.DataEntrada = objLancamento.Data;
                        objLancamento.Salvar();
                    }


                    _objCmd = ObjConexao.CreateCommand();
                    // Even when the table already existed, a BCONTAS row is added only if no row
                    // has the same Banco, CodAgência and Conta.
                    _objCmd.CommandText = "select count(id) from bcontas where Banco = @Banco and CodAgência = @CodAgência and Conta = @Conta";

                    _objParam = _objCmd.CreateParameter();
                    _objParam.ParameterName = "@Banco";
                    // The key parts are Conta Caixa, Caixa and the account name for cash accounts;
                    // the operator, the due day as text and the number for cards; and the bank
                    // name, agency and number for bank accounts.
                    if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                    {
                        _objParam.Value = "Conta Caixa";
                    }
                    else if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                    {
                        _objParam.Value = objConta.OperadoraCartao;
                    }
                    else
                    {
                        if (objConta.Banco != null)
                        {
                            _objParam.Value = objConta.Banco.NomeBanco;
                        }
                    }
                    _objCmd.Parameters.Add(_objParam);

                    _objParam = _objCmd.CreateParameter();
                    _objParam.ParameterName = "@CodAgência";
                    if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                    {
                        _objParam.Value = "Caixa";
                    }
                    else if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                    {
                        _objParam.Value = objConta.DiaVencimento.ToString();
                    }
                    else
                    {
                        _objParam.Value = objConta.Agencia;
                    }
                    _objCmd.Parameters.Add(_objParam);

                    _objParam = _objCmd.CreateParameter();
                    _objParam.ParameterName = "@Conta";
                    if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                    {
                        _objParam.Value = objConta.Nome;
                    }
                    else
                    {
                        _objParam.Value = objConta.Conta;
                    }
                    _objCmd.Parameters.Add(_objParam);
                    // count returns 0 when no row matches, and then a new row is inserted.
                    if (long.Parse(_objCmd.ExecuteScalar().ToString()) <= 0)
                    {
                        // The new row's id is max(ID)+1 from GetProximoIdConta.
                        long IdConta = GetProximoIdConta();
                        _objCmd = ObjConexao.CreateCommand();
                        // OleDb binds these 38 values by position, so each parameter below is
                        // added in the order of the column list.
                        _objCmd.CommandText = "insert into bcontas (Banco, Agência, CodAgência, Conta, Data, Depósito, ContaPadrao, MedidaA, MedidaB, MedidaC, MedidaD, MedidaE, MedidaF, MedidaG, MedidaH, MedidaI, MedidaJ, MedidaK, MedidaL, MedidaM, TipoConta, ID, Moeda, LimiteChequeEspecial, DataSaldo, Saldo, DistribJuros, TaxaCheque, prz_antc_pag, cod_ban, dig_ver_ag, dig_ver_cc, cod_inst_mov, LimiteDesconto, codSisInt, IndicadorMoeda, FonteIndicadorMoeda, id_correntista) values (@Banco, @Agência, @CodAgência, @Conta, @Data, @Depósito, @ContaPadrao, @MedidaA, @MedidaB, @MedidaC, @MedidaD, @MedidaE, @MedidaF, @MedidaG, @MedidaH, @MedidaI, @MedidaJ, @MedidaK, @MedidaL, @MedidaM, @TipoConta, @ID, @Moeda, @LimiteChequeEspecial, @DataSaldo, @Saldo, @DistribJuros, @TaxaCheque, @prz_antc_pag, @cod_ban, @dig_ver_ag, @dig_ver_cc, @cod_inst_mov, @LimiteDesconto, @codSisInt, @IndicadorMoeda, @FonteIndicadorMoeda, @id_correntista)";

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@Banco";
                        if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                        {
                            _objParam.Value = "Conta Caixa";
                        }
                        else if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                        {
                            _objParam.Value = objConta.OperadoraCartao;
                        }
                        else
                        {
                            if (objConta.Banco != null)
                            {
                                _objParam.Value = objConta.Banco.NomeBanco;
                            }
                        }
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@Agência";
                        // The account name goes into Agência, the column that GetContaByNome and
                        // GetTabelaBD search by.
                        _objParam.Value = objConta.Nome;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@CodAgência";
                        if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                        {
                            _objParam.Value = "Caixa";
                        }
                        else if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                        {
                            _objParam.Value = objConta.DiaVencimento.ToString();
                        }
                        else
                        {
                            _objParam.Value = objConta.Agencia;
                        }
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@Conta";
                        if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                        {
                            _objParam.Value = objConta.Nome;
                        }
                        else
                        {
                            _objParam.Value = objConta.Conta;
                        }
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@Data";
                        // The row starts with a zero balance dated today, whatever Saldo and
                        // DataSaldo the object holds.
                        _objParam.Value = DateTime.Today;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@Depósito";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@ContaPadrao";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaA";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaB";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaC";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaD";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaE";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaF";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaG";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaH";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaI";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaJ";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaK";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaL";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@MedidaM";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@TipoConta";
                        // Only Cartao (2) and Caixa (4) get their own Access code. Every other
                        // type is stored as 0, which the Access readers map to Corrente.
                        if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                        {
                            _objParam.Value = 2;
                        }
                        else if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                        {
                            _objParam.Value = 4;
                        }
                        else
                        {
                            _objParam.Value = 0;
                        }
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@ID";
                        _objParam.Value = IdConta;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@Moeda";
                        // Moeda takes the country's description, so Pais must be non-null.
                        _objParam.Value = objConta.Pais.Descricao;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@LimiteChequeEspecial";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@DataSaldo";
                        _objParam.Value = DateTime.Today;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@Saldo";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@DistribJuros";
                        _objParam.Value = 1;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@TaxaCheque";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@prz_antc_pag";
                        _objParam.Value = -1;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@cod_ban";
                        if (objConta.Tipoconta == clsConta.eTipoConta.Caixa || objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                        {
                            _objParam.Value = DBNull.Value;
                        }
                        else
                        {
                            // Bank accounts store the bank code and need a non-null Banco. Cards
                            // and cash accounts store NULL.
                            _objParam.Value = objConta.Banco.CodigoBanco;
                        }
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@dig_ver_ag";
                        if (objConta.Tipoconta == clsConta.eTipoConta.Caixa || objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                        {
                            _objParam.Value = DBNull.Value;
                        }
                        else
                        {
                            _objParam.Value = objConta.DigAgencia;
                            // An empty check digit is stored as a single space.
                            _objParam.Value = _objParam.Value.Equals("") ? " " : _objParam.Value;
                        }
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@dig_ver_cc";
                        if (objConta.Tipoconta == clsConta.eTipoConta.Caixa || objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                        {
                            _objParam.Value = DBNull.Value;
                        }
                        else
                        {
                            _objParam.Value = objConta.DigConta;
                            _objParam.Value = _objParam.Value.Equals("") ? " " : _objParam.Value;
                        }
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@cod_inst_mov";
                        _objParam.Value = "09";
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@LimiteDesconto";
                        _objParam.Value = 0;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@codSisInt";
                        _objParam.Value = -1;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@IndicadorMoeda";
                        _objParam.Value = "REFERÊNCIA";
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@FonteIndicadorMoeda";
                        _objParam.Value = "REFERÊNCIA";
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@id_correntista";
                        _objParam.Value = objConta.IdCorrentista;
                        _objCmd.Parameters.Add(_objParam);

                        _objCmd.ExecuteNonQuery();

                        _objCmd = ObjConexao.CreateCommand();
                        // Gives the current Usuario write access to the new account.
                        _objCmd.CommandText = "insert into InfoContas (Usuario, IDConta, Escrita) VALUES (@Usuario, @IDConta, @Escrita)";

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@Usuario";
                        _objParam.Value = Usuario;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@IDConta";
                        _objParam.Value = IdConta;
                        _objCmd.Parameters.Add(_objParam);

                        _objParam = _objCmd.CreateParameter();
                        _objParam.ParameterName = "@Escrita";
                        _objParam.Value = true;
                        _objCmd.Parameters.Add(_objParam);

                        _objCmd.ExecuteNonQuery();

                    }


                }

            }

        }
        /// <summary>
        /// Retorna o próximo id de banco disponível
        /// </summary>
        /// <returns>long com o Id</returns>
        public static long GetProximaIdBanco()
        {
            // Next bank code on Access: the largest numeric cod_ban plus one, never below 1017.
            // Example: numeric codes up to 1200 give 1201; codes up to 341 give 342, which is
            // raised to 1017. An empty table returns NULL, which fails TryParse, leaves 0, and is
            // raised to 1017. The query is Access SQL.
            object retorno;
            long lngProximoCodigo = 0;
            _objCmd = ObjConexao.CreateCommand();
            _objCmd.CommandText = "Select max(clng(cod_ban)) from BANCOS where isnumeric(cod_ban)";

            retorno = _objCmd.ExecuteScalar();
            if (long.TryParse(retorno.ToString(), out lngProximoCodigo))
            {
                lngProximoCodigo++;
            }
            if (lngProximoCodigo < 1017)
            {
                lngProximoCodigo = 1017;
            }
            return lngProximoCodigo;
        }
        /// <summary>
        /// Retorna a tabela de lançamentos da conta
        /// </summary>
        /// <param name="objConta">Objeto de conta desejada</param>
        /// <returns></returns>
        public static string GetTabelaBD(clsConta objConta)
        {
            // Access only: the entries table name is clsUtil.TChave applied to the Banco,
            // CodAgência and Conta of the BCONTAS row whose Agência equals the account name. These
            // are the same parts CriarConta builds the table name from.
            if (_tipoConexao == eTipoConexao.Access)
            {
                string strRetorno = "";
                DataSet ds = new DataSet();
                _objCmd = ObjConexao.CreateCommand();
                _objCmd.CommandText = "Select Banco, CodAgência, Conta from BCONTAS where Agência = @NomeConta";
                _objParam = _objCmd.CreateParameter();
                _objParam.ParameterName = "@NomeConta";
                _objParam.Value = objConta.Nome;
                _objCmd.Parameters.Add(_objParam);
                // Replaces the shared adapter with a new OleDb one, which stays in _objDa for
                // later queries.
                _objDa = new OleDbDataAdapter();
                _objDa.SelectCommand = _objCmd;
                _objDa.Fill(ds);

                if (ds != null && ds.Tables != null && ds.Tables[0] != null && ds.Tables[0].Rows.Count > 0)
                {
                    strRetorno = clsUtil.TChave(ds.Tables[0].Rows[0][0].ToString() + ds.Tables[0].Rows[0][1].ToString() + ds.Tables[0].Rows[0][2].ToString());
                }
                else
                {
                    // Without a BCONTAS row, the name is rebuilt from the object in the same
                    // pattern. For cash accounts the account name takes the place of the number.
                    if (objConta.Tipoconta == clsConta.eTipoConta.Caixa)
                    {
                        strRetorno = clsUtil.TChave("Conta CaixaCaixa" + objConta.Nome);
                    }
                    else if (objConta.Tipoconta == clsConta.eTipoConta.Cartao)
                    {
                        strRetorno = clsUtil.TChave(objConta.OperadoraCartao + objConta.DiaVencimento + objConta.Conta);
                    }
                    else
                    {
                        if (objConta.Banco == null)
                        {
                            // A bank account with no bank falls back to a fixed bank looked up by
                            // name, and the result is stored on the object.
                            objConta.Banco = clsBanco.GetBancoByNome("BRADESCO");
                        }
                        // Agency and number are cut at their first hyphen. Example: agency 1234-5
                        // and number 6789-0 contribute 1234 and 6789.
                        strRetorno = clsUtil.TChave(objConta.Banco.NomeBanco + objConta.Agencia.Split('-')[0] + objConta.Conta.Split('-')[0]);
                    }
                }

                return strRetorno;

            }
            else
            {
                // SQLite keeps every entry in Lancamento, so the name does not depend on the
                // account.
                return "Lancamento";
            }


        }
    }
}
