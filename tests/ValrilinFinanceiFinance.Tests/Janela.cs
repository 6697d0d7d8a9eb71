using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Runtime.CompilerServices;
using System.Runtime.ExceptionServices;
using System.Threading;
using System.Windows.Forms;
using Xunit;

namespace Valrilin.Finance.iFinance.Tests
{
    /// <summary>
    /// Runs window code on one thread of its own, as the finance program's UI thread, and waits on
    /// it while pumping its messages. One thread for every test, as in the program: Mono's Windows
    /// Forms posts events to the first thread that had a window.
    /// </summary>
    public static class Janela
    {
        private static readonly BlockingCollection<Action> Fila = new BlockingCollection<Action>();

        static Janela()
        {
            Thread ui = new Thread(() =>
            {
                foreach (Action teste in Fila.GetConsumingEnumerable()) teste();
            });
            ui.IsBackground = true;
            ui.SetApartmentState(ApartmentState.STA);
            ui.Start();
        }

        public static void Rodar(Action teste)
        {
            ExceptionDispatchInfo falha = null;
            using (ManualResetEventSlim feito = new ManualResetEventSlim())
            {
                Fila.Add(() =>
                {
                    try { teste(); }
                    catch (Exception ex) { falha = ExceptionDispatchInfo.Capture(ex); }
                    finally { feito.Set(); }
                });
                feito.Wait();
            }
            if (falha != null) falha.Throw();
        }

        public static T Controle<T>(Form janela, string nome) where T : Control
        {
            return (T)janela.Controls.Find(nome, true).Single();
        }

        public static void Esperar(Func<bool> condicao, [CallerLineNumber] int linha = 0)
        {
            DateTime limite = DateTime.Now.AddSeconds(30);
            while (!condicao() && DateTime.Now < limite)
            {
                Application.DoEvents();
                Thread.Sleep(20);
            }
            Assert.True(condicao(), "Esperou em vão pela condição da linha " + linha);
        }

        public static int PortaLivre()
        {
            TcpListener ouvinte = new TcpListener(IPAddress.Loopback, 0);
            ouvinte.Start();
            int porta = ((IPEndPoint)ouvinte.LocalEndpoint).Port;
            ouvinte.Stop();
            return porta;
        }
    }

    /// <summary>
    /// Closes each message box as soon as it shows, on whichever thread shows it, and keeps its caption.
    /// </summary>
    public sealed class Mensagens : IDisposable
    {
        public readonly List<string> Titulos = new List<string>();
        private readonly System.Windows.Forms.Timer _relogio = new System.Windows.Forms.Timer { Interval = 100 };

        public Mensagens()
        {
            _relogio.Tick += (s, e) =>
            {
                foreach (Form caixa in Application.OpenForms.Cast<Form>().Where(f => f.GetType().Name == "MessageBoxForm" && f.Visible).ToList())
                {
                    Titulos.Add(caixa.Text);
                    caixa.BeginInvoke((MethodInvoker)caixa.Close);
                }
            };
            _relogio.Start();
        }

        public void Dispose()
        {
            _relogio.Dispose();
        }
    }
}
