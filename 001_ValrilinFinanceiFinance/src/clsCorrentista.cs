/*
 * Account-holder record of name and id; GetCorrentistas queries clsConexao on every call without
 * caching, and ToString shows the name.
 */
using System.Collections.Generic;
namespace Valrilin.Finance.iFinance
{
    public class clsCorrentista
    {
        public string NomeCorrentista { get; set; }
        public long IdCorrentista { get; set; }

        public static List<clsCorrentista> GetCorrentistas()
        {
            return clsConexao.GetCorrentistas();
        }
        public override string ToString()
        {
            return this.NomeCorrentista;
        }
    }
}
