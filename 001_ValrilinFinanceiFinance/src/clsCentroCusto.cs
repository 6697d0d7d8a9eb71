/*
 * Represents a cost center that may point to a parent, forming a tree. Lookups use a static list
 * loaded from clsConexao on first use and reused until GetCentrosCusto(true) reloads it. ToString
 * renders the full path through clsUtil.RetornaStringObjeto, and Salvar hands the instance to
 * clsConexao.SalvarCentroCusto.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Valrilin.Finance.iFinance
{
    public class clsCentroCusto
    {
        private string _Descricao;
        private clsCentroCusto _Pai;
        private bool _Padrao;
        private long _IdCentroCusto;
        /// <summary>
        /// Shared cache; null means not loaded, so the next GetCentrosCusto call reads it from
        /// clsConexao.
        /// </summary>
        public static List<clsCentroCusto> _ListaCentroCusto;
        private bool _Sincronizado;

        public bool Sincronizado
        {
            set { _Sincronizado = value; }
            get { return _Sincronizado; }
        }
        public long IdCentroCusto
        {
            set { _IdCentroCusto = value; }
            get { return _IdCentroCusto; }
        }
        public string Descricao
        {
            // Stored trimmed, so the value must not be null.
            set { _Descricao = value.Trim(); }
            get { return _Descricao; }
        }
        public clsCentroCusto Pai
        {
            set { _Pai = value; }
            get { return _Pai; }
        }
        public bool Padrao
        {
            set { _Padrao = value; }
            get { return _Padrao; }
        }

        public void Salvar()
        {
            clsConexao.SalvarCentroCusto(this);
        }

        public void Deletar()
        {
            
        }
        public static clsCentroCusto GetCentroCustoById(long IdCentroCusto)
        {
            IEnumerable<clsCentroCusto> IEnum = GetCentrosCusto().Where(objCentroCusto => objCentroCusto.IdCentroCusto == IdCentroCusto);
            if (IEnum == null || IEnum.Count() == 0) return null;
            else return IEnum.ElementAt(0);
        }
        public static clsCentroCusto GetCentroCustoByNome(string Nome)
        {
            // Exact, case-sensitive match against the trimmed stored text, so "Luz " does not find
            // a center saved as "Luz". GetCentroCustoByNomeBD asks clsConexao instead.
            IEnumerable<clsCentroCusto> IEnum = GetCentrosCusto().Where(objCentroCusto => objCentroCusto.Descricao == Nome);
            if (IEnum == null || IEnum.Count() == 0) return null;
            else return IEnum.ElementAt(0);
        }
        public static clsCentroCusto GetCentroCustoByNomeBD(string Nome) {
            return clsConexao.GetCentroCustoByNome(Nome);
        
        }
        public static List<clsCentroCusto> GetCentrosCusto()
        {

            return GetCentrosCusto(false);

        }
        public static List<clsCentroCusto> GetCentrosCusto(bool RecarregarLista)
        {

            if (RecarregarLista) _ListaCentroCusto = null;
            if (_ListaCentroCusto == null) _ListaCentroCusto = clsConexao.GetCentrosCusto();
            return _ListaCentroCusto;

        }
        public override string ToString()
        {
            // Yields the ancestors' descriptions joined with "|", root first, e.g. "Casa|Luz" for
            // Luz under Casa.
            return clsUtil.RetornaStringObjeto(this, clsUtil.eTipoObjeto.CentroDeCusto);
        }
    }
}
