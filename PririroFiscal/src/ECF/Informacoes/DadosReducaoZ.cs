/*
 * Decodes the fiscal printer's Z-reduction reply bytes into daily totals and counters, and writes
 * them back out as one fixed-width text record. The second constructor hands the raw buffer to
 * Montar. Montar picks one of two byte layouts by buffer size, fills the fields from BCD slices
 * and derives the gross-sales figure. It then takes the first and last receipt numbers from the
 * printer's XML store and the grand-total bounds from Informacao, so both injected objects must be
 * set before it runs. The properties log each read through ImpressoraFiscal.Logger and return the
 * stored fields, and ToString writes them in a fixed order with blank padding.
 */
using System;
using System.Text;
using System.Globalization;

namespace Pririro.Fiscal.ECF.Informacoes
{
    /// <summary>
    /// Contém as informações do dia referente ao Cupom que foi emitido
    /// </summary>
    public class DadosReducaoZ
    {
        /// <summary>
        /// Only stores the two collaborators, so every amount and counter stays at its default: the
        /// getters return zero, TotalizadoresTributados returns null, and ToString writes zeros and
        /// blank padding.
        /// </summary>
        internal DadosReducaoZ(Informacao informacao, ImpressoraFiscal printer)
        {
            this.informacao = informacao;
            this.printer = printer;
        }

        /// <summary>
        /// tamanhoDados must equal dadosReducao.Length; otherwise Montar leaves every field at the
        /// defaults described for the other constructor.
        /// </summary>
        internal DadosReducaoZ(Informacao informacao, ImpressoraFiscal printer, byte[] dadosReducao,
            int tamanhoDados)
        {
            this.informacao = informacao;
            this.printer = printer;
            // Must run after the two assignments above, because Montar calls methods on informacao
            // and printer and would otherwise hit null references.
            Montar(dadosReducao, tamanhoDados);
        }

        #region Fields
        private decimal acrescimoICMS;
        private decimal acrescimoISSQN;
        private decimal acrescimosNaoFiscais;
        private decimal acrescimoTotal;
        private Aliquotas aliquotas;
        private decimal cancelamentoICMS;
        private decimal cancelamentoISSQN;
        private decimal cancelamentosNaoFiscais;
        private decimal cancelamentoTotal;
        /// <summary>
        /// Starts with a single zero slot so ToString can index it even when Montar never ran;
        /// Montar replaces it with a 30-element array in both layouts.
        /// </summary>
        private int[] contadoresRelatoriosGerenciais = new int[1];
        private int contadorReinicioOperacao;
        /// <summary>
        /// Filled from the printer's XML store rather than from the reply bytes, and left at zero
        /// when that file is missing, locked or unread.
        /// </summary>
        private int COOFinal;
        private int COOInicial;
        private DateTime dataMovimento;
        private decimal descontoICMS;
        private decimal descontoISSQN;
        private decimal descontosNaoFiscais;
        private decimal descontoTotal;
        private decimal grandeTotal;
        /// <summary>
        /// Set together with GTInicial in Montar's finally block, from the two-element result of
        /// informacao.BuscarGrandeTotalInicialFinal.
        /// </summary>
        private decimal GTFinal;
        private decimal GTInicial;
        /// <summary>
        /// Used by Montar for the ISS rate flags, the non-ICMS totalizer descriptions and the
        /// grand-total bounds.
        /// </summary>
        private Informacao informacao;
        private decimal isencaoICMS;
        private decimal isencaoISSQN;
        private decimal isencaoTotal;
        private decimal naoIncidenciaICMS;
        private decimal naoIncidenciaISSQN;
        private decimal naoIncidenciaTotal;
        private int numeroComprovantesCreditoDebito;
        private int numeroComprovantesCreditoDebitoCancelados;
        private int numeroComprovantesCreditoDebitoNaoEmitidos;
        private int numeroCupomReducao;
        private int numeroCuponsCancelados;
        private int numeroCuponsEmitidos;
        private int numeroImpressoesFitaDetalhe;
        private int numeroOperacaoesNaoFiscaisCanceladas;
        private int numeroOperacoesNaoFiscais;
        private int numeroReducoes;
        private int numeroRelatoriosGerenciais;
        /// <summary>
        /// Used only by Montar, to read the receipt range from the XML field store.
        /// </summary>
        private ImpressoraFiscal printer;
        private bool reducaoAutomatica;
        private decimal sangria;
        private decimal substituicaoICMS;
        private decimal substituicaoISSQN;
        private decimal substituicaoTotal;
        private decimal suprimento;
        /// <summary>
        /// A reply of exactly this many bytes is parsed with the long layout; any other length that
        /// still matches tamanhoDados goes to the short layout.
        /// </summary>
        private int TAMANHO_RETORNO_CONVENIO_85 = 621;
        private TotalizadoresNaoSujeitosICMS totalizadores;
        private decimal vendaBruta;
        #endregion Fields


        #region Methods

        internal enum TipoReducaoZ : byte
        {
            Automatica = 0,
            PorComando = 1,

        }


        /// <summary>
        /// Método utilizado para montar os dados da redução Z a partir do byte[]
        /// </summary>
        /// <param name="dadosReducao">Bytes de retorno</param>
        private void Montar(byte[] dadosReducao, int tamanhoDados)
        {
            // A null buffer or a length mismatch skips the whole body without any exception, and
            // every field keeps the value it had at construction.
            if(dadosReducao != null && dadosReducao.Length == tamanhoDados)
            {
                // The first byte carries the automatic-reduction flag in both layouts.
                byte[] dado = new byte[1];
                Array.Copy(dadosReducao, 0, dado, 0, 1);
                try
                {
                    // Only a decoded value of exactly 1 marks the reduction as automatic; any
                    // other number sets the flag to false.
                    if(int.Parse(ParametroRetorno.BCDtoString(dado)) == 1)
                    {
                        reducaoAutomatica = true;
                    }
                    else
                        reducaoAutomatica = false;
                }
                catch
                {
                    // Any failure while decoding or parsing the flag byte is treated as an
                    // automatic reduction instead of aborting the parse.
                    reducaoAutomatica = true;
                }

                // Long layout: every later offset in this branch is a byte position in the
                // 621-byte reply, ending with the three date bytes at 618 to 620.
                if(tamanhoDados == TAMANHO_RETORNO_CONVENIO_85)
                {
                    // Bytes 1 to 149 become one digit string; the Substring offsets below reach
                    // character 298, which is two characters for each of the 149 bytes.
                    dado = new byte[149];
                    Array.Copy(dadosReducao, 1, dado, 0, 149);
                    string pegaResultado = null;
                    pegaResultado = ParametroRetorno.BCDtoString(dado);

                    // The counters are consecutive slices of 4 or 6 characters: 0–3, 4–7, 8–13,
                    // 14–19, 20–25, 26–31, 32–37, 38–41 and 42–45. Characters 46 to 165 are not
                    // read into any counter.
                    contadorReinicioOperacao = int.Parse(pegaResultado.Substring(0, 4));
                    numeroReducoes = int.Parse(pegaResultado.Substring(4, 4));
                    numeroCupomReducao = int.Parse(pegaResultado.Substring(8, 6));
                    numeroOperacoesNaoFiscais = int.Parse(pegaResultado.Substring(14, 6));
                    numeroCuponsEmitidos = int.Parse(pegaResultado.Substring(20, 6));
                    numeroRelatoriosGerenciais = int.Parse(pegaResultado.Substring(26, 6));
                    numeroImpressoesFitaDetalhe = int.Parse(pegaResultado.Substring(32, 6));
                    numeroOperacaoesNaoFiscaisCanceladas = int.Parse(pegaResultado.Substring(38, 4));
                    numeroCuponsCancelados = int.Parse(pegaResultado.Substring(42, 4));
                    // Thirty 4-digit report counters sit back to back from character 166.
                    contadoresRelatoriosGerenciais = new int[30];
                    // indice moves with i, so i = 0 reads characters 166–169 and i = 29 reads
                    // 282–285. The block therefore ends exactly where the credit/debit receipt
                    // counters start at 286.
                    for(int i = 0, indice = 166; i < 30; i++,
                        indice += 4)
                    {
                        contadoresRelatoriosGerenciais[i] = int.Parse(pegaResultado.Substring(indice, 4));
                    }
                    // These three 4-digit counters are read only in this layout; the short layout
                    // leaves them at zero.
                    numeroComprovantesCreditoDebito = int.Parse(pegaResultado.Substring(286, 4));
                    numeroComprovantesCreditoDebitoNaoEmitidos = int.Parse(pegaResultado.Substring(290, 4));
                    numeroComprovantesCreditoDebitoCancelados = int.Parse(pegaResultado.Substring(294, 4));

                    // Money values carry two implied decimals, so each amount is divided by 100;
                    // for example, a decoded grand total of 000000000000123456 becomes 1234.56.
                    dado = new byte[9];
                    Array.Copy(dadosReducao, 150, dado, 0, 9);
                    grandeTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    // The rate buffer starts with a byte fixed at 16, followed by the 32 bytes at
                    // 586 to 617; the short layout takes that first byte from the reply instead.
                    byte[] dadosAliquotas = new byte[33];
                    dadosAliquotas[0] = 16;
                    Array.Copy(dadosReducao, 586, dadosAliquotas, 1, 32);
                    // Per-rate ICMS data is the 112 bytes at 159 to 270, directly after the grand
                    // total.
                    byte[] dadosAliquotasICMS = new byte[112];
                    Array.Copy(dadosReducao, 159, dadosAliquotasICMS, 0, 112);
                    // informacao supplies the ISS rate flags, so this call relies on the
                    // constructor having stored informacao before calling Montar.
                    aliquotas = new Aliquotas(dadosAliquotas, dadosAliquotasICMS, informacao.BuscarFlagAliquotasISS());

                    // dado is reused for every 7-byte amount, and each Array.Copy overwrites all
                    // seven bytes, so nothing from the previous field remains. Offsets 271, 278
                    // and 285 hold the ICMS exemption, non-incidence and substitution amounts.
                    dado = new byte[7];
                    Array.Copy(dadosReducao, 271, dado, 0, 7);
                    isencaoICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;
                    Array.Copy(dadosReducao, 278, dado, 0, 7);
                    naoIncidenciaICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;
                    Array.Copy(dadosReducao, 285, dado, 0, 7);
                    substituicaoICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    // The ISSQN counterparts follow at 292, 299 and 306.
                    Array.Copy(dadosReducao, 292, dado, 0, 7);
                    isencaoISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;
                    Array.Copy(dadosReducao, 299, dado, 0, 7);
                    naoIncidenciaISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;
                    Array.Copy(dadosReducao, 306, dado, 0, 7);
                    substituicaoISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    // This layout has no separate totals, so each total is the sum of its ICMS and
                    // ISSQN parts; for example, 12.00 plus 3.50 gives an isencaoTotal of 15.50.
                    isencaoTotal = isencaoICMS + isencaoISSQN;
                    naoIncidenciaTotal = naoIncidenciaICMS + naoIncidenciaISSQN;
                    substituicaoTotal = substituicaoICMS + substituicaoISSQN;

                    // Discount, surcharge and cancellation values alternate between ICMS and ISSQN
                    // in the reply (313, 320, 327, 334, 341, 348), so the ICMS reads here take
                    // every other 7-byte slot.
                    Array.Copy(dadosReducao, 313, dado, 0, 7);
                    descontoICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;
                    Array.Copy(dadosReducao, 327, dado, 0, 7);
                    acrescimoICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;
                    Array.Copy(dadosReducao, 341, dado, 0, 7);
                    cancelamentoICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    // The ISSQN reads fill the slots skipped above: 320, 334 and 348.
                    Array.Copy(dadosReducao, 320, dado, 0, 7);
                    descontoISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;
                    Array.Copy(dadosReducao, 334, dado, 0, 7);
                    acrescimoISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;
                    Array.Copy(dadosReducao, 348, dado, 0, 7);
                    cancelamentoISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    // These totals are built the same way as the exemption totals, from the two
                    // parts just read.
                    descontoTotal = descontoICMS + descontoISSQN;
                    acrescimoTotal = acrescimoICMS + acrescimoISSQN;
                    cancelamentoTotal = cancelamentoICMS + cancelamentoISSQN;

                    // The non-ICMS totalizer values take the 196 bytes at 355 to 550.
                    byte[] dadosTotalizadoresNaoSujeitosICMS = new byte[196];
                    Array.Copy(dadosReducao, 355, dadosTotalizadoresNaoSujeitosICMS, 0, 196);
                    byte[] dadosConstantesTotalizadoresNaoSujeitosICMS = new byte[60];
                    // This slice reads bytes 24 to 83, which also lie inside the 1–149 range
                    // already decoded into counter digits, so the same bytes feed both.
                    Array.Copy(dadosReducao, 24, dadosConstantesTotalizadoresNaoSujeitosICMS, 0, 60);
                    // The last argument is 28 here and 9 in the short layout; in both layouts the
                    // value block is seven times that number (28 × 7 = 196, 9 × 7 = 63). The
                    // descriptions come from informacao.
                    totalizadores = new TotalizadoresNaoSujeitosICMS(informacao.BuscarDescricaoTotalizadoresNaoSujeitosICMS(),
                        dadosTotalizadoresNaoSujeitosICMS,
                        dadosConstantesTotalizadoresNaoSujeitosICMS,
                        28);

                    // Sangria, suprimento, and the non-fiscal discount, surcharge and cancellation
                    // totals are five consecutive 7-byte amounts from 551 to 585.
                    Array.Copy(dadosReducao, 551, dado, 0, 7);
                    sangria = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    Array.Copy(dadosReducao, 558, dado, 0, 7);
                    suprimento = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    Array.Copy(dadosReducao, 565, dado, 0, 7);
                    descontosNaoFiscais = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    Array.Copy(dadosReducao, 572, dado, 0, 7);
                    acrescimosNaoFiscais = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    Array.Copy(dadosReducao, 579, dado, 0, 7);
                    cancelamentosNaoFiscais = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    // The movement date is the last three bytes of the reply, 618 to 620.
                    dado = new byte[3];
                    Array.Copy(dadosReducao, 618, dado, 0, 3);
                    // Three zero bytes mean no date and map to DateTime.MinValue; without this
                    // check the DateTime constructor would receive month 0 and throw.
                    if(dado[0] == 0 && dado[1] == 0 && dado[2] == 0)
                        dataMovimento = DateTime.MinValue;
                    else
                    {
                        string pegaData = ParametroRetorno.BCDtoString(dado);
                        // The decoded string is day, month, then a two-digit year. 20 + the year
                        // digits is string concatenation, giving a four-character year that starts
                        // with 20. An out-of-range day or month makes the DateTime constructor
                        // throw, which aborts Montar.
                        dataMovimento = new DateTime(int.Parse(20 + pegaData.Substring(4, 2)),
                                int.Parse(pegaData.Substring(2, 2)),
                                int.Parse(pegaData.Substring(0, 2)));
                    }
                }
                else
                {
                    // PEGA GRAND 
                    dado = new byte[9];
                    // Short layout: the fields are packed from byte 1 to byte 300, so the reply
                    // needs at least 301 bytes for every Array.Copy below to succeed. The grand
                    // total is bytes 1 to 9.
                    Array.Copy(dadosReducao, 1, dado, 0, 9);
                    grandeTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    // PEGA CANCEL
                    dado = new byte[7];
                    // Only combined values exist here: cancellations at 10 to 16 and discounts at
                    // 17 to 23. The ICMS and ISSQN splits stay at zero.
                    Array.Copy(dadosReducao, 10, dado, 0, 7);
                    cancelamentoTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    // PEGA DESCONTO
                    dado = new byte[7];
                    Array.Copy(dadosReducao, 17, dado, 0, 7);
                    descontoTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    // PEGA ALIQUOTAS, ISENCAO , SUBSTITUICAO E NAO INCIDENCIA
                    byte[] dadosAliquotas = new byte[33];
                    // The rate header byte sits at 290, after the tables and counters, so it is
                    // fetched out of order.
                    Array.Copy(dadosReducao, 290, dadosAliquotas, 0, 1);
                    string numeroTotalizador = null;
                    byte[] bufferNumeroTotalizador = new byte[1];
                    bufferNumeroTotalizador[0] = dadosAliquotas[0];
                    numeroTotalizador = ParametroRetorno.BCDtoString(bufferNumeroTotalizador);
                    // The header byte is replaced by the number parsed from its decoded digits, so
                    // Aliquotas receives that number rather than the raw reply byte; a decoded
                    // string that is not a number makes byte.Parse throw.
                    dadosAliquotas[0] = byte.Parse(numeroTotalizador);
                    // Rate bytes 24 to 55 follow the header, and the ICMS rate data follows at 56
                    // to 167.
                    Array.Copy(dadosReducao, 24, dadosAliquotas, 1, 32);
                    byte[] dadosAliquotasICMS = new byte[112];
                    Array.Copy(dadosReducao, 56, dadosAliquotasICMS, 0, 112);
                    aliquotas = new Aliquotas(dadosAliquotas,
                        dadosAliquotasICMS,
                        informacao.BuscarFlagAliquotasISS());

                    // Exemption, non-incidence, substitution, sangria and suprimento are
                    // consecutive 7-byte amounts at 168, 175, 182, 189 and 196; this layout
                    // carries only the combined totals.
                    Array.Copy(dadosReducao, 168, dado, 0, 7);
                    isencaoTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    Array.Copy(dadosReducao, 175, dado, 0, 7);
                    naoIncidenciaTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    Array.Copy(dadosReducao, 182, dado, 0, 7);
                    substituicaoTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    Array.Copy(dadosReducao, 189, dado, 0, 7);
                    sangria = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    Array.Copy(dadosReducao, 196, dado, 0, 7);
                    suprimento = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    // Non-ICMS totalizer values are the 63 bytes at 203 to 265, and their
                    // constants are the 18 bytes at 266 to 283.
                    byte[] dadosTotalizadoresNaoSujeitosICMS = new byte[63];
                    Array.Copy(dadosReducao, 203, dadosTotalizadoresNaoSujeitosICMS, 0, 63);
                    byte[] dadosConstantesTotalizadoresNaoSujeitosICMS = new byte[18];
                    Array.Copy(dadosReducao, 266, dadosConstantesTotalizadoresNaoSujeitosICMS, 0, 18);
                    totalizadores = new TotalizadoresNaoSujeitosICMS(informacao.BuscarDescricaoTotalizadoresNaoSujeitosICMS(),
                        dadosTotalizadoresNaoSujeitosICMS,
                        dadosConstantesTotalizadoresNaoSujeitosICMS,
                        9);                    

                    // These are 3-byte counters: the reduction receipt number at 284 to 286 and
                    // the non-fiscal operation count at 287 to 289. The other counters stay at
                    // zero in this layout.
                    dado = new byte[3];
                    Array.Copy(dadosReducao, 284, dado, 0, 3);
                    numeroCupomReducao = int.Parse(ParametroRetorno.BCDtoString(dado));
                    Array.Copy(dadosReducao, 287, dado, 0, 3);
                    numeroOperacoesNaoFiscais = int.Parse(ParametroRetorno.BCDtoString(dado));
                    // The date bytes 291 to 293 skip byte 290, already used as the rate header;
                    // the all-zero rule and day-month-year order match the long layout.
                    Array.Copy(dadosReducao, 291, dado, 0, 3);
                    if(dado[0] == 0 && dado[1] == 0 && dado[2] == 0)
                        dataMovimento = DateTime.MinValue;
                    else
                    {
                        string pegaData = ParametroRetorno.BCDtoString(dado);
                        dataMovimento = new DateTime(int.Parse(20 + pegaData.Substring(4, 2)),
                                int.Parse(pegaData.Substring(2, 2)),
                                int.Parse(pegaData.Substring(0, 2)));
                    }

                    // dado was shrunk to 3 bytes for the counters and date, so it is reallocated
                    // before reading the 7-byte surcharge total at 294 to 300.
                    dado = new byte[7];
                    Array.Copy(dadosReducao, 294, dado, 0, 7);
                    acrescimoTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100;

                    // This layout has no per-report counters, so a 30-slot zero array gives
                    // ContadoresRelatoriosGerenciais and ToString the same shape as the long
                    // layout.
                    contadoresRelatoriosGerenciais = new int[30];
                    for(int i = 0; i < 30; i++)
                    {
                        contadoresRelatoriosGerenciais[i] = 0;
                    }

                }

                //calculando a venda bruta
                vendaBruta = 0;
                // Gross sales are rebuilt from zero: the accumulated value of every taxed rate
                // plus the substitution, exemption, non-incidence, cancellation and discount
                // totals; surcharges are not added. Rates of 100.00 and 50.00, substitution 10.00,
                // exemption 5.00, cancellations 2.00 and discounts 3.00 give 170.00. Both branches
                // set aliquotas before this loop, and each pass goes through the logging getter.
                foreach(Aliquota a in this.TotalizadoresTributados)                
                    this.vendaBruta += a.ValorAcumulado;

                this.vendaBruta += this.substituicaoTotal;
                this.vendaBruta += this.isencaoTotal;
                this.vendaBruta += this.naoIncidenciaTotal;
                this.vendaBruta += this.cancelamentoTotal;
                this.vendaBruta += this.descontoTotal;

                // The receipt range comes from the printer's XML store, not from the reply bytes.
                try
                {
                    // Both values come from the DadosReducao section; a non-numeric value makes
                    // int.Parse throw, and the bare catch below rethrows it.
                    string pegainformacao = printer.ReadXmlField("DadosReducao", "COOInicial");
                    COOInicial = int.Parse(pegainformacao);
                    pegainformacao = printer.ReadXmlField("DadosReducao", "COOFinal");
                    COOFinal = int.Parse(pegainformacao);
                }
                catch(PririroException ex)
                {
                    // Only a missing, locked or unread file is tolerated, which zeroes both
                    // receipt numbers; any other PririroException is rethrown.
                    if(ex.Codigo == PririroException.CodigoErro.ArquivoNaoExisteOUBloqueado ||
                        ex.Codigo == PririroException.CodigoErro.ArquivoNaoLido)
                    {
                        COOInicial = 0;
                        COOFinal = 0;
                    }
                    else
                        throw;
                }
                catch
                {
                    // Rethrows every other exception unchanged; the finally block still runs
                    // first.
                    throw;
                }
                finally
                {
                    // The finally block always loads the grand-total bounds, even while an
                    // exception is propagating. If BuscarGrandeTotalInicialFinal itself throws,
                    // that exception replaces the pending one. Its result must hold at least two
                    // elements.
                    decimal[] limites = new decimal[2];
                    limites = informacao.BuscarGrandeTotalInicialFinal();
                    GTInicial = limites[0];
                    GTFinal = limites[1];
                }
            }
        }

        /// <summary>
        /// Retorna os dados da Redução Z em forma de string sendo que os campos estão
        /// separados por vírgula
        /// </summary>
        /// <returns>Dados da Redução Z em string</returns>
        public override string ToString()
        {
            // The record is written back to back with no separators, in this order: flag,
            // counters, 30 report counters, amounts, grand total, rates, non-ICMS totalizers,
            // gross sales, receipt range and grand-total bounds. Validacao.FormataValor receives
            // each field's width as its second argument.
            Validacao val = new Validacao();
            StringBuilder retorno = new StringBuilder(2916);

            // This is a single character: 1 for an automatic reduction, 0 otherwise.
            if(reducaoAutomatica)
                retorno.Append("1");
            else
                retorno.Append("0");

            // The first nine widths match the digit slices Montar reads from the long layout: 4,
            // 4, 6, 6, 6, 6, 6, 4, 4.
            retorno.Append(val.FormataValor(contadorReinicioOperacao, 4));
            retorno.Append(val.FormataValor(numeroReducoes, 4));
            retorno.Append(val.FormataValor(numeroCupomReducao, 6));
            retorno.Append(val.FormataValor(numeroOperacoesNaoFiscais, 6));
            retorno.Append(val.FormataValor(numeroCuponsEmitidos, 6));
            retorno.Append(val.FormataValor(numeroRelatoriosGerenciais, 6));
            retorno.Append(val.FormataValor(numeroImpressoesFitaDetalhe, 6));

            // Unlike the reply, the three credit/debit counters come straight after the
            // cancellation counters here, before the 30 report counters.
            retorno.Append(val.FormataValor(numeroOperacaoesNaoFiscaisCanceladas, 4));
            retorno.Append(val.FormataValor(numeroCuponsCancelados, 4));
            retorno.Append(val.FormataValor(numeroComprovantesCreditoDebito, 4));
            retorno.Append(val.FormataValor(numeroComprovantesCreditoDebitoNaoEmitidos,
                4));
            retorno.Append(val.FormataValor(numeroComprovantesCreditoDebitoCancelados, 4));

            // Always writes 30 slots; the index guard covers the single-slot array left when
            // Montar never ran and writes zero for slots 1 to 29.
            for(int i = 0; i < 30; i++)
            {
                retorno.AppendFormat(CultureInfo.CurrentCulture,
                                 val.FormataValor(i < contadoresRelatoriosGerenciais.Length ? contadoresRelatoriosGerenciais[i] : 0, 4));
            }
            // Each amount takes 14 positions, and for each tax the total comes before its ICMS and
            // ISSQN parts.
            retorno.Append(val.FormataValor(isencaoTotal, 14));
            retorno.Append(val.FormataValor(isencaoICMS, 14));
            retorno.Append(val.FormataValor(isencaoISSQN, 14));
            retorno.Append(val.FormataValor(naoIncidenciaTotal, 14));
            retorno.Append(val.FormataValor(naoIncidenciaICMS, 14));
            retorno.Append(val.FormataValor(naoIncidenciaISSQN, 14));
            retorno.Append(val.FormataValor(substituicaoTotal, 14));
            retorno.Append(val.FormataValor(substituicaoICMS, 14));
            retorno.Append(val.FormataValor(substituicaoISSQN, 14));
            retorno.Append(val.FormataValor(descontoTotal, 14));
            retorno.Append(val.FormataValor(descontoICMS, 14));
            retorno.Append(val.FormataValor(descontoISSQN, 14));
            retorno.Append(val.FormataValor(acrescimoTotal, 14));
            retorno.Append(val.FormataValor(acrescimoICMS, 14));
            retorno.Append(val.FormataValor(acrescimoISSQN, 14));
            retorno.Append(val.FormataValor(cancelamentoTotal, 14));
            retorno.Append(val.FormataValor(cancelamentoICMS, 14));
            retorno.Append(val.FormataValor(cancelamentoISSQN, 14));
            retorno.Append(val.FormataValor(descontosNaoFiscais, 14));
            retorno.Append(val.FormataValor(acrescimosNaoFiscais, 14));
            retorno.Append(val.FormataValor(cancelamentosNaoFiscais, 14));
            retorno.Append(val.FormataValor(sangria, 14));
            retorno.Append(val.FormataValor(suprimento, 14));
            // The grand total takes 18 positions, more than the 14 used for the other amounts.
            retorno.Append(val.FormataValor(grandeTotal, 18));

            // The rates come from Aliquotas.ToString, and blanks then pad the list to 16 entries.
            if(aliquotas != null)
                retorno.Append(aliquotas.ToString());
            // Each missing entry is 24 spaces, because "{0,-24:G}" left-aligns a single space in a
            // 24-character field. With 5 rates, 11 blank entries add 264 spaces. With null
            // aliquotas all 16 entries are blank, and a count above 16 adds none.
            for(int i = 0; i < 16 - (aliquotas == null ? 0 : aliquotas.Count); i++)
                retorno.AppendFormat(CultureInfo.CurrentCulture,
                    "{0,-24:G}",
                    " ");

            if(totalizadores != null)
                retorno.Append(totalizadores.ToString());
            // The non-ICMS totalizers are padded the same way, up to 50 entries of 39 spaces; 10
            // totalizers leave 40 × 39 = 1560 spaces.
            for(int i = 0; i < 50 - (totalizadores == null ? 0 : totalizadores.Count); i++)
                retorno.AppendFormat(CultureInfo.CurrentCulture,
                    "{0,-39:G}",
                    " ");
            // Derived and external values close the record: gross sales (18), first and last
            // receipt numbers (6 each), then the two grand-total bounds (18 each).
            retorno.Append(val.FormataValor(vendaBruta, 18));
            retorno.Append(val.FormataValor(COOInicial, 6));
            retorno.Append(val.FormataValor(COOFinal, 6));
            retorno.Append(val.FormataValor(GTInicial, 18));
            retorno.Append(val.FormataValor(GTFinal, 18));
            return retorno.ToString();
        }
        #endregion Methods

        #region Properties

        /// <summary>
        /// Total geral dos acréscimos nas saídas tributadas pelo ICMS.
        /// </summary>
        public decimal AcrescimoICMS
        {
            get
            {
                // Every getter in this class logs the property name and current value through
                // ImpressoraFiscal.Logger before returning, so each read produces a log entry,
                // including the reads Montar makes through TotalizadoresTributados.
                ImpressoraFiscal.Logger.LogProperty(this, "AcrescimoICMS", acrescimoICMS);
                return acrescimoICMS;
            }
        }

        /// <summary>
        /// Total geral dos acréscimos referentes ao ISSQN
        /// </summary>
        public decimal AcrescimoISSQN
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "AcrescimoISSQN", acrescimoISSQN);
                return acrescimoISSQN;
            }
        }

        /// <summary>
        /// Total geral dos acréscimos em operações não fiscais.
        /// </summary>
        public decimal AcrescimosNaoFiscais
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "AcrescimosNaoFiscais", acrescimosNaoFiscais);
                return acrescimosNaoFiscais;
            }
        }

        /// <summary>
        /// Total geral de acréscimos nas saídas tributadas e não tributadas.
        /// </summary>
        public decimal AcrescimoTotal
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "AcrescimoTotal", acrescimoTotal);
                return acrescimoTotal;
            }
        }

        /// <summary>
        /// Total geral dos cancelamentos referentes ao ICMS.
        /// </summary>
        public decimal CancelamentoICMS
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "CancelamentoICMS", cancelamentoICMS);
                return cancelamentoICMS;
            }
        }

        /// <summary>
        /// Total geral dos cancelamentos referentes ao ISSQN
        /// </summary>
        public decimal CancelamentoISSQN
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "CancelamentoISSQN", cancelamentoISSQN);
                return cancelamentoISSQN;
            }
        }

        /// <summary>
        /// Total de cancelamentos em operações não fiscais.
        /// </summary>
        public decimal CancelamentosNaoFiscais
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "CancelamentosNaoFiscais", cancelamentosNaoFiscais);
                return cancelamentosNaoFiscais;
            }
        }

        /// <summary>
        /// Total geral dos cancelamentos
        /// </summary>
        public decimal CancelamentoTotal
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "CancelamentoTotal", cancelamentoTotal);
                return cancelamentoTotal;
            }
        }

        /// <summary>
        /// Vetor com os contadores dos relatórios gerenciais.
        /// O relatório, cujo valor do contador está na posição 1 do
        /// vetor, está estampado no tipo mais baixo.
        /// O maior índice refere-se aos relatórios estampados no tipo mais
        /// alto.
        /// </summary>
        public int[] ContadoresRelatoriosGerenciais
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "ContadoresRelatoriosGerenciais",
                    contadoresRelatoriosGerenciais);
                // Returns the stored array itself, not a copy, so a caller that changes an element
                // also changes what ToString writes.
                return contadoresRelatoriosGerenciais;
            }
        }

        /// <summary>
        /// Total geral da venda bruta. Corresponde a soma dos totalizadores parciais
        /// tributados com alíquotas, das substituições, isenções e não incidências,
        /// do total de cancelamentos e do total de descontos
        /// </summary>
        public decimal VendaBruta
        {
            get
            {
                // Computed once in Montar; zero if the object was built without reply bytes or the
                // bytes were rejected.
                ImpressoraFiscal.Logger.LogProperty(this, "VendaBruta", vendaBruta);
                return vendaBruta;
            }
        }

        /// <summary>
        /// Contador de reinício de operação
        /// </summary>
        public int ContadorReinicioOperacao
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "ContadorReinicioOperacao", contadorReinicioOperacao);
                return contadorReinicioOperacao;
            }
        }

        /// <summary>
        /// Contador de reduções Z emitidas
        /// </summary>
        public int NumeroReducoes
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NumeroReducoes", numeroReducoes);
                return numeroReducoes;
            }
        }

        /// <summary>
        /// Número do primeiro cupom fiscal do período
        /// </summary>
        public int CupomInicial
        {
            get
            {
                // Zero when the printer's XML file was missing, locked or unread during Montar.
                ImpressoraFiscal.Logger.LogProperty(this, "CupomInicial", COOInicial);
                return COOInicial;
            }
        }

        /// <summary>
        /// Número do último cupom fiscal do período
        /// </summary>
        public int CupomFinal
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "CupomFinal", COOFinal);
                return COOFinal;
            }
        }

        /// <summary>
        /// Grande total do primeiro cupom do período
        /// </summary>
        public decimal GrandeTotalInicial
        {
            get
            {
                // Comes from Informacao rather than the reply bytes, and is loaded even when
                // reading the receipt range failed.
                ImpressoraFiscal.Logger.LogProperty(this, "GrandeTotalInicial", GTInicial);
                return GTInicial;
            }
        }

        /// <summary>
        /// Grande total do último cupom do período
        /// </summary>
        public decimal GrandeTotalFinal
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "GrandeTotalFinal", GTFinal);
                return GTFinal;
            }
        }

        /// <summary>
        /// Número do cupom da redução
        /// </summary>
        public int NumeroCupomReducao
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NumeroCupomReducao", numeroCupomReducao);
                return numeroCupomReducao;
            }
        }

        /// <summary>
        /// Número de operações não-fiscais
        /// </summary>
        public int NumeroOperacoesNaoFiscais
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NumeroOperacoesNaoFiscais", numeroOperacoesNaoFiscais);
                return numeroOperacoesNaoFiscais;
            }
        }

        /// <summary>
        /// Contém a data a que a redução se refere
        /// </summary>
        public DateTime DataMovimento
        {
            get
            {
                // DateTime.MinValue when the reply's date bytes were all zero, and also when
                // Montar never ran, since that is the field's default.
                ImpressoraFiscal.Logger.LogProperty(this, "DataMovimento", dataMovimento);
                return dataMovimento;
            }
        }

        /// <summary>
        /// Contador de cupons emitidos
        /// </summary>
        public int NumeroCuponsEmitidos
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NumeroCuponsEmitidos", numeroCuponsEmitidos);
                return numeroCuponsEmitidos;
            }
        }

        /// <summary>
        /// Contador de gerencial emitidos
        /// </summary>
        public int NumeroRelatoriosGerenciais
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NumeroRelatoriosGerenciais", numeroRelatoriosGerenciais);
                return numeroRelatoriosGerenciais;
            }
        }

        /// <summary>
        /// Contador de fitas detalhes emitidas
        /// </summary>
        public int NumeroImpressoesFitaDetalhe
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NumeroImpressoesFitaDetalhe", numeroImpressoesFitaDetalhe);
                return numeroImpressoesFitaDetalhe;
            }
        }

        /// <summary>
        /// Acumulador de suprimentos
        /// </summary>
        public decimal Suprimento
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "Suprimento", suprimento);
                return suprimento;
            }
        }

        /// <summary>
        /// Acumulador de retiradas
        /// </summary>
        public decimal Sangria
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "Sangria", sangria);
                return sangria;
            }
        }

        /// <summary>
        /// Total geral dos descontos referentes ao ICMS.
        /// </summary>
        public decimal DescontoICMS
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "DescontoICMS", descontoICMS);
                return descontoICMS;
            }
        }

        /// <summary>
        /// Total geral dos descontos referentes ao ISSQN
        /// </summary>
        public decimal DescontoISSQN
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "DescontoISSQN", descontoISSQN);
                return descontoISSQN;
            }
        }

        /// <summary>
        /// Total de descontos em operações não fiscais.
        /// </summary>
        public decimal DescontosNaoFiscais
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "DescontosNaoFiscais", descontosNaoFiscais);
                return descontosNaoFiscais;
            }
        }

        /// <summary>
        /// Total geral dos descontos
        /// </summary>
        public decimal DescontoTotal
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "DescontoTotal", descontoTotal);
                return descontoTotal;
            }
        }

        /// <summary>
        /// Grande total no momento da última Redução Z
        /// </summary>
        public decimal GrandeTotal
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "GrandeTotal", grandeTotal);
                return grandeTotal;
            }
        }

        /// <summary>
        /// Propriedade contendo as informações dos totalizadores tributados com alíquota
        /// </summary>
        public Aliquotas TotalizadoresTributados
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "TotalizadoresTributados", aliquotas);
                // Null when Montar never ran; otherwise built from the rate bytes of whichever
                // layout was parsed.
                return aliquotas;
            }
        }

        /// <summary>
        /// Propriedade contendo as informações dos totalizadores parciais não sujeitos ao ICMS
        /// </summary>
        public TotalizadoresNaoSujeitosICMS TotalizadoresNaoSujeitosICMS
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "TotalizadoresNaoSujeitosICMS", totalizadores);
                // Null when Montar never ran; otherwise built with 28 entries' worth of data in
                // the long layout or 9 in the short one.
                return totalizadores;
            }
        }

        /// <summary>
        /// Total geral dos isenções referentes ao ICMS.
        /// </summary>
        public decimal IsencaoICMS
        {
            get
            {
                // The separate ICMS and ISSQN figures are filled only from the 621-byte layout; in
                // the short layout only the matching total is set and these stay zero.
                ImpressoraFiscal.Logger.LogProperty(this, "IsencaoICMS", isencaoICMS);
                return isencaoICMS;
            }
        }

        /// <summary>
        /// Total geral das isenções referentes ao ISSQN
        /// </summary>
        public decimal IsencaoISSQN
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "IsencaoISSQN", isencaoISSQN);
                return isencaoISSQN;
            }
        }

        /// <summary>
        /// Total geral das isenções
        /// </summary>
        public decimal IsencaoTotal
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "IsencaoTotal", isencaoTotal);
                return isencaoTotal;
            }
        }

        /// <summary>
        /// Total geral dos não incidência referentes ao ICMS.
        /// </summary>
        public decimal NaoIncidenciaICMS
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NaoIncidenciaICMS", naoIncidenciaICMS);
                return naoIncidenciaICMS;
            }
        }

        /// <summary>
        /// Total geral das não incidência referentes ao ISSQN
        /// </summary>
        public decimal NaoIncidenciaISSQN
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NaoIncidenciaISSQN", naoIncidenciaISSQN);
                return naoIncidenciaISSQN;
            }
        }

        /// <summary>
        /// Total geral das não incidências
        /// </summary>
        public decimal NaoIncidenciaTotal
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NaoIncidenciaTotal", naoIncidenciaTotal);
                return naoIncidenciaTotal;
            }
        }

        /// <summary>
        /// Total geral dos substituições referentes ao ICMS.
        /// </summary>
        public decimal SubstituicaoICMS
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "SubstituicaoICMS", substituicaoICMS);
                return substituicaoICMS;
            }
        }

        /// <summary>
        /// Total geral das substituições referentes ao ISSQN
        /// </summary>
        public decimal SubstituicaoISSQN
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "SubstituicaoISSQN", substituicaoISSQN);
                return substituicaoISSQN;
            }
        }

        /// <summary>
        /// Total geral das substituições
        /// </summary>
        public decimal SubstituicaoTotal
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "SubstituicaoTotal", substituicaoTotal);
                return substituicaoTotal;
            }
        }

        /// <summary>
        /// Contador para o controle de comprovantes de crédito e débito emitidos.
        /// Esse contador é reiniciado a partir do Conv. 85/93.
        /// (Só utilizado no Convenio 85 - Modelo 5)
        /// </summary>
        public int NumeroComprovantesCreditoDebito
        {
            get
            {
                // Read only from the long layout, so it is zero when the short layout was parsed.
                ImpressoraFiscal.Logger.LogProperty(this, "NumeroComprovantesCreditoDebito", numeroComprovantesCreditoDebito);
                return numeroComprovantesCreditoDebito;
            }
        }

        /// <summary>
        /// Contador para o controle de comprovantes de crédito e débito cancelados.
        /// (Só utilizado no Convenio 85 - Modelo 5)
        /// </summary>
        public int NumeroComprovantesCreditoDebitoCancelados
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NumeroComprovantesCreditoDebitoCancelados", numeroComprovantesCreditoDebitoCancelados);
                return numeroComprovantesCreditoDebitoCancelados;
            }
        }

        /// <summary>
        /// Contador para O controle de comproaventes de crédito e débito não emitidos.
        /// Esse contador é reiniciado a partir do Conv. 85/93.
        /// (Só utilizado no Convenio 85 - Modelo 5)
        /// </summary>
        public int NumeroComprovantesCreditoDebitoNaoEmitidos
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NumeroComprovantesCreditoDebitoNaoEmitidos", numeroComprovantesCreditoDebitoNaoEmitidos);
                return numeroComprovantesCreditoDebitoNaoEmitidos;
            }
        }

        /// <summary>
        /// Contador de operações não fiscais canceladas.
        /// Esse contador é reiniciado a partir do Conv. 85/93.
        /// (Só utilizado no Convenio 85 - Modelo 5)
        /// </summary>
        public int NumeroOperacaoesNaoFiscaisCanceladas
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NumeroOperacaoesNaoFiscaisCanceladas", numeroOperacaoesNaoFiscaisCanceladas);
                return numeroOperacaoesNaoFiscaisCanceladas;
            }
        }

        /// <summary>
        /// Contador de cupons fiscais cancelados
        /// Esse contador é reiniciado a partir do Conv. 85/93.
        /// (Só utilizado no Convenio 85 - Modelo 5)
        /// </summary>
        public int NumeroCuponsCancelados
        {
            get
            {
                ImpressoraFiscal.Logger.LogProperty(this, "NumeroCuponsCancelados", numeroCuponsCancelados);
                return numeroCuponsCancelados;
            }
        }

        /// <summary>
        /// Flag que indica se a redução Z executada foi automática ou por comando
        /// </summary>
        public bool ReducaoAutomatica
        {
            get
            {
                // Also true when the flag byte could not be decoded, because Montar treats a parse
                // failure as an automatic reduction.
                ImpressoraFiscal.Logger.LogProperty(this, "ReducaoAutomatica", reducaoAutomatica);
                return reducaoAutomatica;
            }
        }
        #endregion Properties
    }
}
