/*
 * Runs a two-way sync between an iFinance SQLite database and a Finance Access database, and also
 * opens the main form. Importar first reads cost centres, plans of accounts, countries, banks,
 * accounts and their entries from SQLite. It then writes the unsynchronized items into Access,
 * matching existing records by name or description. Finally it reloads everything from Access,
 * empties the SQLite database and saves the Access data into it. Each phase starts with
 * clsConexao.GetConexao and ends with FecharBD, and the entity calls inside a phase take no path,
 * so their order relative to those two calls matters. The private lists carry data from one phase
 * to the next, while ListaContasRetorno and DataRetorno record what the Access write touched.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace Valrilin.Finance.iFinance
{
    #region Classe Gerenciador
        public class clsGerenciador
        {
        #region Propriedades
            /// <summary>
            /// These working lists are filled by Importar. Each one is first loaded from SQLite and
            /// later replaced by the list read from Access, and that Access list is what the last
            /// phase writes back to SQLite.
            /// </summary>
            private List<clsPais> listaPaises;
            private List<clsCentroCusto> listaCentroCusto;
            private List<clsConta> listaContas;
            private List<clsPlanoContas> listaPlanoContas;
            private List<clsBanco> listaBancos;
            /// <summary>
            /// Holds the names of Finance account tables that received at least one unsynchronized
            /// entry during Importar. Each name is added only once. The list is created in the
            /// constructor and Importar never clears it, so it keeps growing across successive
            /// imports on the same instance.
            /// </summary>
            private List<string> _ListaContasRetorno;
            /// <summary>
            /// Set only by AbrirFormulario. Importar does not use it and takes its progress form as
            /// a parameter instead.
            /// </summary>
            private frmPrincipal _ObjPrincipal;
            private DateTime _DataInicio;
            /// <summary>
            /// Starts each import equal to the start date and moves back to the date of any earlier
            /// entry written to Finance. Example: with a start of 10 March and entries written
            /// dated 15 March and 2 March, it ends as 2 March.
            /// </summary>
            private DateTime _DataRetorno;

            public DateTime DataRetorno
            {
                get { return _DataRetorno; }
                set { _DataRetorno = value; }
            }

            public DateTime DataInicio
            {
                get { return _DataInicio; }
                set { _DataInicio = value; }
            }
        

            public frmPrincipal ObjPrincipal
            {
                get { return _ObjPrincipal; }
                set { _ObjPrincipal = value; }
            }

            public List<string> ListaContasRetorno
            {
                get { return _ListaContasRetorno; }
                set { _ListaContasRetorno = value; }
            }

        #endregion

        #region Métodos

        

            /// <summary>
            /// ToArray returns a new array, so changing the array does not change the list. This
            /// throws if the list was replaced with null through the property setter.
            /// </summary>
            public string[] ArrayContas()
            {
                return this.ListaContasRetorno.ToArray();
            }

        #endregion

        #region Construtores
            /// <summary>
            /// Creates the table-name list so that ArrayContas and Importar can use it at once. The
            /// entity lists stay null until Importar loads them.
            /// </summary>
            public clsGerenciador()
            {
                this.ListaContasRetorno = new List<string>();
            }

        #endregion

        #region Métodos Públicos

            /// <summary>
            /// Builds the main form, passing this manager along with the path, user and enterprise
            /// flag, and keeps the form in ObjPrincipal. Show is modeless, so this method returns
            /// while the form stays open.
            /// </summary>
            public void AbrirFormulario(string Caminho, string Usuario, bool isEnterprise)
            {
                ObjPrincipal = new frmPrincipal(Caminho, this, Usuario, isEnterprise);
                ObjPrincipal.Show();
            }
        /// <summary>
        /// Importar toda a base para o iFinance
        /// </summary>
            public bool Importar(string CaminhoLite, string Caminho, DateTime DataInicio, DateTime DataFim, frmPrincipal frmRef, string Usuario, long IdCorrentista)
            {
                // Returns true when every phase finishes, and no path returns false. Each failure
                // is rethrown as an Exception whose message names the step and ends with the inner
                // message. The start date is copied to DataRetorno here so that only this run's
                // entries can lower it.
                this.DataInicio  = DataInicio;
                this.DataRetorno = DataInicio;

            //Básicas
                clsBanco._ListaBancos         = null;
                // Sets the static lists of the five entity classes to null (banks on the line
                // above) before anything is loaded.
                clsCentroCusto._ListaCentroCusto = null;
                clsConta._ListaContas            = null;
                clsPais._ListaPais               = null;
                clsPlanoContas._ListaPlanoContas = null;

                try
                {
                    // Only a positive IdCorrentista makes the current connection close first. A
                    // failure there is just written to the console and the import goes on. With
                    // zero or a negative id, no close is attempted.
                    if (IdCorrentista > 0)
                    {
                        try
                        {
                            clsConexao.FecharBD();
                        }
                        catch (Exception eFechar)
                        {
                            System.Console.Write("Ocorreu um erro ao fechar a conexão do banco de dados do Finance.\n" + eFechar.Message);
                        }
                    }

                //CONECTAR AO BANCO DO iFinance

                    try
                    {
                        //Apenas Testar Conexão
                        System.Console.Write(clsConexao.GetConexao(CaminhoLite, clsConexao.eTipoConexao.SQLite).State.ToString());
                    }
                    catch (Exception eAbrirBanco)
                    {
                        throw new Exception("Ocorreu um erro ao abrir a conexão com o banco de dados do iFinance.\n" + eAbrirBanco.Message);
                    }

                    // The loads below run after GetConexao has been called for the SQLite file at
                    // CaminhoLite and before the FecharBD further down. Keep new loads for this
                    // phase inside that window.
                    try
                    {
                        //Carregar Listas
                        frmRef.IncrementarPB("Carregando lista de Centros de Custo do iFinance...");
                        // The SQLite-side loads use the overloads without an argument. The Access
                        // phase later calls the same methods with true.
                        listaCentroCusto = clsCentroCusto.GetCentrosCusto();
                    }
                    catch (Exception eLoadCC)
                    {
                        throw new Exception("Ocorreu um erro ao carregar os Centro de Custo do iFinance.\n" + eLoadCC.Message);
                    }

                    try
                    {
                        frmRef.IncrementarPB("Carregando lista de Planos de Contas do iFinance...");
                        listaPlanoContas = clsPlanoContas.GetPlanosContas();
                    }
                    catch (Exception eLoadPC)
                    {
                        throw new Exception("Ocorreu um erro ao carregar os Planos de Contas do iFinance.\n" + eLoadPC.Message);
                    }

                    try
                    {
                        frmRef.IncrementarPB("Carregando lista de Países do iFinance...");

                        //OPERAÇÃO PESADA
                        listaPaises = clsPais.GetPaises();
                    }
                    catch (Exception eLoadPais)
                    {
                        throw new Exception("Ocorreu um erro ao carregar os Países do iFinance.\n" + eLoadPais.Message);
                    }

                    try
                    {
                        frmRef.IncrementarPB("Carregando lista de Bancos do iFinance...");
                        listaBancos = clsBanco.GetBancos();
                    }
                    catch (Exception eLoadBancos)
                    {
                        throw new Exception("Ocorreu um erro ao carregar os Bancos do iFinance.\n" + eLoadBancos.Message);
                    }

                    try
                    {
                        frmRef.IncrementarPB("Carregando lista de Contas do iFinance...");

                        //OPERAÇÃO PESADA..
                        listaContas = clsConta.GetContas(IdCorrentista);

                        frmRef.IncrementarPB("Carregando Lançamentos das Contas do iFinance...");
                        // Loads each account's entries from DataInicio to DataFim, with both flags
                        // set to true. The Finance phase loads them again with the first flag set
                        // to false.
                        foreach (clsConta objConta in listaContas)
                        {
                            objConta.GetLancamentos(this.DataInicio, DataFim, true, true);
                        }
                    }
                    catch (Exception eLoadContas)
                    {
                        throw new Exception("Ocorreu um erro ao carregar as Contas ou os Lançamentos do banco do iFinance.\n" + eLoadContas.Message);
                    }

                    //Fechar Conexão
                    try
                    {
                        // Ends the SQLite phase. The next GetConexao opens the Access file at
                        // Caminho.
                        clsConexao.FecharBD();
                    }
                    catch (Exception eClose)
                    {
                        throw new Exception("Ocorreu um erro ao fechar a conexão do banco de dados do iFinance.\n" + eClose.Message);
                    }

                //ALTERAR DADOS NO FINANCE
                    try
                    {
                        //Abrir Conexao
                        //Apenas Testar Conexão
                        try
                        {
                            // Only the connection state is written to the console. Any failure to
                            // open Access is rethrown with the Finance message.
                            System.Console.Write(clsConexao.GetConexao(Caminho, clsConexao.eTipoConexao.Access).State.ToString());
                        } 
                        catch (Exception eAbrirBanco)
                        {
                            throw new Exception("Ocorreu um erro ao abrir a conexão com o banco de dados do Finance.\n" + eAbrirBanco.Message);
                        }

                        //Obter Tabelas das Contas
                        try
                        {
                            frmRef.IncrementarPB("Carregando informações das contas do Finance...");
                            // Table names are fetched only after the Access connection is open.
                            // They are set on every account before the entry loop below reads
                            // Conta.NomeTabelaBD into ListaContasRetorno.
                            foreach (clsConta objConta in listaContas)
                            {
                                objConta.NomeTabelaBD = clsConta.GetTabelaBD(objConta);
                            }
                        }
                        catch (Exception eLoadTabela)
                        {
                            throw new Exception("Ocorreu um erro ao carregar informações das contas do Finance.\n" + eLoadTabela.Message);
                        }

                        #region Importar Basico

                        #region Centro Custo
                        //Misturar Centros de Custo (Somente os que não estão marcados como sincronizado
                            try
                            {
                                frmRef.IncrementarPB("Salvando novos Centros de Custo no Finance...");
                                // Cost centres marked synchronized are skipped. An unsynchronized
                                // one is saved only when no Finance record has the same
                                // description, so a matching description never leads to a second
                                // save here.
                                for (int i = 0; i < listaCentroCusto.Count; i++)
                                {
                                    clsCentroCusto objCentroCusto = listaCentroCusto[i];
                                    if (!objCentroCusto.Sincronizado)
                                    {
                                        clsCentroCusto objCentroCustoRetorno = clsCentroCusto.GetCentroCustoByNomeBD(objCentroCusto.Descricao);
                                        if (objCentroCustoRetorno != null)
                                        {
                                            objCentroCusto = objCentroCustoRetorno;
                                        }
                                        else
                                        {
                                            objCentroCusto.Salvar();
                                        }
                                    }
                                }
                            }
                            catch (Exception eSaveCC)
                            {
                                throw new Exception("Ocorreu um erro ao salvar informações dos Centros de Custo no Finance.\n" + eSaveCC.Message);
                            }
                        #endregion

                        #region Plano Contas
                            //Misturar Planos de Contas (Somente os que não estão marcados como sincronizado
                            try
                            {
                                frmRef.IncrementarPB("Salvando novos Planos de Contas no Finance...");
                                // Unlike cost centres, a plan of accounts is always saved.
                                // Synchronized plans and unmatched ones are saved as they are.
                                // When a Finance record matches by description, that record takes
                                // the icon from the iFinance item and is saved instead.
                                for (int i = 0; i < listaPlanoContas.Count; i++)
                                {
                                    clsPlanoContas objPlanoContas = listaPlanoContas[i];
                                    if (!objPlanoContas.Sincronizado)
                                    {
                                        clsPlanoContas objPlanoContasRetorno = clsPlanoContas.GetPlanoContasByNomeBD(objPlanoContas.Descricao);
                                        if (objPlanoContasRetorno != null)
                                        {
                                            objPlanoContasRetorno.Icone = objPlanoContas.Icone;
                                            objPlanoContas              = objPlanoContasRetorno;
                                        }
                                    }
                                    objPlanoContas.Salvar();
                                }
                            }
                            catch (Exception eSavePC)
                            {
                                throw new Exception("Ocorreu um erro ao salvar informações dos Planos de Contas no Finance.\n" + eSavePC.Message);
                            }
                        #endregion

                        #region Bancos
                            //Misturar Bancos (Somente os que não estão marcados como sincronizado
                            try
                            {
                                frmRef.IncrementarPB("Salvando novos Bancos no Finance...");
                                // Each bank leads to exactly one save. A synchronized or unmatched
                                // bank is saved as loaded, and an unsynchronized bank matched by
                                // NomeBanco is saved in its Finance form.
                                for (int i = 0; i < listaBancos.Count; i++)
                                {
                                    clsBanco objBanco = listaBancos[i];
                                    if (!objBanco.Sincronizado)
                                    {
                                        clsBanco objBancoRetorno = clsBanco.GetBancoByNomeBD(objBanco.NomeBanco);
                                        if (objBancoRetorno != null)
                                        {
                                            objBanco = objBancoRetorno;
                                        }
                                    }
                                    objBanco.Salvar();
                                }
                            }
                            catch (Exception eSaveBN)
                            {
                                throw new Exception("Ocorreu um erro ao salvar informações dos Bancos no Finance.\n" + eSaveBN.Message);
                            }
                        #endregion

                        #endregion

                        #region Importar Contas/Lancamentos
                        try
                        {
                            frmRef.IncrementarPB("Salvando novas Contas e Lançamentos no Finance...");

                            //Misturar Contas com coincidentes
                            for (int i = 0; i < listaContas.Count; i++)
                            {
                                // An unsynchronized account is looked up by Nome. If a match is
                                // found, it takes over the entries list loaded from SQLite and is
                                // used from then on. An unmatched account gets the current
                                // IdCorrentista and is saved as new. Synchronized accounts are
                                // used exactly as loaded.
                                clsConta objConta = listaContas[i];
                                if (!objConta.Sincronizado)
                                {
                                    clsConta objContaRetorno = clsConta.GetContaByNome(objConta.Nome);

                                    //Se a conta não existe, crie
                                    if (objContaRetorno != null)
                                    {
                                        objContaRetorno._Lancamentos = objConta._Lancamentos;
                                        objConta      = objContaRetorno;
                                    }
                                    else
                                    {
                                        objConta.IdCorrentista = IdCorrentista;
                                        objConta.Salvar();
                                    }
                                }
                                //Mistura Lancamentos

                                foreach (clsLancamento objLancamento in objConta.GetLancamentos(DataInicio, DataFim))
                                {
                                    // Only unsynchronized entries are written. For each one, the
                                    // account's table name is recorded if it is new, then the
                                    // entry is saved, DataRetorno is lowered when the entry's date
                                    // is earlier, and any divisions are saved after the entry.
                                    if (!objLancamento.Sincronizado)
                                    {
                                        // A LINQ query result is never null, so the Count test
                                        // alone decides. Example: if the list holds "A" and "B"
                                        // and the entry's table is "B", the count is 1 and nothing
                                        // is added. Two entries from the same new table add its
                                        // name only once.
                                        IEnumerable<string> Contas = from string NomeTabela in this._ListaContasRetorno where NomeTabela == objLancamento.Conta.NomeTabelaBD select NomeTabela;
                                        if (Contas == null || Contas.Count() <= 0)
                                        {
                                            this.ListaContasRetorno.Add(objLancamento.Conta.NomeTabelaBD);
                                        }

                                        objLancamento.Salvar();
                                        if (objLancamento.Data < this.DataRetorno)
                                        {
                                            this.DataRetorno = objLancamento.Data;
                                        }
                                        // A null ListaDivisao means the entry has no divisions to
                                        // save. An empty list saves nothing either.
                                        if (objLancamento.ListaDivisao != null)
                                        {
                                            foreach (clsDivisao objDivisao in objLancamento.ListaDivisao)
                                            {
                                                objDivisao.Salvar();
                                            }
                                        }
                                    }

                                }
                            }
                        }
                        catch (System.Data.OleDb.OleDbException eOleDB)
                        {
                            // This one OleDb error code gets a message saying the Finance database
                            // has no account for a new entry. Every other OleDb error, and every
                            // non-OleDb error in this step, gets the generic message for contas
                            // and lançamentos.
                            if(eOleDB.ErrorCode == -2147217865)
                                throw new Exception("O iFinance tentou salvar um novo lançamento no banco de dados do Finance, entretanto, não encontrou a conta corrente/caixa/cartão referente ao lançamento." + 
                                "\nTenha certeza de que está sincronizando o iFinance com o banco de dados correto do Finance e que as contas com novos lançamentos existem neste banco de dados." +
                                "\n\nQualquer dúvida entre em contato com a Valrilin Bririvo." +
                                "\n\nMensagem de Erro: " + eOleDB.Message);
                            else
                            throw new Exception("Ocorreu um erro ao salvar contas ou lançamentos no banco do Finance.\n" + eOleDB.Message);
                        }
                        catch (Exception eSaveConta)
                        {
                            throw new Exception("Ocorreu um erro ao salvar contas ou lançamentos no banco do Finance.\n" + eSaveConta.Message);
                        }
                        #endregion
                    }
                    catch(Exception e)
                    {
                        // Passes the error up to the outer handler, which calls FecharBD and
                        // rethrows it.
                        throw e;
                    }

                //DADOS DO FINANCE PARA O iFINANCE

                    #region Carregar Dados do Finance

                    #region Basicos
                        //Carregar tabelas BD
                        try
                        {
                            frmRef.IncrementarPB("Carregando lista de Centros de Custo do Finance...");
                            // The Access connection from the previous phase is still open. These
                            // loads pass true and replace the SQLite-side lists, so the final
                            // phase saves only what was read from Finance.
                            listaCentroCusto = clsCentroCusto.GetCentrosCusto(true);
                        }
                        catch (Exception eLoadCC)
                        {
                            throw new Exception("Ocorreu um erro ao carregar informações dos Centros de Custo do Finance.\n" + eLoadCC.Message);
                        }

                        try
                        {
                            frmRef.IncrementarPB("Carregando lista de Planos de Contas do Finance...");
                            listaPlanoContas = clsPlanoContas.GetPlanosContas(true);
                        }
                        catch (Exception eLoadPC)
                        {
                            throw new Exception("Ocorreu um erro ao carregar informações dos Planos de Contas do Finance.\n" + eLoadPC.Message);
                        }

                        try
                        {
                            frmRef.IncrementarPB("Carregando lista de Países do Finance...");

                            //OPERAÇÃO PESADA
                            listaPaises = clsPais.GetPaises(true);
                        }
                        catch (Exception eLoadPais)
                        {
                            throw new Exception("Ocorreu um erro ao carregar informações dos Países do Finance.\n" + eLoadPais.Message);
                        }

                        try
                        {
                            frmRef.IncrementarPB("Carregando lista de Bancos do Finance...");
                            listaBancos = clsBanco.GetBancos(true);
                        }
                        catch (Exception eLoadBancos)
                        {
                            throw new Exception("Ocorreu um erro ao carregar informações dos Bancos do Finance.\n" + eLoadBancos.Message);
                        }

                    #endregion

                    #region Contas/Lancamentos

                        try
                        {
                            frmRef.IncrementarPB("Carregando lista de Contas do Finance...");

                            //OPERAÇÃO PESADA..
                            listaContas = clsConta.GetContas(true, IdCorrentista);
                        }
                        catch (Exception eLoadContas)
                        {
                            throw new Exception("Ocorreu um erro ao carregar informações das Contas do Finance.\n" + eLoadContas.Message);
                        }

                        try
                        {
                            frmRef.IncrementarPB("Carregando Lançamentos das Contas do Finance...");
                            foreach (clsConta objConta in listaContas)
                            {
                                // Only the number of entries each account returns is used here,
                                // and it is written to the console.
                                System.Console.Write(objConta.GetLancamentos(DataInicio, DataFim, false, true).Count);
                            }
                        }
                        catch (Exception eGetLanc)
                        {
                            throw new Exception("Ocorreu um erro ao carregar informações dos Lançamentos das contas do Finance.\n" + eGetLanc.Message); 
                        }
                    #endregion

                    //Fechar Conexão
                    try
                    {
                        // Ends the Access phase before the SQLite file is opened again for
                        // writing.
                        clsConexao.FecharBD();
                    }
                    catch (Exception eClose)
                    {
                        throw new Exception("Ocorreu um erro ao fechar a conexão do banco de dados do iFinance.\n" + eClose.Message);
                    }

                    #endregion

                //ALTERAR DADOS NO iFINANCE

                    #region Salvar Dados iFinance

                        //Abrir Conexão
                        try
                        {
                            //Apenas Testar Conexão
                            System.Console.Write(clsConexao.GetConexao(CaminhoLite, clsConexao.eTipoConexao.SQLite).State.ToString());
                        }
                        catch (Exception eAbrirBanco)
                        {
                            throw new Exception("Ocorreu um erro ao abrir a conexão com o banco de dados do iFinance.\n" + eAbrirBanco.Message);
                        }

                        //Limpar Banco
                        try
                        {
                            frmRef.IncrementarPB("Limpando Banco de dados do iFinance para inclusão dos novos dados...");
                            // LimparBanco runs only after every Finance load has succeeded. If any
                            // earlier step throws, the method leaves before reaching this line.
                            // The saves below then refill the database from the in-memory lists.
                            clsConexao.LimparBanco();
                        }
                        catch (Exception eLimpar)
                        {
                            throw new Exception("Ocorreu um erro ao limpar o banco de dados do iFinance.\n" + eLimpar.Message);
                        }

                        #region Basicos

                            //Centro Custo
                                try
                                {
                                    frmRef.IncrementarPB("Salvando Centros de Custo do Finance...");
                                    // Save order is cost centres, plans of accounts, countries,
                                    // banks, and then accounts. Each account is saved before its
                                    // entries, and each entry before its divisions.
                                    foreach (clsCentroCusto objCentroCusto in listaCentroCusto)
                                    {
                                        objCentroCusto.Salvar();
                                    }
                                }
                                catch (Exception eSaveCC)
                                {
                                    throw new Exception("Ocorreu um erro ao salvar os Centros de Custo no banco de dados do iFinance.\n" + eSaveCC.Message);
                                }

                            //Plano Contas
                                try
                                {
                                    frmRef.IncrementarPB("Salvando Planos de Contas do Finance...");
                                    foreach (clsPlanoContas objPlanoContas in listaPlanoContas)
                                    {
                                        objPlanoContas.Salvar();
                                    }
                                }
                                catch (Exception eSavePC)
                                {
                                    throw new Exception("Ocorreu um erro ao salvar os Planos de Contas no banco de dados do iFinance.\n" + eSavePC.Message);
                                }

                            //Paises

                                try
                                {
                                    frmRef.IncrementarPB("Salvando Países do Finance...");
                                    foreach (clsPais objPais in listaPaises)
                                    {
                                        objPais.Salvar();
                                    }
                                }
                                catch (Exception eSavePais)
                                {
                                    throw new Exception("Ocorreu um erro ao salvar os Países no banco de dados do iFinance.\n" + eSavePais.Message);
                                }

                            //Bancos
                                try
                                {
                                    frmRef.IncrementarPB("Salvando Bancos do Finance...");
                                    foreach (clsBanco objBanco in listaBancos)
                                    {
                                        objBanco.Salvar();
                                    }
                                }
                                catch (Exception eSaveBancos)
                                {
                                    throw new Exception("Ocorreu um erro ao salvar os Bancos no banco de dados do iFinance.\n" + eSaveBancos.Message);
                                }
                        #endregion

                        #region Contas/Lancamentos

                            //Contas e Lançamentos
                                try
                                {
                                    frmRef.IncrementarPB("Salvando Contas e Lançamentos do Finance...");
                                    foreach (clsConta objConta in listaContas)
                                    {
                                        objConta.Salvar();
                                        // Uses the two-argument overload over the same DataInicio
                                        // to DataFim range. Null ListaDivisao values are skipped,
                                        // just as in the Finance write.
                                        foreach (clsLancamento objLancamento in objConta.GetLancamentos(DataInicio, DataFim))
                                        {
                                            objLancamento.Salvar();
                                            if (objLancamento.ListaDivisao != null)
                                            {
                                                foreach (clsDivisao objDivisao in objLancamento.ListaDivisao)
                                                {
                                                    objDivisao.Salvar();
                                                }
                                            }
                                        }
                                    }
                                }
                                catch (Exception eSaveContas)
                                {
                                    throw new Exception("Ocorreu um erro ao salvar as Contas ou Lançamentos no banco de dados do iFinance.\n" + eSaveContas.Message);
                                }
                        #endregion

                        //Fechar Conexão
                        try
                        {
                            clsConexao.FecharBD();
                        }
                        catch (Exception eClose)
                        {
                            throw new Exception("Ocorreu um erro ao fechar a conexão do banco de dados do iFinance.\n" + eClose.Message);
                        }

                #endregion

                    // Reached only when all three phases and their closes have succeeded.
                    return true;
            }
            catch (Exception e)
            {
                    // Any exception from any phase ends up here. FecharBD is called before the
                    // exception is rethrown to the caller.
                    clsConexao.FecharBD();
                    throw e;
                }
            }
        #endregion
        }
    #endregion
}
