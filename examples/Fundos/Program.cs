// Example host for 002. It does the finance program's part and no more: from its arguments sets
// DirDados and the fund lists through clsFundos' own members, calls ImportarFundos and prints
// each error returned, or that there were none. App.config points the fund-data address (the
// EnderecoFundos setting) at this machine.
// Usage: Fundos.exe <data folder> <CNPJ,CNPJ,...> <table,table,...> <dd/MM/yyyy,dd/MM/yyyy,...>
using System;
using System.Globalization;
using System.Threading;
using Valrilin.Finance.Fundos;

static class Program
{
    static void Main(string[] args)
    {
        // The finance program runs under its Brazilian culture, in which the dates and quotes are read.
        CultureInfo.DefaultThreadCurrentCulture = Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");

        clsFundos objFundos = new clsFundos();
        objFundos.DirDados = args[0];
        objFundos.DefineListaCnpj(args[1].Split(','));
        objFundos.DefineListaContas(args[2].Split(','));
        objFundos.DefineListaDatas(args[3].Split(','));

        string[] Erros = objFundos.ImportarFundos();
        if (Erros == null)
        {
            Console.WriteLine("Nenhum erro.");
            return;
        }
        foreach (string Erro in Erros)
        {
            Console.WriteLine(Erro);
        }
    }
}
