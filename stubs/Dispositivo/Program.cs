// Stand-in for the phone app's sync web server. The phone is a device and is not rebuilt here:
// this plain program only serves a folder the way the sync expects it. It listens on 127.0.0.1 at
// the port it is given and announces itself as _iFinanceWebSync._tcp (host localhost) through the
// Bonjour stand-in while it runs.
//   GET  /files/iFinanceSync.zip  the folder zipped (iFinance.sqlite is made from the shipped
//                                 schema when the folder has none)
//   POST /files                   multipart form; the zip in field "newfile" is unpacked into the folder
// Usage: Dispositivo.exe <port> <folder> [device name]
namespace Dispositivo
{
    using System;
    using System.Data.SQLite;
    using System.IO;
    using System.Net;
    using System.Text;
    using Bonjour;
    using ICSharpCode.SharpZipLib.Zip;

    public static class Program
    {
        public static void Main(string[] args)
        {
            int porta = int.Parse(args[0]);
            string pasta = Path.GetFullPath(args[1]);
            string nome = args.Length > 2 ? args[2] : "iPhone";
            Directory.CreateDirectory(pasta);

            HttpListener ouvinte = new HttpListener();
            ouvinte.Prefixes.Add("http://127.0.0.1:" + porta + "/");
            ouvinte.Start();
            new DNSSDService().Register(0, 0, nome, "_iFinanceWebSync._tcp", null, "localhost", (ushort)porta, null, new DNSSDEventManager());
            Console.WriteLine("Dispositivo \"" + nome + "\" em http://127.0.0.1:" + porta + "/ servindo " + pasta);

            while (true)
            {
                HttpListenerContext contexto = ouvinte.GetContext();
                try
                {
                    Atender(contexto.Request, contexto.Response, pasta);
                }
                catch (Exception ex)
                {
                    Console.WriteLine(ex);
                    contexto.Response.StatusCode = 500;
                }
                contexto.Response.Close();
            }
        }

        private static void Atender(HttpListenerRequest pedido, HttpListenerResponse resposta, string pasta)
        {
            Console.WriteLine(pedido.HttpMethod + " " + pedido.Url.AbsolutePath);
            if (pedido.HttpMethod == "GET" && pedido.Url.AbsolutePath == "/files/iFinanceSync.zip")
            {
                string banco = Path.Combine(pasta, "iFinance.sqlite");
                if (!File.Exists(banco))
                {
                    using (SQLiteConnection conexao = new SQLiteConnection("Data Source=" + banco))
                    {
                        conexao.Open();
                        new SQLiteCommand(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "iFinance.sql")), conexao).ExecuteNonQuery();
                    }
                }
                MemoryStream zip = new MemoryStream();
                new FastZip().CreateZip(zip, pasta, true, "", "", true);
                resposta.ContentType = "application/zip";
                resposta.OutputStream.Write(zip.ToArray(), 0, (int)zip.Length);
            }
            else if (pedido.HttpMethod == "POST" && pedido.Url.AbsolutePath == "/files")
            {
                MemoryStream corpo = new MemoryStream();
                pedido.InputStream.CopyTo(corpo);
                byte[] arquivo = Campo(corpo.ToArray(), pedido.ContentType.Substring(pedido.ContentType.IndexOf("boundary=") + 9), "newfile");
                if (arquivo == null)
                {
                    resposta.StatusCode = 400;
                    return;
                }
                new FastZip().ExtractZip(new MemoryStream(arquivo), pasta, FastZip.Overwrite.Always, null, null, null, true, true, false);
            }
            else
            {
                resposta.StatusCode = 404;
            }
        }

        // The content of the multipart field with this name, or null.
        private static byte[] Campo(byte[] corpo, string boundary, string nome)
        {
            Encoding latin1 = Encoding.GetEncoding(28591);
            foreach (string parte in latin1.GetString(corpo).Split(new[] { "--" + boundary.Trim('"') }, StringSplitOptions.None))
            {
                int fimCabecalho = parte.IndexOf("\r\n\r\n");
                if (fimCabecalho < 0 || !parte.Substring(0, fimCabecalho).Contains("name=\"" + nome + "\"")) continue;
                return latin1.GetBytes(parte.Substring(fimCabecalho + 4, parte.Length - fimCabecalho - 6));
            }
            return null;
        }
    }
}
