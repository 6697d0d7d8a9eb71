// Stand-in for Apple's Bonjour DNS-SD COM library, which cannot be had here. Services are
// registered and found between the processes of this machine through a registry folder that
// every process reads and writes: no multicast, no traffic at all. A registration lasts until it
// is stopped or its process ends. Events are raised on the thread that created the event manager.
namespace Bonjour
{
    using System;
    using System.Collections.Generic;
    using System.Diagnostics;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Net.Sockets;
    using System.Threading;

    /// <summary>
    /// No flags are defined in this stub, and every event reports flags as 0, unlike Bonjour, which
    /// defines and reports DNS-SD flags.
    /// </summary>
    public enum DNSSDFlags
    {
    }

    public enum DNSSDRRType
    {
        kDNSSDType_A = 1
    }

    public enum DNSSDRRClass
    {
        kDNSSDClass_IN = 1
    }

    public enum DNSSDError
    {
        kDNSSDError_NoSuchName = -65538
    }

    public class TXTRecord
    {
    }

    public delegate void _IDNSSDEvents_ServiceRegisteredEventHandler(DNSSDService service, DNSSDFlags flags, string name, string regtype, string domain);
    public delegate void _IDNSSDEvents_ServiceFoundEventHandler(DNSSDService browser, DNSSDFlags flags, uint ifIndex, string serviceName, string regtype, string domain);
    public delegate void _IDNSSDEvents_ServiceLostEventHandler(DNSSDService browser, DNSSDFlags flags, uint ifIndex, string serviceName, string regtype, string domain);
    public delegate void _IDNSSDEvents_ServiceResolvedEventHandler(DNSSDService service, DNSSDFlags flags, uint ifIndex, string fullname, string hostname, ushort port, TXTRecord record);
    public delegate void _IDNSSDEvents_QueryRecordAnsweredEventHandler(DNSSDService service, DNSSDFlags flags, uint ifIndex, string fullname, DNSSDRRType rrtype, DNSSDRRClass rrclass, object rdata, uint ttl);
    public delegate void _IDNSSDEvents_OperationFailedEventHandler(DNSSDService service, DNSSDError error);

    public class DNSSDEventManager
    {
        private readonly SynchronizationContext _contexto = SynchronizationContext.Current;

        public event _IDNSSDEvents_ServiceRegisteredEventHandler ServiceRegistered;
        public event _IDNSSDEvents_ServiceFoundEventHandler ServiceFound;
        public event _IDNSSDEvents_ServiceLostEventHandler ServiceLost;
        public event _IDNSSDEvents_ServiceResolvedEventHandler ServiceResolved;
        public event _IDNSSDEvents_QueryRecordAnsweredEventHandler QueryRecordAnswered;
        public event _IDNSSDEvents_OperationFailedEventHandler OperationFailed;

        private void Disparar(Action evento)
        {
            if (_contexto == null)
            {
                evento();
                return;
            }
            try
            {
                _contexto.Post(estado => evento(), null);
            }
            catch (InvalidOperationException)
            {
                // The thread that created the manager has no message loop any more.
            }
        }

        internal void Registrado(DNSSDService s, string nome, string tipo) { Disparar(() => { if (ServiceRegistered != null) ServiceRegistered(s, 0, nome, tipo, "local."); }); }
        internal void Encontrado(DNSSDService s, uint ifIndex, string nome, string tipo) { Disparar(() => { if (ServiceFound != null) ServiceFound(s, 0, ifIndex, nome, tipo, "local."); }); }
        internal void Perdido(DNSSDService s, uint ifIndex, string nome, string tipo) { Disparar(() => { if (ServiceLost != null) ServiceLost(s, 0, ifIndex, nome, tipo, "local."); }); }
        /// <summary>
        /// The TXT record is always null in this stub, where Bonjour passes the resolved service's
        /// TXT record.
        /// </summary>
        internal void Resolvido(DNSSDService s, uint ifIndex, string nomeCompleto, string host, ushort porta) { Disparar(() => { if (ServiceResolved != null) ServiceResolved(s, 0, ifIndex, nomeCompleto, host, porta, null); }); }
        /// <summary>
        /// The TTL is fixed at 120 here, unlike Bonjour, which passes the record's own TTL.
        /// </summary>
        internal void Respondido(DNSSDService s, uint ifIndex, string nome, DNSSDRRType tipo, DNSSDRRClass classe, byte[] dados) { Disparar(() => { if (QueryRecordAnswered != null) QueryRecordAnswered(s, 0, ifIndex, nome, tipo, classe, dados, 120); }); }
        internal void Falhou(DNSSDService s, DNSSDError erro) { Disparar(() => { if (OperationFailed != null) OperationFailed(s, erro); }); }
    }

    public class DNSSDService
    {
        private static readonly string Pasta = Path.Combine(Path.GetTempPath(), "dnssd-stand-in");
        private readonly List<DNSSDService> _operacoes = new List<DNSSDService>();
        private string _registro;
        private Timer _busca;

        /// <summary>
        /// Here the flags, interface, domain and TXT record are ignored, and the service is written
        /// to the shared folder instead of being announced on the network; a second registration of
        /// the same name and type overwrites the first.
        /// </summary>
        public DNSSDService Register(DNSSDFlags flags, uint ifIndex, string name, string regtype, string domain, string host, ushort port, TXTRecord record, DNSSDEventManager eventManager)
        {
            DNSSDService operacao = Nova();
            Directory.CreateDirectory(Pasta);
            operacao._registro = Path.Combine(Pasta, Uri.EscapeDataString(name + "." + regtype));
            File.WriteAllLines(operacao._registro, new[] { name, regtype, host ?? "localhost", port.ToString(), Process.GetCurrentProcess().Id.ToString() });
            eventManager.Registrado(operacao, name, regtype);
            return operacao;
        }

        public DNSSDService Browse(DNSSDFlags flags, uint ifIndex, string regtype, string domain, DNSSDEventManager eventManager)
        {
            DNSSDService operacao = Nova();
            HashSet<string> vistos = new HashSet<string>();
            // Browsing polls the shared folder every 250 ms in this stub, where Bonjour listens
            // for network announcements.
            operacao._busca = new Timer(estado =>
            {
                lock (vistos)
                {
                    HashSet<string> atuais = new HashSet<string>(Servicos().Where(s => s[1] == regtype).Select(s => s[0]));
                    foreach (string nome in atuais.Except(vistos)) eventManager.Encontrado(operacao, ifIndex, nome, regtype);
                    foreach (string nome in vistos.Except(atuais)) eventManager.Perdido(operacao, ifIndex, nome, regtype);
                    vistos.Clear();
                    vistos.UnionWith(atuais);
                }
            }, null, 0, 250);
            return operacao;
        }

        public DNSSDService Resolve(DNSSDFlags flags, uint ifIndex, string serviceName, string regtype, string domain, DNSSDEventManager eventManager)
        {
            DNSSDService operacao = Nova();
            string[] servico = Servicos().FirstOrDefault(s => s[0] == serviceName && s[1] == regtype);
            if (servico == null)
                eventManager.Falhou(operacao, DNSSDError.kDNSSDError_NoSuchName);
            else
                eventManager.Resolvido(operacao, ifIndex, serviceName + "." + regtype + ".local.", servico[2], ushort.Parse(servico[3]));
            return operacao;
        }

        public DNSSDService QueryRecord(DNSSDFlags flags, uint ifIndex, string fullname, DNSSDRRType rrtype, DNSSDRRClass rrclass, DNSSDEventManager eventManager)
        {
            DNSSDService operacao = Nova();
            IPAddress endereco = null;
            try
            {
                // Only A queries are answered here, through the system resolver rather than
                // multicast DNS; other record types fail.
                endereco = Dns.GetHostAddresses(fullname.TrimEnd('.')).FirstOrDefault(a => a.AddressFamily == AddressFamily.InterNetwork);
            }
            catch (SocketException)
            {
            }
            if (rrtype != DNSSDRRType.kDNSSDType_A || endereco == null)
                eventManager.Falhou(operacao, DNSSDError.kDNSSDError_NoSuchName);
            else
                eventManager.Respondido(operacao, ifIndex, fullname, rrtype, rrclass, endereco.GetAddressBytes());
            return operacao;
        }

        /// <summary>
        /// Ends this operation and every operation started from it.
        /// </summary>
        public void Stop()
        {
            if (_busca != null) _busca.Dispose();
            if (_registro != null) File.Delete(_registro);
            foreach (DNSSDService operacao in _operacoes) operacao.Stop();
            _operacoes.Clear();
        }

        private DNSSDService Nova()
        {
            DNSSDService operacao = new DNSSDService();
            _operacoes.Add(operacao);
            return operacao;
        }

        // Each live registration: name, type, host, port, process id. Those of ended processes are dropped.
        private static IEnumerable<string[]> Servicos()
        {
            List<string[]> servicos = new List<string[]>();
            foreach (string arquivo in Directory.Exists(Pasta) ? Directory.GetFiles(Pasta) : new string[0])
            {
                try
                {
                    string[] linhas = File.ReadAllLines(arquivo);
                    if (linhas.Length < 5) continue;
                    bool vivo;
                    try
                    {
                        // Mono hands back the handle it already holds for the id and tells an ended
                        // process only once asked whether it has exited.
                        using (Process processo = Process.GetProcessById(int.Parse(linhas[4])))
                            vivo = !processo.HasExited;
                    }
                    catch (ArgumentException)
                    {
                        vivo = false;
                    }
                    if (vivo)
                        servicos.Add(linhas);
                    else
                        File.Delete(arquivo);
                }
                catch (IOException)
                {
                }
            }
            return servicos;
        }
    }

    public class DNSSDServiceClass : DNSSDService
    {
    }
}
