/*
 * Reads settings, counters, totals, dates and status flags from a fiscal printer and turns each
 * raw reply into strings, decimals, dates, booleans or parsed collection objects. Almost every
 * member follows one pattern. It builds a Comando from command bytes and declares the reply length
 * and format in ParametrosSaida. It then sends the command through ComunicacaoFiscal.Envia, reads
 * the reply with Recebe or RecebeBinario and converts it. The values of comunicacao.ConvenioNovo,
 * the printer model and the firmware version choose the command, the reply length and the byte
 * layout, or cut the query short with a fixed answer or a hardware error. Larger structures such
 * as rates, payment forms, reduction data and totalizers live in static fields, so every instance
 * shares them and they stay cached until ToUpdate clears them.
 */
using Pririro.Util;

using Pririro.Fiscal;
using System;

namespace Pririro.Fiscal.ECF.Informacoes {
  public sealed class Informacao {
    #region Constantes

    /// <summary>
    /// Byte values matched against one-byte replies. ALINHAMENTO_ITEM_ESQUERDA,
    /// CORTE_PROXIMO_DOCUMENTO_HABILITADO, EPROM_CONECTADA, MODO_INTERVENCAO and TRUNCAMENTO are
    /// compared for equality with the whole byte. CANCELAMENTO_CUPOM_2HORAS_HABILITADO,
    /// DESCONTO_ISSQN_HABILITADO and REDUCAOZ_AUTOMATICA_HABILITADA are AND-ed as bit masks. Before
    /// changing a value, check which of the two styles its property uses.
    /// </summary>
    private const byte ALINHAMENTO_ITEM_ESQUERDA = 48;
    private const byte CANCELAMENTO_CUPOM_2HORAS_HABILITADO = 4;
    private const byte CORTE_PROXIMO_DOCUMENTO_HABILITADO = 48;
    private const byte DESCONTO_ISSQN_HABILITADO = 8;
    private const byte EPROM_CONECTADA = 85;
    private const byte MODO_INTERVENCAO = 170;
    /// <summary>
    /// Mask 22 covers three bits at once (2, 4 and 16), so ReducaoZAutomaticaHabilitada reacts when
    /// any one of them is set.
    /// </summary>
    private const byte REDUCAOZ_AUTOMATICA_HABILITADA = 22;
    private const byte SENSOR_POUCO_PAPEL_HABILITADO = 2;
    /// <summary>
    /// Reply lengths for the partial totalizers query. BuscarTotalizadoresParciais requests 436
    /// bytes when ConvenioNovo is true and 219 otherwise. TotalizadoresParciais passes the same
    /// number to the TotalizadoresParciais constructor along with the buffer.
    /// </summary>
    private const int TAMANHO_TOTALIZADORES_PARCIAIS_CONVENIO_85 = 436;
    private const int TAMANHO_TOTALIZADORES_PARCIAIS_CONVENIO_156 = 219;
    private const byte TRUNCAMENTO = 0;

    #endregion

    #region Variaveis Privadas

    /// <summary>
    /// Channel for every command and reply in this class. Its ConvenioNovo and ModeloImpressora
    /// values drive most of the branches below.
    /// </summary>
    private ComunicacaoFiscal comunicacao = null;

    /// <summary>
    /// Lazily filled caches. Because they are static, every Informacao instance in the process
    /// shares them, and data read through one instance is returned by all the others until ToUpdate
    /// sets them back to null.
    /// </summary>
    private static Aliquotas aliquotas = null;
    private static DadosReducaoZ dadosReducao = null;
    private static Departamentos departamentos = null;
    private static FormasPagamento formas = null;
    /// <summary>
    /// Used to reach printer.Informacao, which supplies the firmware version in the model checks
    /// and the cache reset after ProgramaVerificaForma. It is also handed on to DadosReducaoZ.
    /// </summary>
    private ImpressoraFiscal printer = null;
    private static RelatoriosGerenciais relatoriosGerenciais = null;

    /// <summary>
    /// Raw reply buffers kept between calls. buscaTotalizadoresParciais holds the partial totalizer
    /// reply as received, and totalizadoresNaoFiscais holds the regrouped non-ICMS totalizer block.
    /// The private Buscar methods return these very arrays, not copies.
    /// </summary>
    private static byte[] buscaTotalizadoresParciais = null;
    private static byte[] totalizadoresNaoFiscais = null;
    private static TotalizadoresNaoSujeitosICMS totalizadoresNaoSujeitosICMS = null;
    private static TotalizadoresParciais totalizadoresParciais = null;

    #endregion

    #region Construtor

    /// <summary>
    /// Only stores the two references; nothing is sent to the printer until a member is read.
    /// </summary>
    internal Informacao(ComunicacaoFiscal comunicacao, ImpressoraFiscal printer) {
      this.comunicacao = comunicacao;
      this.printer = printer;
    }

    #endregion

    #region Métodos Internos

    //busca as aliquotas cadastradas na impressora
    //comando: 26/IF
    //retorno: 33 bytes
    internal byte[] BuscarAliquotas() {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarAliquotas");
      #endregion
            // Single command byte 0x1A; the 33-byte ASCII reply is returned unparsed, and
            // Aliquotas combines it with the taxed totalizer values and the ISS flags.
            byte[] comando = new byte[] { 0x1A };
      Comando cmd = new Comando(comando);
      // PosicaoStatus is set to Fim here and on most queries in this class; the few commands that
      // skip this line keep whatever default Comando has.
      cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
      // Declares one 33-byte ASCII output field at offset 0. Every query in this class that reads
      // a reply declares exactly one such field, and the length given is the number of bytes the
      // conversion code then indexes into.
      cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 33, ParametroRetorno.TipoFormato.ASC) };
      cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
      comunicacao.Envia(cmd);
      byte[] retorno = comunicacao.RecebeBinario();
      #region log
      ImpressoraFiscal.Logger.LogReturn(retorno);
      #endregion
      return retorno;
    }

    //busca os contadores dos totalizadores nao sujeitos a icms
    //chama a funcao buscarTotalizadoresNaoSujeitosICMS
    //para os dois convenios, os contadores inciam no byte 0
    //retorno: 60 bytes no convenio novo e 100 nos demais convenios
    internal byte[] BuscarContadoresTotalizadoresNaoSujeitosICMS() {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarContadoresTotalizadoresNaoSujeitosICMS");
      #endregion
        #region log
        // SkipClosing is raised before calling BuscarTotalizadoresNaoSujeitosICMS, which logs its
        // own entry and return, and is lowered only after this method has logged its result.
        ImpressoraFiscal.Logger.SkipClosing = true;
        #endregion
            // Gets the combined block, fetching it from the printer only on first use; this method
            // just slices a copy out of it.
            byte[] dados = this.BuscarTotalizadoresNaoSujeitosICMS();
            //o que ta buscando do array dados varia de acordo com o convenio
            byte[] retorno = null;
            // The counters open the block in both layouts. With ConvenioNovo there are 30 counters
            // of 2 bytes, 60 bytes in all; otherwise 50 counters of 2 bytes fill 100 bytes. This
            // matches the regrouping done in BuscarTotalizadoresNaoSujeitosICMS.
            if (this.comunicacao.ConvenioNovo) {
                retorno = new byte[60];
                //busca os 60 primeiros bytes
                System.Array.Copy(dados, 0, retorno, 0, 60);
            }
            else {
                retorno = new byte[100];
        //busca os 100 primeiros bytes.
                System.Array.Copy(dados, 0, retorno, 0, 100);
            }
            #region log
            ImpressoraFiscal.Logger.LogReturn(retorno);
            ImpressoraFiscal.Logger.SkipClosing = false;
            #endregion
      return retorno;
    }

    //busca a descricao dos totalizadores nao sujeitos a icms
    //chama a funcao buscarTotalizadoresNaoSujeitosICMS
    //retorno: 570 bytes no convenio novo e 950 nos demais convenios
    internal byte[] BuscarDescricaoTotalizadoresNaoSujeitosICMS() {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarDescricaoTotalizadoresNaoSujeitosICMS");
      #endregion
        #region log
        ImpressoraFiscal.Logger.SkipClosing = true;
        #endregion
            byte[] dados = this.BuscarTotalizadoresNaoSujeitosICMS();
            byte[] retorno = null;

            // The descriptions follow the counters. With ConvenioNovo they are 30 entries of 19
            // bytes (570) from offset 60; otherwise 50 entries of 19 bytes (950) from offset 100.
            if (this.comunicacao.ConvenioNovo) {
                retorno = new byte[570];
                //busca a descrição dos totalizadores
                System.Array.Copy(dados, 60, retorno, 0, 570);
            }
            else {
                retorno = new byte[950];
                //busca a descrição dos totalizadores
                System.Array.Copy(dados, 100, retorno, 0, 950);
            }
            #region log
            ImpressoraFiscal.Logger.LogReturn(retorno);
            ImpressoraFiscal.Logger.SkipClosing = false;
            #endregion
      return retorno;
    }

    //busca as flags de aliquota de iss
    //comando: 35/29
    //retorno: variavel com 2 caracteres onde o primeiro bit indica se todas as aliquotas de iss estão habilitadas
    //e o segundo indica se o arredondamento esta habilitado para o calculo do icms
    internal byte[] BuscarFlagAliquotasISS() {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarFlagAliquotasISS");
      #endregion
            // Two command bytes with a 2-byte ASCII reply, returned untouched for Aliquotas to
            // interpret.
            byte[] comando = new byte[] { 0x23, 0x1D };
      Comando cmd = new Comando(comando);
      cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
      // Declares a 2-byte reply, so callers can index bytes 0 and 1 of the returned array.
      cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.ASC) };
      cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
      comunicacao.Envia(cmd);
      byte[] retorno = comunicacao.RecebeBinario();
      #region log
      ImpressoraFiscal.Logger.LogReturn(retorno);
      #endregion
      return retorno;
    }

    //busca a grande total inicial e a grande total final
    //dependendo do modelo da impressora não se sabe como se faz essa busca
    //retorno: decimal[] 2 posições
    //  [0] - grande total inicial (decimal)
    //  [1] - grande total final (decimal)
    internal decimal[] BuscarGrandeTotalInicialFinal() {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarGrandeTotalInicialFinal");
      ImpressoraFiscal.Logger.SkipClosing = true;
      #endregion
      // Both entries start at 0, so an unsupported model or old firmware gets {0, 0} rather than
      // an exception.
      decimal[] retorno = new decimal[2];

      // The finally block logs the array and lowers SkipClosing even on the early returns inside
      // the try.
      try {
        // Four models get {0, 0} without any command, and so does an MP4000 whose firmware string
        // sorts below 010002. VersaoFirmware is padded to six digits, so the string comparison
        // orders versions digit by digit: 010001 is below the limit, while 010002 and later go on
        // to query.
        if ((comunicacao.ModeloImpressora == ModeloImpressora.Pririro) || (comunicacao.ModeloImpressora == ModeloImpressora.MP2032) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.Daruma) || (comunicacao.ModeloImpressora == ModeloImpressora.BemaFI2)) {
          //como não sabe o comando
          return retorno;
        }
        else if ((comunicacao.ModeloImpressora == ModeloImpressora.MP4000) && (this.printer.Informacao.VersaoFirmware.CompareTo("010002") < 0)) {
          //a versao 10003 desses modelos retornam esse comando com 21 bytes de retorno ao inves de 23, pois nao possuem 2 bytes
          //informando qual e o maior e menor codigo de produto censurado
          return retorno;
        }
        else {
          byte[] comando = new byte[] { 0x23, 0x49 };
          Comando cmd = new Comando(comando);
          // The 18-byte BCD reply holds two 9-byte amounts: the initial grand total first, the
          // final one second.
          cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 18, ParametroRetorno.TipoFormato.BCD) };
          cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
          comunicacao.Envia(cmd);
          // Raw bytes are kept so that each 9-byte half can be converted separately below.
          byte[] dados = comunicacao.RecebeBinario();

          //pega o primeiro valor e divide por 100
          byte[] tmp = new byte[9];
          // Chunk i covers bytes i*9 to i*9+8. Its BCD digits are parsed and divided by 100 for
          // two implied decimals, so the digits 000000000000012345 become 123.45. Digits that do
          // not parse make decimal.Parse throw, and the exception leaves through the finally
          // block.
          for (int i = 0; i < 2; i++) {
            System.Buffer.BlockCopy(dados, i * 9, tmp, 0, 9);
            retorno[i] = decimal.Parse(ParametroRetorno.BCDtoString(tmp)) / 100;
          }
        }
      }
      finally {
        #region log
        ImpressoraFiscal.Logger.LogReturn(retorno);
        ImpressoraFiscal.Logger.SkipClosing = false;
        #endregion
      }

      return retorno;
    }

    //busca o indice de uma forma de pagamento
    //forma: nome da forma que se quer o indice
    //comando: 71
    //retorno: string de 2 caracteres correspondente ao indice da forma de pagamento
    public string BuscarIndiceFormaPagamento(string forma) {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarIndiceFormaPagamento", forma);
      ImpressoraFiscal.Logger.SkipClosing = true;
      #endregion
      //valida o tamanho do parametro forma
      if (forma.Length < 1 || forma.Length > 16) {
        // A null forma fails on .Length with a NullReferenceException before this check is
        // reached. Empty names and names longer than 16 characters get PARAMETROS_INVALIDOS.
        throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
          PririroException.CodigoErro.PARAMETROS_INVALIDOS);
      }
      // The name is right-padded with spaces to exactly 16 characters, so "Cartao" goes out as
      // Cartao followed by 10 spaces. The result is the two-character index, or "XX", from
      // ProgramaVerificaForma.
      string retorno = ProgramaVerificaForma(forma.PadRight(16));
      #region log
      ImpressoraFiscal.Logger.LogReturn(retorno);
      ImpressoraFiscal.Logger.SkipClosing = false;
      #endregion
      return retorno;
    }

    /// <Sumary>
    /// Busca o indice de uma forma de pagamento
    /// <param name='forma'>Nome da forma que se quer o indice</param>
    /// <param name='fazTEF'>True caso queria informações com relação a uma forma TEF.</param>
    /// </Sumary>
    public string BuscarIndiceFormaPagamento(string forma, bool fazTEF) {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarIndiceFormaPagamento", forma, fazTEF);
      ImpressoraFiscal.Logger.SkipClosing = true;
      #endregion

      // Without ConvenioNovo the fazTEF flag is dropped and the one-argument overload does the
      // work. Its value is returned directly, so this call logs no return of its own, and the
      // inner call lowers SkipClosing.
      if (!comunicacao.ConvenioNovo) {
        return BuscarIndiceFormaPagamento(forma);
      }

      // Same 1-to-16-character rule as the other overload, checked again because that overload is
      // bypassed on this path.
      if (forma.Length < 1 || forma.Length > 16) {
        throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
          PririroException.CodigoErro.PARAMETROS_INVALIDOS);
      }

      // Adds a 17th character, 1 when fazTEF is true and 0 otherwise; "TEF" with fazTEF true goes
      // out as TEF, 13 spaces and 1. Only the ConvenioNovo path sends this longer form.
      string formaEnvio = forma.PadRight(16) + (fazTEF ? "1" : "0");
      string retorno = ProgramaVerificaForma(formaEnvio);
      #region log
      ImpressoraFiscal.Logger.LogReturn(retorno);
      ImpressoraFiscal.Logger.SkipClosing = false;
      #endregion
      return retorno;
    }

    //busca o indice de um totalizador nao sujeito a icms
    //nomeTotalizador: nome do totalizador que se quer o indice
    //retorno: int correspondente ao indice do totalizador
    public int BuscarIndiceTotalizadorNaoSujeitoICMS(string nomeTotalizador) {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarIndiceTotalizadorNaoSujeitoICMS", nomeTotalizador);
      ImpressoraFiscal.Logger.SkipClosing = true;
      #endregion
      // The limit is 19 characters, the width of one description field in the totalizer block. The
      // check counts the untrimmed length, so padding spaces count against it.
      if (nomeTotalizador.Length < 1 || nomeTotalizador.Length > 19) {
        throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
          PririroException.CodigoErro.PARAMETROS_INVALIDOS);
      }
      // Reading the property fills the static cache on first use, which may send the totalizer
      // commands.
      TotalizadoresNaoSujeitosICMS totalizadores = this.TotalizadoresNaoSujeitosICMS;
      // Stays 0 when no description matches.
      int retorno = 0;
      foreach (TotalizadorNaoSujeitoICMS t in totalizadores) {
        // Both sides are trimmed and upper-cased before comparing, so " vale " matches a stored
        // "VALE" padded with spaces. The first match wins, and ToUpper uses the current culture.
        if (t.Descricao.Trim().ToUpper().CompareTo(nomeTotalizador.Trim().ToUpper()) == 0) {
          retorno = t.indice;
          break;
        }
      }
      #region log
      ImpressoraFiscal.Logger.LogReturn(retorno);
      ImpressoraFiscal.Logger.SkipClosing = false;
      #endregion
      return retorno;
    }

    //busca os contadores, as descricoes e os valores dos totalizadores nao sujeitos a icms
    //comando: 255/35/47 e 255/35/50 no convenio novo e 255/35/33 nos demais convenios
    //retorno: 840 bytes no convenio novo e 1550 nos demais convenios
    private byte[] BuscarTotalizadoresNaoSujeitosICMS() {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarTotalizadoresNaoSujeitosICMS");
      #endregion
      // Built once and kept in the static buffer. Later calls, including those from the three
      // slicing methods, reuse it until ToUpdate clears it.
      if (totalizadoresNaoFiscais == null) {
        if (comunicacao.ConvenioNovo) {
          // With ConvenioNovo two commands are needed. The first returns the 60 counter bytes; the
          // second returns 780 bytes of descriptions followed by values.
          byte[] comando = new byte[] { 0x23, 0x2F };
          Comando cmd = new Comando(comando);
          cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
          cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 60, ParametroRetorno.TipoFormato.ASC) };
          comunicacao.Envia(cmd);
          // The counter reply is read before the second command is sent, so each reply is consumed
          // in the order its command went out.
          byte[] contadores = comunicacao.RecebeBinario();

          comando = new byte[] { 0x23, 0x32 };
          cmd = new Comando(comando);
          cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
          cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 780, ParametroRetorno.TipoFormato.ASC) };
          comunicacao.Envia(cmd);
          byte[] dados = comunicacao.RecebeBinario(0);

          // The counters go to offsets 0 to 59 and the 780 bytes to 60 to 839. The descriptions
          // therefore sit at 60 to 629 (30 x 19) and the values at 630 to 839 (30 x 7), the
          // offsets the slicing methods use.
          totalizadoresNaoFiscais = new byte[840];
          System.Array.Copy(contadores, 0, totalizadoresNaoFiscais, 0, 60);
          System.Array.Copy(dados, 0, totalizadoresNaoFiscais, 60, 780);
        }
        else {
          // Without ConvenioNovo a single 1550-byte reply holds 50 records of 31 bytes,
          // interleaved record by record. The loops below regroup them field by field.
          byte[] comando = new byte[] { 0x23, 0x21 };
          Comando cmd = new Comando(comando);
          cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
          cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 1550, ParametroRetorno.TipoFormato.ASC) };
          comunicacao.Envia(cmd);
          byte[] dados = comunicacao.RecebeBinario(0);

          // Only 1400 of the 1550 bytes are filled: 100 counter bytes, 950 description bytes and
          // 350 value bytes. The last 150 stay zero.
          totalizadoresNaoFiscais = new byte[1550];
          //cada totalizador ocupa 31 bytes: contador, valor e descricao
          for (int i = 0; i < 50; i++) {
            // Bytes 0 and 1 of each record are its counter, written to 2*i. Record 3 starts at 93,
            // so its bytes 93-94 land at 6-7.
            System.Array.Copy(dados, i * 31, totalizadoresNaoFiscais, i * 2, 2);
          }
          for (int i = 0; i < 50; i++) {
            // Bytes 12 to 30 of each record are the 19-byte description, written from 100 + 19*i.
            // For record 3, bytes 105-123 land at 157-175.
            System.Array.Copy(dados, i * 31 + 12, totalizadoresNaoFiscais, 100 + i * 19, 19);
          }
          for (int i = 0; i < 50; i++) {
            // Bytes 5 to 11 are the 7-byte value, written from 1050 + 7*i. For record 3, bytes
            // 98-104 land at 1071-1077. Bytes 2 to 4 of each record are not copied anywhere.
            System.Array.Copy(dados, i * 31 + 5, totalizadoresNaoFiscais, 1050 + i * 7, 7);
          }
        }
      }
      #region log
      ImpressoraFiscal.Logger.LogReturn(totalizadoresNaoFiscais);
      #endregion
      return totalizadoresNaoFiscais;
    }

    //busca os totalizadores parciais da impressora
    //comando: 87 no convenio novo e 27 nos demais convenios
    private byte[] BuscarTotalizadoresParciais() {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarTotalizadoresParciais");
      #endregion
      // Fetched once and cached. Aliquotas (through BuscarValorTotalizadoresTributados) and
      // TotalizadoresParciais both read this one buffer, and the same array object is returned
      // each time.
      if (buscaTotalizadoresParciais == null) {
        byte comando;
        int leitura;
        if (comunicacao.ConvenioNovo) {
          // The single-byte command, 0x57 or 0x1B, selects the layout, and the reply length comes
          // from the matching constant.
          comando = 0x57;
          leitura = TAMANHO_TOTALIZADORES_PARCIAIS_CONVENIO_85;
        }
        else {
          comando = 0x1B;
          leitura = TAMANHO_TOTALIZADORES_PARCIAIS_CONVENIO_156;
        }
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, leitura, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        comunicacao.Envia(cmd);
        // The reply is stored as received, with no regrouping, unlike the non-ICMS block.
        buscaTotalizadoresParciais = comunicacao.RecebeBinario();
      }
      #region log
      ImpressoraFiscal.Logger.LogReturn(buscaTotalizadoresParciais);
      #endregion
      return buscaTotalizadoresParciais;
    }

    //busca o valor dos totalizadores nao sujeitos a icms
    //chama a funcao buscarTotalizadoresNaoSujeitosICMS
    //convenio novo: a partir do byte 630
    //Demais convenios: a partir do byte 1050 
    //retorno: 210 bytes no convenio novo e 350 nos demais convenios
    internal byte[] BuscarValorTotalizadoresNaoSujeitosICMS() {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarValorTotalizadoresNaoSujeitosICMS");
      ImpressoraFiscal.Logger.SkipClosing = true;
      #endregion
      byte[] dados = this.BuscarTotalizadoresNaoSujeitosICMS();
      byte[] retorno = null;

      // The values are the last block: 30 x 7 = 210 bytes from offset 630 with ConvenioNovo, or 50
      // x 7 = 350 bytes from offset 1050 otherwise.
      if (comunicacao.ConvenioNovo) {
        retorno = new byte[210];
        //o que esta iniciando e retornando e os valores dos totalizadores
        //busca os 210 bytes depois dos 630 primeiros
        System.Array.Copy(dados, 630, retorno, 0, 210);
      }
      else {
        retorno = new byte[350];
        //o que esta iniciando e retornando e os valores dos totalizadores
        //busca os 350 bytes depois dos 1050 primeiros
        System.Array.Copy(dados, 1050, retorno, 0, 350);
      }
      #region log
      ImpressoraFiscal.Logger.LogReturn(retorno);
      ImpressoraFiscal.Logger.SkipClosing = false;
      #endregion
      return retorno;
    }
    
    //busca o valor dos totalizadores tributados
    //chama a funcao buscarTotalizadoresParciais
    //16 variaveis de 7 caracteres cada uma
    //retorno: decimal[] com 16 posições, com os 16 totalizadores de aliquota. Fica em formato decimal
    internal decimal[] BuscarValorTotalizadoresTributados() {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "BuscarValorTotalizadoresTributados");
      ImpressoraFiscal.Logger.SkipClosing = true;
      #endregion
      // Only the first 112 bytes (16 x 7) of the cached partial totalizer buffer are used here.
      byte[] dados = this.BuscarTotalizadoresParciais();

      decimal[] retorno = new decimal[16];
      byte[] tmp = new byte[7];
      // Each of the 16 amounts is 7 BCD bytes, giving 14 digits with two implied decimals, taken
      // from bytes 7*i to 7*i+6. Totalizer 2 reads bytes 14 to 20, and the digits 00000000150000
      // become 1500.00.
      for (int i = 0; i < 16; i++) {
        System.Buffer.BlockCopy(dados, i * 7, tmp, 0, 7);
        // There is no catch here, so digits that do not parse make decimal.Parse throw.
        // SkipClosing then stays raised, and Aliquotas is not built.
        retorno[i] = decimal.Parse(ParametroRetorno.BCDtoString(tmp)) / 100;
      }
      #region log
      ImpressoraFiscal.Logger.LogReturn(retorno);
      ImpressoraFiscal.Logger.SkipClosing = false;
      #endregion
      return retorno;
    }

    //desriptografa o numero de serie passado
    //retorno: string com o numero de serie descriptografado
    public string NumeroSerieDescriptografado(string numeroSerie) {
      // Empty input is rejected up front, and null fails on .Length. Any exception from Decrypt is
      // replaced by the same PARAMETROS_INVALIDOS error, so the caller only ever sees that code.
      if (numeroSerie.Length < 1) {
        throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
          PririroException.CodigoErro.PARAMETROS_INVALIDOS);
      }

      try {
        Criptografia c = new Criptografia();
        // Reverses NumeroSerieCriptografado, which encrypts the 20-character padded serial with
        // its own new Criptografia.
        return c.Decrypt(numeroSerie);
      }
      catch {
        throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
          PririroException.CodigoErro.PARAMETROS_INVALIDOS);
      }
    }

    //faz a busca do indice ou reinicializa a memoria interna de formas da impressora..
    //comando: 71
    //retorno: 2 bytes que é o indice, se for 255 foi erro
    internal string ProgramaVerificaForma(string parametrosFormatado) {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "ProgramaVerificaForma", parametrosFormatado);
      #endregion
      // Command byte 0x47 carries the string formatted by one of the BuscarIndiceFormaPagamento
      // overloads, and the reply is two ASCII bytes.
      Comando cmd = new Comando(0x47, parametrosFormatado);
      cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
      ParametroRetorno[] retorno = new ParametroRetorno[]{                
        new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.ASC)
      };
      cmd.ParametrosSaida = retorno;
      comunicacao.Envia(cmd);

      // Reads the raw bytes rather than a string so that the first byte can be tested against 255.
      byte[] dados = comunicacao.RecebeBinario(0);

      string ind = null;
      // A first byte of 255 means no index came back. It is mapped to "XX" and the caches are left
      // alone.
      if (dados[0] == 255) {
        ind = "XX";
      }
      else {
        // On success every static cache is cleared through printer.Informacao, so the next read of
        // FormasPagamento or of the totalizers queries the printer again. Because the caches are
        // static, this clears them for every instance.
        this.printer.Informacao.ToUpdate();
        // The two reply bytes are cast to char in order and joined, so the index keeps any leading
        // zero as a character.
        ind = ((char)dados[0]).ToString() + ((char)dados[1]).ToString();
      }
      #region log
      ImpressoraFiscal.Logger.LogReturn(ind);
      #endregion
      return ind;
    }

    //metodo responsavel por atualizar as variaveis
    internal void ToUpdate() {
      #region log
      ImpressoraFiscal.Logger.LogMethod(this, "ToUpdate");
      #endregion
      // Clears every static cache, the two raw buffers included, so the next read of each cached
      // property or Buscar method goes back to the printer. Nothing is sent to the printer here.
      aliquotas = null;
      dadosReducao = null;
      formas = null;
      departamentos = null;
      relatoriosGerenciais = null;

      totalizadoresParciais = null;
      totalizadoresNaoSujeitosICMS = null;
      totalizadoresNaoFiscais = null;

      buscaTotalizadoresParciais = null;
    }
    #endregion
		
    #region Propriedades

    //busca o total de acrescimos
    //comando: 255/35/30
    //retorno: decimal
    public decimal Acrescimos {
      get {
        #region log
        // SkipEvent is raised for the query and lowered after logging; the properties below repeat
        // this pairing.
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // The reply is 7 BCD bytes, 14 digits with two implied decimals, so
                // "00000000012345" gives 123.45.
                byte[] comando = new byte[] { 0x23, 0x1E };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 7, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("Acrescimos", this);
        #endregion
        comunicacao.Envia(cmd);
        decimal retorno = 0;
        // Any parse failure is swallowed and 0 is returned.
        try {
          retorno = decimal.Parse(comunicacao.Recebe());
          retorno /= 100;
        }
        catch { }

        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "Acrescimos", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a informação se o cliche do proprietario esta em formato esquerda direita no item
    //comando: 255/35/75
    //retorno: true se sim, ou false para nao
    public bool AlinhamentoItemEsquerda {
      get {
        // Older or unsupported models get false without any command: MP4000 and MP2100 below
        // firmware 010002, plus the four models listed. SkipEvent is lowered here even though this
        // path never raised it.
        if (((comunicacao.ModeloImpressora == ModeloImpressora.MP4000) && (this.printer.Informacao.VersaoFirmware.CompareTo("010002") < 0)) ||
          ((comunicacao.ModeloImpressora == ModeloImpressora.MP2100) && (this.printer.Informacao.VersaoFirmware.CompareTo("010002") < 0)) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.Pririro) || (comunicacao.ModeloImpressora == ModeloImpressora.Daruma) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.MP2032) || (comunicacao.ModeloImpressora == ModeloImpressora.BemaFI2)) {
          #region log
          ImpressoraFiscal.Logger.LogProperty(this, "AlinhamentoItemEsquerda", false);
          ImpressoraFiscal.SkipEvent = false;
          #endregion
          return false;
        }

        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] comando = new byte[] { 0x23, 0x4B };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 1, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("AlinhamentoItemEsquerda", this);
        #endregion
        comunicacao.Envia(cmd);

        // Reads raw bytes so that the first byte can be compared as a number.
        byte[] retorno = comunicacao.RecebeBinario(0);
        bool ret;
        // Only the exact byte value ALINHAMENTO_ITEM_ESQUERDA counts as true; any other value,
        // including one with extra bits set, is false.
        if (retorno[0] == ALINHAMENTO_ITEM_ESQUERDA) {
          ret = true;
        }
        else {
          ret = false;
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "AlinhamentoItemEsquerda", ret);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return ret;
      }
    }

    //busca todas as aliquotas do ecf
    //aliquotas se comunica com o leitura X
    public Aliquotas Aliquotas {
      get {
        // Built once from three replies, in this order: the 33-byte rate table, the 16 taxed
        // totalizer amounts and the 2-byte ISS flags. The middle step may fill the partial
        // totalizer buffer as a side effect, and TotalizadoresParciais then reuses it without a
        // new query.
        if (aliquotas == null) {
          #region log
          ImpressoraFiscal.Logger.LogProperty(this, "Aliquotas");
          ImpressoraFiscal.Logger.SkipClosing = true;
          ImpressoraFiscal.SkipEvent = true;
          #endregion
          byte[] leitura = BuscarAliquotas();
          decimal[] valorTotalizador = BuscarValorTotalizadoresTributados();
          byte[] dados = BuscarFlagAliquotasISS();
          aliquotas = new Aliquotas(leitura, valorTotalizador, dados);
        }
        #region log
        ImpressoraFiscal.Logger.LogGet(aliquotas);
        ImpressoraFiscal.Logger.SkipClosing = false;
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return aliquotas;
      }
    }

    //busca a informação se esta habilitado o cancelamento automatico de 2 horas para o cupom fiscal.
    //comando: 255/35/76
    //retorno: true se sim, ou false para nao
    public bool CancelamentoAutomaticoCupom2Horas {
      get {
        // Here the fallback is true rather than false. The four listed models, MP4000 and MP2100
        // below 010303, and MP6000 below 010100 all report the cancellation as enabled without
        // querying.
        if (((comunicacao.ModeloImpressora == ModeloImpressora.MP4000) && (this.printer.Informacao.VersaoFirmware.CompareTo("010303") < 0)) ||
          ((comunicacao.ModeloImpressora == ModeloImpressora.MP2100) && (this.printer.Informacao.VersaoFirmware.CompareTo("010303") < 0)) ||
          ((comunicacao.ModeloImpressora == ModeloImpressora.MP6000) && (this.printer.Informacao.VersaoFirmware.CompareTo("010100") < 0)) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.Pririro) || (comunicacao.ModeloImpressora == ModeloImpressora.Daruma) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.MP2032) || (comunicacao.ModeloImpressora == ModeloImpressora.BemaFI2)) {
          #region log
          ImpressoraFiscal.Logger.LogProperty(this, "CancelamentoAutomaticoCupom2Horas", true);
          ImpressoraFiscal.SkipEvent = false;
          #endregion
          return true;
        }

        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // DescontoISSQNHabilitado and ReducaoZAutomaticaHabilitada read the same 0x23 0x4C
        // one-byte reply, each testing different bits; here bit value 4 alone decides.
        byte[] comando = new byte[] { 0x23, 0x4C };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 1, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("CancelamentoAutomaticoCupom2Horas", this);
        #endregion
        comunicacao.Envia(cmd);

        byte[] dados = comunicacao.RecebeBinario(0);
        bool retorno;
        // A reply byte of 12 has bits 4 and 8 set, so this returns true, and
        // DescontoISSQNHabilitado would also find its bit.
        if ((dados[0] & CANCELAMENTO_CUPOM_2HORAS_HABILITADO) != 0) {
          retorno = true;
        }
        else {
          retorno = false;
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "CancelamentoAutomaticoCupom2Horas", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o total de cancelamentos
    //comando: 255/35/4
    //retorno: decimal
    public decimal Cancelamentos {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // Same 7-byte BCD amount handling as Acrescimos, with parse failures giving 0.
        byte[] comando = new byte[] { 0x23, 0x04 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 7, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("Cancelamentos", this);
        #endregion
        comunicacao.Envia(cmd);
        decimal retorno = 0;
        try {
          retorno = decimal.Parse(comunicacao.Recebe());
          retorno /= 100;
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "Cancelamentos", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o cliche do proprietario da impressora
    //comando: 255/35/13
    //retorno: string com o cliche do proprietario
    public string ClicheProprietario {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // Asks for 186 ASCII bytes. pRetorno has the same size, and since the filtering
                // below only drops bytes, escrita never runs ahead of leitura.
                byte[] comando = new byte[] { 0x23, 0x0D };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 186, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("ClicheProprietario", this);
        #endregion
        comunicacao.Envia(cmd);
        byte[] dados = comunicacao.RecebeBinario();
        byte[] pRetorno = new byte[186];
        // leitura walks the reply and escrita fills pRetorno; they diverge each time a byte equal
        // to 1 is dropped.
        int leitura = 0;
        int escrita = 0;
        // Copies bytes up to the first zero byte or the end of the reply. The reply is expected
        // to be zero-terminated within its 186 bytes.
        for (; leitura < dados.Length && dados[leitura] != 0; leitura++) {
          // An escape byte (27) is blanked to a space together with the byte after it. The second
          // byte after it is blanked too when the first following byte is 87 or 45, so the
          // sequence 27, 87, 49 becomes three spaces. That test runs before the following byte is
          // overwritten, because it needs its original value.
          if (dados[leitura] == 27) {
            if (leitura + 2 < dados.Length && (dados[leitura + 1] == 87 || dados[leitura + 1] == 45)) {
              dados[leitura + 2] = 32;
            }
            if (leitura + 1 < dados.Length) {
              dados[leitura + 1] = 32;
            }
            dados[leitura] = 32;
          }
          // Bytes equal to 1 are skipped rather than replaced, so they shorten the text. Blanked
          // escape bytes are now 32 and are kept as spaces.
          if (dados[leitura] != 1) {
            pRetorno[escrita++] = dados[leitura];
          }
        }
        // The whole 186-byte array, trailing zeros included, is passed to ArrayToString.
        string retorno = Conversoes.ArrayToString(pRetorno);
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "ClicheProprietario", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o cnpj do proprietario da impressora
    //comando: 255/35/42 ou 255/35/2 dependendo do convenio
    //retorno: string com o cnpj do proprietario
    public string CNPJ {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] c;
        int leitura;
        // With ConvenioNovo a dedicated command returns 20 characters. Otherwise command 0x23 0x02
        // returns 33 characters, a reply that InscricaoEstadual also reads.
        if (comunicacao.ConvenioNovo) {
          c = new byte[] { 0x23, 0x2A };
          leitura = 20;
        }
        else {
          c = new byte[] { 0x23, 0x02 };
          leitura = 33;
        }
        Comando cmd = new Comando(c);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[]{new ParametroRetorno(0, leitura,
              ParametroRetorno.TipoFormato.ASC)};
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("CNPJ", this);
        #endregion
        comunicacao.Envia(cmd);

        String retorno = null;

        retorno = comunicacao.Recebe();
        if (!comunicacao.ConvenioNovo) {
          // The 33-character reply holds the CNPJ in its first 18 characters. Removing the 15 that
          // follow and padding to 20 gives both conventions the same width. A reply shorter than
          // 33 characters makes Remove throw, and nothing here catches it.
          retorno = retorno.Remove(18, 15).PadRight(20, ' ');
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "CNPJ", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o informação se esta habilitado o corte no fim do proximo documento
    //comando: 255/35/74
    //retorno: true se sim, ou false para nao
    public bool CorteProximoDocumento {
      get {
        // Unlike AlinhamentoItemEsquerda, this same model and firmware list throws
        // ERRO_DE_HARDWARE instead of returning a default. The && and || operators are mixed
        // without parentheses, but && binds tighter than ||, so each model stays paired with its
        // own firmware test.
        if ((comunicacao.ModeloImpressora == ModeloImpressora.MP4000) && (this.printer.Informacao.VersaoFirmware.CompareTo("010002") < 0) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.MP2100) && (this.printer.Informacao.VersaoFirmware.CompareTo("010002") < 0) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.Pririro) || (comunicacao.ModeloImpressora == ModeloImpressora.Daruma) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.MP2032) || (comunicacao.ModeloImpressora == ModeloImpressora.BemaFI2)) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] comando = new byte[] { 0x23, 0x4A };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 1, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("CorteProximoDocumento", this);
        #endregion
        comunicacao.Envia(cmd);

        byte[] dados = comunicacao.RecebeBinario(0);
        bool retorno;
        // True only for the exact byte CORTE_PROXIMO_DOCUMENTO_HABILITADO, which has the same
        // value as ALINHAMENTO_ITEM_ESQUERDA.
        if (dados[0] == CORTE_PROXIMO_DOCUMENTO_HABILITADO) {
          retorno = true;
        }
        else {
          retorno = false;
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "CorteProximoDocumento", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //retorna o status atual da impressora
    //comando: 19
    //chama CurrentStatus do conjunto comunicacaoFiscal
    internal StatusImpressora CurrentStatus {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // Single-byte command with no output parameters. The status is the return value of Envia,
        // and no reply body is read.
        Comando cmd = new Comando(0x13);
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("CurrentStatus", this);
        #endregion
        StatusImpressora ret = comunicacao.Envia(cmd);
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "CurrentStatus", ret);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return ret;
      }
    }

    //busca os dados da ultima redução Z
    public DadosReducaoZ DadosUltimaReducao {
      get {
        // Cached statically like the other collections, so the stored data keeps being returned
        // until ToUpdate runs.
        if (dadosReducao == null) {
          #region log
          ImpressoraFiscal.SkipEvent = true;
          #endregion
          byte[] comando;
          int leitura;

          // ConvenioNovo uses the single-byte command 0x58 with 621 bytes; other printers use 0x3E
          // 0x37 with 308 bytes. The length is also passed to DadosReducaoZ.
          if (comunicacao.ConvenioNovo) {
            comando = new byte[] { 0x58 };
            leitura = 621;
          }
          else {
            comando = new byte[] { 0x3E, 0x37 };
            leitura = 308;
          }

          Comando cmd = new Comando(comando);
          cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
          cmd.ParametrosSaida = new ParametroRetorno[]{
            new ParametroRetorno(0, leitura, ParametroRetorno.TipoFormato.ASC)
          };
          cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
          #region log
          cmd.Log = new LogField("DadosUltimaReducao", this);
          #endregion
          // Stays null if reading fails after the tolerated error, and in that case null is what
          // reaches DadosReducaoZ.
          byte[] dados = null;
          try {
            comunicacao.Envia(cmd);
            dados = comunicacao.RecebeBinario();
          }
          catch (FiscalException e) {
            // Only ERRO_INFORMACAO_RAM is recovered from. Any other FiscalException is rethrown
            // unchanged, and other exception types are not caught at all.
            if (e.Codigo != PririroException.CodigoErro.ERRO_INFORMACAO_RAM) {
              throw;
            }
            // After that error the reply is still read. It is kept only when VersaoFirmware is
            // 0100 or 010000, or the model is MP2032 or BemaFI2; otherwise the original exception
            // is rethrown. Inside this class VersaoFirmware and ModeloImpressora resolve to this
            // instance's own properties, so evaluating the condition sends more commands to the
            // printer.
            dados = comunicacao.RecebeBinario();
            //não eh todo modelo que volta esses dados
            if (VersaoFirmware.CompareTo("0100") != 0 && VersaoFirmware.CompareTo("010000") != 0 &&
                (ModeloImpressora != ModeloImpressora.MP2032) && (ModeloImpressora != ModeloImpressora.BemaFI2)) {
              throw;
            }
          }

          // Normal and recovered replies reach the same constructor, together with this instance,
          // the printer and the requested length.
          dadosReducao = new DadosReducaoZ(this, printer, dados, leitura);
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "DadosUltimaReducao", dadosReducao);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return dadosReducao;
      }
    }

    //busca a data e hora atual da impressora
    public DateTime DataHoraAtual {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // The 6 BCD bytes give 12 digits, read as day (0-1), month (2-3), two-digit year
                // (4-5, prefixed with 20), hour (6-7), minute (8-9) and second (10-11).
                byte[] comando = new byte[] { 0x23, 0x17 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 6, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("DataHoraAtual", this);
        #endregion
        comunicacao.Envia(cmd);
        // DateTime.MinValue is the answer whenever the reply cannot be turned into a valid date.
        DateTime retorno = new DateTime(1, 1, 1, 0, 0, 0);
        // A short string or an out-of-range field is swallowed here, and the MinValue set above is
        // kept.
        try {
          string data = comunicacao.Recebe();
          retorno = new DateTime(int.Parse("20" + data.Substring(4, 2)),
            int.Parse(data.Substring(2, 2)), int.Parse(data.Substring(0, 2)),
            int.Parse(data.Substring(6, 2)), int.Parse(data.Substring(8, 2)), int.Parse(data.Substring(10, 2)));
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "DataHoraAtual", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a data e hora da ultima redução Z
    public DateTime DataHoraUltimaReducao {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // Same 12-digit layout and MinValue fallback as DataHoraAtual, read with command
                // 0x23 0x1A.
                byte[] comando = new byte[] { 0x23, 0x1A };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 6, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("DataHoraUltimaReducao", this);
        #endregion
        comunicacao.Envia(cmd);
        DateTime retorno = new DateTime(1, 1, 1, 0, 0, 0);
        try {
          string data = comunicacao.Recebe();
          retorno = new DateTime(int.Parse("20" + data.Substring(4, 2)),
            int.Parse(data.Substring(2, 2)), int.Parse(data.Substring(0, 2)),
            int.Parse(data.Substring(6, 2)), int.Parse(data.Substring(8, 2)), int.Parse(data.Substring(10, 2)));
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "DataHoraUltimaReducao", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a data e hora do ultimo documento
    //comando: 255/35/64
    public DateTime DataHoraUltimoDocumento {
      get {
        // Available only with ConvenioNovo; other printers get ERRO_DE_HARDWARE before anything is
        // sent.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // Reply decoding and fallback match DataHoraAtual.
                byte[] comando = new byte[] { 0x23, 0x40 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 6, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("DataHoraUltimoDocumento", this);
        #endregion
        comunicacao.Envia(cmd);
        DateTime retorno = new DateTime(1, 1, 1, 0, 0, 0);
        try {
          string data = comunicacao.Recebe();
          retorno = new DateTime(int.Parse("20" + data.Substring(4, 2)),
            int.Parse(data.Substring(2, 2)), int.Parse(data.Substring(0, 2)),
           int.Parse(data.Substring(6, 2)), int.Parse(data.Substring(8, 2)), int.Parse(data.Substring(10, 2)));
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "DataHoraUltimoDocumento", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a data do movimento
    //comando: 255/35/27
    //retorno: DateTime
    //obs: deve fazer a reducao antes, caso contrario retorna 00/00/00
    public DateTime DataMovimento {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x1B };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        // Only 3 BCD bytes, six digits read as day, month and year, so the result has no time
        // part.
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 3, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("DataMovimento", this);
        #endregion
        comunicacao.Envia(cmd);

        DateTime retorno = new DateTime(1, 1, 1, 0, 0, 0);
        try {
          string data = comunicacao.Recebe();
          // All zeros means there is no movement date. MinValue is kept, instead of failing in the
          // DateTime constructor with month 0.
          if (data.CompareTo("000000") != 0) {
            retorno = new DateTime(int.Parse("20" + data.Substring(4, 2)),
              int.Parse(data.Substring(2, 2)), int.Parse(data.Substring(0, 2)));
          }
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "DataMovimento", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //todas os departamentos do ecf
    public Departamentos Departamentos {
      get {
        // Departments exist only for the Pririro and Daruma families; every other model gets
        // ERRO_DE_HARDWARE. The check runs before the cache, so even a filled cache does not
        // bypass it.
        if ((comunicacao.ModeloImpressora != ModeloImpressora.Pririro) && (comunicacao.ModeloImpressora != ModeloImpressora.Daruma)) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        // The 600-byte reply is parsed by the Departamentos constructor once and cached. SkipEvent
        // is raised and lowered only on the fetching path, while LogProperty runs on every read.
        if (departamentos == null) {
          #region log
          ImpressoraFiscal.SkipEvent = true;
          #endregion
          Comando cmd = new Comando(0x23, 0x22);
          cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
          cmd.ParametrosSaida = new ParametroRetorno[]{
            new ParametroRetorno(0, 600, ParametroRetorno.TipoFormato.ASC)
          };
          #region log
          cmd.Log = new LogField("Departamentos", this);
          #endregion
          comunicacao.Envia(cmd);
          // The raw reply goes straight into the parser; nothing is sliced or regrouped here.
          departamentos = new Departamentos(comunicacao.RecebeBinario(0));
          #region log
          ImpressoraFiscal.SkipEvent = false;
          #endregion
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "Departamentos", departamentos);
        #endregion
        return departamentos;
      }
    }

    //busca a se esta habilitado o desconto de isqn do ecf
    //comando: 255/35/76
    //retorno: true se sim, ou false para nao
    public bool DescontoISSQNHabilitado {
      get {
        // Most listed models, and MP3000 below firmware 010001, report true without querying. Only
        // models not named here, such as MP3000 from 010001 on, reach the command.
        if (((comunicacao.ModeloImpressora == ModeloImpressora.MP3000) && (this.printer.Informacao.VersaoFirmware.CompareTo("010001") < 0)) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.Pririro) || (comunicacao.ModeloImpressora == ModeloImpressora.Daruma) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.MP2032) || (comunicacao.ModeloImpressora == ModeloImpressora.BemaFI2) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.MP4000) || (comunicacao.ModeloImpressora == ModeloImpressora.MP2100) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.MP6000) || (comunicacao.ModeloImpressora == ModeloImpressora.MP4200)
          ) {
          #region log
          ImpressoraFiscal.Logger.LogProperty(this, "DescontoISSQNHabilitado", true);
          ImpressoraFiscal.SkipEvent = false;
          #endregion
          return true;
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] comando = new byte[] { 0x23, 0x4C };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 1, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("DescontoISSQNHabilitado", this);
        #endregion
        comunicacao.Envia(cmd);
        byte[] dados = comunicacao.RecebeBinario(0);
        bool retorno;
        // Bit value 8 of the shared 0x23 0x4C byte decides: a byte of 8 or 12 gives true, and 4
        // gives false.
        if ((dados[0] & DESCONTO_ISSQN_HABILITADO) != 0) {
          retorno = true;
        }
        else {
          retorno = false;
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "DescontoISSQNHabilitado", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o total de descontos
    //comando: 255/35/5
    //retorno: decimal
    public decimal Descontos {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // Same scaled amount handling as Acrescimos, with parse failures giving 0.
        byte[] comando = new byte[] { 0x23, 0x05 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 7, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("Descontos", this);
        #endregion
        comunicacao.Envia(cmd);

        decimal retorno = new decimal(0);
        try {
          retorno = decimal.Parse(comunicacao.Recebe());
          retorno /= 100;
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "Descontos", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a informação se a eprom esta conectada
    //comando: 255/35/21
    //retorno: true se sim, ou false para nao
    public bool EpromConectada {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] comando = new byte[] { 0x23, 0x15 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 1, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("EpromConectada", this);
        #endregion
        comunicacao.Envia(cmd);

        byte[] dados = comunicacao.RecebeBinario(0);
        bool retorno;
        // Equality with EPROM_CONECTADA, not a bit test; every other byte reads as not connected.
        if (dados[0] == EPROM_CONECTADA) {
          retorno = true;
        }
        else {
          retorno = false;
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "EpromConectada", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o estado atual da impressora
    //comando: 255/35/17
    //chama a funcao envia da comunicacao fiscal
    //retorno: Status Impressora
    internal StatusImpressora EstadoAtual {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // Unlike CurrentStatus, the status returned by Envia is extended with flags taken from a
        // one-byte reply.
        Comando cmd = new Comando(0x23, 0x11);
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        cmd.ParametrosSaida = new ParametroRetorno[] {
                    new ParametroRetorno(0, 1, ParametroRetorno.TipoFormato.ASC)
                };
        #region log
        cmd.Log = new LogField("EstadoAtual", this);
        #endregion
        StatusImpressora status = comunicacao.Envia(cmd);
        byte[] dados = comunicacao.RecebeBinario(0);

        // Four bits are mapped (0x1, 0x4, 0x8 and 0x80) and the rest are ignored. A byte of 0x09
        // adds CupomFiscalAberto and JaHouveReducaoZ.
        if ((dados[0] & 0x1) != 0) {
          status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);
        }
        if ((dados[0] & 0x4) != 0) {
          status.AdicionaStatus(StatusImpressora.InfoStatus.EmHorarioDeVerao);
        }
        if ((dados[0] & 0x8) != 0) {
          status.AdicionaStatus(StatusImpressora.InfoStatus.JaHouveReducaoZ);
        }
        if ((dados[0] & 0x80) != 0) {
          status.AdicionaStatus(StatusImpressora.InfoStatus.MemoriaFiscalLotada);
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "EstadoAtual", status);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return status;
      }
    }

    //formas de pagamento da impressora
    public FormasPagamento FormasPagamento {
      get {
        // ConvenioNovo reads 620 bytes with 0x23 0x31; other printers read 1925 bytes with 0x23
        // 0x20. The cache is cleared by ToUpdate, which a successful ProgramaVerificaForma
        // triggers.
        if (formas == null) {
          #region log
          ImpressoraFiscal.SkipEvent = true;
          #endregion
          byte[] comando;
          int leitura;

          if (comunicacao.ConvenioNovo) {
            comando = new byte[] { 0x23, 0x31 };
            leitura = 620;
          }
          else {
            comando = new byte[] { 0x23, 0x20 };
            leitura = 1925;
          }

          Comando cmd = new Comando(comando);
          cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
          cmd.ParametrosSaida = new ParametroRetorno[] {new ParametroRetorno(0, leitura,
               ParametroRetorno.TipoFormato.ASC)};
          #region log
          cmd.Log = new LogField("FormasPagamento", this);
          #endregion
          comunicacao.Envia(cmd);
          // The length is passed with the data so that the constructor gets the size requested for
          // this convention.
          formas = new FormasPagamento(comunicacao.RecebeBinario(0), leitura);
          #region log
          ImpressoraFiscal.SkipEvent = false;
          #endregion
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "FormasPagamento", formas);
        #endregion
        return formas;
      }
    }

    //busca o total de hoje da impressora
    //comando: 255/35/3
    //decimal
    public decimal GrandeTotal {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // 9 BCD bytes give 18 digits with two implied decimals. Parse failures give 0, which
        // VendaBruta treats as no sales.
        byte[] comando = new byte[] { 0x23, 0x03 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 9, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("GrandeTotal", this);
        #endregion
        comunicacao.Envia(cmd);
        decimal retorno = new decimal(0);
        try {
          retorno = decimal.Parse(comunicacao.Recebe());
          retorno /= 100;
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "GrandeTotal", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a inscrição estadual do proprietario da impressora
    public string InscricaoEstadual {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] c;
        int leitura;
        // Without ConvenioNovo this reuses the 33-character reply that CNPJ reads, keeping the
        // part after its first 18 characters.
        if (comunicacao.ConvenioNovo) {
          c = new byte[] { 0x23, 0x2B };
          leitura = 20;
        }
        else {
          c = new byte[] { 0x23, 0x02 };
          leitura = 33;
        }
        Comando cmd = new Comando(c);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[]{
          new ParametroRetorno(0, leitura, ParametroRetorno.TipoFormato.ASC)
        };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("InscricaoEstadual", this);
        #endregion
        comunicacao.Envia(cmd);
        string retorno = null;
        retorno = comunicacao.Recebe();
        // Remove(0, 18) keeps the last 15 characters, which are then padded to 20. A reply shorter
        // than 18 characters, or a null one, is swallowed by the catch and returned unmodified.
        try {
          if (!comunicacao.ConvenioNovo) {
            retorno = retorno.Remove(0, 18);
            retorno = retorno.PadRight(20, ' ');
          }
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "InscricaoEstadual", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a inscrição municipal da impressora
    //comando: 255/35/44
    //retorno: string com o valor da inscrição municipal
    public string InscricaoMunicipal {
      get {
        // ConvenioNovo only; the 20-character reply is returned as read, without trimming.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] comando = new byte[] { 0x23, 0x2C };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 20, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("InscricaoMunicipal", this);
        #endregion
        comunicacao.Envia(cmd);
        string retorno = comunicacao.Recebe();
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "InscricaoMunicipal", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    // <Summary>
    // Indica se a impressora encontra-se em modo intervenção técnica.
    // </Summary>

    public bool IntervencaoTecnica {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] comando = new byte[] { 0x23, 0x14 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 1, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("IntervencaoTecnica", this);
        #endregion
        comunicacao.Envia(cmd);

        byte[] dados = comunicacao.RecebeBinario(0);
        bool retorno;
        // True only when the byte equals MODO_INTERVENCAO.
        if (dados[0] == MODO_INTERVENCAO) {
          retorno = true;
        }
        else {
          retorno = false;
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "IntervencaoTecnica", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a marca da impressora
    //comando: 255/35/60
    //retorno:  string com a marca da impressora
    public string MarcaImpressora {
      get {
        // ConvenioNovo only; other printers get ERRO_DE_HARDWARE before anything is sent.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] comando = new byte[] { 0x23, 0x3C };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 42, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("MarcaImpressora", this);
        #endregion
        comunicacao.Envia(cmd);
        // The first 15 of the 42 characters are kept. The emulator branch of ModeloImpressora
        // reads characters 15 to 34 of this same reply as a model name. Substring throws if fewer
        // than 15 characters arrive.
        string retorno = comunicacao.Recebe().Substring(0, 15);
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "MarcaImpressora", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o modelo da impressora
    public ModeloImpressora ModeloImpressora {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // Reads a 15-character serial number and classifies it by prefix. The result is not
        // cached, so every read sends at least one command, and the fallback in DadosUltimaReducao
        // reads it this way.
        byte[] responsavel = new byte[] { 0x23, 0x00 };
        Comando cmd = new Comando(responsavel);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 15, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("ModeloImpressora", this);
        #endregion
        comunicacao.Envia(cmd);
        string cfgNumSerie = comunicacao.Recebe();
        ModeloImpressora modelo;

        // A serial starting with BE or IB carries a two-digit model code in characters 2 and 3, so
        // a serial beginning BE03 selects MP4000. Unknown codes raise
        // MODELO_DA_IMPRESSORA_INVALIDA.
        if (cfgNumSerie.Substring(0, 2).CompareTo("BE") == 0 ||
          cfgNumSerie.Substring(0, 2).CompareTo("IB") == 0) {
          string modeloImpNumSerie = cfgNumSerie.Substring(2, 2);
          switch (modeloImpNumSerie) {
            case "01":
            case "25":
              modelo = ModeloImpressora.MP2032;
              break;
            case "02":
              modelo = ModeloImpressora.BemaFI2;
              break;
            case "03":
            case "20":
              modelo = ModeloImpressora.MP4000;
              break;
            case "04":
            case "60":
              modelo = ModeloImpressora.MP2100;
              break;
            case "05":
              modelo = ModeloImpressora.MP6000;
              break;
            case "06":
              modelo = ModeloImpressora.MP4200;
              break;
            case "07":
              modelo = ModeloImpressora.MP3000;
              break;
            case "09":
              modelo = ModeloImpressora.MP7000;
              break;
            case "10":
              modelo = ModeloImpressora.MPMF;
              break;
            default:
              throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
                PririroException.CodigoErro.MODELO_DA_IMPRESSORA_INVALIDA);
          }

        }
        else if (cfgNumSerie.Substring(0, 8).CompareTo("EMULADOR")
          == 0) {
          // A serial starting with EMULADOR needs a second query, 0x23 0x3C, which sets no
          // PosicaoStatus. Characters 15 to 34 of its reply, trimmed, must exactly match one of
          // three model strings; anything else raises MODELO_DA_IMPRESSORA_INVALIDA.
          responsavel = new byte[] { 0x23, 0x3C };
          cmd = new Comando(responsavel);
          cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 42,
            ParametroRetorno.TipoFormato.ASC) };
          cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
          comunicacao.Envia(cmd);
          // Substring(15, 20) requires at least 35 characters in the reply, or it throws.
          cfgNumSerie = comunicacao.Recebe().Substring(15, 20).Trim();
          if (cfgNumSerie == "MP-2000 TH FI") {
            modelo = ModeloImpressora.MP4000;
          }
          else if (cfgNumSerie == "MP-2100 TH FI") {
            modelo = ModeloImpressora.MP6000;
          }
          else if (cfgNumSerie == "MP-3000 TH FI") {
            modelo = ModeloImpressora.MP3000;
          }
          else {
            throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
                PririroException.CodigoErro.MODELO_DA_IMPRESSORA_INVALIDA);
          }
        }
        else {
          // Any other serial is looked up by its first four characters in two code lists, one
          // mapped to ModeloImpressora.Pririro and one to ModeloImpressora.Daruma. A code in
          // neither list raises MODELO_DA_IMPRESSORA_INVALIDA.
          switch (cfgNumSerie.Substring(0, 4)) {
            case "4008": //MP-2032
            case "4108": //DR 800 FI Torre
            case "4508": //SKB - 800 VERTICAL
            case "4518": //SKB - 800 HORIZONTAL
            case "4550": //YANCO
            case "4560": //KOUBAN
            case "4608": //DR 800 FI
            case "4708": //Elgin MFox FI
            case "4718": //Elgin MFox FI & MS
            case "4728": //Elgin MFox FI
            case "4738": //Elgin MFox SAT
            case "4748": //Elgin MFox SAT
            case "4760": //ELGIN MINIPRINTER
            case "4768": //Elgin SAT
            case "4778": //Elgin SAT
            case "4788": //Elgin SAT
            case "4798": //Elgin SAT
            case "4858": //MP2100TH  Fi
            case "4868": //MP-2100TH Fi USB
            case "4878": //MP-2100TH Fi SAT
            case "4888": //MP-2100TH Fi MFD
            case "4898": //MP-2100TH Fi SAT
            case "5999": //MP6000TH FI
            case "6058": //FUJI
            case "6152": //MP7000
            case "6153": //MP7000
            case "6154": //MP7000SAT
            case "6165": //MP8000
            case "6166": //MP8000
            case "6168": //MP8000FR
            case "6169": //MP8000FR
            case "6408": //SKB 500
            case "6418": //YANCO DR800
            case "6708": //Elgin MFox MFD
            case "7018": //Elgin Fisco SAT
            case "7028": //ELGIN J SAT
            case "7130": //Schalter SAT
            case "7140": //SCHALTER S MFD E SAT
            case "7908": //BYTECHSH510MFD
              modelo = ModeloImpressora.Pririro;
              break;
            case "3408": //DAR02
            case "3708": //SL-100
            case "3865": //SL-200
            case "4408": //DARUMA FS 600
            case "5058": //AKROS
            case "5408": //BRÂNICA BR270 FI I
            case "5508": //BRÂNICA BR270 FI II MFD
            case "5518": //BRÂNICA BR270 FI II
            case "5608": //FISCAL ROLLO FR-100
            case "5708": //BRÂNICA BR270FI ECF MFD
            case "5738": //BRÂNICA BR270 MFD EASY
            case "5748": //BRÂNICA BR270 EASY
            case "5808": //BRÂNICA BR270FI  MF
            case "6177": //BR360
            case "6178": //BR600
            case "6179": //BR R600
            case "7170": //SCHALTER M POS E M MINI
            case "7408": //DARUMA DR700 USB
            case "9708": //CAT ST/POS/RCH/MINI
              modelo = ModeloImpressora.Daruma;
              break;
            default:
              throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
                PririroException.CodigoErro.MODELO_DA_IMPRESSORA_INVALIDA);
          }
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "ModeloImpressora", modelo);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return modelo;
      }
    }

    //busca o numero de bilhetes de passagem emitidos
    //comando: 255/35/31
    //retorno: valor em inteiro.
    public int NumeroBilhetesPassagemEmitidos {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x1F };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        // 3 BCD bytes, up to six digits, parsed as an int with no scaling.
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 3, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroBilhetesPassagemEmitidos", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          // Any parse failure is swallowed and the count reads as 0; the counter properties below
          // do the same.
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroBilhetesPassagemEmitidos", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero do pdv da impressora
    //comando: 255/35/14
    //retorno: valor em inteiro
    public int NumeroCaixa {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // 2 BCD bytes, so at most four digits; a reply of 0012 gives 12.
                byte[] comando = new byte[] { 0x23, 0x0E };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroCaixa", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroCaixa", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de comprovantes de credito ou debito emitidos
    //comando: 255/35/52
    //retorno: valor em inteiro.
    public int NumeroComprovantesCreditoDebito {
      get {
        // ConvenioNovo only. The log records this value under the name NumeroComprovantesCredito.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x34 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroComprovantesCredito", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroComprovantesCredito", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de comprovantes de credito ou debito nao emitidos
    //comando: 255/35/57
    //retorno: valor em inteiro.
    public int NumeroComprovantesCreditoDebitoNaoEmitidos {
      get {
        // ConvenioNovo only; 2 BCD bytes, logged as NumeroComprovantesCreditoNaoEmitidos.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x39 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroComprovantesCreditoNaoEmitidos", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroComprovantesCreditoNaoEmitidos", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero do cupon em andamento
    public int NumeroCupom {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // Single-byte command 0x1E with no PosicaoStatus; 3 BCD bytes parsed as an int.
        Comando cmd = new Comando(0x1E);
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 3, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroCupom", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroCupom", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de cupons cancelados
    //comnado: 255/35/8
    public int NumeroCuponsCancelados {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // Available under every convention, unlike NumeroCuponsEmitidos; 2 BCD bytes, so
                // the value read here is at most 9999.
                byte[] comando = new byte[] { 0x23, 0x08 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroCuponsCancelados", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroCuponsCancelados", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de cupons emitidos
    //comando: 255/35/55
    //retorno: valor em inteiro.
    public int NumeroCuponsEmitidos {
      get {
        // ConvenioNovo only; 3 BCD bytes.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x37 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 3, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroCuponsEmitidos", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroCuponsEmitidos", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de cupons não fiscais cancelados
    //comando: 255/35/53
    //retorno: valor em inteiro.
    public int NumeroCuponsNaoFiscaisCancelados {
      get {
        // ConvenioNovo only; 2 BCD bytes.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x35 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroCuponsNaoFiscaisCancelados", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroCuponsNaoFiscaisCancelados", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de impressoes na fita detalhe
    //comando: 255/35/56
    //retorno: valor em inteiro.
    public int NumeroImpressoesFitaDetalhe {
      get {
        // ConvenioNovo only; 3 BCD bytes.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x38 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 3, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroImpressoesFitaDetalhe", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroImpressoesFitaDetalhe", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de intervenções
    //comando: 255/35/10
    //retorno: valor em inteiro.
    public int NumeroIntervencoes {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // 2 BCD bytes, with 0 on any parse failure.
                byte[] comando = new byte[] { 0x23, 0x0A };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroIntervencoes", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroIntervencoes", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero da loja da impressora
    //comando: 255/35/15
    //retorno: valor em inteiro
    public int NumeroLoja {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // 2 BCD bytes, so the number read here is at most 9999.
                byte[] comando = new byte[] { 0x23, 0x0F };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroLoja", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroLoja", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de operações não fiscais
    //comando: 255/35/7
    //retorno: valor em inteiro.
    public int NumeroOperacoesNaoFiscais {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // 3 BCD bytes, up to six digits.
                byte[] comando = new byte[] { 0x23, 0x07 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 3, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroOperacoesNaoFiscais", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroOperacoesNaoFiscais", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de reducoes realizadas
    //comando: 255/35/9
    //retorno: valor em inteiro
    public int NumeroReducoes {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // 2 BCD bytes, so the count read here is at most 9999.
                byte[] comando = new byte[] { 0x23, 0x09 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroReducoes", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroReducoes", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de reducoes restantes da impressora
    //comando: 255/35/59
    //retorno: valor em inteiro
    //somente convenio novo
    public int NumeroReducoesRestantes {
      get {
        // ConvenioNovo only; 2 BCD bytes.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x3B };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroReducoesRestantes", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroReducoesRestantes", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de relatorios gerenciais da impressora
    //comando: 255/35/54
    //retorno: valor em inteiro somente para o novo convenio
    public int NumeroRelatoriosGerenciais {
      get {
        // ConvenioNovo only; 3 BCD bytes, logged under the name NumeroGerenciais.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x36 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 3, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroGerenciais", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroGerenciais", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de serie da impressora
    //comando: 255/35/40 para o convenio novo e 255/35/0 para o convenio 156
    //retorno:
    //  convenio novo - string com 20 caracteres numéricos =>Ex: "          32"
    //  convenio 156 - string com 15 caracteres
    public string NumeroSerie {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] comando;
        int leitura;
        // ConvenioNovo reads 20 characters with 0x23 0x28. Otherwise it reads the 15-character
        // reply of 0x23 0x00, the same one ModeloImpressora classifies.
        if (comunicacao.ConvenioNovo) {
          comando = new byte[] { 0x23, 0x28 };
          leitura = 20;
        }
        else {
          comando = new byte[] { 0x23, 0x00 };
          leitura = 15;
        }
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, leitura, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroSerie", this);
        #endregion
        comunicacao.Envia(cmd);
        String retorno = null;
        retorno = comunicacao.Recebe();
        try {
          // Padding to 20 gives both conventions the same width, so a 15-character serial gains
          // five spaces. A longer reply is left as it is, and a null reply stays null through the
          // catch.
          retorno = retorno.PadRight(20, ' ');
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroSerie", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de serie da impressora criptografado
    public string NumeroSerieCriptografado {
      get {
        // Each read queries the printer for the padded serial and then encrypts it;
        // NumeroSerieDescriptografado reverses this.
        Criptografia c = new Criptografia();
        return c.Encrypt(NumeroSerie);
      }
    }

    //busca o numero de série da última fita detalhe emitida
    //comando: 255/35/58
    //retorno: string somente para o novo convenio
    public string NumeroSerieMemoriaFitaDetalhe {
      get {
        // ConvenioNovo only; the 20-character reply is returned as read.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x3A };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 20, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroSerieMemoriaFitaDetalhe", this);
        #endregion
        comunicacao.Envia(cmd);
        string retorno = comunicacao.Recebe();
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroSerieMemoriaFitaDetalhe", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero de substituições do proprietario
    //comando: 255/35/11
    //retorno: valor em inteiro
    public int NumeroSubstituicoesProprietario {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // 2 BCD bytes, with 0 on any parse failure.
                byte[] comando = new byte[] { 0x23, 0x0B };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroSubstituicoesProprietario", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroSubstituicoesProprietario", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o numero do ultimo item vendido
    //comando: 255/35/12
    //retorno: valor em inteiro
    public int NumeroUltimoItemVendido {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // 2 BCD bytes, so the item number read here is at most 9999.
                byte[] comando = new byte[] { 0x23, 0x0C };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("NumeroUltimoItemVendido", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = 0;
        try {
          retorno = int.Parse(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "NumeroUltimoItemVendido", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o percentual livre da memória da fita detalhe
    //comando: 255/35/61
    //retorno: valor percentual
    public decimal PercentualLivreMemoriaFitaDetalhe {
      get {
        // ConvenioNovo only. The 6 ASCII characters go through RetiraCaracterStringNumerica and
        // are divided by 100, so a filtered 9850 gives 98.50.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        decimal retorno = 0;
        byte[] comando = new byte[] { 0x23, 0x3D };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 6, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("PercentualLivreMemoriaFitaDetalhe", this);
        #endregion
        comunicacao.Envia(cmd);
        string percentual = comunicacao.Recebe();
        Validacao v = new Validacao();
        // There is no catch here, so a filtered string that does not parse throws from
        // decimal.Parse, and SkipEvent stays raised.
        retorno = decimal.Parse(v.RetiraCaracterStringNumerica(percentual)) / 100;
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "PercentualLivreMemoriaFitaDetalhe", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a informação se esta habilitada a reducao z automatica do ecf
    //comando: 255/35/76
    //retorno: true se sim, ou false para nao
    public bool ReducaoZAutomaticaHabilitada {
      get {
        bool retorno;
        // The first six models answer true, and MP6000 answers false, without a query.
        switch (comunicacao.ModeloImpressora) {
          case ModeloImpressora.Pririro:
          case ModeloImpressora.Daruma:
          case ModeloImpressora.MP2032:
          case ModeloImpressora.BemaFI2:
          case ModeloImpressora.MP4000:
          case ModeloImpressora.MP2100:
            retorno = true;
            break;
          case ModeloImpressora.MP6000:
            retorno = false;
            break;
          default:
            // MP3000 below firmware 010001 also answers false. Every remaining model reads the
            // shared 0x23 0x4C byte.
            if ((comunicacao.ModeloImpressora == ModeloImpressora.MP3000)
              && (this.printer.Informacao.VersaoFirmware.CompareTo("010001") < 0)) {
              retorno = false;
              break;
            }
            #region log
            ImpressoraFiscal.SkipEvent = true;
            #endregion
            byte[] comando = new byte[] { 0x23, 0x4C };
            Comando cmd = new Comando(comando);
            cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
            cmd.ParametrosSaida = new ParametroRetorno[]{
              new ParametroRetorno(0, 1, ParametroRetorno.TipoFormato.ASC)
            };
            cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
            #region log            
            cmd.Log = new LogField("ReducaoZAutomaticaHabilitada", this);
            #endregion
            comunicacao.Envia(cmd);
            byte[] dados = comunicacao.RecebeBinario(0);
            // True when none of the bits in mask 22 is set. A byte of 0 or 8 gives true, while 2,
            // 4 or 16 each give false.
            if ((dados[0] & REDUCAOZ_AUTOMATICA_HABILITADA) == 0) {
              retorno = true;
            }
            else {
              retorno = false;
            }
            break;
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "ReducaoZAutomaticaHabilitada", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca os valores dos relatorios gerenciais
    public RelatoriosGerenciais RelatoriosGerenciais {
      get {
        // This is the opposite of Departamentos: the Pririro and Daruma families are rejected and
        // every other model is queried. The 570-byte reply is cached statically.
        if ((comunicacao.ModeloImpressora == ModeloImpressora.Pririro) || (comunicacao.ModeloImpressora == ModeloImpressora.Daruma)) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        // The 570 ASCII bytes are parsed once by the RelatoriosGerenciais constructor and cached
        // until ToUpdate.
        if (relatoriosGerenciais == null) {
          #region log
          ImpressoraFiscal.SkipEvent = true;
          #endregion
          Comando cmd = new Comando(0x23, 0x33);
          cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
          cmd.ParametrosSaida = new ParametroRetorno[]{
            new ParametroRetorno(0, 570, ParametroRetorno.TipoFormato.ASC)
          };
          #region log
          cmd.Log = new LogField("RelatoriosGerenciais", this);
          #endregion
          comunicacao.Envia(cmd);
          relatoriosGerenciais = new RelatoriosGerenciais(comunicacao.RecebeBinario(0));
          #region log
          ImpressoraFiscal.SkipEvent = false;
          #endregion
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "RelatoriosGerenciais", relatoriosGerenciais);
        #endregion
        return relatoriosGerenciais;
      }
    }

    //busca o simbolo da moeda configurada na impressora
    //comando: 35/16
    //retorno: string de 2 caracteres do simbolo da moeda.
    public string SimboloMoeda {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // 2 ASCII characters, returned exactly as read.
        byte[] comando = new byte[] { 0x23, 0x10 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("SimboloMoeda", this);
        #endregion
        comunicacao.Envia(cmd);
        string retorno = null;
        retorno = comunicacao.Recebe();
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "SimboloMoeda", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //retorna o StatusExtendido
    //comando: 255/35/65
    //retorno: short -> byte do status extendido
    internal short StatusExtendido {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // No PosicaoStatus is set. Only the first reply byte is returned, widened to short, so the
        // value is in the range 0 to 255.
        byte[] comando = new byte[] { 0x23, 0x41 };
        Comando cmd = new Comando(comando);
        #region log
        cmd.Log = new LogField("StatusExtendido", this);
        #endregion
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 1, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        comunicacao.Envia(cmd);
        byte[] ret = comunicacao.RecebeBinario();
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "StatusExtendido", ret);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return Convert.ToInt16(ret[0]);
      }
    }

    //pega o subtotal da venda
    public decimal SubTotal {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // Single-byte command 0x1D; 7 BCD bytes are read through Recebe(0) and divided by 100.
        Comando cmd = new Comando(0x1D);
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 7, ParametroRetorno.TipoFormato.BCD) };
        #region log
        cmd.Log = new LogField("SubTotal", this);
        #endregion
        comunicacao.Envia(cmd);
        // The unparsed string is logged, and parsing happens only at the return. Because there is
        // no catch, a bad reply throws from decimal.Parse instead of giving 0.
        String subtotal = comunicacao.Recebe(0);
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "SubTotal", subtotal);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return decimal.Parse(subtotal) / 100;
      }
    }

    //busca o numero de blocos da memória da fita detalhe
    //comando: 255/35/62
    //retorno: valor em inteiro 
    public int TamanhoMemoriaFitaDetalhe {
      get {
        // ConvenioNovo only. The 10 ASCII characters are parsed with int.Parse and no catch, so
        // non-digits, or values above int.MaxValue (2147483647), throw.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x3E };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 10, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("TamanhoMemoriaFitaDetalhe", this);
        #endregion
        comunicacao.Envia(cmd);
        string tamanho = comunicacao.Recebe();
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "TamanhoMemoriaFitaDetalhe", tamanho);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return int.Parse(tamanho);
      }
    }

    //busca a quantidade de tempo que a impressora ficou imprimindo desde a fabricação
    public TimeSpan TempoImprimindo {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // 2 BCD bytes are read as a count of minutes and split into hours and minutes.
                byte[] comando = new byte[] { 0x23, 0x13 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("TempoImprimindo", this);
        #endregion
        comunicacao.Envia(cmd);
        TimeSpan retorno = new TimeSpan(0, 0, 0);
        try {
          string tempo = comunicacao.Recebe();
          // A reply of 0150 gives 150 / 60 = 2 hours and 150 % 60 = 30 minutes. Parse failures
          // keep the zero TimeSpan.
          retorno = new TimeSpan(int.Parse(tempo) / 60, int.Parse(tempo) % 60, 0);
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "TempoImprimindo", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca quantidade de tempo que a impressora ficou imprimindo cupons fiscais desde a fabricação
    //convenio novo
    public TimeSpan TempoImprimindoDocumentosFiscais {
      get {
        // ConvenioNovo only; the minute count is split into hours and minutes as in
        // TempoImprimindo.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x2E };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] {
          new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD)
        };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("TempoImprimindoDocumentosFiscais", this);
        #endregion
        comunicacao.Envia(cmd);
        TimeSpan retorno = new TimeSpan(0, 0, 0);
        try {
          string tempo = comunicacao.Recebe();
          retorno = new TimeSpan(int.Parse(tempo) / 60, int.Parse(tempo) % 60, 0);
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "TempoImprimindoDocumentosFiscais", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a quantidade de tempo que a impressora fico ligada desde a fabricação
    public TimeSpan TempoLigada {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // Same 2-byte minute count and split as TempoImprimindo, read with command 0x23
                // 0x12.
                byte[] comando = new byte[] { 0x23, 0x12 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("TempoLigada", this);
        #endregion
        comunicacao.Envia(cmd);
        TimeSpan retorno = new TimeSpan(0, 0, 0);
        try {
          string tempo = comunicacao.Recebe();
          retorno = new TimeSpan(int.Parse(tempo) / 60, int.Parse(tempo) % 60, 0);
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "TempoLigada", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca quantidade de tempo que a impressora ficou ligada desde a fabricação
    public TimeSpan TempoOperacional {
      get {
        // ConvenioNovo only; the minute count is converted as in TempoLigada.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x2D };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("TempoOperacional", this);
        #endregion
        comunicacao.Envia(cmd);
        TimeSpan retorno = new TimeSpan(0, 0, 0);
        try {
          string tempo = comunicacao.Recebe();
          retorno = new TimeSpan(int.Parse(tempo) / 60, int.Parse(tempo) % 60, 0);
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "TempoOperacional", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca se é MFD ou TH
    //comando: 255/35/253
    //retorno: ImpressoraFiscal.TipoDeImpressora
    internal ImpressoraFiscal.TipoDeImpressora TipoImpressora {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // Three reply bytes are each tested for zero. A zero in byte 0 sets the base to 5 instead
        // of 1, a zero in byte 1 adds 2, and a zero in byte 2 adds 1; the sum is cast to
        // TipoDeImpressora.
        Comando cmd = new Comando(0x23, 0xFD);
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        cmd.ParametrosSaida = new ParametroRetorno[]{
					new ParametroRetorno(0, 3, ParametroRetorno.TipoFormato.ASC)
				};
        #region log
        cmd.Log = new LogField("TipoImpressora", this);
        #endregion
        comunicacao.Envia(cmd);
        byte[] retorno = comunicacao.RecebeBinario(0);
        int ret = 1;

        // The possible values run from 1 to 8: all bytes nonzero gives 1, only byte 0 zero gives
        // 5, bytes 1 and 2 zero give 4, and all three zero give 8.
        if (retorno[0] == 0) {
          ret = 5;
        }
        if (retorno[1] == 0) {
          ret += 2;
        }

        if (retorno[2] == 0) {
          ret++;
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "TipoImpressora", ret);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return (ImpressoraFiscal.TipoDeImpressora)ret;
      }
    }

    //busca os totalizadores nao sujeitos a icms
    public TotalizadoresNaoSujeitosICMS TotalizadoresNaoSujeitosICMS {
      get {
        if (totalizadoresNaoSujeitosICMS == null) {
          #region log
          ImpressoraFiscal.Logger.LogProperty(this, "TotalizadoresNaoSujeitosICMS");
          ImpressoraFiscal.Logger.SkipClosing = true;
          ImpressoraFiscal.SkipEvent = true;
          #endregion
          // 50 entries by default and 30 with ConvenioNovo, matching the block sizes that the
          // three Buscar methods slice.
          int cont = 50;
          if (comunicacao.ConvenioNovo) {
            cont = 30;
          }

          // The arguments go in the order descriptions, values, counters, then the count. All
          // three slices come from the one cached block, so only the first of these calls can
          // reach the printer.
          totalizadoresNaoSujeitosICMS = new TotalizadoresNaoSujeitosICMS(BuscarDescricaoTotalizadoresNaoSujeitosICMS(),
            BuscarValorTotalizadoresNaoSujeitosICMS(), BuscarContadoresTotalizadoresNaoSujeitosICMS(), cont);
        }
        #region log
        ImpressoraFiscal.Logger.LogGet(totalizadoresNaoSujeitosICMS);
        ImpressoraFiscal.Logger.SkipClosing = false;
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return totalizadoresNaoSujeitosICMS;
      }
    }

    //buscar todos os totalizadores parciais da impressora
    public TotalizadoresParciais TotalizadoresParciais {
      get {
        // Shares the raw buffer with Aliquotas, so whichever of the two is read first triggers the
        // single fetch.
        if (totalizadoresParciais == null) {
          #region log
          ImpressoraFiscal.Logger.LogProperty(this, "TotalizadoresParciais");
          ImpressoraFiscal.Logger.SkipClosing = true;
          ImpressoraFiscal.SkipEvent = true;
          #endregion
          byte[] dados = BuscarTotalizadoresParciais();
          if (comunicacao.ConvenioNovo) {
            // The size constant passed here is the same one used to request the reply, so buffer
            // and length always agree.
            totalizadoresParciais = new TotalizadoresParciais(this, dados, TAMANHO_TOTALIZADORES_PARCIAIS_CONVENIO_85);
          }
          else {
            totalizadoresParciais = new TotalizadoresParciais(this, dados, TAMANHO_TOTALIZADORES_PARCIAIS_CONVENIO_156);
          }
        }
        #region log
        ImpressoraFiscal.Logger.LogGet(totalizadoresParciais);
        ImpressoraFiscal.Logger.SkipClosing = false;
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return totalizadoresParciais;
      }
    }
    
    //busca o total de icms do cupon
    //comando: 255/35/80
    //retorno: decimal
    public decimal TotalizadorIcmsCupom {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // 6 BCD bytes converted with Convert.ToDecimal. Unlike Acrescimos, the result is
                // not divided by 100.
                byte[] comando = new byte[] { 0x23, 0x50 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 6, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("TotalizadorIcmsCupom", this);
        #endregion
        comunicacao.Envia(cmd);
        decimal retorno = new decimal(0);
        try {
          // Parse failures keep 0, and the log call below records null instead of the value.
          retorno = Convert.ToDecimal(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "TotalizadorIcmsCupom", null);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o total de iss do cupon
    //comando: 255/35/81
    //retorno: decimal
    public decimal TotalizadorIssCupom {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                // Same unscaled conversion and null log entry as TotalizadorIcmsCupom, read with
                // command 0x23 0x51.
                byte[] comando = new byte[] { 0x23, 0x51 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 6, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("TotalizadorIssCupom", this);
        #endregion
        comunicacao.Envia(cmd);
        decimal retorno = new decimal(0);
        try {
          retorno = Convert.ToDecimal(comunicacao.Recebe());
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "TotalizadorIssCupom", null);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca o total livre da memória da fita detalhe
    //comando: 255/35/63
    //retorno: valor em inteiro
    public int TotalLivreMemoriaFitaDetalhe {
      get {
        // ConvenioNovo only. The 10 ASCII characters are parsed with no catch, so non-digits or
        // values above int.MaxValue throw.
        if (!comunicacao.ConvenioNovo) {
          throw new FiscalException(PririroException.OrigemException.ErroSemIdentificacao,
            PririroException.CodigoErro.ERRO_DE_HARDWARE);
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
                byte[] comando = new byte[] { 0x23, 0x3F };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 10, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("TotalLivreMemoriaFitaDetalhe", this);
        #endregion
        comunicacao.Envia(cmd);
        int retorno = int.Parse(comunicacao.Recebe());
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "TotalLivreMemoriaFitaDetalhe", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a informação se a impressora esta com truncamento ativado.
    //comando: 255/35/28
    //retorno: true se sim, ou false para não
    public bool Truncamento {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] comando = new byte[] { 0x23, 0x1C };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 1, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("Truncamento", this);
        #endregion
        comunicacao.Envia(cmd);

        byte[] dados = comunicacao.RecebeBinario(0);
        bool retorno;
        // True only when the reply byte is exactly 0, the value of TRUNCAMENTO.
        if (dados[0] == TRUNCAMENTO) {
          retorno = true;
        }
        else {
          retorno = false;
        }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "Truncamento", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    //busca a unidade da federação do proprietario
    //comando: 255/35/70
    //retorno: string de 2 caracteres com a unidade da federação
    public string UFProprietario {
      get {
        // Same model and firmware list as AlinhamentoItemEsquerda, answered with two spaces
        // instead of a query. This path leaves SkipEvent untouched.
        if ((comunicacao.ModeloImpressora == ModeloImpressora.Pririro) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.Daruma) || (comunicacao.ModeloImpressora == ModeloImpressora.MP2032) ||
          (comunicacao.ModeloImpressora == ModeloImpressora.BemaFI2) ||
          (((comunicacao.ModeloImpressora == ModeloImpressora.MP4000) || (comunicacao.ModeloImpressora == ModeloImpressora.MP2100)) &&
          (this.printer.Informacao.VersaoFirmware.CompareTo("010002") < 0))) {
          #region log
          ImpressoraFiscal.Logger.LogProperty(this, "UFProprietario", "  ");
          #endregion
          return "  ";
        }
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] comando = new byte[] { 0x23, 0x46 };
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, 2, ParametroRetorno.TipoFormato.ASC) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("UFProprietario", this);
        #endregion
        comunicacao.Envia(cmd);
        // The 2 characters are returned as read.
        string retorno = comunicacao.Recebe();
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "UFProprietario", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }
               
    //busca o a venda bruta do dia da impressora
    public decimal VendaBruta {
      get {
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "VendaBruta");
        ImpressoraFiscal.Logger.SkipClosing = true;
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        // GrandeTotal is queried on every read. The reduction total comes from the cached
        // DadosUltimaReducao, which is fetched on first use.
        decimal totalGeralBruto = GrandeTotal;
        decimal retorno = 0;
        // A zero grand total, which is also what a parse failure in GrandeTotal gives, returns 0
        // without reading the reduction data.
        if (totalGeralBruto != 0) {
          decimal totalGeralBrutoInicial = DadosUltimaReducao.GrandeTotal;
          retorno = totalGeralBruto - totalGeralBrutoInicial;
          // When the reduction total is 0, the difference equals the whole grand total and is
          // reported as 0. Otherwise a grand total of 1500.00 with 1200.00 at the last reduction
          // gives 300.00.
          if (retorno == totalGeralBruto) {
            retorno = 0;
          }
        }
        #region log
        ImpressoraFiscal.SkipEvent = false;
        ImpressoraFiscal.Logger.LogGet(retorno);
        ImpressoraFiscal.Logger.SkipClosing = false;
        #endregion
        return retorno;
      }
    }

    //retorna a versão do firmware da impressora
    //comando: 255/35/41 para o convenio novo e 255/35/1 para o convenio 156
    //retorno:
    //  convenio novo - string
    //  convenio 156 - string com 6 caracteres
    public string VersaoFirmware {
      get {
        #region log
        ImpressoraFiscal.SkipEvent = true;
        #endregion
        byte[] comando;
        int leitura;
        // ConvenioNovo reads 3 BCD bytes (six digits); other printers read 2 bytes (four digits).
        if (comunicacao.ConvenioNovo) {
          comando = new byte[] { 0x23, 0x29 };
          leitura = 3;
        }
        else {
          comando = new byte[] { 0x23, 0x01 };
          leitura = 2;
        }
        Comando cmd = new Comando(comando);
        cmd.PosicaoStatus = Comando.PosicaoST1.Fim;
        cmd.ParametrosSaida = new ParametroRetorno[] { new ParametroRetorno(0, leitura, ParametroRetorno.TipoFormato.BCD) };
        cmd.Origem = PririroException.OrigemException.ErroSemIdentificacao;
        #region log
        cmd.Log = new LogField("VersaoFirmware", this);
        #endregion
        comunicacao.Envia(cmd);
        String retorno = null;
        retorno = comunicacao.Recebe();
        try {
          // Right-padding with zeros to six characters lets the model checks compare both forms
          // against strings such as 010002, since a four-digit 0100 becomes 010000. A null reply
          // stays null through the catch.
          retorno = retorno.PadRight(6, '0');
        }
        catch { }
        #region log
        ImpressoraFiscal.Logger.LogProperty(this, "VersaoFirmware", retorno);
        ImpressoraFiscal.SkipEvent = false;
        #endregion
        return retorno;
      }
    }

    #endregion
  }
}
