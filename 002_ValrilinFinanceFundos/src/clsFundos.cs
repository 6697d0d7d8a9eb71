/*
 * Downloads daily fund archives, extracts the XML inside and writes the values of selected funds
 * into tables of an Access database. ImportarFundos walks the dates in parallel batches; each date
 * is downloaded, unpacked and filtered by the CNPJ list, and each match is saved into the table at
 * the same position in ListaContas. All workers share ListaErros, which they lock, and the single
 * connection from clsConexao, which saves use one at a time. Errors are collected instead of
 * thrown and returned at the end.
 */
namespace Valrilin.Finance.Fundos
{
    using ICSharpCode.SharpZipLib.Core;
    using ICSharpCode.SharpZipLib.Zip;
    using Valrilin.Finance.Fundos.Properties;
    using System;
    using System.Collections.Generic;
    using System.Data;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Runtime.CompilerServices;
    using System.Threading.Tasks;

    public class clsFundos
    {
        /// <summary>
        /// Collects messages from every date; worker threads lock it before adding, and
        /// ImportarFundos returns its contents.
        /// </summary>
        private List<string> _ListaErros = new List<string>();
        private List<DateTime> _ListaDatas;
        private List<string> _ListaCnpj;
        /// <summary>
        /// Parallel to ListaCnpj: the table named at index k receives the values for the CNPJ at
        /// index k.
        /// </summary>
        private List<string> _ListaContas;
        private string _DirDados;


        public List<string> ListaErros
        {
            get { return _ListaErros; }
            set { _ListaErros = value; }
        }

        public List<DateTime> ListaDatas
        {
            get { return _ListaDatas; }
            set { _ListaDatas = value; }
        }

        public string DirDados
        {
            get { return _DirDados; }
            set { _DirDados = value; }
        }

        public List<string> ListaCnpj
        {
            get { return _ListaCnpj; }
            set { _ListaCnpj = value; }
        }

        public List<string> ListaContas
        {
            get { return _ListaContas; }
            set { _ListaContas = value; }
        }

        public void DefineListaCnpj(string[] ListaCnpj)
        {
            this.ListaCnpj = ListaCnpj.ToList();
        }

        public void DefineListaContas(string[] ListaContas)
        {
            this.ListaContas = ListaContas.ToList();
        }

        public void DefineListaDatas(string[] ListaDatas)
        {
            this.ListaDatas = new List<DateTime>();
            foreach (string data in ListaDatas)
            {
                // DateTime.Parse uses the current culture, so the same text can give different
                // dates under different regional settings.
                this.ListaDatas.Add(DateTime.Parse(data));
            }
        }

        public clsFundos() { }

        public clsFundos(string DirDados, string[] ListaCnpj, string[] ListaContas, DateTime[] ListaDatas)
        {
            this.DirDados = DirDados;
            this.ListaCnpj = ListaCnpj.ToList();
            this.ListaContas = ListaContas.ToList();
            this.ListaDatas = ListaDatas.ToList();
        }

        public string[] ImportarFundos()
        {
            //Teste de Integridade de Objetos nulos
            if (ListaCnpj == null || ListaContas == null || ListaDatas == null || DirDados == null)
            {
                // Nothing is imported in this case and the message is returned to the caller.
                ListaErros.Add("Parametros incorretos para a funcao");
            }
            else
            {
                // Dates run in batches of at most eight, each finishing before the next starts;
                // with 20 dates the ranges are 0-7, 8-15 and then 16-19, as Parallel.For excludes
                // its upper bound.
                for (int i = 0; i < ListaDatas.Count; i = i + 8)
                {
                    if (i + 8 > ListaDatas.Count)
                    {
                        Parallel.For(i, ListaDatas.Count, ObtemFundos);
                    }
                    else
                    {
                        Parallel.For(i, i + 8, ObtemFundos);
                    }
                }
            }

            try
            {
                // The call reopens a closed shared connection before closing it, so the database
                // is left closed after each import; a null connection ends in the catch below.
                if (clsConexao.GetConexaoFundos(new DirectoryInfo(DirDados).FullName + "\\CADINFUN.MDB").State == ConnectionState.Open)
                {
                    clsConexao.GetConexaoFundos(new DirectoryInfo(DirDados).FullName + "\\CADINFUN.MDB").Close();
                }
            }
            catch (Exception)
            {
                ListaErros.Add("Erro ao finalizar conexão com o banco de dados.");
            }

            // Callers get null when nothing went wrong, otherwise a copy of every message
            // collected.
            if (ListaErros.Count > 0)
            {
                string[] ArrayErros = new string[ListaErros.Count];
                for (int i = 0; i < ListaErros.Count; i++)
                {
                    ArrayErros[i] = ListaErros[i];
                }
                return ArrayErros;
            }
            else
            {
                return null;
            }

        }

        private void ObtemFundos(int i)
        {
            // Parallel.For passes the list index, which is mapped to its date here.
            ObtemFundos(ListaDatas[i]);
        }

        private void ObtemFundos(object o)
        {
            // Same mapping for an index arriving as an object; its text form is parsed back to an
            // int.
            ObtemFundos(ListaDatas[Int32.Parse(o.ToString())]);
        }

        private void ObtemFundos(DateTime DataReferencia)
        {
            if (Download(DataReferencia))
            {
                ProcessarArquivo(DataReferencia);
            }
        }

        private void ProcessarArquivo(DateTime DataReferencia)
        {
            DataSet Arquivo;

            try
            {
                Arquivo = new DataSet();
                FileInfo fi = new FileInfo(new DirectoryInfo(DirDados).FullName + "\\" + DataReferencia.ToString("yyyyMMdd") + ".zip");

                // An older XML for this date is removed first, so a stale file is not read and the
                // rename below does not collide with it.
                if (File.Exists(new DirectoryInfo(DirDados).FullName + "\\" + DataReferencia.ToString("yyyyMMdd") + ".xml"))
                {
                    File.Delete(new DirectoryInfo(DirDados).FullName + "\\" + DataReferencia.ToString("yyyyMMdd") + ".xml");
                }

                clsZip.Decompress(fi.FullName, "", DirDados);

                // The archive may hold the file named without zero padding; for 5 March 2021
                // "202135.xml" is renamed to "20210305.xml".
                if (File.Exists(new DirectoryInfo(DirDados).FullName + "\\" + DataReferencia.ToString("yyyyMd") + ".xml"))
                {
                    System.IO.File.Move(new DirectoryInfo(DirDados).FullName + "\\" + DataReferencia.ToString("yyyyMd") + ".xml", new DirectoryInfo(DirDados).FullName + "\\" + DataReferencia.ToString("yyyyMMdd") + ".xml");
                }

                Arquivo.ReadXml(new DirectoryInfo(DirDados).FullName + "\\" + DataReferencia.ToString("yyyyMMdd") + ".xml");

                // Only a file read into exactly three tables is treated as holding data, and the
                // fund rows are taken from the third.
                if (Arquivo.Tables.Count == 3)
                {
                    // Column 0 is matched against the CNPJ list, column 1 parsed as the date and
                    // column 3 as the value; with duplicate CNPJs IndexOf picks the first account.
                    // A parse or index failure stops the remaining rows of this date and is
                    // recorded below.
                    foreach (DataRow dr in Arquivo.Tables[2].Rows.Cast<DataRow>().Where(dr => ListaCnpj.Contains(dr[0].ToString())))
                    {
                        SalvarFundos(ListaContas[ListaCnpj.IndexOf(dr[0].ToString())], Double.Parse(dr[3].ToString()), DateTime.Parse(dr[1].ToString()));
                    }
                }
                else
                {
                    lock (ListaErros) ListaErros.Add("O arquivo da data " + DataReferencia.ToString("dd/MM/yyyy") + " enviado pela CVM, não possui dados.");
                }
            }
            catch (Exception err)
            {
                lock (ListaErros) ListaErros.Add(err.Message);
            }

        }

        // The parallel dates share one connection, so one save at a time.
        [MethodImpl(MethodImplOptions.Synchronized)]
        private void SalvarFundos(string TabelaConta, double ValorFundo, DateTime DataFundo)
        {
            try
            {
                // The table name is placed inside brackets in the SQL text, so a name containing
                // ']' is rejected and recorded instead of run.
                if (TabelaConta != null && TabelaConta.IndexOf(']') >= 0)
                {
                    lock (ListaErros) ListaErros.Add("Nome de tabela inválido: " + TabelaConta);
                    return;
                }

                var conexao = clsConexao.GetConexaoFundos(new DirectoryInfo(DirDados).FullName + "\\CADINFUN.MDB");
                // When no connection could be opened nothing is saved and no message is added.
                if (conexao != null)
                {
                    var command = conexao.CreateCommand();
                    // Deleting the row for the date before inserting keeps a single value per
                    // date, so rerunning an import replaces earlier values.
                    command.CommandText = @"delete from [" + TabelaConta + "] where DATIND = @dataFundo";
                    var parameter = command.CreateParameter();
                    parameter.ParameterName = "@dataFundo";
                    parameter.Value = DataFundo;
                    command.Parameters.Add(parameter);
                    command.ExecuteNonQuery();
                    command.Dispose();

                    command = conexao.CreateCommand();
                    // OLE DB binds parameters by position, not by name, so they must be added in
                    // the order their placeholders appear.
                    command.CommandText = @"insert into [" + TabelaConta + "] (DATIND, VALIND) VALUES (@dataFundo, @valorFundo)";
                    parameter = command.CreateParameter();
                    parameter.ParameterName = "@dataFundo";
                    parameter.Value = DataFundo;
                    command.Parameters.Add(parameter);
                    parameter = command.CreateParameter();
                    parameter.ParameterName = "@valorFundo";
                    parameter.Value = ValorFundo;
                    command.Parameters.Add(parameter);
                    command.ExecuteNonQuery();
                    command.Dispose();
                }
            }
            catch (Exception err)
            {
                lock (ListaErros) ListaErros.Add("Erro ao salvar dados no banco de dados: " + err.Message);
            }
        }

        public bool Download(DateTime DataReferencia)
        {
            string ArqLocal;
            string ArqOrigem;
            bool OverWriteExisting = true;

            ArqLocal = new DirectoryInfo(DirDados).FullName + "\\" + DataReferencia.ToString("yyyyMMdd") + ".zip";
            // The remote address is the configured EnderecoFundos prefix followed by the date,
            // e.g. "20210305.zip" for 5 March 2021.
            ArqOrigem = Settings.Default.EnderecoFundos + DataReferencia.ToString("yyyyMMdd") + ".zip";

            try
            {
                // An existing local zip for the date is deleted before the new download.
                if (System.IO.File.Exists(ArqLocal))
                {
                    if (OverWriteExisting)
                    {
                        System.IO.File.Delete(ArqLocal);
                    }
                    else
                    {
                        return false;
                    }
                }

                using (WebClient myWebClient = new WebClient())
                {
                    myWebClient.DownloadFile(ArqOrigem, ArqLocal);
                }
                return true;
            }
            catch (Exception err)
            {
                // A missing file is recognised by "404" in the exception text and reported as no
                // data for that day; any other error keeps its own message, and false stops
                // processing of the date.
                if (err.Message.Contains("404"))
                {
                    lock (ListaErros) ListaErros.Add("A CVM não possui o arquivo de dados para o dia " + DataReferencia.ToString("dd/MM/yyyy") + ".");
                }
                else
                {
                    lock (ListaErros) ListaErros.Add("Erro ao efetuar download para data " + DataReferencia.ToString("dd/MM/yyyy") + ": " + err.Message);
                }
                return false;
            }
        }
    }
}
