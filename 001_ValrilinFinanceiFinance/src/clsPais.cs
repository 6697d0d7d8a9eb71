/*
 * Represents a country and serves lookups from a static list loaded from clsConexao on first use
 * and kept until GetPaises(true) reloads it. Salvar hands the instance to clsConexao.SalvarPais.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Valrilin.Finance.iFinance
{
    public class clsPais
    {
        private long _IdPais;
        private string _Descricao;
        /// <summary>
        /// Shared cache; null means not loaded yet.
        /// </summary>
        public static List<clsPais> _ListaPais;
        private bool _Sincronizado;

        public bool Sincronizado
        {
            set { _Sincronizado = value; }
            get { return _Sincronizado; }
        }

        public long IdPais
        {
            set { _IdPais = value; }
            get { return _IdPais; }
        }
        public string Descricao
        {
            set { _Descricao = value; }
            get { return _Descricao; }
        }

        public void Salvar()
        {
            clsConexao.SalvarPais(this);
        }

        public void Deletar()
        {
            
        }
        public static clsPais GetPaisById(long IdPais)
        {
            // Returns the first country in list order with that id, or null when none matches.
            IEnumerable<clsPais> IEnum = GetPaises().Where(objPais => objPais.IdPais == IdPais);
            if (IEnum == null || IEnum.Count() == 0) return null;
            else return IEnum.ElementAt(0);
        }
        public static clsPais GetPaisByNome(string Nome)
        {
            // Exact, case-sensitive and untrimmed comparison, so "brasil" does not find "Brasil".
            IEnumerable<clsPais> IEnum = GetPaises().Where(objPais => objPais.Descricao == Nome);
            if (IEnum == null || IEnum.Count() == 0) return null;
            else return IEnum.ElementAt(0);
        }
        public static List<clsPais> GetPaises()
        {

            return GetPaises(false);

        }
        public static List<clsPais> GetPaises(bool RecarregarLista)
        {

            // Clearing first forces the next line to fetch again.
            if (RecarregarLista) _ListaPais = null;
            if (_ListaPais == null) _ListaPais = clsConexao.GetPaises();
            return _ListaPais;

        }
    }
}
