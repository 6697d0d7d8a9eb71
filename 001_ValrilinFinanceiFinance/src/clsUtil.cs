/*
 * Gathers static helpers. Key and hierarchy strings split levels on the '\x000E' character and
 * render them joined by "|"; other helpers zip and unzip through ZipForge, send or receive one
 * file over a connected socket, download and upload over HTTP, move or copy directory trees and
 * convert strings to bytes. The two socket methods are the two ends of one exchange. The sender
 * writes "REC", waits for any reply, then sends a header and the data. It then expects "SUCESSO",
 * which ReceberArquivo sends once all bytes are written.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Data;
using System.Data.SQLite;
using ComponentAce.Compression.ZipForge;
using System.Collections;
using System.Security.Cryptography;
using System.Net.Sockets;
using System.Net;
using System.Collections.Specialized;
namespace Valrilin.Finance.iFinance
{
    public static class clsUtil
    {
        /// <summary>
        /// Chunk size for socket sends and for the first block of a file; it also sets the receive
        /// buffer size.
        /// </summary>
        private static int tamanhoBuffer = 8192;
        /// <summary>
        /// Formata String para primary key
        /// </summary>
        /// <param name="S"></param>
        /// <returns></returns>
        public static string TChave(string S)
        {
            // Each listed punctuation mark becomes '@' and the result is cut to 40 characters,
            // e.g. "Conta.Corrente!" becomes "Conta@Corrente@". Shorter strings keep their length.
            S = S.Replace(".", "@").Replace("!", "@").Replace("?", "@").Replace("{", "@").Replace("}", "@").Replace("[", "@").Replace("]", "@").Replace("'", "@").Replace("`", "@").Replace("~", "@").Replace("^", "@");
            return S.Substring(0, S.Length > 40 ? 40 : S.Length);
        }
        /// <summary>
        /// Retorna Ultimo nível de PlanoContaEhCentroCusto não sintético
        /// </summary>
        /// <param name="S"></param>
        /// <returns></returns>
        public static string RetornaUltimoNivel(string S)
        {
            // Takes the text after the last '\x000E', trimmed, e.g. "Casa\x000E Luz" gives "Luz".
            // A string with no separator comes back whole, trimmed.
            return S.Split('\x000E').Last().Trim();

        }
        /// <summary>
        /// Retorna PlanoContaEhCentroCusto Pai de acordo com nome do filho
        /// </summary>
        /// <param name="S"></param>
        /// <param name="Filho"></param>
        /// <returns></returns>
        public static string RetornaPai(string S, string Filho)
        {
            // Levels are trimmed before the search so spacing around separators does not affect
            // it.
            string[] Niveis = S.Trim().Split(new char[] { '\x000E' });
            for (int i = 0; i < Niveis.Length; i++) Niveis[i] = Niveis[i].Trim();
            int I = Array.IndexOf(Niveis, Filho.Trim());
            if (I > 0) return Niveis[I - 1].Trim();
            else return null;

        }
        /// <summary>
        /// Tipos de Objeto que podem ser convertidos para String Completa 
        /// </summary>
        public enum eTipoObjeto
        {
            PlanoDeContas,
            CentroDeCusto
        }
        /// <summary>
        /// Retorna a representação de do objeto apuntado dessa maneira
        /// PlanoPai (se tiver) + "|" + PlanoAtual ou
        /// CentroPai + "|" + CentroAtual
        /// </summary>
        /// <param name="obj"></param>
        /// <param name="Tipo"></param>
        /// <returns></returns>
        public static string RetornaStringObjeto(object obj, eTipoObjeto Tipo)
        {
            string S;
            // Recurses up the Pai chain so ancestors come first, joined by "|". A center "Luz"
            // whose parent is "Casa", itself without parent, gives "Casa|Luz". The chain must end
            // at a null Pai, and obj must be of the type Tipo names or the cast throws.
            if (Tipo == eTipoObjeto.CentroDeCusto)
            {
                clsCentroCusto objCentroCusto = (clsCentroCusto)obj;
                S = objCentroCusto.Descricao;
                if (objCentroCusto.Pai != null)
                    S = RetornaStringObjeto(objCentroCusto.Pai, eTipoObjeto.CentroDeCusto) + "|" + S;
            }
            else
            {
                clsPlanoContas objPlanoContas = (clsPlanoContas)obj;
                S = objPlanoContas.Descricao;
                if (objPlanoContas.Pai != null)
                    S = RetornaStringObjeto(objPlanoContas.Pai, eTipoObjeto.PlanoDeContas) + "|" + S;
            }
            return S;

        }
        /// <summary>
        /// Descompacta arquivo zip para destino indicado
        /// </summary>
        /// <param name="ArquivoZip"></param>
        /// <param name="DirUnzip"></param>
        public static void UnZipFiles(string ArquivoZip, string DirUnzip, bool deleteZip)
        {
            ZipForge objZipForge = new ZipForge();
            objZipForge.FileName = ArquivoZip;
            objZipForge.OpenArchive(FileMode.Open);
            objZipForge.BaseDir = DirUnzip;
            try
            {
                // Extracts everything into BaseDir; the finally closes and disposes the archive
                // even if extraction throws.
                objZipForge.ExtractFiles("*");
            }
            finally
            {
                objZipForge.CloseArchive();
                objZipForge.Dispose();
            }
            // Reached only when extraction did not throw, so the zip is deleted only after a
            // complete run.
            if (deleteZip)
            {
                File.Delete(ArquivoZip);
            }
        }
        private static ArrayList GenerateFileList(string Dir)
        {
            ArrayList fils = new ArrayList();
            bool Empty = true;
            // Lists the files of Dir first. If Dir has no files and no subfolders, Dir itself is
            // added with a trailing "/" so an empty folder still gets an entry. The entries of
            // each subfolder then follow by recursion.
            foreach (string file in Directory.GetFiles(Dir)) // add all files in directory
            {
                fils.Add(file);
                Empty = false;
            }

            if (Empty)
            {
                if (Directory.GetDirectories(Dir).Length == 0) // if directory is completely empty, add it
                {
                    fils.Add(Dir + @"/"); // for empty dirs, include a trailing separator
                }
            }

            foreach (string dirs in Directory.GetDirectories(Dir)) // recursive
            {
                foreach (object obj in GenerateFileList(dirs))
                    fils.Add(obj);
            }
            return fils; // return file list

        }
        /// <summary>
        /// Compacta uma pasta em um arquvo .zip
        /// </summary>
        /// <param name="dirZip"></param>
        /// <param name="outputPathAndFile"></param>
        /// <param name="password"></param>
        public static void ZipFiles(string dirZip, string outputPathAndFile, string password)
        {
            ZipForge objZipForge = new ZipForge();
            objZipForge.FileName = outputPathAndFile;
            objZipForge.OpenArchive(FileMode.Create);
            objZipForge.Password = password;
            objZipForge.BaseDir = dirZip;
            // The mask is dirZip followed directly by "*", e.g. "C:\dados\" gives "C:\dados\*",
            // and BaseDir is that same folder.
            objZipForge.AddFiles(dirZip + @"*");
            objZipForge.CloseArchive();
            objZipForge.Dispose();
        }
        public static bool EnviarArquivo(string CaminhoArquivo, Socket ObjSockServidor)
        {
            BinaryReader br = null;
            try
            {
                // An empty path returns false before anything is opened or sent.
                if (CaminhoArquivo.Length == 0)
                {
                    return false;
                }
                FileInfo fi = new FileInfo(CaminhoArquivo);
                br = new BinaryReader(fi.OpenRead());

                string FileName;
                int bytesRead;
                byte[] buffer;
                // The first block holds the whole file when it fits in tamanhoBuffer, otherwise
                // its first 8192 bytes, and bytesRead starts at that size.
                if (fi.Length <= tamanhoBuffer)
                {
                    buffer = new byte[br.BaseStream.Length];
                    br.Read(buffer, 0, (int)br.BaseStream.Length);
                    bytesRead = (int)br.BaseStream.Length;
                }
                else
                {
                    buffer = new byte[tamanhoBuffer];
                    br.Read(buffer, 0, tamanhoBuffer);
                    bytesRead = tamanhoBuffer;
                }
                FileName = fi.Name;

                // Header layout: 4 bytes of file size, 4 bytes of name length, the ASCII name,
                // then the first block, all sent in one Send. ReceberArquivo reads these fields at
                // offsets 0, 4 and 8. Both ints use BitConverter's machine byte order.
                byte[] fileSize = BitConverter.GetBytes((int)br.BaseStream.Length); // get file size and store it in bytes
                byte[] fileNameSize = BitConverter.GetBytes(FileName.Length); // get filename length
                byte[] fileNameArray = Encoding.ASCII.GetBytes(FileName); // string get ascii code

                byte[] allData = new byte[8 + fileNameArray.Length + buffer.Length];

                fileSize.CopyTo(allData, 0);
                fileNameSize.CopyTo(allData, 4);
                fileNameArray.CopyTo(allData, 8);
                buffer.CopyTo(allData, 8 + fileNameArray.Length);

                // Handshake: "REC" goes first, and the reply is awaited but its content is not
                // checked.
                ObjSockServidor.Send(Encoding.ASCII.GetBytes("REC"));
                byte[] bufferResposta = new byte[tamanhoBuffer];
                ObjSockServidor.Receive(bufferResposta);

                ObjSockServidor.Send(allData);
                // Sends the rest in 8192-byte blocks and a shorter final block. A 20000-byte file
                // goes out as 8192 bytes with the header, then 8192 (bytesRead 16384), then 3616,
                // since 16384 + 8192 exceeds 20000.
                while (bytesRead < br.BaseStream.Length)
                {
                    if (bytesRead + tamanhoBuffer <= br.BaseStream.Length)
                    {
                        br.Read(buffer, 0, tamanhoBuffer);
                        bytesRead += tamanhoBuffer;
                        ObjSockServidor.Send(buffer);
                    }
                    else
                    {
                        byte[] newbyte = new byte[(int)br.BaseStream.Length - bytesRead];
                        br.Read(newbyte, 0, (int)br.BaseStream.Length - bytesRead);
                        bytesRead = (int)br.BaseStream.Length;
                        ObjSockServidor.Send(newbyte);
                    }
                }

                br.Close();

                byte[] buffer1 = new byte[256];
                int bytesReceived = ObjSockServidor.Receive(buffer1);
                string sucesso = Encoding.ASCII.GetString(buffer1, 0, bytesReceived);
                // Success needs exactly "SUCESSO" within a single Receive; any other reply returns
                // false.
                if (sucesso == "SUCESSO")//Cliente informa que recebeu tudo OK.
                {
                    return true;
                }
                else
                {
                    return false;
                }

            }
            catch (SocketException)
            {
                // Only socket errors are turned into false; a file that cannot be opened or read
                // throws to the caller.
                if (br != null) br.Close();
                return false;
            }
        }
        
        public static bool ReceberArquivo(string CaminhoSalvar,Socket ObjSockServidor)
        {
            // Waits for the sender without first sending "ENV".
            return ReceberArquivo(CaminhoSalvar, ObjSockServidor, false);
        }
        public static bool ReceberArquivo(string CaminhoSalvar,Socket ObjSockServidor,bool SolicitarEnvio)
        {
            BinaryWriter brm = null;
            string FileName = "";
            try
            {
                // With SolicitarEnvio the peer is asked to start sending before the handshake is
                // read.
                if (SolicitarEnvio) ObjSockServidor.Send(Encoding.ASCII.GetBytes("ENV"));

                byte[] clientData = new byte[tamanhoBuffer];
                // The 3-byte first message is read alone, so a header that arrives with it stays for
                // the next read; a shorter one returns false.
                int receivedBytesLen = ObjSockServidor.Receive(clientData, 3, SocketFlags.None);
                if (receivedBytesLen == 3)
                {
                    receivedBytesLen = ObjSockServidor.Receive(clientData);
                    // The header must hold both ints, and the declared name length must fit in
                    // what arrived; negative values are refused.
                    if (receivedBytesLen < 8) return false;
                    int fileSize = BitConverter.ToInt32(clientData, 0);
                    int fileNameLen = BitConverter.ToInt32(clientData, 4);
                    if (fileSize < 0 || fileNameLen < 0 || fileNameLen > receivedBytesLen - 8) return false;
                    FileName = Encoding.ASCII.GetString(clientData, 8, fileNameLen);

                    // Example: name "a.db" gives a 12-byte header, so if 8204 bytes arrived, 8192
                    // of them are file data and are written at once.
                    int bytesread = 8 + fileNameLen;

                    int bytesReceived = receivedBytesLen - bytesread; //number of bytes inside clientData that are part of the actual file
                    List<byte> datalist = new List<byte>();

                    // Dropping the header shortens clientData, so later reads take at most 8192
                    // minus the header length per call.
                    datalist.AddRange(clientData);
                    datalist.RemoveRange(0, bytesread);
                    clientData = datalist.ToArray();

                    // An existing file at the target is deleted, so Append mode writes from an
                    // empty file.
                    if (File.Exists(CaminhoSalvar)) File.Delete(CaminhoSalvar);
                    brm = new BinaryWriter(File.Open(CaminhoSalvar, FileMode.Append));

                    brm.Write(clientData, 0, bytesReceived);
                    while (bytesReceived < fileSize)
                    {
                        receivedBytesLen = ObjSockServidor.Receive(clientData);
                        // A zero-byte read means the peer closed before fileSize was reached; the
                        // partial file stays on disk and false is returned.
                        if (receivedBytesLen <= 0)
                        {
                            brm.Close();
                            return false;
                        }
                        brm.Write(clientData, 0, receivedBytesLen);
                        bytesReceived = bytesReceived + receivedBytesLen;

                        Console.WriteLine("Dado recebido {0}", bytesReceived);
                    }

                    brm.Close();
                    Console.WriteLine("Dados foram enviados completamente.\n\n");
                    byte[] buffer = Encoding.ASCII.GetBytes("SUCESSO");
                    // Tells the sender all bytes arrived, which is what EnviarArquivo waits for.
                    ObjSockServidor.Send(buffer);
                    return true;
                }
                else
                    return false;
            }
            catch (SocketException)
            {
                if (brm != null) brm.Close();
                return false;
            }
        }
        /// <summary>
        /// Any failure, network or file, prints the message to the console and returns false
        /// instead of throwing.
        /// </summary>
        public static bool DownloadArquivo(string URL, string CaminhoSalvar) {
            WebClient webClient = new WebClient();
            try
            {
                webClient.DownloadFile(URL, CaminhoSalvar);
                return true;
            }
            catch (Exception Ex)
            {
                Console.Write(Ex.Message);
                return false;
            }
        }
        ///<summary>
        ///Move um diretorio para outro local
        ///</summary>
        ///<param name="strSourceDir">Pasta de origem</param>
        ///<param name="strDestDir">Pasta de destino</param>
        public static void MoveDirectory(string strSourceDir, string strDestDir, bool bDelSource)
        {
            // A missing source makes the call do nothing.
            if (Directory.Exists(strSourceDir))
            {
                //Verifica se é da mesma unidade de disco pra redirecionar se deve mover ou copiar
                if (bDelSource && Directory.GetDirectoryRoot(strSourceDir) == Directory.GetDirectoryRoot(strDestDir))
                {
                    // Moving is used only when the source is to be removed and both paths share a
                    // root: "C:\a" to "C:\b" moves, while "C:\a" to "D:\b" copies and then
                    // deletes.
                    Directory.Move(strSourceDir, strDestDir);
                }
                else
                {
                    //copia todos arquivos da origem para o destino
                    try
                    {
                        // The source is deleted only after the whole copy succeeded; a failure
                        // leaves it in place and the exception goes to the caller.
                        CopyDirectory(new DirectoryInfo(strSourceDir), new DirectoryInfo(strDestDir));
                        //deleta o diretório de origem se assim for definido pelo parametro
                        if (bDelSource) Directory.Delete(strSourceDir, true);
                    }
                    catch (Exception e)
                    {
                        throw e;
                    }
                }
            }
        }

        private static void CopyDirectory(DirectoryInfo diSourceDir, DirectoryInfo diDestDir)
        {
            // Creates the target folder, copies the files of this level, then recurses into each
            // subfolder under a folder of the same name. CopyTo without overwrite throws when a
            // target file already exists.
            if (!diDestDir.Exists) diDestDir.Create();

            FileInfo[] fiArray = diSourceDir.GetFiles();
            foreach (FileInfo fi in fiArray)
                fi.CopyTo(Path.Combine(diDestDir.FullName, fi.Name));

            DirectoryInfo[] diArr = diSourceDir.GetDirectories();
            foreach (DirectoryInfo di in diArr)
                CopyDirectory(di, new DirectoryInfo(Path.Combine(diDestDir.FullName, di.Name)));
        }
        /// <summary>
        /// Enviar arquivo via Post.
        /// </summary>
        /// <param name="Campos"></param>
        /// <param name="URL"></param>
        /// <param name="Arquivo"></param>
        /// <param name="CampoUpload"></param>
        /// <returns></returns>
        public static bool UploadArquivo(NameValueCollection Campos, string URL, string Arquivo, string CampoUpload) { 
            try
            {
                // Returns true when PostFile throws nothing; any exception is printed to the
                // console and turns into false.
                Upload.PostFile(new Uri(URL), Campos, Arquivo, null, CampoUpload,null,null);
                return true;
            }
            catch (Exception Ex)
            {
                Console.Write(Ex.Message);
                return false;
            }
        }
        /// <summary>
        /// Convert string to byte array
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public static byte[] StrToByteArray(string str)
        {
            // UTF-8 without a byte-order mark, so "é" yields 2 bytes.
            System.Text.UTF8Encoding encoding = new System.Text.UTF8Encoding();
            return encoding.GetBytes(str);
        }
        /// <summary>
        /// Converte uma string em Big Endian
        /// </summary>
        /// <param name="str"></param>
        /// <returns></returns>
        public static byte[] StrToBigEndian(string str)
        {
            Encoding unicode = Encoding.Unicode;
            Encoding bigEndian = Encoding.BigEndianUnicode;

            // Convert string to byte array in little-endian Unicode format
            byte[] unicodeBytes = unicode.GetBytes(str);

            // Perform conversion of bytes
            byte[] bigEndianBytes = Encoding.Convert(unicode, bigEndian, unicodeBytes);
            // The result is UTF-16 big-endian with no byte-order mark, e.g. "A" gives 0x00 0x41.
            return bigEndianBytes;
        }
    }
}
