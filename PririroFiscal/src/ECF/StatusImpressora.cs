/*
 * Turns the acknowledgement byte and status bytes that a fiscal printer returns after a command
 * into either a StatusImpressora object or a thrown FiscalException. Each constructor rejects a
 * 0x15 acknowledgement at once, stores the raw bytes, and then calls Valida. Valida reads bit
 * flags of st1 and then st2 in a fixed order. It records soft conditions such as low paper or an
 * open fiscal receipt in the InfoStatus flags, and it picks at most one error to throw. When st2
 * carries the general execution bit, VerificaExtendido translates the extended number in st3 into
 * a specific CodigoErro. An object that survives construction exposes its flags through boolean
 * properties and an implicit conversion to InfoStatus; AdicionaStatus can add further flags
 * afterwards.
 */
using System;
using System.Diagnostics.CodeAnalysis;

namespace Pririro.Fiscal.ECF
{
	/// <summary>
	/// Representa o status dos dados informados pela impressora.
	/// </summary>
	/// <remarks>
	/// O check by type forca a propriedade ACK se o tipo dela so pode ser escrito pelo member. isso eh desnecessario.
	/// </remarks>
	[SuppressMessage("Microsoft.Usage", "CA2208:InstantiateArgumentExceptionsCorrectly")]
	public sealed class StatusImpressora
	{
        #region Tipos Internos
        /// <summary>
        /// Tipos de Status
        /// </summary>
        [Flags]
        public enum InfoStatus
        {
            /// <summary>
            /// Cupom Fiscal Aberto
            /// </summary>
            CupomFiscalAberto = 0x2,
            /// <summary>
            /// Cupom Não Fiscal Aberto
            /// </summary>
            CupomNaoFiscalAberto = 0x4,
            /// <summary>
            /// Em Horario de Verão
            /// </summary>
            EmHorarioDeVerao = 0x100,
            /// <summary>
            /// Fim de Papel
            /// </summary>
            FimDePapel = 0x80,
            /// <summary>
            /// Gerencial Aberto
            /// </summary>
            GerencialAberto = 0x8,
            /// <summary>
            /// Já Houve Redução Z
            /// </summary>
            JaHouveReducaoZ = 0x200,
            /// <summary>
            /// Memória Fiscal Lotada
            /// </summary>
            MemoriaFiscalLotada = 0x400,
            /// <summary>
            /// Sinaliza que nenhum erro foi encontrado no status
            /// </summary>
            OK = 0x1,
            /// <summary>
            /// Pouco Papel
            /// </summary>
            PoucoPapel = 0x40,
            /// <summary>
            /// O mesmo que PoucoPapel.
            /// </summary>
            PouoPapel = PoucoPapel,
            /// <summary>
            /// Tampa Aberta
            /// </summary>
            TampaAberta = 0x20,
            /// <summary>
            /// Vinculado a CFD-Vinc. Aberto
            /// </summary>
            VinculadoAberto = 0x10,
            /// <summary>
            /// O mesmo que CupomFiscalAberto.
            /// </summary>
            CUPOM_ABERTO = CupomFiscalAberto,
            /// <summary>
            /// O mesmo que CupomNaoFiscalAberto.
            /// </summary>
            CUPOM_NAO_FISCAL = CupomNaoFiscalAberto,
            /// <summary>
            /// O mesmo que EmHorarioDeVerao.
            /// </summary>
            HORARIO_VERAO = EmHorarioDeVerao,
            /// <summary>
            /// O mesmo que FimDePapel.
            /// </summary>
            SEM_PAPEL = FimDePapel,
            /// <summary>
            /// O mesmo que GerencialAberto.
            /// </summary>
            CUPOM_GERENCIAL = GerencialAberto,
            /// <summary>
            /// O mesmo que JaHouveReducaoZ.
            /// </summary>
            REDUCAO_Z = JaHouveReducaoZ,
            /// <summary>
            /// O mesmo que MemoriaFiscalLotada.
            /// </summary>
            MEMORIA_FISCAL_LOTADA = MemoriaFiscalLotada,
            /// <summary>
            /// O mesmo que PoucoPapel.
            /// </summary>
            POUCO_PAPEL = PoucoPapel,
            /// <summary>
            /// O mesmo que TampaAberta.
            /// </summary>
            TAMPA_ABERTA = TampaAberta,
            /// <summary>
            /// O mesmo que VinculadoAberto.
            /// </summary>
            CUPOM_VINCULADO = VinculadoAberto
        }
        #endregion

        #region Atributos
        /// <summary>
        /// Acknowledgement byte as received from the printer; a value of 0x15 never ends up here
        /// because the constructors throw on it before storing.
        /// </summary>
        private byte ack;
        /// <summary>
        /// Operation that produced this status; Valida copies it into every exception it creates,
        /// so the error names the command that failed.
        /// </summary>
        private PririroException.OrigemException origem;
        /// <summary>
        /// First status byte. Bits 0x80, 0x40 and 0x02 drive the paper and open-receipt handling,
        /// and bits 0x20, 0x10, 0x08, 0x04 and 0x01 select hardware-level errors.
        /// </summary>
        private byte st1;
        /// <summary>
        /// Second status byte. Each of its bits from 0x80 down to 0x01 selects a command-level
        /// error, and bit 0x01 defers to st3 for detail.
        /// </summary>
        private byte st2;
        /// <summary>
        /// Extended error number. It stays 0 when the four-argument constructor is used, which
        /// keeps VerificaExtendido from running, and Valida copies it onto the exception it throws
        /// through ex as codigoExtendido.
        /// </summary>
        private short st3;
		/// <summary>
		/// Flag set built during construction; it starts as OK and gains bits from Valida and later
		/// from AdicionaStatus.
		/// </summary>
		private InfoStatus status;
        #endregion

        #region Construtores
        /// <summary>
        /// Builds the status from ack, st1 and st2 only. Because st3 keeps its default 0 here, an
        /// st2 execution error is reported either as CupomAberto or as the generic ErroExecucao,
        /// and never as an extended code.
        /// </summary>
        [SuppressMessage("Microsoft.Usage", "CA2208:InstantiateArgumentExceptionsCorrectly")]
        internal StatusImpressora(byte ack, byte st1, byte st2, PririroException.OrigemException origem)
        {
            this.status = InfoStatus.OK;
            this.ack = 6;
            this.origem = PririroException.OrigemException.NoInforme;
            // 0x15 is the ASCII NAK byte, meaning the printer refused the command. No status byte
            // is examined in that case, and ACKInválido is thrown with the caller's origem.
            if (ack == 0x15)
            {
                throw new FiscalException(origem, PririroException.CodigoErro.ACKInválido);
            }
            // Any acknowledgement other than 0x15 is accepted and stored as it is; this
            // constructor does not require the value 6.
            this.ack = ack;
            this.st1 = st1;
            this.st2 = st2;
            this.origem = origem;
            // Valida must come after the assignments because it reads st1, st2 and origem. It
            // either throws or returns with status filled in, so a constructed object has always
            // passed every check.
            Valida();
        }
        /// <summary>
        /// Same flow as the other constructor but also receives st3, so an st2 bit 0x01 error can
        /// be refined into a specific code by VerificaExtendido.
        /// </summary>
        [SuppressMessage("Microsoft.Usage", "CA2208:InstantiateArgumentExceptionsCorrectly")]
        internal StatusImpressora(byte ack, byte st1, byte st2, short st3, PririroException.OrigemException origem)
        {
            this.status = InfoStatus.OK;
            this.ack = 6;
            this.origem = PririroException.OrigemException.NoInforme;
            // Same NAK check as the first constructor: when the printer answers 0x15, st3 is
            // ignored and no extended lookup happens.
            if (ack == 0x15)
            {
                throw new FiscalException(origem, PririroException.CodigoErro.ACKInválido);
            }
            this.ack = ack;
            this.st1 = st1;
            this.st2 = st2;
            // st3 is stored before Valida runs, so both the extended lookup and the
            // codigoExtendido attached to a thrown error see the value the printer sent.
            this.st3 = st3;
            this.origem = origem;
            Valida();
        }
        #endregion

        #region Métodos

        /// <summary>
        /// Flags are ORed in, so calling this adds flags and never clears ones already set; OK,
        /// which tells that none is set, gives way to the first.
        /// </summary>
        internal void AdicionaStatus(InfoStatus status)
        {
            // Worked example: status OK (0x1) combined with PoucoPapel (0x40) gives 0x41, and
            // masking out OK leaves 0x40. Adding TampaAberta (0x20) afterwards gives 0x60, and the
            // OK bit stays cleared.
            this.status = (this.status | status) & ~InfoStatus.OK;
        }

        /// <summary>
        /// Operador de conversão implícita em <see cref="InfoStatus"/>.
        /// </summary>
        /// <param name="a">Objeto que será convertido</param>
        /// <returns>Objeto do tipo <see cref="InfoStatus"/></returns>
        public static implicit operator InfoStatus(StatusImpressora a)
        {
            // Returns the flag set directly, so a caller can test bits with InfoStatus masks.
            // Converting a null reference throws NullReferenceException, because a.status is read
            // without a check.
            return a.status;
        }
        internal bool StatusAtivo(InfoStatus TipoComparar)
        {
            return ((status & TipoComparar) == 0);
        }
        private void Valida()
        {
            // The logger's CheckOverload switch is cleared at the start of every validation,
            // before any check and whether or not an exception follows.
            ImpressoraFiscal.Logger.CheckOverload = false;
            // Holds the chosen error. Later checks can overwrite an earlier one, and it is thrown
            // only after every st1 and st2 check has run.
            FiscalException ex = null;
            // Bit 0x80 of st1 means end of paper. It creates a FimPapelException, a separate
            // exception type, without throwing it yet, and it skips the low-paper and open-receipt
            // checks in the else branch.
            if ((st1 & 0x80) != 0)
            {
                ex = new FimPapelException(origem, PririroException.CodigoErro.FimDePapel);
            }
            else
            {
                // These |= assignments keep the OK bit, unlike AdicionaStatus, so a printer that
                // reports only low paper yields a status of 0x41 (OK | PoucoPapel).
                if ((st1 & 0x40) != 0)
                {
                    status |= InfoStatus.PoucoPapel;
                }
                if ((st1 & 0x02) != 0)
                {
                    // Setting CupomFiscalAberto here, before the error chain below, is what lets
                    // the st2 0x01 branch report CupomAberto instead of an extended code.
                    status |= InfoStatus.CupomFiscalAberto;
                }
            }
            // This else-if chain runs whether or not end of paper was found, and only its first
            // matching bit counts, with the st1 bits tested before the st2 bits. For example, st1
            // = 0xA0 (end of paper plus bit 0x20) ends with the TampaAberta exception replacing
            // the FimPapelException.
            if ((st1 & 0x20) != 0)
            {
                ex = new FiscalException(origem, PririroException.CodigoErro.TampaAberta);
            }
            else if ((st1 & 0x10) != 0)
            {
                ex = new FiscalException(origem, PririroException.CodigoErro.ErroMecanismoImpressao);
            }
            else if ((st1 & 0x08) != 0)
            {
                ex = new FiscalException(origem, PririroException.CodigoErro.ErroCortador);
            }
            else if ((st1 & 0x04) != 0)
            {
                ex = new FiscalException(origem, PririroException.CodigoErro.ErroRelogio);
            }
            else if ((st1 & 0x01) != 0)
            {
                ex = new FiscalException(origem, PririroException.CodigoErro.ErroCortador);
            }
            else if ((st2 & 0x80) != 0)
            {
                // The st2 bits are consulted only when none of the st1 bits 0x20, 0x10, 0x08, 0x04
                // or 0x01 is set; the highest st2 bit wins among them.
                ex = new FiscalException(origem, PririroException.CodigoErro.ComandoInvalido);
            }
            else if ((st2 & 0x40) != 0)
            {
                ex = new FiscalException(origem, PririroException.CodigoErro.AliquotaNaoProgramada);
            }
            else if ((st2 & 0x20) != 0)
            {
                throw new FiscalException(origem, PririroException.CodigoErro.CapacidadeProgramacaoAliquotaEsgotada);
            }
            else if ((st2 & 0x10) != 0)
            {
                ex = new FiscalException(origem, PririroException.CodigoErro.CancelamentoNaoPermitido);
            }
            else if ((st2 & 0x08) != 0)
            {
                ex = new FiscalException(origem, PririroException.CodigoErro.ComandoInvalidoOperacaoSequenciaAtual);
            }
            else if ((st2 & 0x04) != 0)
            {
                throw new FiscalException(origem, PririroException.CodigoErro.CapacidadeDepartamentoEsgotada);
            }
            else if ((st2 & 0x02) != 0)
            {
                ex = new FiscalException(origem, PririroException.CodigoErro.EROSemReducaoZ);
            }
            else if ((st2 & 0x01) != 0)
            {
                // General execution error. An open fiscal receipt takes priority as CupomAberto;
                // otherwise a nonzero st3 is translated, and with st3 = 0 the generic ErroExecucao
                // stays. Example: st1 = 0x00, st2 = 0x01 and st3 = 9 produce
                // FormaPagementoNaoProgramada.
                PririroException.CodigoErro erro = PririroException.CodigoErro.ErroExecucao;
                if ((status & InfoStatus.CupomFiscalAberto) != 0)
                {
                    erro = PririroException.CodigoErro.CupomAberto;

                }
                else if (st3 != 0)
                {
                    erro = VerificaExtendido();
                }

                // Wraps the chosen code with the command's origem; codigoExtendido is filled in
                // below, just before the throw.
                ex = new FiscalException(origem, erro);
            }



            // The raw st3 is attached as codigoExtendido even when it did not pick the error, for
            // instance when an st1 bit chose it or an open receipt gave CupomAberto.
            if (ex != null)
            {
                ex.codigoExtendido = st3;
                throw ex;
            }
            else
            {
                // Only a validation that finds no error reaches this point. The logger's pending
                // Metodo and Propriedade nodes are closed here unless SkipClosing is set, and this
                // call is skipped whenever an exception is thrown.
                if (ImpressoraFiscal.Logger.SkipClosing == false)
                {
                    ImpressoraFiscal.Logger.ClosePendingNodes("Metodo", "Propriedade");
                }
            }
        }

        /// <summary>
        /// Maps the printer's extended error number to a CodigoErro through a direct switch. Every
        /// number from 1 to 208 has a case. Anything else, including negative values because st3 is
        /// a signed short, returns ErroExecucao.
        /// </summary>
        private PririroException.CodigoErro VerificaExtendido()
        {

            // Default result when no case matches, for example st3 = 300 or st3 = -1.
            PririroException.CodigoErro erro = PririroException.CodigoErro.ErroExecucao;
            
            // Each case returns at once, so the order of the cases does not affect the result.
            // Several numbers map to the same CodigoErro, for example 31 and 82, so a CodigoErro
            // alone does not always identify the number the printer sent.
            switch (st3)
            {
                case 1: return PririroException.CodigoErro.SubtotalMaiorQueZero;
                case 2: return PririroException.CodigoErro.CupomFiscalAbertoComMesmoNumero;
                case 3: return PririroException.CodigoErro.ValorContadorGeralOperacaoNaoFiscalExcedeu;
                case 4: return PririroException.CodigoErro.ValorContadorCupomFiscalMenorIgualContadorGeralOperacaoNaoFiscal;
                case 5: return PririroException.CodigoErro.ComandoInvalidoOperacaoSequenciaAtual;
                case 6: return PririroException.CodigoErro.LeituraMFsemIniciar;
                case 7: return PririroException.CodigoErro.CupomAberto;
                case 8: return PririroException.CodigoErro.CFVinculadoAbertoComMesmoNumeroCupom;
                case 9: return PririroException.CodigoErro.FormaPagementoNaoProgramada;
                case 10: return PririroException.CodigoErro.ErroMecanismoImpressao;
                case 11: return PririroException.CodigoErro.FimDePapel;
                case 12: return PririroException.CodigoErro.InfracaoPAFECF;
                case 13: return PririroException.CodigoErro.NumeroSerieDeveTerTamanhoSetenta;
                case 14: return PririroException.CodigoErro.CancelamentoNaoPermitido;
                case 15: return PririroException.CodigoErro.CFNaoVinculado;
                case 16: return PririroException.CodigoErro.IcmsCupomFiscal;
                case 17: return PririroException.CodigoErro.ComandoComErroSintaxe;
                case 18: return PririroException.CodigoErro.Ajustemdever;
                case 19: return PririroException.CodigoErro.EROCapacidadeAcionadorGaveta;
                case 20: return PririroException.CodigoErro.PAFECFComErroDemonstrativoReajustesAliqDescSemUltimaRZGravada;
                case 21: return PririroException.CodigoErro.PAFECFComErroDemonstrativoReajustesAliqDescSemUltimaRZGravadaDataMenorOuIgual;
                case 22: return PririroException.CodigoErro.ErroAoAssinarBufferEntreProtocolos;
                case 23: return PririroException.CodigoErro.ErroEmLogicaDePagamentosResumidosOuDetalhados;
                case 24: return PririroException.CodigoErro.FalhaNoHardwareDaEprom;
                case 25: return PririroException.CodigoErro.SinalizarCFAbertoCasoBufferInvalido;
                case 26: return PririroException.CodigoErro.CupomFiscalAberto;
                case 27: return PririroException.CodigoErro.AliquotaZeradaOuForaDeOperacao;
                case 28: return PririroException.CodigoErro.TipoAliquotaInválido;
                case 29: return PririroException.CodigoErro.ImpressoraSemFitaDedicada;
                case 30: return PririroException.CodigoErro.CamposInformadosComErrosNoPrevia;
                case 31: return PririroException.CodigoErro.AliquotaNaoProgramadaComparamtipo0;
                case 32: return PririroException.CodigoErro.ErroComunicacaoComImpressoraFiscalComInfoValorPagamento;
                case 33: return PririroException.CodigoErro.CodigoAcaoNaoSuportado;
                case 34: return PririroException.CodigoErro.ImpressoraComDataBloqueadaPorRetaguarda;
                case 35: return PririroException.CodigoErro.ImpressoraFiscalComProblemasNaImpressaoTentarNovamente;
                case 36: return PririroException.CodigoErro.ImpressoraFiscalComProblemasNaComunicacaoComImpressoraNaoFiscalTentarNovamente;
                case 37: return PririroException.CodigoErro.OImpressoraFiscalNaoADequadaParaMetodo;
                case 38: return PririroException.CodigoErro.ComNumero16DigitosNaFormula;
                case 39: return PririroException.CodigoErro.ComNumero16DigitosOuValorParametroInvalido;
                case 40: return PririroException.CodigoErro.ErroNaImpressoraFiscal;
                case 41: return PririroException.CodigoErro.JaChamadaFormas;
                case 42: return PririroException.CodigoErro.FaltaPapelRetirarCupomTentarNovamente;
                case 43: return PririroException.CodigoErro.ErroImpressaoVerifiqueAchaveCaixaEImpressoraOls;
                case 44: return PririroException.CodigoErro.ErroImpressaoCVV;
                case 45: return PririroException.CodigoErro.ImpressoraNaoPossuiSuporteParaAutenticacao;
                case 46: return PririroException.CodigoErro.MemoriaVinculadoEsgotada;
                case 47: return PririroException.CodigoErro.AcaoForaDeSequencia;
                case 48: return PririroException.CodigoErro.CodigoAcaoNaoSuportado;
                case 49: return PririroException.CodigoErro.FaltaPapelRetirarAutenticacaoTentarNovamente;
                case 50: return PririroException.CodigoErro.EROSemNumeroExclusivoAbecf;
                case 51: return PririroException.CodigoErro.EROFalhaModuloGerarTabelaDeTerceiros;
                case 52: return PririroException.CodigoErro.X11ERROIdentificacaoDoCodigoDePremiacaoNaoFoiPreenchido;
                case 53: return PririroException.CodigoErro.X11ERROIdentificacaoDoCodigoDePremiacaoNaoFoiPreenchido;
                case 54: return PririroException.CodigoErro.EROErroDeSincronizacaoDaTabeladeIcmsMfdCom;
                case 55: return PririroException.CodigoErro.RegistroFalhou;
                case 56: return PririroException.CodigoErro.VendaBrutaDiariaMaiorQueZero;
                case 57: return PririroException.CodigoErro.OCanceladoNaoAdmiteAcrescimos;
                case 58: return PririroException.CodigoErro.SCC013ErroSentinelChaveNaoEncontrada;
                case 59: return PririroException.CodigoErro.AcrescimosDescontosEmItemMaiorQueLimiteDisponivel;
                case 60: return PririroException.CodigoErro.FormaPagamentoNaoAdmiteAcrescimoDesconto;
                case 61: return PririroException.CodigoErro.OEstadoAtualDoCupomNaoComportaCancelamento;
                case 62: return PririroException.CodigoErro.ReducaoDaZNaoExecutada;
                case 63: return PririroException.CodigoErro.ErroReducaoZBloqueadaComDataInvalida;
                case 64: return PririroException.CodigoErro.EROReducaoZBloqueadaComMemoriaFiscalLotada;
                case 65: return PririroException.CodigoErro.ErroReducaoZBloquadaComErro80h;
                case 66: return PririroException.CodigoErro.EROSenhaNaoCorresponde;
                case 67: return PririroException.CodigoErro.EROAuxiliarDeMemoriaFiscalFalhou;
                case 68: return PririroException.CodigoErro.EROComandoNaoPermitido;
                case 69: return PririroException.CodigoErro.EROFunçãoNãoExecutada;
                case 70: return PririroException.CodigoErro.ErroModuloReinicializado;
                case 71: return PririroException.CodigoErro.EROModuloSemSINTGravadoouDescompativel;
                case 72: return PririroException.CodigoErro.EROAuxiliarDeMemoriaFiscalNaoCarregado;
                case 73: return PririroException.CodigoErro.EROAuxiliarDeMemoriaFiscalInterrompido;
                case 74: return PririroException.CodigoErro.ErroModuloDeInterfaceChecksumErrado;
                case 75: return PririroException.CodigoErro.ErroModuloDeInterfaceComErroDeComunicacaoSerial;
                case 76: return PririroException.CodigoErro.DadosInexistentesParaEspelhoDaMfd;
                case 77: return PririroException.CodigoErro.ROMNaoEncontradaNENHUMA;
                case 78: return PririroException.CodigoErro.ErroNaGravaçãodaala;
                case 79: return PririroException.CodigoErro.RGCDExigePModDaRzAntes;
                case 80: return PririroException.CodigoErro.RAMPrincipalUnicaCorrompida;
                case 81: return PririroException.CodigoErro.CupomFiscalCanceladoNaoPermitido;
                case 82: return PririroException.CodigoErro.AliquotaNaoProgramadaComparamtipo0;
                case 83: return PririroException.CodigoErro.OperadorNaoPermitidoParaProgramarNomeTotalizadorNaoFiscal;
                case 84: return PririroException.CodigoErro.ImpressoraRetornouErroSemMensagem;
                case 85: return PririroException.CodigoErro.ErroAoImprimirLogoTipoImpressora;
                case 86: return PririroException.CodigoErro.LojaNaoCorresponde;
                case 87: return PririroException.CodigoErro.MFAdReducoesMenorQueZero;
                case 88: return PririroException.CodigoErro.NaoHaEstadoDeErro;
                case 89: return PririroException.CodigoErro.ImpressoraSemRelogioOuRelogioDesajustado;
                case 90: return PririroException.CodigoErro.MeiosDePagamentoNaoAdmitemAcrescimo;
                case 91: return PririroException.CodigoErro.ImpressoraNaoTerminouCiclo;
                case 92: return PririroException.CodigoErro.CupomJaAberto;
                case 93: return PririroException.CodigoErro.Erroaotransmitirdadoscomoutrasimpressorasnemiss;
                case 94: return PririroException.CodigoErro.NumeroDeSerieInformadoNaoEhValido;
                case 95: return PririroException.CodigoErro.VersaoDoFirmwareInformadaInvalida;
                case 96: return PririroException.CodigoErro.CamposInformadosComErrosNoPrevia;
                case 97: return PririroException.CodigoErro.NumeroDeSerieDaImpressoraOsDadosPassadosForamGravados;
                case 98: return PririroException.CodigoErro.SeNaoForemGravadosOsDadosNoPassadoPorParametroCFFalhaQue;
                case 99: return PririroException.CodigoErro.SemBufferSemErroImpressoraFiscalComProblemasNaComunicacao;
                case 100: return PririroException.CodigoErro.FimPapelImpressora;
                case 101: return PririroException.CodigoErro.CampoFormaPagamentoObrigatorio;
                case 102: return PririroException.CodigoErro.CampoDescricaoObrigatorio;
                case 103: return PririroException.CodigoErro.SCC016ErroSentinelSerialInvalido;
                // Three extended numbers (104, 120 and 186) share one error code. The raw number
                // stays available through the codigoExtendido that Valida sets.
                case 104:
                case 120:
                case 186: return PririroException.CodigoErro.CapDeCodigosDeBarras;
                case 105: return PririroException.CodigoErro.CapDeImagensBitmaps;
                case 106: return PririroException.CodigoErro.ErroAoCarregarBitmaps;
                case 107: return PririroException.CodigoErro.CodigoEanInvalido;
                case 108: return PririroException.CodigoErro.ComTabelaDeICMSNaoDefinida;
                case 109: return PririroException.CodigoErro.DescontosEAcrescimosEmValorNaoPermitidosNoCfe;
                case 110: return PririroException.CodigoErro.PosProcessadorNaoEncontrado;
                case 111: return PririroException.CodigoErro.FalhaSincronizacaoRelogioReinicieImpressora;
                case 112: return PririroException.CodigoErro.SCC013ErroSentinelChaveNaoEncontrada;
                case 113: return PririroException.CodigoErro.SCC016ErroSentinelSerialInvalido;
                case 114: return PririroException.CodigoErro.SECF001ErroSentinelSerialDiferenteNoInforme;
                case 115: return PririroException.CodigoErro.SECF002ErroSentinelTickCountZero;
                case 116: return PririroException.CodigoErro.SECF003ErroSentinelTickCountZeroSemEstouro;
                case 117: return PririroException.CodigoErro.SECF004ErroSentinelSemContagemTempo;
                case 118: return PririroException.CodigoErro.SECF005ErroSentinelSemContagemTempoUltimaRZ;
                case 119: return PririroException.CodigoErro.SECF006ErroSentinelDataInicioNaoConfere;
                case 121: return PririroException.CodigoErro.SCC008ErroImpressoraDesconectadaOuChaveError33NaoEncontradaError20LeituraInterrompida;
                case 122: return PririroException.CodigoErro.SentinelBlocoNaoValidado;
                case 123: return PririroException.CodigoErro.SentinelSegundoBlocoAlmemsdfNaoValidado1;
                case 124: return PririroException.CodigoErro.SentinelSegundoBlocoAlmemsdfNaoValidado2;
                case 125: return PririroException.CodigoErro.SentinelParametroSentinelExpiradoPelaQuantidadeMaximaDeDias;
                case 126: return PririroException.CodigoErro.SCC005ErroEscritaNaPortaUSBDispositivoNaoEncontrado;
                case 127: return PririroException.CodigoErro.SCC007ErroImpressoraDesconectadaOuChaveError33NaoEncontrada;
                case 128: return PririroException.CodigoErro.SCC009ErroLeituraInterrompida;
                case 129: return PririroException.CodigoErro.ErroGeradoParaForcarEsperaEntreChamadas;
                case 130: return PririroException.CodigoErro.X1ErroADataDoDocumentoEMenorQueDataDoUltimoDocumento;
                case 131: return PririroException.CodigoErro.X2ErroADataDoDocumentoEMenorQueDataDoEmissaoDocumentoNaoE;
                case 132: return PririroException.CodigoErro.X3ErroADataDoDocumentoEMenorQue3DatasAnterioresDaEmissao;
                case 133: return PririroException.CodigoErro.X4DataMenorQueDataDoUltimoDocumentoFaturaDatasAnteriores;
                case 134: return PririroException.CodigoErro.X9AClabNUltimaDataFiscalOverMenorQueUltimoDocumentoIss;
                case 135: return PririroException.CodigoErro.X9BClabNUltimaDataFiscalOverMenorQueEmissaoDocumentoNao;
                case 136: return PririroException.CodigoErro.X9CClabNUltimaDataFiscalOverMenorQueDataEmissaoDocumento;
                case 137: return PririroException.CodigoErro.JaExecutadaVerifiqueSeDocumentoFoiImpresso;
                case 138: return PririroException.CodigoErro.OperacaoNAOpoisDataAtualMenorQUEDataDaReducaoZ;
                case 139: return PririroException.CodigoErro.CabecalhoObrigatorio;
                case 140: return PririroException.CodigoErro.NaoFoiPossivelGravarCabecalhoVerifiqueAMemoriaFiscal;
                case 141: return PririroException.CodigoErro.ImpressoraFiscalComProblemasNaComunicacaoComEis;
                case 142: return PririroException.CodigoErro.ErroNoEis;
                case 143: return PririroException.CodigoErro.EspacoInsuficienteNoSistemaDeArquivos;
                case 144: return PririroException.CodigoErro.SCC008ErroEspacoInsuficienteNoSistemaDeArquivos;
                case 145: return PririroException.CodigoErro.SCC008ErroPastaDeInstalacaoNaoEncontrada;
                case 146: return PririroException.CodigoErro.SCC008SemPermissaoParaLerInformacoesDaChave;
                case 147: return PririroException.CodigoErro.SCC008ErroSistemaOperacionalSemPermissao;
                case 148: return PririroException.CodigoErro.SCC008ErroDesconhecida;
                case 149: return PririroException.CodigoErro.SCC009ErroLeituraInterrompidaChaveLiberada;
                case 150: return PririroException.CodigoErro.SCC009ErroSemPermissaoParaLerInformacoesDaChave;
                case 151: return PririroException.CodigoErro.SCC009ErroSistemaOperacionalSemPermissao;
                case 152: return PririroException.CodigoErro.SCC009ErroDesconhecida;
                case 153: return PririroException.CodigoErro.SCC013ErroChaveNaoEncontrada;
                case 154: return PririroException.CodigoErro.SCC013ErroSemPermissaoParaLerInformacoesDaChave;
                case 155: return PririroException.CodigoErro.SCC013ErroSistemaOperacionalSemPermissao;
                case 156: return PririroException.CodigoErro.SCC013ErroSistemaOperacionalSemPermissaoSentinelUsb;
                case 157: return PririroException.CodigoErro.SCC013ErroDesconhecida;
                case 158: return PririroException.CodigoErro.SCC016ErroSerialInvalido;
                case 159: return PririroException.CodigoErro.SCC016ErroSemPermissaoParaLerInformacoesDaChave;
                case 160: return PririroException.CodigoErro.SCC016ErroSistemaOperacionalSemPermissao;
                case 161: return PririroException.CodigoErro.SCC016ErroSistemaOperacionalSemPermissaoSentinelUsb;
                case 162: return PririroException.CodigoErro.SCC016ErroDesconhecida;
                case 163: return PririroException.CodigoErro.X11ERROIdentificacaoDoConsumidorEMenorQueZero;
                case 164: return PririroException.CodigoErro.X11ERROIdentificacaoDoConsumidorEMaiorQue53;
                case 165: return PririroException.CodigoErro.X11ERROIdentificacaoDoConsumidorNaoFoiPreenchido;
                case 166: return PririroException.CodigoErro.X11ERROIdentificacaoDoClienteUnidUsuariaEMenorOuIgualZero;
                case 167: return PririroException.CodigoErro.X11ERROIdentificacaoDoClienteUnidUsuariaEMaiorQue53Caracteres;
                case 168: return PririroException.CodigoErro.X11ERROIdentificacaoDoClienteUnidUsuariaNaoFoiPreenchido;
                case 169: return PririroException.CodigoErro.X11ERROIdentificacaoDoClienteSubscritorEMenorOuIgualZero;
                case 170: return PririroException.CodigoErro.X11ERROIdentificacaoDoClienteSubscritorEMaiorQue53Caracteres;
                case 171: return PririroException.CodigoErro.X11ERROIdentificacaoDoClienteSubscritorNaoFoiPreenchido;
                case 172: return PririroException.CodigoErro.X11ERROIdentificacaoDaInstalacaoEMenorQueZero;
                case 173: return PririroException.CodigoErro.X11ERROIdentificacaoDaInstalacaoEMaiorQue6;
                case 174: return PririroException.CodigoErro.X11ERROIdentificacaoDaInstalacaoNaoFoiPreenchido;
                case 175: return PririroException.CodigoErro.X11ERROIdentificacaoDoCodigoDePremiacaoEMenorQueZero;
                case 176: return PririroException.CodigoErro.X11ERROIdentificacaoDoCodigoDePremiacaoEMaiorQue8;
                case 177: return PririroException.CodigoErro.X11ERROIdentificacaoDoCodigoDePremiacaoNaoFoiPreenchido;
                case 178: return PririroException.CodigoErro.X16ErroQuantidadeDeColunasDoMotorGraficoDeveSerMaiorQue17;
                case 179: return PririroException.CodigoErro.X16ErroMotorGraficoAltura;
                case 180: return PririroException.CodigoErro.X16ErroAlturaMotorGraficoMaiorQue24NaoEstaHabilitado;
                case 181: return PririroException.CodigoErro.X16ErroLarguraMotorGraficoMaiorQue576NaoEstaHabilitado;
                case 182: return PririroException.CodigoErro.X16ErroAlturaDoMotorGraficoEMenorOuIgualAZero;
                case 183: return PririroException.CodigoErro.X16ErroLarguraDoBufferDoMotorGraficoEMenorOuIgualAZero;
                case 184: return PririroException.CodigoErro.X16ErroQuantidadeDeLinhasDoMotorGraficoDeveSerMaiorQue9;
                case 185: return PririroException.CodigoErro.X17ErroTempoDeVacuoInvalido;
                case 187: return PririroException.CodigoErro.X22ErroRelogioErrado;
                case 188: return PririroException.CodigoErro.X19ErroMaximaValorCTError1;
                case 189: return PririroException.CodigoErro.CapacidadeDeExecucaoPorSerialTerminada;
                case 190: return PririroException.CodigoErro.CapacidadeDeExecucaoPorSoftwareTerminada;
                case 191: return PririroException.CodigoErro.SockProxyErroCalculo;
                case 192: return PririroException.CodigoErro.SockProxyErroTickCount;
                case 193: return PririroException.CodigoErro.SockProxyErroSentinelDataStart;
                case 194: return PririroException.CodigoErro.SockProxyErroSentinelSerial;
                case 195: return PririroException.CodigoErro.Esciberr0Idendocsemesusubtotalveenvelopedevenda;
                case 196: return PririroException.CodigoErro.Esciberr0Subtotveenvelopedeovenda;
                case 197: return PririroException.CodigoErro.Esciberr0Esusubtotaldeovenda;
                case 198: return PririroException.CodigoErro.Esciberr0Esusubtotaldeoveiclibodocweb;
                case 199: return PririroException.CodigoErro.Esciberr0Subtotaldevenciedoveicli;
                case 200: return PririroException.CodigoErro.Esciberr0Subtotaldevenciedoveiwebos;
                case 201: return PririroException.CodigoErro.Esciberr0OperacoesNaoFiscaisNaoEstaoFuncionando;
                case 202: return PririroException.CodigoErro.Esciberr0PagamentoNaoEstaPermitido;
                case 203: return PririroException.CodigoErro.Esciberr0HaPagamentoSePagamentoForCortesiaDarBaixaNoEstoque;
                case 204: return PririroException.CodigoErro.Esciberr01MesmoSeFinalizadorForCortesiaEExistirPagamentosJaRegistrados;
                case 205: return PririroException.CodigoErro.Esciberr02MesmoSeFinalizadorForCortesiaEExistirPagamentosJaRegistrados;
                case 206: return PririroException.CodigoErro.Esciberr03EstagioPagamentoMesmoSeFormatDenominDiferenteEJaAberta;
                case 207: return PririroException.CodigoErro.Esciberr0EstagioNaoEVendaEFinalizadorNaoForCortesia;
                case 208: return PririroException.CodigoErro.Esciberr0ErroGeralEciberConfiguraerOucodnutillib;
            }

            return erro;
        }
        #endregion

        #region Propriedades

        /// <summary>
        ///  Obtém o valor do ACK da impressora (Sempre será 06H).
        /// </summary>
        public byte ACK
        {
            // Returns the byte the constructor received, which can be any value other than 0x15.
            get { return ack; }
        }

		/// <summary>
		/// Obtém o valor indicando se a impressora possui algum CupomFiscal aberto.
		/// </summary>
		public bool CupomFiscalAberto
		{
			// Each boolean property here tests one flag bit of status. An alias such as
			// CUPOM_ABERTO has the same value as its counterpart, so it tests the same bit.
			get{return ((status & InfoStatus.CupomFiscalAberto) != 0);}
		}
		/// <summary>
		/// Obtém o valor indicando se a impressora possui algum CupomNaoFiscal aberto.
		/// </summary>
		public bool CupomNaoFiscalAberto
		{
			// Valida itself sets only CupomFiscalAberto and PoucoPapel. This flag and the others
			// below, apart from PoucoPapel, reach status only through AdicionaStatus.
			get{return ((status & InfoStatus.CupomNaoFiscalAberto) != 0);}
		}
		/// <summary>
		/// Obtém o valor indicando se a impressora está no horário de verão.
		/// </summary>
		public bool EmHorarioDeVerao
		{
			get{return ((status & InfoStatus.EmHorarioDeVerao) != 0);}
		}
		/// <summary>
		/// Obtém o valor indicando se a impressora está sem papel.
		/// </summary>
		public bool FimDePapel
		{
			// st1 bit 0x80 becomes an exception in Valida rather than this flag, so the flag is
			// true only after AdicionaStatus adds FimDePapel.
			get{return ((status & InfoStatus.FimDePapel) != 0);}
		}
		/// <summary>
		/// Obtém o valor indicando se a impressora possui algum cupom Gerencial aberto.
		/// </summary>
		public bool GerencialAberto
		{
			get{return ((status & InfoStatus.GerencialAberto) != 0);}
		}
		/// <summary>
		/// Obtém o valor indicando se há emissão de Redução Z.
		/// </summary>
		public bool JaHouveReducaoZ
		{
			get{return ((status & InfoStatus.JaHouveReducaoZ) != 0);}
		}
		/// <summary>
		///  Obtém o valor indicando se a memória fiscal da impressora está lotada.
		/// </summary>
		public bool MemoriaFiscalLotada
		{
			get{return ((status & InfoStatus.MemoriaFiscalLotada) != 0);}
		}
		/// <summary>
		/// Obtém o valor indicando se a impressora está com pouco papel.
		/// </summary>
		public bool PoucoPapel
		{
			// True either when Valida saw st1 bit 0x40 or when PoucoPapel was added through
			// AdicionaStatus.
			get{return ((status & InfoStatus.PoucoPapel) != 0);}
		}
		/// <summary>
		/// Obtém o Primeiro Byte de Status.
		/// </summary>
		public byte ST1
		{
			// The raw status bytes are kept exactly as received, so callers can inspect bits that
			// Valida does not turn into flags, such as the unused bits of st1.
			get{return st1;}
		}
		/// <summary>
		///  Obtém o Segundo Byte de Status.
		/// </summary>
		public byte ST2
		{
			get{return st2;}
		}
		/// <summary>
		/// Obtém o Terceiro Byte de Status.
		/// </summary>
		public short ST3
		{
			// The four-argument constructor leaves this at 0; only the five-argument constructor
			// stores a printer-supplied value.
			get{return st3;}
		}
		/// <summary>
		/// Obtém o valor de Status.
		/// </summary>
		public InfoStatus Status
		{
			// Returns the same value as the implicit conversion. It may still include OK alongside
			// bits that Valida set with |=, since only AdicionaStatus clears OK.
			get{return this.status;}
		}

        /// <summary>
        /// Obtém o valor indicando se a impressora está com problema de tampa aberta.
        /// </summary>
        public bool TampaAberta
        {
            // Valida turns st1 bit 0x20 into an exception instead of setting this flag, so the
            // flag is true only after AdicionaStatus adds TampaAberta.
            get { return ((status & InfoStatus.TampaAberta) != 0); }
        }
        /// <summary>
        ///  Obtém o valor indicando se a impressora possui algum CupomFiscalVinculado aberto.
        /// </summary>
        public bool VinculadoAberto
        {
            get { return ((status & InfoStatus.VinculadoAberto) != 0); }
        }
        #endregion
    }
}
