/*
 * Tests clsGerenciador.Importar in both directions between the phone SQLite database and Finance.
 * Each test runs through Janela.Rodar on the shared UI thread because a frmPrincipal must be
 * created. The first test checks that unsynchronized phone entries and a phone-only account reach
 * Finance, and that the phone database is then refilled with Finance's data for the period. The
 * second checks that an entry for an account Finance cannot find makes Importar throw with its own
 * message.
 */
using System;
using Xunit;

namespace Valrilin.Finance.iFinance.Tests
{
    public class ImportarTests
    {
        [Fact]
        public void SincronizaNosDoisSentidos()
        {
            Janela.Rodar(() =>
            {
                using (Bancos bancos = new Bancos())
                {
                    // Account 2 (bank 237, agency 1234, account 99999) exists only on the phone.
                    // Mercado is unsynchronized in account 1, "Já sincronizado" is already
                    // flagged, and Salário is dated 28/11, before the 1 December start passed to
                    // Importar.
                    Bancos.Executar(bancos.IFinance, @"
                        insert into Conta values (2, 237, 1, 1, 'Conta Nova', '1234', '5', '99999', '0', 0, '2026-01-01 00:00:00', 0, 0, 0);
                        insert into Lancamento (IdConta, IdItemPlanoDeContas, Descricao, Valor, Sincronizado, Data, DataEntrada)
                            values (1, 1, 'Mercado', -30, 0, '2026-12-05 00:00:00', '2026-12-05 10:00:00'),
                                   (1, 1, 'Já sincronizado', -1, 1, '2026-12-06 00:00:00', '2026-12-06 10:00:00'),
                                   (2, null, 'Salário', 1000, 0, '2026-11-28 00:00:00', '2026-11-28 09:00:00');");
                    clsGerenciador gerenciador = new clsGerenciador();
                    // The window is created first because Importar takes it as an argument.
                    frmPrincipal janela = new frmPrincipal(bancos.Finance, gerenciador, "teste", false);

                    Assert.True(gerenciador.Importar(bancos.IFinance, bancos.Finance, new DateTime(2026, 12, 1), DateTime.Today, janela, "teste", 0));

                    // Phone to Finance: the new entries, and the account new on the phone with its table.
                    Assert.Equal(30.0, Bancos.Consultar(bancos.Finance, "select [Débito] from [Conta CaixaCaixaCarteira] where [Descrição] = 'Mercado'"));
                    Assert.Equal(0L, Bancos.Consultar(bancos.Finance, "select count(*) from [Conta CaixaCaixaCarteira] where [Descrição] = 'Já sincronizado'"));
                    // The new account's table is Bradesco123499999, and Salário's positive 1000
                    // lands in Crédito.
                    Assert.Equal(1000.0, Bancos.Consultar(bancos.Finance, "select [Crédito] from [Bradesco123499999] where [Descrição] = 'Salário'"));
                    Assert.Equal(1L, Bancos.Consultar(bancos.Finance, "select count(*) from BCONTAS b join InfoContas i on i.IDConta = b.ID where b.[Agência] = 'Conta Nova' and i.Usuario = 'teste'"));
                    Assert.Equal(new[] { "Conta CaixaCaixaCarteira", "Bradesco123499999" }, gerenciador.ArrayContas());
                    // Salário is still imported despite its date before the start, and DataRetorno
                    // ends as 28/11.
                    Assert.Equal(new DateTime(2026, 11, 28), gerenciador.DataRetorno);

                    // Finance to phone: the phone database refilled with Finance's data of the period.
                    Assert.Equal(-12.5, Bancos.Consultar(bancos.IFinance, "select Valor from Lancamento where Descricao = 'Padaria'"));
                    Assert.Equal(-30.0, Bancos.Consultar(bancos.IFinance, "select Valor from Lancamento where Descricao = 'Mercado'"));
                    // After the refill no row is unsynchronized and the already-flagged phone row
                    // is gone.
                    Assert.Equal(0L, Bancos.Consultar(bancos.IFinance, "select count(*) from Lancamento where not Sincronizado or Descricao = 'Já sincronizado'"));
                    Assert.Equal("Casa", Bancos.Consultar(bancos.IFinance, "select c.Descricao from Lancamento l join ItemCentroDeCusto c on c.IdItemCentroCusto = l.IdItemCentroDeCusto where l.Descricao = 'Padaria'"));
                    // The refilled phone has two accounts, Carteira and the one just created from
                    // the phone.
                    Assert.Equal(2L, Bancos.Consultar(bancos.IFinance, "select count(*) from Conta"));
                }
            });
        }

        [Fact]
        public void ContaQueOFinanceNaoTemDaAMensagemPropria()
        {
            Janela.Rodar(() =>
            {
                using (Bancos bancos = new Bancos())
                {
                    // Account 3 and its entry exist only on the phone.
                    Bancos.Executar(bancos.IFinance, @"
                        insert into Conta values (3, 237, 1, 1, 'Fantasma', '1', '', '2', '', 0, '2026-01-01 00:00:00', 0, 0, 1);
                        insert into Lancamento (IdConta, Descricao, Valor, Sincronizado, Data, DataEntrada) values (3, 'Perdido', -5, 0, '2026-12-05 00:00:00', '2026-12-05 00:00:00');");
                    clsGerenciador gerenciador = new clsGerenciador();
                    frmPrincipal janela = new frmPrincipal(bancos.Finance, gerenciador, "teste", false);

                    // Any exception type passes; only the start of the message is checked.
                    Exception erro = Assert.ThrowsAny<Exception>(() => gerenciador.Importar(bancos.IFinance, bancos.Finance, new DateTime(2026, 12, 1), DateTime.Today, janela, "teste", 0));
                    Assert.StartsWith("O iFinance tentou salvar um novo lançamento no banco de dados do Finance, entretanto, não encontrou a conta", erro.Message);
                }
            });
        }
    }
}
