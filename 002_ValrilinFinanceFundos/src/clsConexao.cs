/*
 * Keeps one shared OLE DB connection to a Jet database and returns it open, reopening it whenever
 * it is found closed. The path is read only when the connection is first built; later calls reuse
 * that object whatever path they pass.
 */
namespace Valrilin.Finance.Fundos
{
    using System.Data.OleDb;
    using System.Runtime.CompilerServices;

    class clsConexao
    {
        static OleDbConnection _objConFundos = null;

        static OleDbConnection ObjConFundos
        {
            get { return _objConFundos; }
            set { _objConFundos = value; }
        }

        [MethodImpl(MethodImplOptions.Synchronized)]
        public static OleDbConnection GetConexaoFundos(string CaminhoBD)
        {
            try
            {
                if (ObjConFundos == null)
                {
                    ObjConFundos = new OleDbConnection(@"Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" + CaminhoBD + ";Mode=Share Deny None;");
                }

                if (ObjConFundos.State != System.Data.ConnectionState.Open)
                {
                    ObjConFundos.Open();
                    return ObjConFundos;
                }
                else
                {
                    return ObjConFundos;
                }
            }
            catch (System.Exception)
            {
                // Any failure to build or open the connection yields null instead of an exception,
                // so callers must check the result.
                return null;
            }
        }
    }
}
