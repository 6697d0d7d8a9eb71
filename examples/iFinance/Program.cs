// Example host for 001. It does the finance program's part and no more: opens the sync window
// through clsGerenciador.AbrirFormulario(database, user, enterprise), runs it, and when it closes
// prints what the finance program reads back: the account tables that got entries and DataRetorno.
// Usage: iFinance.exe <Finance database> <user> [true|false]
using System;
using System.Globalization;
using System.Threading;
using System.Windows.Forms;
using Valrilin.Finance.iFinance;

static class Program
{
    [STAThread]
    static void Main(string[] args)
    {
        // The finance program runs under its Brazilian culture, in which the sync reads dates.
        CultureInfo.DefaultThreadCurrentCulture = Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");

        clsGerenciador objGerenciador = new clsGerenciador();
        objGerenciador.AbrirFormulario(args[0], args[1], args.Length > 2 && bool.Parse(args[2]));
        Application.Run(objGerenciador.ObjPrincipal);

        Console.WriteLine("Contas alteradas: " + string.Join(", ", objGerenciador.ArrayContas()));
        Console.WriteLine("Data de retorno: " + objGerenciador.DataRetorno.ToString("dd/MM/yyyy"));
    }
}
