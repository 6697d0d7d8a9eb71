/*
 * Wraps one connected socket and hands file transfers over it to clsUtil, so callers only pass a
 * path; EnviarArquivo returns clsUtil's result, while ReceberArquivo always passes true as the
 * third argument.
 */
using System.Net.Sockets;

namespace Valrilin.Finance.iFinance
{
    public class clsCliente
    {
        private Socket _objSockServidor; public Socket ObjSockServidor { get { return _objSockServidor; } set { _objSockServidor = value; } }
        public clsCliente(Socket objSockServidor)
        {
            ObjSockServidor = objSockServidor;
        }
        public bool EnviarArquivo(string CaminhoArquivo)
        {
            return clsUtil.EnviarArquivo(CaminhoArquivo, ObjSockServidor);
        }
        public void ReceberArquivo(string CaminhoArquivo)
        {
            clsUtil.ReceberArquivo(CaminhoArquivo, ObjSockServidor, true);
        }
    }
}
