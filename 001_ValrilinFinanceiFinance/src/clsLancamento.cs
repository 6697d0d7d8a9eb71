/*
 * Holds the data of one financial entry: its account, plan of accounts, cost centre, value, dates,
 * identifiers, sync flag and optional divisions. Saving and loading entries by account are passed
 * straight to clsConexao. The importer reads Sincronizado to decide which entries go to Finance,
 * reads Conta to record table names, and reads Data to move its return date back.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Valrilin.Finance.iFinance
{
    #region Classe Lançamentos
    public  class clsLancamento
    {
        #region Propriedades

        /// <summary>
        /// The importer reads this account's NomeTabelaBD when it records which Finance tables
        /// received entries.
        /// </summary>
        private clsConta _Conta;

        public clsConta Conta
        {
            get { return _Conta; }
            set { _Conta = value; }
        }

        private clsPlanoContas _PlanoContas;

        public clsPlanoContas PlanoContas
        {
            get { return _PlanoContas; }
            set { _PlanoContas = value; }
        }


        private clsCentroCusto _CentroCusto;

        public clsCentroCusto CentroCusto
        {
            get { return _CentroCusto; }
            set { _CentroCusto = value; }
        }


        private string _Descricao;

        public string Descricao
        {
            get { return _Descricao; }
            set { _Descricao = value; }
        }

        private double _Valor;

        public double Valor
        {
            get { return _Valor; }
            set { _Valor = value; }
        }

        /// <summary>
        /// When false, the importer writes the entry into Finance. When true, the entry is skipped
        /// in that direction.
        /// </summary>
        private bool _Sincronizado;

        public bool Sincronizado
        {
            get { return _Sincronizado; }
            set { _Sincronizado = value; }
        }

        /// <summary>
        /// When the importer writes an entry dated earlier than its DataRetorno, DataRetorno moves
        /// back to this date.
        /// </summary>
        private DateTime _Data;

        public DateTime Data
        {
            get { return _Data; }
            set { _Data = value; }
        }

        private DateTime _DataEntrada;

        public DateTime DataEntrada
        {
            get { return _DataEntrada; }
            set { _DataEntrada = value; }
        }

        private string _IdHexaDecimal;

        public string IdHexaDecimal
        {
            get { return _IdHexaDecimal; }
            set { _IdHexaDecimal = value; }
        }
                
        private long _IdLancamento;

        public long IdLancamento
        {
            get { return _IdLancamento; }
            set { _IdLancamento = value; }
        }

        private List<clsDivisao> _ListaDivisao;

        /// <summary>
        /// May be null when the entry has no divisions. The importer checks for null before saving
        /// each division.
        /// </summary>
        internal List<clsDivisao> ListaDivisao
        {
            get { return _ListaDivisao; }
            set { _ListaDivisao = value; }
        }

        private long _IdSplit;

        public long IdSplit
        {
            get { return _IdSplit; }
            set { _IdSplit = value; }
        }

        #endregion

        #region Métodos Públicos

        /// <summary>
        /// Passes this entry to clsConexao.SalvarLancamento. The importer calls this before saving
        /// the entry's divisions.
        /// </summary>
        public void Salvar()
        {
            clsConexao.SalvarLancamento(this);
        }


        public void Deletar()
        {

        }

        #endregion

        #region Métodos Estáticos

        /// <summary>
        /// Forwards to the four-argument overload with NaoSincronizados set to false.
        /// </summary>
        public static List<clsLancamento> GetLancamentosByConta(clsConta Conta, DateTime DataInicio, DateTime DataFim)
        {
            return GetLancamentosByConta(Conta, DataInicio, DataFim, false);
        }

        /// <summary>
        /// Forwards every argument unchanged to clsConexao.GetLancamentosByConta.
        /// </summary>
        public static List<clsLancamento> GetLancamentosByConta(clsConta Conta, DateTime DataInicio, DateTime DataFim, bool NaoSincronizados)
        {
            return clsConexao.GetLancamentosByConta(Conta, DataInicio, DataFim, NaoSincronizados);
        }


        public static clsLancamento GetLancamentoById(long IdLancamento)
        {
            return null;
        }

        #endregion
    }
    #endregion
}
