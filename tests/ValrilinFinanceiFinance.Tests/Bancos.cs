/*
 * Each Bancos builds a fresh pair of SQLite databases in its own temp folder: the Finance database
 * that the tests open in Access mode, and the phone database in an iFinance subfolder. Both are
 * made from db/Finance.sql and db/iFinance.sql in the test output folder and then seeded. The
 * constructor first clears clsConexao's static connection and attachments path, so the next
 * GetConexao opens the new file. Dispose closes that connection again. Executar and Consultar are
 * static helpers that open their own connection for each call, independent of the data layer's.
 */
using System;
using System.Data.SQLite;
using System.Globalization;
using System.Reflection;
using System.IO;
using System.Threading;
using Xunit;

// The data layer keeps one connection for the whole process: one test at a time.
[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace Valrilin.Finance.iFinance.Tests
{
    /// <summary>
    /// Fresh Finance (Jet stand-in) and phone databases made from the shipped schemas, with a
    /// little data, in a folder of their own.
    /// </summary>
    public sealed class Bancos : IDisposable
    {
        /// <summary>
        /// The folder is named with a Guid and is not deleted by Dispose.
        /// </summary>
        public readonly string Pasta = Path.Combine(Path.GetTempPath(), "ifinance-testes-" + Guid.NewGuid().ToString("N"));
        public readonly string Finance;
        public readonly string IFinance;

        // The code parses dates as dd/MM/yyyy, as the finance program does under its Brazilian culture.
        static Bancos()
        {
            CultureInfo.DefaultThreadCurrentCulture = new CultureInfo("pt-BR");
        }

        public Bancos()
        {
            // The culture is set on the running thread as well as through the default in the
            // static constructor.
            Thread.CurrentThread.CurrentCulture = new CultureInfo("pt-BR");
            // The data layer keeps one connection and the attachments folder for the whole process.
            clsConexao.FecharBD();
            // After closing, the private static field is set to null by reflection, so the next
            // GetConexao cannot reuse the previous test's connection. If the field is renamed,
            // GetField returns null and this line throws a NullReferenceException.
            typeof(clsConexao).GetField("_objConexao", BindingFlags.NonPublic | BindingFlags.Static).SetValue(null, null);
            clsConexao.CaminhoAnexos = null;
            Directory.CreateDirectory(Path.Combine(Pasta, "iFinance"));
            Finance = Path.Combine(Pasta, "Finance.mdb");
            IFinance = Path.Combine(Pasta, "iFinance", "iFinance.sqlite");
            // Both schema scripts are read from the db folder next to the test binaries.
            Executar(Finance, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "db", "Finance.sql")));
            Executar(IFinance, File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "db", "iFinance.sql")));
            // The cash account's Banco, CodAgência and Conta concatenate to "Conta
            // CaixaCaixaCarteira", the table its Padaria entry goes into. The child category is
            // stored as parent name, char(14), child name. Cadastro rows 7 and 9 have class 3 and
            // row 8 class 1, and the tests expect only Maria and José as account holders.
            Executar(Finance, @"
                insert into BCONTAS (ID, Banco, [Agência], [CodAgência], Conta, TipoConta, Moeda, Saldo, DataSaldo, id_correntista)
                    values (1, 'Conta Caixa', 'Carteira', 'Caixa', 'Carteira', 4, 'Brasil', 0, '2026-01-01 00:00:00', 1);
                insert into [Conta CaixaCaixaCarteira] (Data, ID, [Descrição], [Débito], Tipo, Projeto)
                    values ('2026-12-01 00:00:00', 1, 'Padaria', 12.5, 'Alimentação', 'Casa');
                insert into CCTIPOS (Nome, Sigla) values ('Despesa', 'Despesa'), ('Despesa' || char(14) || 'Alimentação', 'Alimentação');
                insert into CCPROJETO (Nome, Sigla) values ('Casa', 'Casa');
                insert into BANCOS (cod_ban, nom_ban) values ('237', 'Bradesco');
                insert into Cadastro (Id_Tabela, Nome) values (7, 'Maria'), (8, 'Fornecedor'), (9, 'José');
                insert into Classes (Id_Tabela, id_class) values (7, 3), (8, 1), (9, 3);");
            // The phone gets the same country, bank 237, category Alimentação and a cash account 1
            // named Carteira, matching the Finance seed.
            Executar(IFinance, @"
                insert into Pais values (1, 'Brasil', 1);
                insert into Banco values (237, '237', 'Bradesco', 1);
                insert into ItemPlanoDeContas values (1, null, 'Alimentação', 1, 'comida.png', 0, 0, 1);
                insert into Conta values (1, null, 1, 1, 'Carteira', 'Caixa', '', 'Carteira', '', 0, '2026-01-01 00:00:00', 1, 0, 1);");
        }

        public static void Executar(string arquivo, string sql)
        {
            using (SQLiteConnection conexao = new SQLiteConnection("Data Source=" + arquivo))
            {
                conexao.Open();
                // ExecuteNonQuery runs every statement in the text, so one call can seed several
                // tables.
                new SQLiteCommand(sql, conexao).ExecuteNonQuery();
            }
        }

        public static object Consultar(string arquivo, string sql)
        {
            using (SQLiteConnection conexao = new SQLiteConnection("Data Source=" + arquivo))
            {
                conexao.Open();
                return new SQLiteCommand(sql, conexao).ExecuteScalar();
            }
        }

        public void Dispose()
        {
            // This only closes the connection; the static field is cleared by the next
            // constructor.
            clsConexao.FecharBD();
        }
    }
}
