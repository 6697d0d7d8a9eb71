/*
 * Tests the file transfer of clsCliente and clsUtil over loopback TCP. A 20000-byte file must
 * arrive unchanged between two clients. A sender whose peer closes early must get false. A
 * receiver whose connection is reset mid-file must get false and leave the target file openable.
 */
using System;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Threading.Tasks;
using Xunit;

namespace Valrilin.Finance.iFinance.Tests
{
    public class ClienteTests
    {
        [Fact]
        public async Task ArquivoAtravessaOSocketDeUmClienteAoOutro()
        {
            string pasta = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(pasta);
            byte[] conteudo = new byte[20000];
            // The fixed seed 7 makes the 20000 bytes the same on every run.
            new Random(7).NextBytes(conteudo);
            File.WriteAllBytes(Path.Combine(pasta, "iFinance.zip"), conteudo);

            // Port 0 lets the system pick a free port, which is then read back from LocalEndpoint
            // for the connect.
            TcpListener ouvinte = new TcpListener(IPAddress.Loopback, 0);
            ouvinte.Start();
            // Accepting and receiving block, so the receiver runs on its own task while the sender
            // works on the test thread.
            Task recebe = Task.Run(() => new clsCliente(ouvinte.AcceptSocket()).ReceberArquivo(Path.Combine(pasta, "recebido.zip")));
            Socket envio = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
            envio.Connect(ouvinte.LocalEndpoint);

            Assert.True(new clsCliente(envio).EnviarArquivo(Path.Combine(pasta, "iFinance.zip")));
            // Awaiting the receiver raises any exception it hit before the two files are compared.
            await recebe;
            Assert.Equal(conteudo, File.ReadAllBytes(Path.Combine(pasta, "recebido.zip")));
        }

        [Fact]
        public void EnvioParaQuemInterrompeDaFalse()
        {
            string arquivo = Path.GetTempFileName();
            File.WriteAllText(arquivo, "dados");
            TcpListener ouvinte = new TcpListener(IPAddress.Loopback, 0);
            ouvinte.Start();
            Task interrompe = Task.Run(() =>
            {
                Socket par = ouvinte.AcceptSocket();
                // The peer reads 3 bytes and closes, so the sender's later writes fail and
                // EnviarArquivo has to report it.
                par.Receive(new byte[3]);
                par.Close();
            });
            Socket envio = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
            envio.Connect(ouvinte.LocalEndpoint);

            Assert.False(new clsCliente(envio).EnviarArquivo(arquivo));
        }

        [Fact]
        public void RecebimentoQueCaiDaFalseELiberaOArquivo()
        {
            string arquivo = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".zip");
            TcpListener ouvinte = new TcpListener(IPAddress.Loopback, 0);
            ouvinte.Start();
            Socket envio = new Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp);
            envio.Connect(ouvinte.LocalEndpoint);
            Socket recebe = ouvinte.AcceptSocket();

            // A header that promises 100 bytes, the first 4, then the connection is reset.
            envio.Send(System.Text.Encoding.ASCII.GetBytes("REC"));
            // Each pause lets the receiver take the previous piece in a separate read before the
            // next one is sent.
            Thread.Sleep(200);
            // Both integers go out in the machine's byte order through BitConverter, and the name
            // length 5 matches "a.zip".
            envio.Send(BitConverter.GetBytes(100).Concat(BitConverter.GetBytes(5)).Concat(System.Text.Encoding.ASCII.GetBytes("a.zip")).Concat(new byte[4]).ToArray());
            Thread.Sleep(200);
            // A linger time of 0 makes Close reset the connection instead of closing it
            // gracefully.
            envio.LingerState = new LingerOption(true, 0);
            envio.Close();

            Assert.False(clsUtil.ReceberArquivo(arquivo, recebe));
            // Opening with FileShare.None throws if ReceberArquivo still holds the file, and
            // FileMode.Open also requires that the file was created.
            File.Open(arquivo, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close();
        }
    }
}
