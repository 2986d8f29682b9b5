/*
 * Runs the fiscal printer library end to end through the shared ImpressoraStandIn fixture. Each
 * test drives ecf.Impressora through fiscal and non-fiscal receipts, fiscal reports, readings,
 * cheques or TEF, then checks either the library's own results or the command lines the printer
 * process logged. The log file keeps growing across tests, so most tests record Comandos().Length
 * first and inspect only ComandosDesde that count. The printer is restarted before every test, but
 * the ImpressoraFiscal object is shared, so any setting a test changes on it must be put back.
 */
using System;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Pririro;
using Pririro.Fiscal.ECF;
using Pririro.Fiscal.ECF.Informacoes;
using Pririro.Fiscal.TEF;
using Xunit;

namespace PririroFiscal.Tests
{
    /// <summary>
    /// The library's jobs as prjPDV and nConfigECFPDV call them, through ImpressoraFiscal.Construir() and the
    /// fiscal-printer stand-in on a pseudo-terminal: a new printer on the port for each test, as a
    /// printer refuses sales for the rest of the day of its Z reduction.
    /// </summary>
    public class ImpressoraFiscalTests : IClassFixture<ImpressoraStandIn>
    {
        /// <summary>
        /// The single fixture instance xUnit shares across this class's tests; its Impressora
        /// object is the same in every test.
        /// </summary>
        private readonly ImpressoraStandIn ecf;

        /// <summary>
        /// xUnit builds a new instance of this class for every test, so NovaImpressora runs before
        /// each one and each test starts on a printer with empty memory.
        /// </summary>
        public ImpressoraFiscalTests(ImpressoraStandIn ecf)
        {
            this.ecf = ecf;
            ecf.NovaImpressora();
        }

        /// <summary>
        /// Keeps each logged command's code, the text before the first space: "48 0100000000001000"
        /// gives "48", and a line with no space, such as "2300", is kept whole.
        /// </summary>
        private static string[] Codigos(string[] comandos)
        {
            return comandos.Select(c => c.Split(' ')[0]).ToArray();
        }

        [Fact]
        public void CupomFiscalVendeDoisItensComDescontoEDoisPagamentos()
        {
            var cupom = ecf.Impressora.Cupom;
            // Log lines from earlier tests remain in the file, so this count marks where this
            // test's commands begin.
            int inicio = ecf.Comandos().Length;

            // A customer with CPF and address and no name, as prjPDV fills one from an import.
            cupom.Abrir(new Cliente { CpfCgc = "123.456.789-09", Nome = "", Endereco = "RUA UM, 10" });
            // Worked total: 2 x 5.50 + 1 x 8.00 = 19.00, and the 1.00 discount on item 1 leaves
            // the 18.00 subtotal checked below.
            cupom.Vender("123", "ARROZ", "01", 2, 5.50m);
            cupom.Vender("456", "FEIJAO", "02", 1, 8.00m);
            cupom.DescontarItem(1, TipoAcrescimoDesconto.Valor, 1.00m);
            Assert.Equal(18.00m, cupom.SubTotal);
            cupom.Totalizar();
            // Each payment returns what is still owed: 18.00 - 10.00 = 8.00, then 8.00 - 8.00 = 0.
            Assert.Equal(8.00m, cupom.EfetuarPagamento("Dinheiro", 10.00m));
            Assert.Equal(0m, cupom.EfetuarPagamento("Cartao", 8.00m));
            cupom.Fechar();

            Assert.False(cupom.Status.Aberto);
            Assert.Equal(2, cupom.ItensVendidos.Count);
            // With an empty Nome, the 30 name columns are blank and run on from the 29 document
            // columns, giving one field padded to 59.
            var comandos = ecf.ComandosDesde(inicio);
            // The document fills 29 columns, the name 30 and the address 80.
            Assert.Equal("00 " + "123.456.789-09".PadRight(59) + "RUA UM, 10".PadRight(80), comandos.First(c => c.StartsWith("00 ")));
            var vendas = comandos.Where(c => c.StartsWith("09 ")).ToArray();
            Assert.Equal(2, vendas.Length);
            Assert.Contains("ARROZ", vendas[0]);
            Assert.Contains("FEIJAO", vendas[1]);
            // Payment forms are sent by index: Dinheiro is form 01 and Cartao form 02 on the printer.
            Assert.Equal(new[] { "48 0100000000001000", "48 0200000000000800" }, comandos.Where(c => c.StartsWith("48 ")).ToArray());
            // Once codes starting with 23 are skipped, the first command this test sent must be
            // the 00 that opened the receipt.
            Assert.Equal("00", Codigos(comandos).First(c => c != "2300" && !c.StartsWith("23")));
        }

        [Fact]
        public void CupomNaoFiscalEGerencial()
        {
            var operacao = ecf.Impressora.OperacaoNaoFiscal;
            int inicio = ecf.Comandos().Length;

            var naoFiscal = operacao.Cupom;
            naoFiscal.Abrir();
            // Entry 1 for 25.00 is logged below as "4e 0100000000002500": the index 01, then the
            // amount in cents over 14 digits.
            naoFiscal.Receber((short)1, 25.00m);
            naoFiscal.SubTotalizar();
            naoFiscal.Totalizar();
            naoFiscal.EfetuarPagamento("Dinheiro", 25.00m);
            naoFiscal.Fechar();

            var relatorio = operacao.AbrirGerencial();
            relatorio.Imprimir("FECHAMENTO DO CAIXA\n");
            relatorio.Fechar();

            var comandos = ecf.ComandosDesde(inicio);
            Assert.Contains("4e 0100000000002500", comandos);
            Assert.Contains("14 FECHAMENTO DO CAIXA\\n", comandos);
            // The report's text must be logged before the last 15 command, and the log writes its
            // newline as a backslash followed by n.
            Assert.True(Array.IndexOf(comandos, "14 FECHAMENTO DO CAIXA\\n") < Array.LastIndexOf(Codigos(comandos), "15"));
        }

        [Fact]
        public void LeituraXEReducaoZ()
        {
            int inicio = ecf.Comandos().Length;

            ecf.Impressora.RelatoriosFiscais.ImprimirLeituraX();
            ecf.Impressora.RelatoriosFiscais.ImprimirReducaoZ();

            var codigos = Codigos(ecf.ComandosDesde(inicio));
            // The two reports are requested in order, so code 06 must be present and must come
            // before the first 05.
            Assert.True(Array.IndexOf(codigos, "06") >= 0 && Array.IndexOf(codigos, "06") < Array.IndexOf(codigos, "05"));
            // The fixture made Pasta the current directory and wrote PririroFiscal.xml there, and
            // after the Z reduction that same file must hold a DadosReducao element.
            Assert.True(File.Exists(Path.Combine(ecf.Pasta, "PririroFiscal.xml")));
            Assert.Contains("<DadosReducao>", File.ReadAllText(Path.Combine(ecf.Pasta, "PririroFiscal.xml")));
        }

        [Fact]
        public void LeiturasCalculadasDoQueAImpressoraRecebeu()
        {
            var informacao = ecf.Impressora.Informacao;
            // These baselines are read before selling, so the checks below compare increases
            // rather than absolute totals.
            decimal gt = informacao.GrandeTotal;
            int reducoes = informacao.NumeroReducoes;

            var cupom = ecf.Impressora.Cupom;
            cupom.Abrir();
            cupom.Vender("123", "ARROZ", "01", 2, 5.50m);
            cupom.Vender("456", "FEIJAO", "02", 1, 8.00m);
            // CancelarItem takes no index; the 8.00 expected under Cancelamentos is FEIJAO's 1 x
            // 8.00, the last item sold.
            cupom.CancelarItem();
            cupom.DescontarItem(1, TipoAcrescimoDesconto.Valor, 1.00m);
            cupom.Totalizar();
            // What remains is 11.00 - 1.00 = 10.00, and it is paid exactly in Dinheiro.
            cupom.EfetuarPagamento("Dinheiro", 10.00m);
            cupom.Fechar();
            // The day's discounts, cancellations and payments as the printer received them.
            Assert.Equal(1.00m, informacao.Descontos);
            Assert.Equal(8.00m, informacao.Cancelamentos);
            Assert.Equal(0m, informacao.Acrescimos);
            Assert.Equal(10.00m, informacao.FormasPagamento.Cast<FormaPagamento>().Single(f => f.Descricao.Trim() == "Dinheiro").ValorAcumulado);
            ecf.Impressora.RelatoriosFiscais.ImprimirReducaoZ();

            // The grand total rises by the gross 19.00, the cancelled FEIJAO included, which
            // matches VendaBruta below.
            Assert.Equal(gt + 19.00m, informacao.GrandeTotal);
            Assert.Equal(reducoes + 1, informacao.NumeroReducoes);
            var z = informacao.DadosUltimaReducao;
            Assert.Equal(informacao.NumeroCupom, z.NumeroCupomReducao);
            Assert.Equal(DateTime.Today, z.DataMovimento);
            Assert.Equal(gt + 19.00m, z.GrandeTotal);
            Assert.Equal(8.00m, z.CancelamentoTotal);
            Assert.Equal(19.00m, z.VendaBruta);
            // The first rate's totalizer holds ARROZ's 11.00 less the 1.00 discount.
            Assert.Equal(10.00m, z.TotalizadoresTributados.Cast<Aliquota>().First().ValorAcumulado);
            Assert.Equal(DateTime.Today, informacao.DataHoraAtual.Date);
            Assert.Equal("BE030123456789012345", informacao.NumeroSerie);
        }

        [Fact]
        public void TotalizadoresParciaisERelatoriosGerenciaisDoQueAImpressoraRecebeu()
        {
            var informacao = ecf.Impressora.Informacao;
            var cupom = ecf.Impressora.Cupom;
            cupom.Abrir();
            cupom.Vender("123", "ARROZ", "01", 2, 5.50m);
            cupom.Vender("456", "FEIJAO", "02", 1, 8.00m);
            cupom.DescontarItem(1, TipoAcrescimoDesconto.Valor, 1.00m);
            cupom.Totalizar();
            cupom.EfetuarPagamento("Dinheiro", 18.00m);
            cupom.Fechar();
            // Report index 2 is named after the receipt has been closed.
            ecf.Impressora.Inicializacao.ProgramarRelatorioGerencial(2, "SANGRIAS");

            // The day's rates, its discount and the grand total; the report's name as programmed.
            var parciais = informacao.TotalizadoresParciais;
            Assert.Equal(informacao.GrandeTotal, parciais.GrandeTotal);
            Assert.Equal(1.00m, parciais.DescontoTotal);
            // Per rate, 01 accumulates 11.00 - 1.00 = 10.00 and 02 accumulates FEIJAO's 8.00.
            Assert.Equal(new[] { 10.00m, 8.00m }, informacao.Aliquotas.Cast<Aliquota>().Select(a => a.ValorAcumulado).ToArray());
            Assert.Contains(informacao.RelatoriosGerenciais.Cast<RelatorioGerencial>(), r => r.Indice == 2 && r.Descricao.Trim() == "SANGRIAS");
        }

        [Fact]
        public void ChequeImpressoNaImpressora()
        {
            // Writes bancos.xml into Pasta with two model sections: bank 001 under MP20FI and bank
            // 002 only under Fiscal, so both a matching bank and an unmatched bank can be tried.
            File.WriteAllText(Path.Combine(ecf.Pasta, "bancos.xml"),
                "<Bancos><ModeloImpressora modelo=\"MP20FI\"> <Cheque banco=\"001\"> " +
                "<Colunas a=\"1\" b=\"2\" c=\"3\" d=\"4\" e=\"5\" f=\"6\" g=\"7\" h=\"8\"/> " +
                "<Linhas><Linha a=\"1\" b=\"2\" c=\"3\" d=\"4\" e=\"5\"/></Linhas></Cheque></ModeloImpressora>" +
                "<ModeloImpressora modelo=\"Fiscal\"> <Cheque banco=\"002\"> " +
                "<Colunas a=\"9\" b=\"9\" c=\"9\" d=\"9\" e=\"9\" f=\"9\" g=\"9\" h=\"9\"/> " +
                "<Linhas><Linha a=\"9\" b=\"9\" c=\"9\" d=\"9\" e=\"9\"/></Linhas></Cheque></ModeloImpressora></Bancos>");
            // The ImpressoraFiscal object is shared by all tests, and InformacoesDaImpressora
            // expects MP4000, so the model is saved here and restored in finally even when an
            // assertion fails.
            var modelo = ecf.Impressora.Modelo;
            ecf.Impressora.Modelo = ModeloImpressora.MP20FI;
            try
            {
                Assert.Equal(Cheque.StatusCheque.ImpressoraOK, ecf.Impressora.Cheque.Status);
                ecf.Impressora.Cheque.Imprimir(1, 150.00m, "FULANO DE TAL", "SAO PAULO", new DateTime(2024, 5, 10), "");
                // The amount goes out as 14 digits in cents, 150.00 becoming 00000000015000,
                // followed directly by the payee.
                Assert.StartsWith("39 00000000015000FULANO DE TAL", ecf.Comandos().Last());
                Assert.Equal(Cheque.StatusCheque.AguardandoCheque, ecf.Impressora.Cheque.Status);
                ecf.Impressora.Cheque.CancelarImpressao();
                Assert.Equal(Cheque.StatusCheque.ImpressoraOK, ecf.Impressora.Cheque.Status);
                // Bank 002 is only in another model's section: an error, not that model's positions.
                Assert.Throws<FiscalException>(() => ecf.Impressora.Cheque.Imprimir(2, 150.00m, "FULANO DE TAL", "SAO PAULO", new DateTime(2024, 5, 10), ""));
                // The currency's singular and plural names, each with its own command.
                int inicio = ecf.Comandos().Length;
                ecf.Impressora.Cheque.ProgramarMoedaSingular("REAL");
                ecf.Impressora.Cheque.ProgramarMoedaPlural("REAIS");
                // Each name is padded to 19 characters after its own code.
                Assert.Equal(new[] { "3a " + "REAL".PadRight(19), "3b " + "REAIS".PadRight(19) }, ecf.ComandosDesde(inicio).Where(c => c.StartsWith("3a ") || c.StartsWith("3b ")).ToArray());
            }
            finally
            {
                ecf.Impressora.Modelo = modelo;
            }
        }

        [Fact]
        public void InformacoesDaImpressora()
        {
            var informacao = ecf.Impressora.Informacao;

            // The fixture's PririroFiscal.xml names only a port, and with that file Construir
            // yields MP4000.
            Assert.Equal(ModeloImpressora.MP4000, ecf.Impressora.Modelo);
            var aliquotas = informacao.Aliquotas.Cast<Aliquota>().ToArray();
            Assert.Equal(new[] { 18.00m, 7.00m }, aliquotas.Select(a => a.Valor).ToArray());
            Assert.All(aliquotas, a => Assert.Equal(Aliquota.TipoAliquota.ICMS, a.Tipo));
            var formas = informacao.FormasPagamento.Cast<FormaPagamento>().ToArray();
            Assert.Equal(new[] { "Dinheiro", "Cartao" }, formas.Select(f => f.Descricao.Trim()).ToArray());
            // These indices are the 01 and 02 that the payment commands carry in
            // CupomFiscalVendeDoisItensComDescontoEDoisPagamentos.
            Assert.Equal(new[] { 1, 2 }, formas.Select(f => f.Indice).ToArray());
        }

        [Fact]
        public async Task TefDiscadoTrocaArquivosComOGerenciador()
        {
            var tef = ecf.Impressora.TEF;
            // Both exchange folders live under Pasta, so they are removed with it when the fixture
            // is disposed.
            string req = Path.Combine(ecf.Pasta, "req"), resp = Path.Combine(ecf.Pasta, "resp");
            Directory.CreateDirectory(req);
            Directory.CreateDirectory(resp);
            tef.PathSolicitacao = req;
            tef.PathResposta = resp;
            // 50.00 and 123 should reach the request as 003-000 = 5000 and 002-000 = 123, as
            // checked below.
            var solicitacao = tef.CriarSolicitacaoCartao("Cartao", 50.00m, 123);
            string pedido = null;

            // The TEF manager: takes the request file, acknowledges it and answers it.
            var gerenciador = Task.Run(() =>
            {
                string arquivo = Path.Combine(req, "intpos.001");
                DateTime limite = DateTime.Now.AddSeconds(20);
                // Polls every 20 ms for up to 20 seconds; if the request never appears, the read
                // below throws and the awaited task fails the test.
                while (!File.Exists(arquivo) && DateTime.Now < limite)
                    System.Threading.Thread.Sleep(20);
                // The pause gives the library time to finish writing the request before it is
                // read.
                System.Threading.Thread.Sleep(100);
                pedido = File.ReadAllText(arquivo);
                string id = "001-000 = " + solicitacao.Identificacao + "\r\n";
                // The status file echoes the request's identification before any reply is written.
                File.WriteAllText(Path.Combine(resp, "intpos.sts"), "000-000 = CRT\r\n" + id + "999-999 = 0\r\n");
                // It holds the reply to itself while it writes it.
                using (var escrita = new StreamWriter(new FileStream(Path.Combine(resp, "intpos.001"), FileMode.Create, FileAccess.Write, FileShare.None)))
                {
                    escrita.Write("000-000 = CRT\r\n" + id);
                    escrita.Flush();
                    // For 500 ms the reply holds only its header and is open with FileShare.None,
                    // so EnviarSolicitacao passes only if it does not settle for that partial,
                    // locked file.
                    System.Threading.Thread.Sleep(500);
                    escrita.Write("003-000 = 5000\r\n009-000 = 0\r\n010-000 = REDE\r\n012-000 = 987654\r\n" +
                        "028-000 = 2\r\n029-001 = \"COMPROVANTE\"\r\n029-002 = \"VALOR 50,00\"\r\n999-999 = 0\r\n");
                }
            });

            // EnviarSolicitacao blocks this thread while the manager task runs on the thread pool;
            // awaiting afterwards surfaces any exception from the task and makes pedido safe to
            // read.
            Transacao transacao = tef.EnviarSolicitacao(solicitacao);
            await gerenciador;

            Assert.Contains("000-000 = CRT", pedido);
            Assert.Contains("002-000 = 123", pedido);
            Assert.Contains("003-000 = 5000", pedido);
            Assert.Equal("5000", transacao.Valor);
            Assert.Equal("987654", transacao.NSU);
            // Two receipt lines, as announced by 028-000 = 2 and given in 029-001 and 029-002.
            Assert.Equal(2, transacao.LinhasComprovante.Count);
            // Nothing confirms the transaction, so it stays pending and is the last one in
            // Transacoes.
            Assert.True(tef.TransacaoNaoConfirmada);
            Assert.Equal(transacao.NSU, tef.Transacoes[tef.Transacoes.Count - 1].NSU);
        }

        [Fact]
        public void ItemEPagamentoInvalidosRecusadosAntesDeChegarAImpressora()
        {
            var cupom = ecf.Impressora.Cupom;
            cupom.Abrir();
            cupom.Vender("123", "ARROZ", "01", 1, 5.50m);
            // A rounding item's unit takes 2 characters.
            var arredondamento = new Pririro.Fiscal.ECF.CupomFiscal.ItemArredondamento { Codigo = "456", Descricao = "FEIJAO", Aliquota = "01", Quantidade = 1, ValorUnitario = 8.00m, UnidadeMedida = "KGS" };
            Assert.Throws<ParametroInvalidoException>(() => cupom.Vender(arredondamento));
            // With no unit it goes out as "UN", and the command ends at its description's newline and 0 byte.
            arredondamento.UnidadeMedida = null;
            cupom.Vender(arredondamento);
            // The code is padded with 11 spaces, followed by rate 01, unit UN, a T and digits; the
            // description ends with a literal backslash-n and a 0 character.
            Assert.Matches("^3e57 456 {11}01UNT[0-9]+0000\00000\0FEIJAO\\\\n\0$", ecf.Comandos().Last(c => c.StartsWith("3e57 ")));
            cupom.Totalizar();
            int inicio = ecf.Comandos().Length;

            // An empty payment form is rejected with PARAMETRO_INVALIDO, and no 48 payment command
            // reaches the printer after the count taken above.
            var erro = Assert.Throws<ParametroInvalidoException>(() => cupom.EfetuarPagamento("", 5.50m));

            Assert.Equal(PririroException.CodigoErro.PARAMETRO_INVALIDO, erro.Codigo);
            Assert.DoesNotContain(ecf.ComandosDesde(inicio), c => c.StartsWith("48 "));
            // A valid payment and Fechar follow so that the receipt is closed.
            cupom.EfetuarPagamento("Dinheiro", 5.50m);
            cupom.Fechar();
        }
    }
}
