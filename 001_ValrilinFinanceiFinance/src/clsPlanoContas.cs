/*
 * Models one clsPlanoContas item with a type (Receita, Despesa or Transferencia), a parent item
 * Pai, a page and a position. Items are loaded once through clsConexao into a static list shared
 * by all callers. Lookups by id or description filter that in-memory list with LINQ, while
 * GetPlanoContasByNomeBD queries clsConexao directly. Salvar writes through clsConexao but leaves
 * the cached list as it was.
 */
using System;
using System.Collections.Generic;
using System.Linq;

namespace Valrilin.Finance.iFinance
{
    public class clsPlanoContas
    {
        #region "Variáveis"

        private long _IdItemPlanoContas;
        private string _Descricao;
        private clsPlanoContas _Pai;
        private eTipoPlanoContas _TipoPlanoContas;
        private int _Posicao;
        private int _Pagina;
        private string _Icone;

        /// <summary>
        /// Static cache used by every lookup here; null makes GetPlanosContas load it from
        /// clsConexao.
        /// </summary>
        public static List<clsPlanoContas> _ListaPlanoContas;


        #endregion

        #region "Propriedades"

        private bool _Sincronizado; public bool Sincronizado { get { return _Sincronizado; } set { _Sincronizado = value; } }
        public string Icone
        {
            get { return _Icone; }
            set { _Icone = value; }
        }
        public int Posicao
        {
            get { return _Posicao; }
            set { _Posicao = value; }
        }
        public int Pagina
        {
            get { return _Pagina; }
            set { _Pagina = value; }
        }
        public eTipoPlanoContas TipoPlanoContas
        {
            get { return _TipoPlanoContas; }
            set { _TipoPlanoContas = value; }
        }
        public long IdItemPlanoContas
        {
            get { return _IdItemPlanoContas; }
            set { _IdItemPlanoContas = value; }
        }
        public string Descricao
        {
            get { return _Descricao; }
            // Trimmed on set, so " Aluguel " is stored as "Aluguel"; assigning null throws here
            // because Trim is called on it.
            set { _Descricao = value.Trim(); }
        }
        public clsPlanoContas Pai
        {
            get { return _Pai; }
            set { _Pai = value; }
        }
        public enum eTipoPlanoContas
        {
            Receita,
            Despesa,
            Transferencia
        }
        #endregion

        public void Salvar()
        {
            clsConexao.SalvarPlanoContas(this);
        }
        public void Deletar()
        {
            //Não deve ser deletado o plano de contas
        }

        public static clsPlanoContas GetPlanoContasById(long IdPlanoContas)
        {
            IEnumerable<clsPlanoContas> ResultadoLinq;
            // The query is deferred, so it runs over the cached list once for Count and again for
            // ElementAt; if ids repeat, the first match in list order is returned.
            ResultadoLinq = (
                from objPlanoContas in GetPlanosContas()
                where objPlanoContas.IdItemPlanoContas == IdPlanoContas
                select objPlanoContas
                );
            if (ResultadoLinq == null || ResultadoLinq.Count() == 0)
            {
                return null;
            }
            else
            {
                return ResultadoLinq.ElementAt(0);
            }
        }
        public static clsPlanoContas GetPlanoContasByNome(string Nome)
        {
            IEnumerable<clsPlanoContas> ResultadoLinq;
            // Exact, case-sensitive comparison against the already trimmed Descricao, so a Nome
            // with surrounding spaces matches nothing and null is returned.
            ResultadoLinq = (
                from objPlanoContas in GetPlanosContas()
                where objPlanoContas.Descricao == Nome
                select objPlanoContas
                );
            if (ResultadoLinq == null || ResultadoLinq.Count() == 0)
            {
                return null;
            }
            else
            {
                return ResultadoLinq.ElementAt(0);
            }
        }

        /// <summary>
        /// Skips the cache and queries clsConexao, so it can find items saved after the static list
        /// was loaded.
        /// </summary>
        public static clsPlanoContas GetPlanoContasByNomeBD(string Nome)
        {
            return clsConexao.GetPlanoContasByNome(Nome);
        }
        public static List<clsPlanoContas> GetPlanosContas()
        {
            return GetPlanosContas(false);
        }
        /// <summary>
        /// Passing true clears the cache and forces a fresh load from clsConexao; otherwise the
        /// first loaded list keeps being returned.
        /// </summary>
        public static List<clsPlanoContas> GetPlanosContas(bool RecarregarLista)
        {
            if (RecarregarLista)
            {
                _ListaPlanoContas = null;
            }

            if (_ListaPlanoContas == null)
            {
                _ListaPlanoContas = clsConexao.GetPlanosContas();
            }
            return _ListaPlanoContas;
        }

        /// <summary>
        /// Text formatting is delegated to clsUtil, tagged with the PlanoDeContas object kind.
        /// </summary>
        public override string ToString()
        {
            return clsUtil.RetornaStringObjeto(this, clsUtil.eTipoObjeto.PlanoDeContas);
        }

    }
}
