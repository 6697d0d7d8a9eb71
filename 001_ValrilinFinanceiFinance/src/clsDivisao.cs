/*
 * Holds one split of a clsLancamento: an amount assigned to a cost center and a chart-of-accounts
 * entry, with an internal description and a sync flag, saved through clsConexao.SalvarDivisao.
 */
namespace Valrilin.Finance.iFinance
{
    /// <summary>
    /// Representa Divisão
    /// </summary>
    class clsDivisao
    {
        private long _IdDivisao;
        /// <summary>
        /// Reference back to the entry this split belongs to.
        /// </summary>
        private clsLancamento _Lancamento;
        private clsCentroCusto _CentroDeCusto;
        private clsPlanoContas _PlanoDeContas;
        private string _DescricaoInterna;
        private double _Valor;
        private bool _Sincronizado;

        public bool Sincronizado
        {
            set { _Sincronizado = value; }
            get { return _Sincronizado; }
        }
        public long IdDivisao
        {
            set { _IdDivisao = value; }
            get { return _IdDivisao; }
        }
        public clsLancamento Lancamento
        {
            set { _Lancamento = value; }
            get { return _Lancamento; }
        }
        /// <summary>
        /// Cost center and chart-of-accounts entry are held as object references, not ids.
        /// </summary>
        public clsCentroCusto CentroDeCusto
        {
            set { _CentroDeCusto = value; }
            get { return _CentroDeCusto; }
        }
        public clsPlanoContas PlanoDeContas
        {
            set { _PlanoDeContas = value; }
            get { return _PlanoDeContas; }
        }
        public string DescricaoInterna
        {
            set { _DescricaoInterna = value; }
            get { return _DescricaoInterna; }
        }
        public double Valor
        {
            set { _Valor = value; }
            get { return _Valor; }
        }

        /// <summary>
        /// Passes the whole object, including its Lancamento, CentroDeCusto and PlanoDeContas
        /// references, to clsConexao.
        /// </summary>
        public void Salvar() {
            clsConexao.SalvarDivisao(this);
        }

        /// <summary>
        /// Deleta objeto
        /// </summary>
        public void Deletar()
        {
            
        }
    }
}
