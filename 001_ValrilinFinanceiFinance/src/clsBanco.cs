/*
 * Represents a bank record and answers lookups from a static list that clsConexao fills on first
 * use and that is kept until GetBancos(true) asks for a reload. GetBancoById and GetBancoByNome
 * search that cached list, while GetBancoByNomeBD and GetProximaIdBanco go to clsConexao on every
 * call. Salvar passes the instance to clsConexao.SalvarBanco.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Valrilin.Finance.iFinance
{
    public class clsBanco
    {
        private long _IdBanco;
        private string _NomeBanco;
        private string _CodigoBanco;
        private bool _Sincronizado;
        /// <summary>
        /// Shared cache behind every lookup below; null means not loaded yet, so the next GetBancos
        /// call fetches it from clsConexao.
        /// </summary>
        public static List<clsBanco> _ListaBancos;

        public bool Sincronizado
        {
            set { _Sincronizado = value; }
            get { return _Sincronizado; }
        }
        public string CodigoBanco
        {
            set { _CodigoBanco = value; }
            get { return _CodigoBanco; }
        }
        public long IdBanco
        {
            set { _IdBanco = value; }
            get { return _IdBanco; }
        }

        public string NomeBanco
        {
            set { _NomeBanco = value; }
            get
            {
                // Maps stored names to short display names, ignoring case: "CEF" or "caixa
                // econômica federal" both read as "Caixa". Any other name comes back as stored, so
                // a name must be set before reading.
                if (_NomeBanco.Equals("Citibank N.A.", StringComparison.InvariantCultureIgnoreCase))
                    return "Citibank";
                else if (_NomeBanco.Equals("CEF", StringComparison.InvariantCultureIgnoreCase) || _NomeBanco.Equals("Caixa Econômica Federal", StringComparison.InvariantCultureIgnoreCase))
                    return "Caixa";
                else if (_NomeBanco.Equals("Itau", StringComparison.InvariantCultureIgnoreCase))
                    return "Itaú";
                else if (_NomeBanco.Equals("Santanderbrasil", StringComparison.InvariantCultureIgnoreCase))
                    return "Santander";
                else return _NomeBanco;
            }
        }

        public void Salvar()
        {
            clsConexao.SalvarBanco(this);
        }

        public void Deletar()
        {
            
        }
        public static clsBanco GetBancoById(long IdBanco)
        {
            IEnumerable<clsBanco> IEnum = GetBancos().Where(objBanco => objBanco.IdBanco == IdBanco);
            if (IEnum == null || IEnum.Count() == 0) return null;
            else return IEnum.ElementAt(0);
        }
        public static clsBanco GetBancoByNome(string Nome)
        {
            // Compares the display name, trimmed and upper-cased on both sides, so a search for "
            // caixa " finds a bank stored as "CEF". The first match in list order wins.
            IEnumerable<clsBanco> IEnum = GetBancos().Where(objBanco => objBanco.NomeBanco.Trim().ToUpper() == Nome.Trim().ToUpper());
            if (IEnum == null || IEnum.Count() == 0) return null;
            else return IEnum.ElementAt(0);
        }
        public static clsBanco GetBancoByNomeBD(string Nome)
        {
            return clsConexao.GetBancoByNome(Nome);            
        }
        public static List<clsBanco> GetBancos() {

            return GetBancos(false);

        }
        public static List<clsBanco> GetBancos(bool RecarregarLista)
        {

            // Clearing first makes the next line fetch a fresh list.
            if (RecarregarLista) _ListaBancos = null;
            if (_ListaBancos == null) _ListaBancos = clsConexao.GetBancos();
            return _ListaBancos;

        }
        public static long GetProximaIdBanco()
        {
            return clsConexao.GetProximaIdBanco();
        }
    }
}
