/*
 * UI tests of frmPrincipal, opened through clsGerenciador.AbrirFormulario. Each test runs on
 * Janela's shared UI thread with its own Bancos. Device discovery uses Bonjour registrations and
 * Dispositivo.exe processes under _iFinanceWebSync._tcp, and the tests wait through
 * Janela.Esperar, which pumps messages until the list changes. Other tests cover the enterprise
 * account holder list, the message for a database that fails to open, sync without an IP, a device
 * that never answers, and a full sync with an in-process Dispositivo. Mensagens closes each
 * message box and records its caption for the assertions.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using System.Windows.Forms;
using Bonjour;
using Xunit;

namespace Valrilin.Finance.iFinance.Tests
{
    public class JanelaTests
    {
        [Fact]
        public void ListaDispositivosAnunciadosEPreencheIpEPortaDoSelecionado()
        {
            Janela.Rodar(() =>
            {
                using (Bancos bancos = new Bancos())
                {
                    // A random suffix keeps this name apart from other services announced on the
                    // network.
                    string nome = "iPhone " + Guid.NewGuid().ToString("N").Substring(0, 6);
                    DNSSDService servico = new DNSSDService();
                    // This registration names host localhost and port 18123, and it is the one
                    // expected in the list.
                    DNSSDService dispositivo = servico.Register(0, 0, nome, "_iFinanceWebSync._tcp", null, "localhost", 18123, null, new DNSSDEventManager());
                    // The "pc_" copy has no host and port 18124, and the test requires it never to
                    // be listed.
                    servico.Register(0, 0, "pc_" + nome, "_iFinanceWebSync._tcp", null, null, 18124, null, new DNSSDEventManager());

                    clsGerenciador gerenciador = new clsGerenciador();
                    gerenciador.AbrirFormulario(bancos.Finance, "teste", false);
                    Form janela = gerenciador.ObjPrincipal;
                    ListBox lista = Janela.Controle<ListBox>(janela, "lbDispositivos");
                    // List items are PeerData, and only their Name is compared.
                    Func<string[]> nomes = () => lista.Items.Cast<PeerData>().Select(p => p.Name).ToArray();

                    // Discovery results arrive asynchronously, so Esperar pumps messages until the
                    // name shows up or 30 seconds pass.
                    Janela.Esperar(() => nomes().Contains(nome));
                    Assert.DoesNotContain("pc_" + nome, nomes());

                    lista.SelectedItem = lista.Items.Cast<PeerData>().Single(p => p.Name == nome);
                    Janela.Esperar(() => Janela.Controle<TextBox>(janela, "txtIP").Text == "127.0.0.1" && Janela.Controle<TextBox>(janela, "txtPorta").Text == "18123");

                    // Stopping the registration must remove the item from the list.
                    dispositivo.Stop();
                    Janela.Esperar(() => !nomes().Contains(nome));
                    janela.Close();
                    servico.Stop();
                }
            });
        }

        [Fact]
        public void DispositivoQueTerminaSaiDaListaEOOutroFica()
        {
            Janela.Rodar(() =>
            {
                using (Bancos bancos = new Bancos())
                {
                    string sufixo = Guid.NewGuid().ToString("N").Substring(0, 6);
                    // Tablet A's port is kept so its selection can later be checked against
                    // txtPorta.
                    int porta = Janela.PortaLivre();
                    // Dispositivo.exe gets the port, a data folder under Pasta and the name, with
                    // the last two quoted because the names contain spaces.
                    Func<string, int, Process> iniciar = (nome, p) => Process.Start(new ProcessStartInfo(
                        Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Dispositivo.exe"),
                        p + " \"" + bancos.Pasta + "/" + nome + "\" \"" + nome + "\"") { UseShellExecute = false });
                    Process tabletA = iniciar("Tablet A " + sufixo, porta), tabletB = iniciar("Tablet B " + sufixo, Janela.PortaLivre());
                    try
                    {
                        clsGerenciador gerenciador = new clsGerenciador();
                        gerenciador.AbrirFormulario(bancos.Finance, "teste", false);
                        Form janela = gerenciador.ObjPrincipal;
                        ListBox lista = Janela.Controle<ListBox>(janela, "lbDispositivos");
                        // Only names ending in this run's suffix are counted, so other devices on
                        // the network do not change the counts.
                        Func<string[]> nomes = () => lista.Items.Cast<PeerData>().Select(p => p.Name).Where(n => n.EndsWith(sufixo)).ToArray();
                        Janela.Esperar(() => nomes().Length == 2);

                        // Killing Tablet B must remove only its item once its announcement goes
                        // away.
                        tabletB.Kill();
                        Janela.Esperar(() => nomes().Length == 1);

                        Assert.Equal(new[] { "Tablet A " + sufixo }, nomes());
                        lista.SelectedItem = lista.Items.Cast<PeerData>().Single(p => p.Name == "Tablet A " + sufixo);
                        Janela.Esperar(() => Janela.Controle<TextBox>(janela, "txtPorta").Text == porta.ToString());
                        Assert.Equal("127.0.0.1", Janela.Controle<TextBox>(janela, "txtIP").Text);
                        janela.Close();
                    }
                    finally
                    {
                        // Runs even after a failed assertion and kills any tablet still running.
                        foreach (Process tablet in new[] { tabletA, tabletB }) if (!tablet.HasExited) tablet.Kill();
                    }
                }
            });
        }

        [Fact]
        public void ModoEnterpriseListaOsCorrentistas()
        {
            Janela.Rodar(() =>
            {
                using (Bancos bancos = new Bancos())
                {
                    clsGerenciador gerenciador = new clsGerenciador();
                    // With true as the last argument, the holder combo must be visible, list Maria
                    // and José, select the first and report holder 7.
                    gerenciador.AbrirFormulario(bancos.Finance, "teste", true);
                    ComboBox correntistas = Janela.Controle<ComboBox>(gerenciador.ObjPrincipal, "cboCorrentista");

                    Assert.True(correntistas.Visible);
                    Assert.Equal(new[] { "Maria", "José" }, correntistas.Items.Cast<clsCorrentista>().Select(c => c.NomeCorrentista));
                    Assert.Equal(0, correntistas.SelectedIndex);
                    Assert.Equal(7, gerenciador.ObjPrincipal.GetCorrentista().IdCorrentista);
                    gerenciador.ObjPrincipal.Close();

                    // A database with no account holders still opens, with the list empty.
                    Bancos.Executar(bancos.Finance, "delete from Classes");
                    gerenciador = new clsGerenciador();
                    gerenciador.AbrirFormulario(bancos.Finance, "teste", true);
                    Assert.Empty(Janela.Controle<ComboBox>(gerenciador.ObjPrincipal, "cboCorrentista").Items);
                    Assert.Null(gerenciador.ObjPrincipal.GetCorrentista());
                    gerenciador.ObjPrincipal.Close();
                }
            });
        }

        [Fact]
        public void BancoQueNaoAbreAvisaOErro()
        {
            Janela.Rodar(() =>
            {
                using (Bancos bancos = new Bancos())
                using (Mensagens mensagens = new Mensagens())
                {
                    clsGerenciador gerenciador = new clsGerenciador();
                    // The file does not exist, yet AbrirFormulario returns a window and exactly
                    // one message box with this caption is shown.
                    gerenciador.AbrirFormulario(bancos.Pasta + "/NaoExiste.mdb", "teste", false);
                    Assert.Equal(new[] { "Erro ao Conectar no Banco de Dados" }, mensagens.Titulos);
                    gerenciador.ObjPrincipal.Close();
                }
            });
        }

        [Fact]
        public void SincronizarSemIpAvisaENaoComeca()
        {
            Janela.Rodar(() =>
            {
                using (Bancos bancos = new Bancos())
                using (Mensagens mensagens = new Mensagens())
                {
                    clsGerenciador gerenciador = new clsGerenciador();
                    gerenciador.AbrirFormulario(bancos.Finance, "teste", false);
                    Form janela = gerenciador.ObjPrincipal;

                    // txtIP is empty, so the click must show one "Erro" box and leave the status
                    // at Aguardando.
                    Janela.Controle<Button>(janela, "btnSincronizar").PerformClick();

                    Assert.Equal(new[] { "Erro" }, mensagens.Titulos);
                    Assert.Equal(frmPrincipal.eStatus.Aguardando, gerenciador.ObjPrincipal.StatusImportacao);
                    Assert.Equal("Aguardando início...", Janela.Controle<Label>(janela, "lblAcaoAtual").Text);
                    janela.Close();
                }
            });
        }

        [Fact]
        public void JanelaFicaAbertaEnquantoSincronizaEAvisaQuemNaoResponde()
        {
            Janela.Rodar(() =>
            {
                using (Bancos bancos = new Bancos())
                using (Mensagens mensagens = new Mensagens())
                {
                    // A device that takes the connection and never answers, until it goes away.
                    TcpListener mudo = new TcpListener(IPAddress.Loopback, 0);
                    // The listener never calls Accept, so the window's connection waits in its
                    // backlog without an answer.
                    mudo.Start();
                    clsGerenciador gerenciador = new clsGerenciador();
                    gerenciador.AbrirFormulario(bancos.Finance, "teste", false);
                    Form janela = gerenciador.ObjPrincipal;
                    Janela.Controle<TextBox>(janela, "txtIP").Text = "127.0.0.1";
                    Janela.Controle<TextBox>(janela, "txtPorta").Text = ((IPEndPoint)mudo.LocalEndpoint).Port.ToString();

                    Janela.Controle<Button>(janela, "btnSincronizar").PerformClick();
                    // Pending turns true once the window's sync has connected.
                    Janela.Esperar(() => mudo.Pending());
                    janela.Close();
                    // Closing while the sync is running must leave the window open.
                    Assert.False(janela.IsDisposed);

                    // Stopping the listener drops the waiting connection, so the sync must end
                    // with status Erro and one "Erro" box. Only then does the second Close dispose
                    // the window.
                    mudo.Stop();
                    Janela.Esperar(() => gerenciador.ObjPrincipal.StatusImportacao == frmPrincipal.eStatus.Erro);
                    Janela.Esperar(() => mensagens.Titulos.Count == 1);
                    Assert.Equal(new[] { "Erro" }, mensagens.Titulos);
                    janela.Close();
                    Assert.True(janela.IsDisposed);
                }
            });
        }

        [Fact]
        public void SincronizaComODispositivoPelaJanela()
        {
            Janela.Rodar(() =>
            {
                using (Bancos bancos = new Bancos())
                using (Mensagens mensagens = new Mensagens())
                {
                    Bancos.Executar(bancos.IFinance, @"insert into Lancamento (IdConta, Descricao, Valor, Sincronizado, Data, DataEntrada)
                        values (1, 'Mercado', -30, 0, '2026-12-05 00:00:00', '2026-12-05 10:00:00');");
                    int porta = Janela.PortaLivre();
                    // The device runs in-process on a background thread, serving the phone
                    // database in Pasta/iFinance under the name "iPhone <port>".
                    new Thread(() => Dispositivo.Program.Main(new[] { porta.ToString(), bancos.Pasta + "/iFinance", "iPhone " + porta })) { IsBackground = true }.Start();
                    clsGerenciador gerenciador = new clsGerenciador();
                    gerenciador.AbrirFormulario(bancos.Finance, "teste", false);
                    Form janela = gerenciador.ObjPrincipal;
                    Janela.Controle<TextBox>(janela, "txtIP").Text = "127.0.0.1";
                    Janela.Controle<TextBox>(janela, "txtPorta").Text = porta.ToString();
                    // A start date of 1 December puts both Padaria (1 December) and Mercado (5
                    // December) inside the period.
                    gerenciador.ObjPrincipal.dtpInicio.Value = new DateTime(2026, 12, 1);

                    Janela.Controle<Button>(janela, "btnSincronizar").PerformClick();
                    // A successful sync closes the window itself, so the test waits for disposal
                    // and then expects one "Sucesso" box.
                    Janela.Esperar(() => janela.IsDisposed);

                    Assert.Equal(new[] { "Sucesso" }, mensagens.Titulos);
                    Assert.Equal(new[] { "Conta CaixaCaixaCarteira" }, gerenciador.ArrayContas());
                    Assert.Equal(30.0, Bancos.Consultar(bancos.Finance, "select [Débito] from [Conta CaixaCaixaCarteira] where [Descrição] = 'Mercado'"));
                    Assert.Equal(-12.5, Bancos.Consultar(bancos.IFinance, "select Valor from Lancamento where Descricao = 'Padaria'"));
                    // After the refill, Padaria and Mercado are the two rows flagged as
                    // synchronized.
                    Assert.Equal(2L, Bancos.Consultar(bancos.IFinance, "select count(*) from Lancamento where Sincronizado"));
                }
            });
        }
    }
}
