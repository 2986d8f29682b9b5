namespace Pririro.Fiscal.ECF.Inicializacao
{
	using System;
	using Pririro.Fiscal.ECF;

	/// <summary>
	/// Class <c>Inicia</c> que faz as inicializações necessárias na impressora fiscal.
	/// </summary>
	public sealed class Inicia
	{
		#region Enum

		/// <summary>Tipo de impacto da agulha de impressão.</summary>
		public enum TipoImpacto
		{
			/// <summary>Impacto Normal</summary>
			ImpactoNormal = 2,
			/// <summary>Impacto Fraco</summary>
			ImpactoFraco = 1,
			/// <summary>Impacto Forte</summary>
			ImpactoForte = 3,
		}

		#endregion

		#region Constructors and Destructors

		/// <summary>
		/// Construtor utilizado para instanciar a classe de Inicialização de parâmetros do ECF.
		/// </summary>
		/// <param name="comunicacao">Porta de comunicação utilizada para controle do ECF.</param>
		/// <param name="printer">Objeto ECF</param>
		internal Inicia( ComunicacaoFiscal comunicacao, ImpressoraFiscal printer )
		{
			// Every command built by this class goes out through this single port object, and
			// changes that affect cached printer data are followed by
			// printer.Informacao.ToUpdate().
			this.comunicacao = comunicacao;
			this.printer = printer;
			this.valida = new Validacao();
		}

		#endregion

		#region Public Members

		/// <summary>
		/// Ajusta horário do ECF para o horário de verão.
		/// </summary>
		public void AjustarHorarioVerao()
		{
			ImpressoraFiscal.Logger.LogMethod(this, "AjustarHorarioVerao");
			Comando comando = new Comando(0x12);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}

		/// <summary>
		/// Método responsável por desabilitar ou voltar a habilitar o cancelamento automático de cupons com mais de 2 horas de aberto.
		/// </summary>
		/// <param name="desabilitaCancelamento">
		///  True: para desabilitar o cancelamento automático do cupom.		
		///  False: para habilitar o cancelamento automático do cupom.
		/// </param>
		public void DesabilitarCancelamentoAutomaticoCupomDuasHoras(Boolean desabilitaCancelamento)
		{
            
			ImpressoraFiscal.Logger.LogMethod(this, "DesabilitarCancelamentoAutomaticoCupomDuasHoras", desabilitaCancelamento);

			// This command exists only on printers with the newer convention; older firmware would
			// reject the '>' prefixed extended command, so the call fails early with
			// ERR_ComandoNaoImplementadoPorModelo.
			if (!this.comunicacao.ConvenioNovo)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);

			byte[] params_comando;

			// True sends '1' and false sends '0' here, the reverse of most other '>' toggles in
			// this class, where enabling sends '0'.
			if (desabilitaCancelamento)
				params_comando = new byte[] {(byte)'>', (byte)'F', (byte)'1'};
			else
				params_comando = new byte[] {(byte)'>', (byte)'F', (byte)'0'};

			Comando comando = new Comando(params_comando);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}

		/// <summary>
		/// Método responsável por habilitar ou desabilitar o alinhamento do item para a esquerda.
		/// </summary>
		/// <param name="alinhamentoEsquerda">
		///  True: para habilitar o alinhamento do item para a esquerda.		
		///  False: para desabilitar o alinhamento do item para a esquerda.
		/// </param>
		public void HabilitarAlinhamentoItemEsquerda(Boolean alinhamentoEsquerda)
		{            
			ImpressoraFiscal.Logger.LogMethod(this, "HabilitarAlinhamentoItemEsquerda", alinhamentoEsquerda);

			if (!this.comunicacao.ConvenioNovo)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);

			byte[] params_comando;

			// Enabling left alignment sends '0' and disabling sends '1'; the printer's flag reads
			// as "disabled" when set.
			if (alinhamentoEsquerda)
				params_comando = new byte[] {(byte)'>', (byte)';', (byte)'0'};
			else
				params_comando = new byte[] {(byte)'>', (byte)';', (byte)'1'};

			Comando comando = new Comando(params_comando);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}

		/// <summary>
		/// Ativa o arredondamento a segunda casa decimal do total bruto.
		/// </summary>
		public void HabilitarArredondamento()
		{
			ImpressoraFiscal.Logger.LogMethod(this, "HabilitarArredondamento");

			// Only the FS_345 and MP_20_FI_II models accept command 0x27; every other model throws
			// before anything is sent.
			if (this.comunicacao.ModeloImpressora != ModeloImpressora.FS_345 && this.comunicacao.ModeloImpressora != ModeloImpressora.MP_20_FI_II)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);

			// Parameter 0x01 selects rounding, while HabilitarTruncamento sends 0x02 on the same
			// command, so the two settings replace each other.
			Comando comando = new Comando(0x27, 0x01);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}

		/// <summary>
		/// Método responsável por habilitar ou desabilitar o corte parcial do papel imediatamente após a impressão de cupom fiscal.
		/// </summary>
		/// <param name="corteParcial">
		///  True: para habilitar o corte parcial do papel imediatamente após a impressão de cupom fiscal.		
		///  False: para desabilitar o corte parcial do papel imediatamente após a impressão de cupom fiscal.
		/// </param>
		public void HabilitarCorteParcialAposCupomFiscal(Boolean corteParcial)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "HabilitarCorteParcialAposCupomFiscal", corteParcial);

			if (!this.comunicacao.ConvenioNovo)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);

			byte[] params_comando;

			// As with the other toggles, true maps to '0' and false maps to '1'.
			if (corteParcial)
				params_comando = new byte[] {(byte)'y', (byte)'0'};
			else
				params_comando = new byte[] {(byte)'y', (byte)'1'};

			Comando comando = new Comando(params_comando);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}
		
		/// <summary>
		/// Método responsável habilitar ou desabilitar o corte no próximo documento não fiscal.
		/// </summary>
		public void HabilitarDesabilitarCorteProximoDocumento()
		{
			ImpressoraFiscal.Logger.LogMethod(this, "HabilitarDesabilitarCorteProximoDocumento");

			if (!this.comunicacao.ConvenioNovo)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);

			byte[] params_comando = new byte[] {(byte)'>', (byte)':'};
			Comando comando = new Comando(params_comando);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}

		/// <summary>
		/// Método responsável por desabilitar o corte total do papel para comprovantes stand-alone.
		/// </summary>
		/// <param name="flag">True, desabilitar o corte do papel.</param>
		public void HabilitarDesabilitarCorteTotal(Boolean flag)
		{
			// Unlike the other toggles, there is no ConvenioNovo check here, so any model receives
			// the command.
			ImpressoraFiscal.Logger.LogMethod(this, "HabilitarDesabilitarCorteTotal", flag);

			byte[] params_comando;

			// flag true sends '0', which disables the total cut, and false sends '1'.
			if (flag)
				params_comando = new byte[] {(byte)'>', (byte)'?', (byte)'0'};
			else
				params_comando = new byte[] {(byte)'>', (byte)'?', (byte)'1'};

			Comando comando = new Comando(params_comando);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);

			// The cut setting is part of the cached printer information, so the cache is marked
			// for refresh after the send.
			printer.Informacao.ToUpdate();

		}

		/// <summary>
		/// Método responsável por habilitar ou desabilitar o sensor de pouco papel na ECF.
		/// </summary>
		/// <param name="habilitaSensor">
		///  True: para habilitar o sensor de pouco papel.		
		///  False: para desabilitar o sensor de pouco papel.
		/// </param>
		public void HabilitarSensorPoucoPapel(Boolean habilitaSensor)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "HabilitarSensorPoucoPapel", habilitaSensor);

			if (!this.comunicacao.ConvenioNovo)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);
            
			byte[] params_comando;

			if (habilitaSensor)
				params_comando = new byte[] {(byte)'>', (byte)'=', (byte)'0'};
			else
				params_comando = new byte[] {(byte)'>', (byte)'=', (byte)'1'};

			Comando comando = new Comando(params_comando);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}

		/// <summary>
		/// Método responsável por desligar o tratamento do modo On-Line/Off-Line.
		/// </summary>
		/// <param name="tratamentoOnLineOffLine">
		///  True: para ativar o tratamento do modo On-Line/Off-Line.		
		///  False: para desativar o tratamento do modo On-Line/Off-Line.
		/// </param>
		public void HabilitarTratamentoOnLineOffLine(Boolean tratamentoOnLineOffLine)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "HabilitarTratamentoOnLineOffLine", tratamentoOnLineOffLine);

			if (!this.comunicacao.ConvenioNovo)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);

			byte[] params_comando;

			if (tratamentoOnLineOffLine)
				params_comando = new byte[] {(byte)'>', (byte)'9', (byte)'0'};
			else
				params_comando = new byte[] {(byte)'>', (byte)'9', (byte)'1'};

			Comando comando = new Comando(params_comando);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}

		/// <summary>
		/// Ativa o truncamento a segunda casa decimal do total bruto.
		/// </summary>
		public void HabilitarTruncamento()
		{
			ImpressoraFiscal.Logger.LogMethod(this, "HabilitarTruncamento");
			
			if (this.comunicacao.ModeloImpressora != ModeloImpressora.FS_345 && this.comunicacao.ModeloImpressora != ModeloImpressora.MP_20_FI_II)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);

			Comando comando = new Comando(0x27, 0x02);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}

		/// <summary>
		/// Método responsável por habilitar ou desabilitar venda de itens cujas descrições tenham até 200 caracteres em uma linha. </summary>
		/// <param name="vendaItemUmaLinha">
		///  True: habilita o alinhamento de venda de item em apenas uma linha.		
		///  False: desabilita o alinhamento de venda de item em apenas uma linha.
		/// </param>
		public void HabilitarVendaItemUmaLinha(Boolean vendaItemUmaLinha)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "HabilitarVendaItemUmaLinha", vendaItemUmaLinha);

			if (!this.comunicacao.ConvenioNovo)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);

			Comando comando;
			// The on/off choice travels in the text argument rather than in the byte prefix; only
			// the last character of the two strings differs.
			byte[] params_comando = new byte[] {(byte)'>', (byte)'<' };

			if (vendaItemUmaLinha)
				comando = new Comando(params_comando, "viul20040");
			else
				comando = new Comando(params_comando, "viul20041");

			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}

		/// <summary>
		/// Programa uma alíquota na ECF.
		/// </summary>
		/// <param name="tipo">Tipo da alíquota a ser programada.</param>
		/// <param name="aliquota">Alíquota a ser programada.</param>
		public void ProgramarAliquota(decimal aliquota, Informacoes.Aliquota.TipoAliquota tipo)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarAliquota", aliquota, tipo);
			
			// The rate is formatted to four characters, for example 17.00 becomes "1700". Anything
			// that formats longer than four, such as 100.00 or more, is rejected, and a zero rate
			// is rejected too.
			string aliquotaEnvio = valida.FormataValor(aliquota, 4);
			
			if(aliquotaEnvio.Length > 4 || 
				aliquotaEnvio.CompareTo("0000") == 0){
					throw new ParametroInvalidoException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido);
				}
			
			// The non-fiscal operation is marked closed before the command is sent, whatever the
			// outcome of the send.
			printer.OperacaoNaoFiscal.status = Pririro.Fiscal.ECF.OperacoesNaoFiscais.OperacaoNaoFiscal.StatusNaoFiscal.Encerrado;
			Comando comando;

			// The trailing digit selects the rate type: '1' for ISS and '0' for any other type.
			if (tipo == Informacoes.Aliquota.TipoAliquota.ISS)
				comando = new Comando(0x07, aliquotaEnvio + "1");
			else
				comando = new Comando(0x07, aliquotaEnvio + "0");
			
			comando.Origem = PririroException.OrigemException.Inicializacao;

			// Forçar a atualização do indice das aliquotas para o lado do PC.
			printer.Informacao.ToUpdate();

			comunicacao.Envia(comando);
		}
		
		
		/// <summary>
		/// Método responsável por programar o nome de um departamento.
		/// </summary>
		/// <param name="indice">Índice do departamento a ser nomeado.</param>
		/// <param name="nome">Novo nome para o departamento.</param>
		public void ProgramarDepartamento(short indice, String nome)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarDepartamento", indice, nome);

			if (this.comunicacao.ModeloImpressora != ModeloImpressora.FS_345 && this.comunicacao.ModeloImpressora != ModeloImpressora.MP_20_FI_II)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);

			// The index must be 1 to 20 and the name 1 to 10 characters. A null name throws
			// NullReferenceException rather than the parameter error.
			if (!valida.Indice(indice,1,20) || nome.Length == 0 || nome.Length > 10)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido);

			// The payload is a fixed 12 characters, for example index 3 and "BEBIDAS" give
			// "03BEBIDAS   ".
			String indice_texto = indice.ToString().PadLeft(2, '0');
			nome = nome.PadRight(10, ' ');

			Comando comando = new Comando(0x41, indice_texto + nome);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);

			printer.Informacao.ToUpdate();
		}

		/// <summary>
		/// Programa a impressora para imprimir o espaço entre linhas durante a impressão dos documentos não fiscais.
		/// </summary>
		/// <param name="espaco">Espaço entre linhas que deve ser utilizado. Aceitável de 0 a 255.</param>
		public void ProgramarEspacoEntreLinhas(short espaco)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarEspacoEntreLinhas", espaco);

			if (!valida.Indice(espaco, 0, 255))
				throw new ParametroInvalidoException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido);

			printer.OperacaoNaoFiscal.status = Pririro.Fiscal.ECF.OperacoesNaoFiscais.OperacaoNaoFiscal.StatusNaoFiscal.Encerrado;

			// Convert.ToByte is safe here because the range 0 to 255 was checked above.
			Comando comando = new Comando(0x3C, System.Convert.ToByte(espaco));
			
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}
		
		/// <summary>
		/// Programa uma forma de pagamento.
		/// </summary>
		/// <param name="forma">Uma forma de pagamento válida.</param>
		/// <returns>Índice referente à forma de pagamento programada.</returns>
		public int ProgramarFormaPagamento(String forma)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarFormaPagamento", forma);

			return ProgramarFormaPagamento(forma, false);
		}
		
		/// <summary>
		/// Programa uma forma de pagamento.
		/// </summary>
		/// <param name="forma">Uma forma de pagamento válida.</param>
		/// <returns>Índice referente à forma de pagamento programada.</returns>
		public int ProgramarFormaPagamento(String forma, Boolean fazTEF)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarFormaPagamento", forma, fazTEF);

			// The payment name must be 1 to 16 characters.
			if (forma.Length < 1 || forma.Length > 16)
				throw new ParametroInvalidoException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido);

			// Logging of the method close is suspended so the return value can be logged
			// explicitly.
			ImpressoraFiscal.Logger.SkipClosing = true;

			string cod = printer.Informacao.BuscarIndiceFormaPagamento(forma, fazTEF);

			ImpressoraFiscal.Logger.LogReturn(cod);
			ImpressoraFiscal.Logger.SkipClosing = false;

			// "XX" is the lookup's marker that no payment slot is free; any other code is expected
			// to be numeric.
			if (cod == "XX") 
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_LimiteExcedido);

			return System.Convert.ToInt32(cod);
		}

		/// <summary>
		/// Método responsável por programar o IdAplicativo.
		/// </summary>
		/// <param name="idAplicativo">Nome do IdAplicativo.</param>
		public void ProgramarIdAplicativo(String idAplicativo)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarIdAplicativo", idAplicativo);

			// The application id must be 1 to 84 characters and is right-padded to exactly 84.
			if (idAplicativo.Length == 0 || idAplicativo.Length > 84)
				throw new ParametroInvalidoException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido);

			idAplicativo = idAplicativo.PadRight(84, ' ');

			byte[] params_comando = new byte[] {(byte)'>', (byte)'@'};

			Comando comando = new Comando(params_comando, idAplicativo);
			comando.Origem = PririroException.OrigemException.Inicializacao;

			comunicacao.Envia(comando);

			printer.Informacao.ToUpdate();
		}

		/// <summary>
		/// Programa na ECF o nível de Impacto das agulhas em um intervalo de 1 a 3.
		/// </summary>
		/// <param name="tipo">Parâmetro de impacto das agulhas.</param>
		public void ProgramarImpactoAgulhas(TipoImpacto tipo)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarImpactoAgulhas", tipo);

			// The second and third conditions are identical, so effectively only FS_345 and
			// MP_20_FI_II pass.
			if (this.comunicacao.ModeloImpressora != ModeloImpressora.FS_345 && 
                this.comunicacao.ModeloImpressora != ModeloImpressora.MP_20_FI_II && 
                this.comunicacao.ModeloImpressora != ModeloImpressora.MP_20_FI_II)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);

			printer.OperacaoNaoFiscal.status = Pririro.Fiscal.ECF.OperacoesNaoFiscais.OperacaoNaoFiscal.StatusNaoFiscal.Encerrado;

			// This uses the same opcode 0x3C as ProgramarEspacoEntreLinhas. The enum values 1 to 3
			// are sent as the raw byte.
			Comando comando = new Comando(0x3C, (byte)tipo);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}

		/// <summary>
		/// Programa número de linhas entre o final de impressão do cupom fiscal e o corte do papel.
		/// </summary>
		/// <param name="linhas">Número de linhas).</param>
		public void ProgramarLinhasEntreCupons(short linhas)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarLinhasEntreCupons", linhas);

			// The line count must be 1 to 255, so the conversion to byte cannot overflow.
			if (!valida.Indice(linhas, 1, 255))
				throw new ParametroInvalidoException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido);

			printer.OperacaoNaoFiscal.status = Pririro.Fiscal.ECF.OperacoesNaoFiscais.OperacaoNaoFiscal.StatusNaoFiscal.Encerrado;
			Comando comando = new Comando(0x3D, System.Convert.ToByte(linhas));
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);
		}

		/// <summary>
		/// Método responsável por programar o nome de um relatório gerencial.
		/// </summary>
		/// <param name="indice">Índice do relatório gerencial a ser nomeado.</param>
		/// <param name="nome">Novo nome para o relatório gerencial.</param>
		public void ProgramarRelatorioGerencial(short indice, String nome)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarRelatorioGerencial", indice, nome);

			if (!this.comunicacao.ConvenioNovo)
				throw new FiscalException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo);

			// Report indexes start at 2, not 1, and the name must be 1 to 17 characters,
			// right-padded to 17.
			if (!valida.Indice(indice,2,30) || nome.Length == 0 || nome.Length > 17)
				throw new ParametroInvalidoException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido);

			String indice_texto = indice.ToString().PadLeft(2, '0');
			nome = nome.PadRight(17, ' ');

			Comando comando = new Comando(0x52, indice_texto + nome);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);

			printer.Informacao.ToUpdate();
		}

		/// <summary>
		/// Programa o simbolo de moeda de acordo com o país instalado na ECF.
		/// </summary>
		/// <param name="simbolo">Com um ou dois caracteres. Caso seja um, será preenchido com branco a esquerda do caracteres.</param>
		public void ProgramarSimboloMoeda(String simbolo)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarSimboloMoeda", simbolo);

			if (simbolo.Length > 2 || simbolo.Length < 1)
				throw new ParametroInvalidoException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido);

			// A one-character symbol is left-padded, so "$" becomes " $".
			Comando comando = new Comando(0x01, simbolo.PadLeft(2, ' '));
			comando.Origem = PririroException.OrigemException.Inicializacao;

			try
			{
				comunicacao.Envia(comando);
			}
			catch (FiscalException e)
			{
				// A model that does not implement the currency command is treated as success; any
				// other printer error propagates.
				if (e.Codigo != PririroException.CodigoErro.ERR_ComandoNaoImplementadoPorModelo)
					throw e;
			}

		}

		/// <summary>
		/// Método responsável por programar o tempo de corte para comprovantes stand-alone.
		/// </summary>
		/// <param name="tempo">Tempo de corte em milisegundos entre 0 e 254.</param>
		public void ProgramarTempoCorteGuilhotina(short tempo)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarTempoCorteGuilhotina", tempo);

			// The delay is limited to 0 to 254 and is written as a raw byte into the third
			// position of the command.
			if (tempo < 0 || tempo > 254)
				throw new ParametroInvalidoException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido);

			byte[] params_comando = new byte[] {(byte)'>', (byte)'H', (byte)0x00, (byte)'0'};
			params_comando[2] = (byte)tempo;

			Comando comando = new Comando(params_comando);
			comando.Origem = PririroException.OrigemException.Inicializacao;
			comunicacao.Envia(comando);

			printer.Informacao.ToUpdate();
		}


		/// <summary>
		/// Método responsável por programar o nome de um totalizador não fiscal.
		/// </summary>
		/// <param name="indice">Índice do totalizador não fiscal a ser nomeado.
		/// <para>(1 à 28) Você deve atualizar o convênio de impressoras MP-5200 TH FI para poder atingir o indice 28.</para></param>
		/// <param name="nome">Novo nome para o totalizador não fiscal.</param>
		public void ProgramarTotalizadorNaoFiscal(short indice, String nome)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "ProgramarTotalizadorNaoFiscal", indice, nome);

			// The newer convention caps the index at 28 and the older one at 50, even though both
			// error messages say 28.
			if(this.comunicacao.ConvenioNovo)
			{
				if (!valida.Indice(indice, 1, 28))
					throw new ParametroInvalidoException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido, "O valor para o indice é de 1 à 28");

			}
			else
			{
				if (!valida.Indice(indice, 1, 50))
					throw new ParametroInvalidoException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido, "O valor para o indice é de 1 à 28");
			}

			if (nome.Length == 0 || nome.Length > 19)
				throw new ParametroInvalidoException(PririroException.OrigemException.Inicializacao, PririroException.CodigoErro.ParametroInvalido);

			// The payload is 21 characters: a two-digit index followed by a name padded to 19, for
			// example "05" followed by "TROCO" and 14 spaces.
			String indice_texto = indice.ToString().PadLeft(2, '0');
			nome = nome.PadRight(19, ' ');

			Comando comando = new Comando(0x28, indice_texto + nome);
			comando.Origem = PririroException.OrigemException.Inicializacao;

			comunicacao.Envia(comando);
			
			printer.Informacao.ToUpdate();
		}

		#endregion          

		#region Private Members

		/// <summary>Porta de comunicação utilizada para controle do ECF.</summary>
		private ComunicacaoFiscal comunicacao;

		/// <summary>Objeto ECF.</summary>
		private ImpressoraFiscal printer;

		/// <summary>Validador de parâmetros.</summary>
		private Validacao valida;

		#endregion
        
    }
}
