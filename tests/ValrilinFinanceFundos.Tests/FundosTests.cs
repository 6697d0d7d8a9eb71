/*
 * Tests how clsFundos imports daily fund quotes. The quotes are fetched from a local HTTP server
 * and written into per-fund tables in a SQLite CADINFUN.MDB. ServidorFundos is the class fixture:
 * its constructor sets the culture, points the address setting at a python3 server rooted at a
 * temp folder, and polls until the port accepts connections. PublicarDia then writes a day's XML
 * and zips it into that folder, and Executar and Consultar each open their own connection to the
 * data file per call. Each test creates its tables, publishes days, calls ImportarFundos and
 * checks the returned messages and the stored rows.
 */
using System;
using System.Data.SQLite;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Net.Sockets;
using System.Threading;
using ICSharpCode.SharpZipLib.Zip;
using Xunit;

namespace Valrilin.Finance.Fundos.Tests
{
    /// <summary>
    /// The fund-data server stand-in (python3 -m http.server) on this machine, where the
    /// EnderecoFundos setting points, serving a folder of yyyyMMdd.zip files; and a data folder
    /// with CADINFUN.MDB. Shared by the tests, since clsConexao keeps its first connection.
    /// </summary>
    public sealed class ServidorFundos : IDisposable
    {
        /// <summary>
        /// A Guid in each folder name keeps the folders of separate fixture instances and runs
        /// apart; neither folder is deleted on Dispose.
        /// </summary>
        public readonly string Zips = Path.Combine(Path.GetTempPath(), "fundos-zips-" + Guid.NewGuid().ToString("N"));
        public readonly string Dados = Path.Combine(Path.GetTempPath(), "fundos-dados-" + Guid.NewGuid().ToString("N"));
        private readonly Process _servidor;

        public ServidorFundos()
        {
            // Sets the culture both for the running thread and as the default for threads that
            // have no culture of their own. This matches the comma decimals of the published
            // quotes, such as "1,25".
            CultureInfo.DefaultThreadCurrentCulture = Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");
            // The address is changed in memory only, and its port must stay equal to the 18765 the
            // server is started on below.
            Properties.Settings.Default["EnderecoFundos"] = "http://127.0.0.1:18765/";
            Directory.CreateDirectory(Zips);
            Directory.CreateDirectory(Dados);
            _servidor = Process.Start(new ProcessStartInfo("python3", "-m http.server 18765 --bind 127.0.0.1 --directory " + Zips) { UseShellExecute = false, RedirectStandardError = true, RedirectStandardOutput = true });
            // Polls up to 100 times at 100 ms, about ten seconds, and returns on the first
            // connection accepted. If none is accepted, the constructor still finishes and the
            // tests fail later when the import tries to download.
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    new TcpClient("127.0.0.1", 18765).Close();
                    return;
                }
                catch (SocketException)
                {
                    Thread.Sleep(100);
                }
            }
        }

        /// <summary>A day's zip holding yyyyMd.xml with one quote per fund, as the CVM publishes them.</summary>
        public void PublicarDia(DateTime dia, params string[] cnpjCota)
        {
            // DT_REFER and each DT_COMPTC carry the same day in yyyy-MM-dd form, and VL_TOTAL is
            // fixed at 1000,00.
            string xml = "<ROOT><CABECALHO><DT_REFER>" + dia.ToString("yyyy-MM-dd") + "</DT_REFER></CABECALHO><INFORMES>";
            // cnpjCota alternates CNPJ and quote, read in pairs at i and i+1, so its length must
            // be even. For example "11.111.111/0001-11", "1,25", "33.333.333/0001-33", "7,5" gives
            // two INFORME_DIARIO elements.
            for (int i = 0; i < cnpjCota.Length; i += 2)
                xml += "<INFORME_DIARIO><CNPJ_FDO>" + cnpjCota[i] + "</CNPJ_FDO><DT_COMPTC>" + dia.ToString("yyyy-MM-dd") + "</DT_COMPTC><VL_TOTAL>1000,00</VL_TOTAL><VL_QUOTA>" + cnpjCota[i + 1] + "</VL_QUOTA></INFORME_DIARIO>";
            string pasta = Path.Combine(Zips, "xml");
            Directory.CreateDirectory(pasta);
            // The XML name uses yyyyMd without zero padding, so 1 December 2026 gives 2026121.xml,
            // while the zip gets the padded 20261201.zip.
            File.WriteAllText(Path.Combine(pasta, dia.ToString("yyyyMd") + ".xml"), xml + "</INFORMES></ROOT>");
            // The regular expression filter puts only this day's XML in the zip, because the xml
            // folder keeps the files of earlier days; the false argument turns off recursion.
            new FastZip().CreateZip(Path.Combine(Zips, dia.ToString("yyyyMMdd") + ".zip"), pasta, false, dia.ToString("yyyyMd") + @"\.xml$");
        }

        public void Executar(string sql)
        {
            // SQLite creates CADINFUN.MDB on the first open if it is missing.
            using (SQLiteConnection conexao = new SQLiteConnection("Data Source=" + Path.Combine(Dados, "CADINFUN.MDB")))
            {
                conexao.Open();
                new SQLiteCommand(sql, conexao).ExecuteNonQuery();
            }
        }

        public object Consultar(string sql)
        {
            using (SQLiteConnection conexao = new SQLiteConnection("Data Source=" + Path.Combine(Dados, "CADINFUN.MDB")))
            {
                conexao.Open();
                // ExecuteScalar returns the first column of the first row boxed, which is a double
                // for VALIND and a long for count(*). That is why the tests compare with 1.25 and
                // 2L.
                return new SQLiteCommand(sql, conexao).ExecuteScalar();
            }
        }

        public void Dispose()
        {
            // Only the server process is stopped; the temp folders stay on disk.
            _servidor.Kill();
        }
    }

    /// <summary>
    /// xUnit creates one ServidorFundos before the first test of this class, hands it to every test
    /// and disposes it after the last one.
    /// </summary>
    public class FundosTests : IClassFixture<ServidorFundos>
    {
        private readonly ServidorFundos servidor;

        public FundosTests(ServidorFundos servidor)
        {
            this.servidor = servidor;
        }

        [Fact]
        public void ImportaCotasDosFundosListadosEAvisaDiaQueFalta()
        {
            // FUNDO_A starts with 9.99 on 1 December, so the later count of 2 shows that the
            // import replaced that row instead of adding a second one.
            servidor.Executar(@"create table FUNDO_A (DATIND DATETIME, VALIND DOUBLE); create table FUNDO_B (DATIND DATETIME, VALIND DOUBLE);
                                insert into FUNDO_A values ('2026-12-01 00:00:00', 9.99);");
            // On 1 December, fund 33 is published but not in the list, so it must be ignored. On 2
            // December, fund 22 appears for the first time.
            servidor.PublicarDia(new DateTime(2026, 12, 1), "11.111.111/0001-11", "1,25", "33.333.333/0001-33", "7,5");
            servidor.PublicarDia(new DateTime(2026, 12, 2), "11.111.111/0001-11", "1,26", "22.222.222/0001-22", "2,5");
            // The CNPJ and table arrays pair by index, so 11 goes to FUNDO_A and 22 to FUNDO_B.
            // Nothing is published for the third date, 3 December.
            clsFundos fundos = new clsFundos(servidor.Dados, new[] { "11.111.111/0001-11", "22.222.222/0001-22" }, new[] { "FUNDO_A", "FUNDO_B" },
                new[] { new DateTime(2026, 12, 1), new DateTime(2026, 12, 2), new DateTime(2026, 12, 3) });

            string[] erros = fundos.ImportarFundos();

            // The only message is the missing file of 3 December; fund 22's absence from the 1
            // December file produces none.
            Assert.Equal(new[] { "A CVM não possui o arquivo de dados para o dia 03/12/2026." }, erros);
            Assert.Equal(1.25, servidor.Consultar("select VALIND from FUNDO_A where DATIND = '2026-12-01 00:00:00'"));
            Assert.Equal(1.26, servidor.Consultar("select VALIND from FUNDO_A where DATIND = '2026-12-02 00:00:00'"));
            Assert.Equal(2L, servidor.Consultar("select count(*) from FUNDO_A"));
            Assert.Equal(2.5, servidor.Consultar("select VALIND from FUNDO_B where DATIND = '2026-12-02 00:00:00'"));
            Assert.Equal(1L, servidor.Consultar("select count(*) from FUNDO_B"));
        }

        [Fact]
        public void RecusaParametrosQueFaltamETabelaInvalida()
        {
            servidor.Executar("create table FUNDO_C (DATIND DATETIME, VALIND DOUBLE);");
            // Only DirDados is set, so the CNPJ, table and date lists stay unset and the parameter
            // message is expected.
            clsFundos semListas = new clsFundos { DirDados = servidor.Dados };
            Assert.Equal(new[] { "Parametros incorretos para a funcao" }, semListas.ImportarFundos());

            // A file is published for 2 November so that the table name is the only thing left
            // that can fail.
            servidor.PublicarDia(new DateTime(2026, 11, 2), "11.111.111/0001-11", "1,25");
            clsFundos tabelaInvalida = new clsFundos { DirDados = servidor.Dados };
            tabelaInvalida.DefineListaCnpj(new[] { "11.111.111/0001-11" });
            // The name closes the bracket and appends a second statement, and it must be rejected
            // before any SQL runs.
            tabelaInvalida.DefineListaContas(new[] { "FUNDO_C]; drop table FUNDO_C; --" });
            // The date is passed as text in dd/MM/yyyy form, as pt-BR reads it.
            tabelaInvalida.DefineListaDatas(new[] { "02/11/2026" });
            Assert.Equal(new[] { "Nome de tabela inválido: FUNDO_C]; drop table FUNDO_C; --" }, tabelaInvalida.ImportarFundos());
            // FUNDO_C still exists and is empty, so the drop did not run and nothing was inserted.
            Assert.Equal(0L, servidor.Consultar("select count(*) from FUNDO_C"));
        }
    }
}
