/*
 * Advertises this machine for sync over Bonjour. The constructor binds a UDP socket to a
 * system-chosen port on any IPv4 interface and starts an asynchronous receive into an 8192-byte
 * buffer. It then registers that port under the current user name with service type
 * "_iFinanceSync._tcp", and events go to the given DNSSDEventManager. If registration throws, it
 * shows a message and calls Application.Exit. Dispose closes the socket and stops the service,
 * showing a message if stopping fails.
 */
using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Windows.Forms;
using Bonjour;
using System.Data.SQLite;

namespace Valrilin.Finance.iFinance
{
    internal class clsBonJour
    {
        private const int tamanhoBuffer = 8192;

        Socket objSocket;
        private delegate void ReadMessageCallback(string data);
        private ReadMessageCallback m_readMessageCallback;
        private byte[] arrayBytes = new byte[tamanhoBuffer];
        private DNSSDService m_registrar;
        DNSSDService m_service = new DNSSDService();

        public void Dispose()
        {
            objSocket.Close();
            try
            {
                m_service.Stop();
            }
            catch (Exception) {
                MessageBox.Show("Erro ao desregistrar o serviço do Bonjour neste computador.", "Erro");
            }

        }
        public clsBonJour(DNSSDEventManager objGerenciadorEventos)
        {
            m_readMessageCallback = new ReadMessageCallback(OnReadMessage);

            //Cria o Endpoint local em qualquer interface, com porta livre.
            IPEndPoint objLOCAL_END_POINT = new IPEndPoint(IPAddress.Any, 0);

            //Cria um socket do tipo DataGram para conexões IPV4.
            objSocket = new Socket(AddressFamily.InterNetwork, SocketType.Dgram, ProtocolType.Udp);

            //Faz o bind do endpoint local com o socket servidor.
            objSocket.Bind(objLOCAL_END_POINT);

            //Consulta a porta que o servidor socket está ouvindo.
            objLOCAL_END_POINT = (IPEndPoint)objSocket.LocalEndPoint;
            
            // The receive writes into arrayBytes and calls OnReadSocket, with this instance as
            // state, when data arrives.
            objSocket.BeginReceive(this.arrayBytes, 0, tamanhoBuffer, SocketFlags.None, new AsyncCallback(this.OnReadSocket), this);
          
            try
            {
                // Port 0 asked the system to choose, so the port advertised here is the one read
                // back from LocalEndPoint after Bind.
                m_registrar = m_service.Register(0, 0, /* interfaceIndex */
                        Environment.UserName, "_iFinanceSync._tcp" /* regType */, null /* domain */, null /* host */, (ushort)objLOCAL_END_POINT.Port, null, objGerenciadorEventos);
            }
            catch
            {
                MessageBox.Show("Serviço do Bonjour não está ativo neste computador.", "Erro");
                Application.Exit();
            }            
        }
        private void OnReadSocket(IAsyncResult ar)
        {
            
        }
        private void OnReadMessage(string msg)
        {
            
        }
    }    
}
