namespace Pririro.Fiscal.ECF.RelatoriosFiscais {
    using System;
    using System.Threading;
    using Pririro.Fiscal.TEF;


    /// <summary>
    /// Sends the fiscal report commands (Memória Fiscal reads, Leitura X, Redução Z) through the
    /// shared communication channel. It either prints them on the ECF or returns them as text.
    /// </summary>
    public class RelatorioFiscal {

        #region Constantes
        /// <summary>
        /// Default timeout, in seconds, for commands that print on the ECF.
        /// </summary>
        private const int DEFAULT_TIMEOUT = 60;
        /// <summary>
        /// Default timeout, in seconds, for commands whose output is returned as text over the
        /// serial link instead of printed.
        /// </summary>
        private const int DEFAULT_TIMEOUT_SERIAL = 20;
        #endregion
        #region Atributos
        private ComunicacaoFiscal comunicacao;
        private ImpressoraFiscal printer;
        /// <summary>
        /// When true, each printing command waits until the printer is free before it returns.
        /// </summary>
        private bool esperaDesocupar = true;
        #endregion

        #region Construtor

        internal RelatorioFiscal(ComunicacaoFiscal comunicacao, ImpressoraFiscal printer) {
            this.comunicacao = comunicacao;
            this.printer = printer;
        }
        #endregion

        #region Propriedades
        /// <summary>
        /// Propriedade que indica se a API deve esperar até que a impressora esteja desocupada para retornar na chamada dos métodos. O valor padrão é true.
        /// </summary>
        public bool EsperaDesocupar {
            get { return esperaDesocupar; }
            set { esperaDesocupar = value; }
        }
        #endregion

        #region Métodos do Relatorio Fiscal
        /// <summary>
        /// Aguarda, quando EsperaDesocupar estiver ativo, até que a impressora deixe de estar ocupada
        /// </summary>
        private void AguardarImpressao(int timeout) {

            // When EsperaDesocupar is off, this returns at once and the caller must check the
            // printer status itself.
            if (esperaDesocupar) {
                DateTime stopTime = System.DateTime.Now.Add(System.TimeSpan.FromSeconds(timeout));
                bool stopTimeEnanlble = false;
                // Checks the status every 2 seconds. The wait ends once ST3 differs from 9.
                while (System.DateTime.Now <= stopTime || stopTimeEnanlble) {
                    try {
                        System.Threading.Thread.Sleep(2000);
                        if (printer.Informacao.CurrentStatus.ST3 != 9) {
                            break;
                        }
                    } catch (Exception) { }
                }
            }
        }
        /// <summary>
        /// Imprime a leitura da Memória Fiscal de forma expandida para o terminal ECF
        /// </summary>
        /// <param name="inicio">Data inicial a ser impressa</param>
        /// <param name="final">Data final a ser impressa</param>
        /// <param name="simplificada">Indica o tipo de leitura</param>
        public void ImprimirLeituraMemoriaFiscal(DateTime inicio, DateTime final, bool simplificada) {
            ImpressoraFiscal.Logger.LogMethod(this, "ImprimirLeituraMemoriaFiscal", inicio, final, simplificada);
            this.ImprimirLeituraMemoriaFiscal(inicio, final, simplificada, DEFAULT_TIMEOUT);
        }
        /// <summary>
        /// Imprime a leitura da Memória Fiscal de forma expandida para o terminal ECF
        /// </summary>
        /// <param name="reducaoInicial">Redução Z inicial</param>
        /// <param name="reducaoFinal">Redução Z final</param>
        /// <param name="simplificada">Indica o tipo de leitura</param>
        public void ImprimirLeituraMemoriaFiscal(int reducaoInicial, int reducaoFinal, bool simplificada) {
            ImpressoraFiscal.Logger.LogMethod(this, "ImprimirLeituraMemoriaFiscal", reducaoInicial, reducaoFinal, simplificada);
            this.ImprimirLeituraMemoriaFiscal(reducaoInicial, reducaoFinal, simplificada, DEFAULT_TIMEOUT);
        }
        /// <summary>
        /// Imprime a leitura da Memória Fiscal de forma expandida para o terminal ECF
        /// </summary>
        /// <param name="inicio">Data inicial a ser impressa</param>
        /// <param name="final">Data final a ser impressa</param>
        /// <param name="simplificada">Indica o tipo de leitura</param>
        /// <param name="timeOut">Timeout para a execução do comando</param>
        public void ImprimirLeituraMemoriaFiscal(DateTime inicio, DateTime final, bool simplificada, int timeOut) {
            ImpressoraFiscal.Logger.LogMethod(this, "ImprimirLeituraMemoriaFiscal", inicio, final, simplificada, timeOut);
            // The dates are only checked for order. Equal dates are accepted as a single-day
            // range.
            if (inicio > final) {
                throw new ParametroInvalidoException(PririroException.OrigemException.FX_LeituraMemoriaFiscalData, PririroException.CodigoErro.ECF_PARAMETROS_INVALIDOS);
            }
            string data;
            if (simplificada) {
                // The simplified ('i') form is accepted only when ConvenioNovo is set. Without it
                // the printer has no simplified read.
                if (!this.comunicacao.ConvenioNovo) {
                    throw new FiscalException(PririroException.OrigemException.FX_LeituraMemoriaFiscalData, PririroException.CodigoErro.ECF_DESCRICAO_ERRADA);
                }
                                      // The payload is two ddMMyy dates plus a type flag. For
                                      // example, 1 Mar 2024 to 31 Mar 2024 becomes
                                      // "010324310324i".
                                      data = inicio.ToString("ddMMyy") + final.ToString("ddMMyy") + "i";                
            } else {
                                      data = inicio.ToString("ddMMyy") + final.ToString("ddMMyy") + "I";
            }
            // Clears any pending non-fiscal state before the report so it is not taken as part of
            // an open non-fiscal document.
            printer.OperacaoNaoFiscal.status = OperacoesNaoFiscais.OperacaoNaoFiscal.StatusNaoFiscal.Nenhum;
            Comando comando = new Comando(0x08, data);
            comando.Origem = PririroException.OrigemException.FX_LeituraMemoriaFiscalData;
            comando.TimeOut = timeOut;
            comando.WaitTillFree = esperaDesocupar;
            comunicacao.Envia(comando);
            // The wait happens after sending, so that printing has finished when this method
            // returns.
            this.AguardarImpressao(timeOut);
        }
        /// <summary>
        /// Imprime a leitura da Memória Fiscal de forma expandida para o terminal ECF
        /// </summary>
        /// <param name="reducaoInicial">Redução Z inicial</param>
        /// <param name="reducaoFinal">Redução Z final</param>
        /// <param name="simplificada">Indica o tipo de leitura</param>
        /// <param name="timeOut">Timeout para a execução do comando</param>
        public void ImprimirLeituraMemoriaFiscal(int reducaoInicial, int reducaoFinal, bool simplificada, int timeOut) {
            ImpressoraFiscal.Logger.LogMethod(this, "ImprimirLeituraMemoriaFiscal", reducaoInicial, reducaoFinal, simplificada, timeOut);
            // Reduction numbers must lie in 1..9999 and be in order. They are sent as six digits
            // each, so 1..25 becomes "000001000025I".
            if (reducaoInicial < 1 || reducaoInicial > reducaoFinal || reducaoFinal > 9999 || reducaoInicial> 9999) {
                throw new ParametroInvalidoException(PririroException.OrigemException.FX_LeituraMemoriaFiscalData, PririroException.CodigoErro.ECF_PARAMETROS_INVALIDOS);
            }
            string reducoes;
            if (simplificada) {
                if (!this.comunicacao.ConvenioNovo) {
                    throw new FiscalException(PririroException.OrigemException.FX_LeituraMemoriaFiscalData, PririroException.CodigoErro.ECF_DESCRICAO_ERRADA);
                }
                                reducoes = reducaoInicial.ToString().PadLeft(6, '0') + reducaoFinal.ToString().PadLeft(6, '0') + "i";
            } else {

                        reducoes = reducaoInicial.ToString().PadLeft(6, '0') + reducaoFinal.ToString().PadLeft(6, '0') + "I";
            }
            printer.OperacaoNaoFiscal.status = OperacoesNaoFiscais.OperacaoNaoFiscal.StatusNaoFiscal.Nenhum;
            Comando comando = new Comando(0x08, reducoes);
            comando.Origem = PririroException.OrigemException.FX_LeituraMemoriaFiscalData;
            comando.TimeOut = timeOut;
            comando.WaitTillFree = esperaDesocupar;
            comunicacao.Envia(comando);
            this.AguardarImpressao(timeOut);
        }

        /// <summary>
        /// Imprime a Leitura X para o terminal ECF
        /// </summary>
        public void ImprimirLeituraX() {
            ImpressoraFiscal.Logger.LogMethod(this, "ImprimirLeituraX");
            this.ImprimirLeituraX(DEFAULT_TIMEOUT);
        }

        /// <summary>
        /// Imprime a Leitura X para o terminal ECF
        /// </summary>
        /// <param name="timeOut">Timeout para a execução do comando</param>
        public void ImprimirLeituraX(int timeOut) {
            ImpressoraFiscal.Logger.LogMethod(this, "ImprimirLeituraX", timeOut);
            printer.OperacaoNaoFiscal.status = OperacoesNaoFiscais.OperacaoNaoFiscal.StatusNaoFiscal.Nenhum;
            Comando comando = new Comando(0x06);
            comando.Origem = PririroException.OrigemException.FX_LeituraX;
            comando.TimeOut = timeOut;
            comando.WaitTillFree = esperaDesocupar;
            comunicacao.Envia(comando);
            this.AguardarImpressao(timeOut);
            // Closes the non-fiscal report state that the X reading leaves open.
            printer.OperacaoNaoFiscal.FecharStatusRelatorio();
        }

        /// <summary>
        /// Imprime a Redução Z para o terminal ECF
        /// </summary>
        public void ImprimirReducaoZ() {
            ImpressoraFiscal.Logger.LogMethod(this, "ReducaoZ");
            this.ImprimirReducaoZ(DEFAULT_TIMEOUT);
        }
        
        /// <summary>
        /// Imprime a Redução Z para o terminal ECF
        /// </summary>
        /// <param name="timeOut">Timeout para a execução do comando</param>
        public void ImprimirReducaoZ(int timeOut) {

            // Records whether asynchronous data saving was switched off here, so it can be
            // switched back on at the end.
            bool assinc = false;
            try {
                if (printer.GerenciamentoDados != null && printer.GerenciamentoDados.GerenciaSintegra) {
                    // Saving is forced to be synchronous, so the previous day's data is written
                    // before the Z reduction changes the printer state.
                    if (printer.GerenciamentoDados.Assincrono) {
                        printer.GerenciamentoDados.Assincrono = false;
                        assinc = true;
                    }
                    // DateTime.MinValue means no earlier reduction data is loaded, so there is
                    // nothing to save.
                    if (printer.Informacao.DadosUltimaReducao.DataMovimento != DateTime.MinValue) {
                        printer.GerenciamentoDados.DataManager.SaveInformacaoDiaria(printer.Informacao.DadosUltimaReducao);
                    }                    
                }
            } catch { } 
            printer.OperacaoNaoFiscal.status = OperacoesNaoFiscais.OperacaoNaoFiscal.StatusNaoFiscal.Nenhum;
            Comando comando = new Comando(0x05);
            comando.Origem = PririroException.OrigemException.FX_ReducaoZ;
            comando.TimeOut = timeOut;
            comando.WaitTillFree = esperaDesocupar;
            try {
            comunicacao.Envia(comando);
            this.AguardarImpressao(timeOut);
            printer.OperacaoNaoFiscal.FecharStatusRelatorio();
            // Copies the COO range from "Informacoes" to "DadosReducao". If reading COOInicial
            // fails, both values are reset to "0" first, and "0" is copied.
            string coo = "0";
            try {
                coo = printer.ReadXmlField("Informacoes", "COOInicial");
            } catch {
                printer.WriteXmlField("Informacoes", "COOInicial", "0");
                printer.WriteXmlField("Informacoes", "COOFinal", "0");
            }
            printer.WriteXmlField("DadosReducao", "COOInicial",coo);
            coo = printer.ReadXmlField("Informacoes", "COOFinal");
            printer.WriteXmlField("DadosReducao", "COOFinal", coo);
            // Refreshes the printer information, so that DadosUltimaReducao reflects the reduction
            // just made before it is saved.
            printer.Informacao.ToUpdate();
            if (printer.GerenciamentoDados != null && printer.GerenciamentoDados.GerenciaSintegra) {
                printer.GerenciamentoDados.DataManager.SaveInformacaoDiaria(printer.Informacao.DadosUltimaReducao);
                if (assinc) {
                    printer.GerenciamentoDados.Assincrono = true;
                    assinc = false;
                }
                // A save error is raised only after asynchronous mode has been restored.
                if (printer.GerenciamentoDados.DataManager.OnError) {
                    throw printer.GerenciamentoDados.DataManager.Excecao;
                }
            }
            } finally {
                if (assinc) {
                    printer.GerenciamentoDados.Assincrono = true;
                }
            }
        }
        /// <summary>
        /// Retorna a leitura da Memória Fiscal de forma expandida
        /// </summary>
        /// <param name="inicio">Data inicial</param>
        /// <param name="final">Data final</param>
        /// <param name="simplificada">Indica o tipo de leitura</param>
        /// <returns>String com a leitura de Memória Fiscal</returns>
        public string ReceberLeituraMemoriaFiscal(DateTime inicio, DateTime final, bool simplificada) {
            ImpressoraFiscal.Logger.LogMethod(this, "ReceberLeituraMemoriaFiscal", inicio, final);
            return this.ReceberLeituraMemoriaFiscal(inicio, final, simplificada, DEFAULT_TIMEOUT_SERIAL);
        }
        /// <summary>
        /// Retorna a leitura da Memória Fiscal de forma expandida
        /// </summary>
        /// <param name="reducaoInicial">Redução Z Inicial</param>
        /// <param name="reducaoFinal">Redução Z Final</param>
        /// <param name="simplificada">Indica o tipo de leitura</param>
        /// <returns>String com a leitura de Memória Fiscal</returns>
        public string ReceberLeituraMemoriaFiscal(int reducaoInicial, int reducaoFinal, bool simplificada) {
            ImpressoraFiscal.Logger.LogMethod(this, "ReceberLeituraMemoriaFiscal", reducaoInicial, reducaoFinal);
            return this.ReceberLeituraMemoriaFiscal(reducaoInicial, reducaoFinal,simplificada, DEFAULT_TIMEOUT_SERIAL);
        }
        /// <summary>
        /// Retorna a leitura da Memória Fiscal de forma expandida
        /// </summary>
        /// <param name="inicio">Data inicial</param>
        /// <param name="final">Data final</param>
        /// <param name="simplificada">Indica o tipo de leitura</param>
        /// <param name="timeOut">Timeout para a execução do comando</param>
        /// <returns>String com a leitura de Memória Fiscal</returns>
        public string ReceberLeituraMemoriaFiscal(DateTime inicio, DateTime final,bool simplificada, int timeOut) {
            ImpressoraFiscal.Logger.LogMethod(this, "ReceberLeituraMemoriaFiscal", inicio, final, timeOut);
            if (inicio > final) {
                throw new ParametroInvalidoException(PririroException.OrigemException.FX_LeituraMemoriaFiscalData, PririroException.CodigoErro.ECF_PARAMETROS_INVALIDOS);
            }
            String data;
            if (simplificada) {
                if (!this.comunicacao.ConvenioNovo) {
                    throw new FiscalException(PririroException.OrigemException.FX_LeituraMemoriaFiscalData, PririroException.CodigoErro.ECF_DESCRICAO_ERRADA);
                }
                 // The lowercase 'r' or uppercase 'R' flag asks for the read to be returned rather
                 // than printed. The date payload layout matches the printing form.
                 data = inicio.ToString("ddMMyy") + final.ToString("ddMMyy") + "r";
            } else {
                 data = inicio.ToString("ddMMyy") + final.ToString("ddMMyy") + "R";
            }
            // The returned text starts at field 4 under ConvenioNovo and at field 3 otherwise. The
            // -1 reads it to the end.
            ParametroRetorno[] parametrosRetorno = new ParametroRetorno[]{
				new ParametroRetorno((this.comunicacao.ConvenioNovo? 4:3), -1, ParametroRetorno.TipoFormato.ASC)
			};
            Comando comando = new Comando(0x08, data, parametrosRetorno, Comando.PosicaoST1.PrimeiraPosicao);
            comando.Origem = PririroException.OrigemException.FX_LeituraMemoriaFiscalData;
            comando.TimeOut = timeOut;
            comunicacao.Envia(comando);
            return comunicacao.Recebe();
        }
       
        /// <summary>
        /// Retorna a leitura da Memória Fiscal de forma expandida
        /// </summary>
        /// <param name="reducaoInicial">Redução Z inicial</param>
        /// <param name="reducaoFinal">Redução Z final</param>
        /// <param name="simplificada">Indica o tipo de leitura</param>
        /// <param name="timeOut">Timeout para a execução do comando</param>
        /// <returns>String com a leitura de Memória Fiscal</returns>
        public string ReceberLeituraMemoriaFiscal(int reducaoInicial, int reducaoFinal, bool simplificada,int timeOut) {
            ImpressoraFiscal.Logger.LogMethod(this, "ReceberLeituraMemoriaFiscal", reducaoInicial, reducaoFinal, timeOut);
            // Only the lower bound and the order are checked here. There is no upper limit of 9999
            // as in the printing overload.
            if (reducaoInicial < 1 || reducaoFinal < reducaoInicial) {
                throw new ParametroInvalidoException(PririroException.OrigemException.FX_LeituraMemoriaFiscalData, PririroException.CodigoErro.ECF_PARAMETROS_INVALIDOS);
            }
            string reducoes;
            if (simplificada) {
                if (!this.comunicacao.ConvenioNovo) {
                    throw new FiscalException(PririroException.OrigemException.FX_LeituraMemoriaFiscalData, PririroException.CodigoErro.ECF_DESCRICAO_ERRADA);
                }
                reducoes = reducaoInicial.ToString().PadLeft(6, '0') + reducaoFinal.ToString().PadLeft(6, '0') + "r";
            } else {
                reducoes = reducaoInicial.ToString().PadLeft(6, '0') + reducaoFinal.ToString().PadLeft(6, '0') + "R"; ;
            }
            ParametroRetorno[] parametrosRetorno = new ParametroRetorno[]{
				new ParametroRetorno((this.comunicacao.ConvenioNovo? 4:3), -1, ParametroRetorno.TipoFormato.ASC)
			};            
            Comando comando = new Comando(0x08, reducoes, parametrosRetorno, Comando.PosicaoST1.PrimeiraPosicao);
            comando.Origem = PririroException.OrigemException.FX_LeituraMemoriaFiscalData
                ;
            comando.TimeOut = timeOut;
            comunicacao.Envia(comando);
            return comunicacao.Recebe();
        }
       
        /// <summary>
        /// Retorna a Leitura X
        /// </summary>
        /// <returns>String com a Leitura X</returns>
        public string ReceberLeituraX() {
            ImpressoraFiscal.Logger.LogMethod(this, "ReceberLeituraX");
            return this.ReceberLeituraX(DEFAULT_TIMEOUT_SERIAL);
        }

        /// <summary>
        /// Retorna a Leitura X
        /// </summary>
        /// <param name="timeOut">Timeout para a execução do comando</param>
        /// <returns>String com a Leitura X</returns>
        public string ReceberLeituraX(int timeOut) {
            ImpressoraFiscal.Logger.LogMethod(this, "ReceberLeituraX", timeOut);
            ParametroRetorno[] parametrosRetorno = new ParametroRetorno[]{
				new ParametroRetorno((this.comunicacao.ConvenioNovo? 4:3), -1, ParametroRetorno.TipoFormato.ASC)
			};
            // Leitura X as text uses command 0x45 with an empty payload. The printing form uses
            // 0x06.
            Comando comando = new Comando(0x45, "", parametrosRetorno, Comando.PosicaoST1.PrimeiraPosicao);
            comando.Origem = PririroException.OrigemException.FX_LeituraX;
            comando.TimeOut = timeOut;
            comunicacao.Envia(comando);
            return comunicacao.Recebe();
        }
        #endregion

        #region Tipos Enumerados
        /// <summary>
        /// Reading types: simplified or complete.
        /// </summary>
        public enum TipoLeitura {
            LeituraSimplificada,
            LeituraCompleta
        }

        #endregion
    }
}
