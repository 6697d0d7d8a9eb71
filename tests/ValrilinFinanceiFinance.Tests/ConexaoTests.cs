/*
 * Tests the Access side of clsConexao against a fresh Bancos per test. It covers reading accounts,
 * categories, cost centers, banks and account holders, saving entries with per-day numbering and
 * attachment moves, and creating an account with its table only once. Every test calls GetConexao
 * first, because the static reads and writes that follow go through the connection it opens.
 */
using System;
using System.IO;
using System.Linq;
using Xunit;

namespace Valrilin.Finance.iFinance.Tests
{
    /// <summary>
    /// The Access side of the data layer, on a Finance database made from the shipped schema.
    /// </summary>
    public class ConexaoTests
    {
        [Fact]
        public void LeContasPlanosCentrosBancosECorrentistas()
        {
            using (Bancos bancos = new Bancos())
            {
                // This opens the connection that every later static call in the test uses.
                clsConexao.GetConexao(bancos.Finance, clsConexao.eTipoConexao.Access);

                clsConta carteira = clsConta.GetContas(true, 0).Single();
                Assert.Equal(new object[] { "Carteira", clsConta.eTipoConta.Caixa, "Conta CaixaCaixaCarteira", "Brasil" }, new object[] { carteira.Nome, carteira.Tipoconta, carteira.NomeTabelaBD, carteira.Pais.Descricao });
                // The seeded account has id_correntista 1, so filtering by holder 7 returns
                // nothing, while 0 returned it above.
                Assert.Empty(clsConta.GetContas(true, 7));

                // Alimentação's parent is found through the char(14)-joined name seeded in
                // CCTIPOS.
                clsPlanoContas alimentacao = clsPlanoContas.GetPlanosContas(true).Single(p => p.Descricao == "Alimentação");
                Assert.Equal(clsPlanoContas.eTipoPlanoContas.Despesa, alimentacao.TipoPlanoContas);
                Assert.Equal("Despesa", alimentacao.Pai.Descricao);
                Assert.Equal(new[] { "Casa" }, clsCentroCusto.GetCentrosCusto(true).Select(c => c.Descricao));
                Assert.Equal(237, clsBanco.GetBancos(true).Single(b => b.NomeBanco == "Bradesco").IdBanco);
                // Only the class 3 rows come back, Maria (7) before José (9), and the class 1
                // Fornecedor is left out.
                Assert.Equal(new[] { "Maria", "José" }, clsCorrentista.GetCorrentistas().Select(c => c.NomeCorrentista));
            }
        }

        [Fact]
        public void SalvarLancamentoNumeraPorDiaSeparaDebitoECreditoEMoveOsAnexos()
        {
            using (Bancos bancos = new Bancos())
            {
                clsConexao.GetConexao(bancos.Finance, clsConexao.eTipoConexao.Access);
                // The lanc_42 attachments folder sits under this phone folder, and the files are
                // expected to end up in Pasta/Anexos/<IdHexaDecimal>.
                clsConexao.CaminhoBDIFinance = Path.Combine(bancos.Pasta, "iFinance");
                string anexos = Path.Combine(bancos.Pasta, "iFinance", "lanc_42");
                Directory.CreateDirectory(anexos);
                File.WriteAllText(Path.Combine(anexos, "recibo.jpg"), "recibo");
                File.WriteAllText(Path.Combine(anexos, "recibo_thumb.png"), "miniatura");
                clsConta carteira = clsConta.GetContas(true, 0).Single();

                // IdLancamento 42 links this entry to the lanc_42 folder, and the 15:30 time is
                // expected to be dropped.
                clsLancamento credito = new clsLancamento { Conta = carteira, Valor = 20, Descricao = "Troco", Data = new DateTime(2026, 12, 1, 15, 30, 0), IdLancamento = 42 };
                credito.Salvar();
                new clsLancamento { Conta = carteira, Valor = -7, Descricao = "Café", Data = new DateTime(2026, 12, 1) }.Salvar();
                new clsLancamento { Conta = carteira, Valor = -3, Descricao = "Pão", Data = new DateTime(2026, 12, 2) }.Salvar();

                // Padaria already holds ID 1 on 1 December, so Troco gets 2 and Café 3, while Pão
                // on 2 December starts again at 1. The positive 20 goes to Crédito with Débito
                // null, and the -7 is stored as 7.0 in Débito.
                Assert.Equal("2||20.0", Bancos.Consultar(bancos.Finance, "select ID || '|' || ifnull([Débito], '') || '|' || [Crédito] from [Conta CaixaCaixaCarteira] where [Descrição] = 'Troco'"));
                // Only the date of 15:30 on 1 December is stored.
                Assert.Equal(new DateTime(2026, 12, 1), Bancos.Consultar(bancos.Finance, "select Data from [Conta CaixaCaixaCarteira] where [Descrição] = 'Troco'"));
                Assert.Equal("3|7.0|", Bancos.Consultar(bancos.Finance, "select ID || '|' || [Débito] || '|' || ifnull([Crédito], '') from [Conta CaixaCaixaCarteira] where [Descrição] = 'Café'"));
                Assert.Equal(1L, Bancos.Consultar(bancos.Finance, "select ID from [Conta CaixaCaixaCarteira] where [Descrição] = 'Pão'"));
                Assert.True(credito.Sincronizado);

                // IdHexaDecimal is read back as text and normalized through Guid before it is
                // compared with the object's value.
                string guia = Bancos.Consultar(bancos.Finance, "select IDHexaDecimal from [Conta CaixaCaixaCarteira] where [Descrição] = 'Troco'").ToString();
                Assert.Equal(new Guid(guia).ToString(), credito.IdHexaDecimal);
                // Only recibo.jpg is moved; the _thumb.png file is not among the moved files, and
                // the lanc_42 folder must be gone afterwards.
                Assert.Equal(new[] { "recibo.jpg" }, Directory.GetFiles(Path.Combine(bancos.Pasta, "Anexos", credito.IdHexaDecimal)).Select(Path.GetFileName));
                Assert.False(Directory.Exists(anexos));
            }
        }

        [Fact]
        public void CriarContaCriaTabelaEContaUmaVezSo()
        {
            using (Bancos bancos = new Bancos())
            {
                clsConexao.GetConexao(bancos.Finance, clsConexao.eTipoConexao.Access);
                // This user name is expected in the InfoContas row joined to the new account.
                clsConexao.Usuario = "ana";
                clsConta nova = new clsConta { Nome = "Reserva", Tipoconta = clsConta.eTipoConta.Corrente, Agencia = "0001", Conta = "12345", DigAgencia = "9", DigConta = "", IdCorrentista = 9 };
                nova.Banco = clsBanco.GetBancos(true).Single();
                nova.Pais = clsPais.GetPaises(true).First();

                clsConexao.CriarConta(nova);
                // The second call must not add a second BCONTAS or InfoContas row, nor a second
                // entry in the new table.
                clsConexao.CriarConta(nova);

                // The table name is Banco, Agencia and Conta concatenated: "Bradesco" + "0001" +
                // "12345".
                Assert.Equal("Bradesco000112345", nova.NomeTabelaBD);
                // The empty DigConta is stored as a single space in dig_ver_cc, while DigAgencia
                // "9" and holder 9 are stored as given.
                Assert.Equal("Bradesco|0001|9|12345| |237|9", Bancos.Consultar(bancos.Finance, "select Banco || '|' || [CodAgência] || '|' || dig_ver_ag || '|' || Conta || '|' || dig_ver_cc || '|' || cod_ban || '|' || id_correntista from BCONTAS where [Agência] = 'Reserva'"));
                Assert.Equal(1L, Bancos.Consultar(bancos.Finance, "select count(*) from BCONTAS b join InfoContas i on i.IDConta = b.ID where b.[Agência] = 'Reserva' and i.Usuario = 'ana'"));
                Assert.Equal("Depósito Inicial", Bancos.Consultar(bancos.Finance, "select group_concat([Descrição]) from [Bradesco000112345]"));
                Assert.Equal("Bradesco000112345", clsConta.GetTabelaBD(nova));
                Assert.ThrowsAny<System.Data.Common.DbException>(() => new clsLancamento { Conta = nova, Valor = 1, Descricao = "", Data = DateTime.Today }.Salvar());

                // GetContaById takes the long ID from BCONTAS and fills Banco with its bank
                // object.
                clsConta lida = clsConta.GetContaById((long)Bancos.Consultar(bancos.Finance, "select ID from BCONTAS where [Agência] = 'Reserva'"));
                Assert.Equal(new object[] { "Reserva", "Bradesco" }, new object[] { lida.Nome, lida.Banco.NomeBanco });

                // Branch and account numbers with a check digit after a hyphen.
                clsConta hifen = new clsConta { Nome = "Salário", Tipoconta = clsConta.eTipoConta.Corrente, Agencia = "0002-1", Conta = "777-8", DigAgencia = "", DigConta = "", IdCorrentista = 9, Banco = nova.Banco, Pais = nova.Pais };
                // With hyphens in the numbers, the only check is that GetTabelaBD finds the same
                // name that CriarConta set.
                clsConexao.CriarConta(hifen);
                Assert.Equal(hifen.NomeTabelaBD, clsConta.GetTabelaBD(hifen));
            }
        }
    }
}
