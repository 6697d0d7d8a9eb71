/*
 * Holds one account's data and routes saving, lookups and table handling through clsConexao. Two
 * caches sit in front of the database: a static account list shared by every instance, and a
 * per-instance list of entries loaded through clsLancamento. Each cache is filled on the first
 * request and reused after that. It is refilled only when a caller passes RecarregarLista true.
 * Lookups by id or name and the table-name query go straight to clsConexao on every call, without
 * touching either cache.
 */
using System;
using System.Collections.Generic;


namespace Valrilin.Finance.iFinance
{
    public class clsConta
    {
        #region "Variáveis"

        private long _IdCorrentista;
        private clsPais _Pais;
        private clsBanco _Banco;
        private string _Nome;
        private string _Agencia;
        private string _Conta;
        private double _Saldo;
        private DateTime _DataSaldo;
        private eTipoConta _Tipoconta;
        private long _IdConta;
        /// <summary>
        /// Name of this account's database table; no method in this class assigns it, and
        /// GetTabelaBD asks clsConexao for the name instead.
        /// </summary>
        private string _NomeTabelaBD;
        /// <summary>
        /// Per-instance cache filled by GetLancamentos, where null means not loaded yet; being
        /// public, outside code can also replace or clear it.
        /// </summary>
        public List<clsLancamento> _Lancamentos;
        private DateTime _DataVencimento;
        /// <summary>
        /// Static cache shared by all instances and both GetContas overloads; null makes the next
        /// GetContas call load from clsConexao.
        /// </summary>
        public static List<clsConta> _ListaContas;
        private string _DigConta;
        private string _DigAgencia;
        private int _DiaVencimento;
        private string _OperadoraCartao;


        #endregion

        #region "Propriedades"

        public string OperadoraCartao
        {
            get { return _OperadoraCartao; }
            set { _OperadoraCartao = value; }
        }
        public int DiaVencimento
        {
            get { return _DiaVencimento; }
            set { _DiaVencimento = value; }
        }
        public string DigAgencia
        {
            get { return _DigAgencia; }
            set { _DigAgencia = value; }
        }

        public string DigConta
        {
            get { return _DigConta; }
            set { _DigConta = value; }
        }
        private bool _Sincronizado; public bool Sincronizado { get { return _Sincronizado; } set { _Sincronizado = value; } }
        public DateTime DataVencimento
        {
            get { return _DataVencimento; }
            set { _DataVencimento = value; }
        }

        public string NomeTabelaBD
        {
            get { return _NomeTabelaBD; }
            set { _NomeTabelaBD = value; }
        }
        public long IdConta
        {
            get { return _IdConta; }
            set { _IdConta = value; }
        }
        public long IdCorrentista
        {
            get { return _IdCorrentista; }
            set { _IdCorrentista = value; }
        }

        internal clsPais Pais
        {
            get { return _Pais; }
            set { _Pais = value; }
        }
        internal clsBanco Banco
        {
            get { return _Banco; }
            set { _Banco = value; }
        }
        public string Nome
        {
            get { return _Nome; }
            set { _Nome = value; }
        }
        public string Agencia
        {
            get { return _Agencia; }
            set { _Agencia = value; }
        }
        public string Conta
        {
            get { return _Conta; }
            set { _Conta = value; }
        }
        public double Saldo
        {
            get { return _Saldo; }
            set { _Saldo = value; }
        }
        public DateTime DataSaldo
        {
            get { return _DataSaldo; }
            set { _DataSaldo = value; }
        }
        public eTipoConta Tipoconta
        {
            get { return _Tipoconta; }
            set { _Tipoconta = value; }
        }
        #endregion

        #region "Enum"
        public enum eTipoConta
        {
            Corrente,
            Cartao,
            Caixa,
            Fundos,
            Poupanca,
            TesouroDireto,
            CDB,
            Acoes,
            Outros
        }
        #endregion

        #region "Métodos"

        /// <summary>
        /// Writes through clsConexao only and does not reset _ListaContas; call GetContas with
        /// RecarregarLista true to fetch the list again.
        /// </summary>
        public void Salvar()
        {
            clsConexao.SalvarConta(this);
        }
        public void Deletar()
        {

        }
        /// <summary>
        /// Queries clsConexao on every call and never reads or fills _ListaContas.
        /// </summary>
        public static clsConta GetContaById(long IdConta)
        {
            return clsConexao.GetContaById(IdConta);
        }
        public static clsConta GetContaByNome(string Nome)
        {
            return clsConexao.GetContaByNome(Nome);
        }
        /// <summary>
        /// Reuses an already loaded list without forcing a reload.
        /// </summary>
        public static List<clsConta> GetContas(long IdCorrentista)
        {
            return GetContas(false, IdCorrentista);
        }
        /// <summary>
        /// The cache is filled only while null, so the owner id only matters on a load:
        /// GetContas(5) followed by GetContas(7) returns the list loaded for 5, and only
        /// GetContas(true, 7) clears it and loads for 7.
        /// </summary>
        public static List<clsConta> GetContas(bool RecarregarLista, long IdCorrentista)
        {
            if (RecarregarLista)
            {
                _ListaContas = null;
            }
            if (_ListaContas == null)
            {
                //Consulta no BD
                _ListaContas = clsConexao.GetContas(IdCorrentista);

            }
            return _ListaContas;
        }

        /// <summary>
        /// Asks for NaoSincronizados true and never forces a reload, so an existing cached list is
        /// returned as is.
        /// </summary>
        public List<clsLancamento> GetLancamentos(DateTime DataInicio, DateTime DataFim)
        {
            return GetLancamentos(DataInicio, DataFim, true, false);
        }
        public List<clsLancamento> GetLancamentos(DateTime DataInicio, DateTime DataFim, bool NaoSincronizados)
        {
            return GetLancamentos(DataInicio, DataFim, NaoSincronizados, false);
        }
        /// <summary>
        /// Static helper that asks clsConexao for the given account's table name; it neither reads
        /// nor writes NomeTabelaBD.
        /// </summary>
        public static string GetTabelaBD(clsConta objConta)
        {
            return clsConexao.GetTabelaBD(objConta);
        }
        /// <summary>
        /// Once loaded, the list is returned unchanged whatever dates or flag are passed: a call
        /// for January followed by one for March returns January's entries unless RecarregarLista
        /// is true.
        /// </summary>
        public List<clsLancamento> GetLancamentos(DateTime DataInicio, DateTime DataFim, bool NaoSincronizados, bool RecarregarLista)
        {
            if (RecarregarLista)
            {
                _Lancamentos = null;
            }

            if (_Lancamentos == null)
            {
                //Recupera do BD os Lancamentos
                _Lancamentos = clsLancamento.GetLancamentosByConta(this, DataInicio, DataFim, NaoSincronizados);
            }
            return _Lancamentos;


        }


        /// <summary>
        /// Cria a tabela em questão para abrigar os lançamentos da conta
        /// </summary>
        private void CriarConta()
        {
            clsConexao.CriarConta(this);
        }
        #endregion

    }
}
