namespace Pririro.Fiscal.TEF
{
	using System;

	using Pririro.Util;

	/// <summary>
	/// Cancellation request ("CNC") built from an earlier transaction: each setter changes the
	/// buffer field with the matching code.
	/// </summary>
	public class SolicitacaoCancelamento : Solicitacao
	{
		/// <summary>
		/// Field codes in "field-sequence" form; each must match the code the payment manager
		/// expects for that field.
		/// </summary>
		private const string CODIGO_CAMPO_REDE = "010-000";
		private const string CODIGO_CAMPO_NSU = "012-000";
		private const string CODIGO_CAMPO_DATA = "022-000";
		private const string CODIGO_CAMPO_HORA = "023-000";
		private const string CODIGO_CAMPO_VALOR = "003-000";
		private const string CODIGO_CAMPO_CUPOM_VINCULADO = "002-000";
		private const string CODIGO_CAMPO_TIPO_PESSOA = "006-000";
		private const string CODIGO_CAMPO_CMC7 = "005-000";
		private const string CODIGO_CAMPO_CPF_CNPJ = "007-000";
		private const string CODIGO_CAMPO_DATA_CHEQUE = "008-000";
		private const string CODIGO_CAMPO_BANCO = "033-000";
		private const string CODIGO_CAMPO_AGENCIA = "034-000";
		private const string CODIGO_CAMPO_DIGITO_AGENCIA = "035-000";
		private const string CODIGO_CAMPO_CONTA_CORRENTE = "036-000";
		private const string CODIGO_CAMPO_DIGITO_CONTA = "037-000";
		private const string CODIGO_CAMPO_NUMERO_CHEQUE = "038-000";
		private const string CODIGO_CAMPO_DIGITO_CHEQUE = "039-000";		
		
		private string agencia;
		private string arquivoResposta;					// Arquivo de resposta que será utilizado na comunicação
		private string arquivoSolicitacao;				// Arquivo de solicitação que será utilizado na comunicação
		private string arquivoStatus;					// Arquivo de status que será utilizado na comunicação
		private string banco;
		private string cmc7;
		private string contaCorrente;
		private string cpf_cnpj;
		private int cupomVinculado;
		private DateTime data;
		private DateTime dataCheque;
		private string digitoAgencia;
		private string digitoCheque;
		private string digitoContaCorrente;
		private TimeSpan hora;
		private string nsu;
		private string numeroCheque;
		private string rede;
		private string tipoPessoa;
		private Transacao transacao;
		private decimal valor;

		public SolicitacaoCancelamento(Transacao transacao) : base("CNC")
		{
			// Empty strings, not null, are the first "old value" passed to AtualizarBuffer by each
			// setter.
			arquivoSolicitacao = "";
			arquivoResposta = "";
			arquivoStatus = "";
			rede = "";
			nsu = "";		
			cmc7 = "";
			tipoPessoa = "";
			cpf_cnpj = "";
			banco = "";
			agencia = "";
			digitoAgencia = "";
			contaCorrente = "";
			digitoContaCorrente = "";
			numeroCheque = "";
			digitoCheque = "";
			
			// The file names come from the original transaction, so the request and reply use the
			// same exchange files.
			this.transacao = transacao;
			arquivoResposta = transacao.ArquivoResposta;
			arquivoSolicitacao = transacao.ArquivoSolicitacao;
			arquivoStatus = transacao.ArquivoStatus;
		
			// Runs the setters, so the validations below apply, and a transaction without network,
			// NSU, date, time, value or a positive receipt number makes the constructor throw.
			MontarBuffer();
		}

		private void MontarBuffer()
		{
			Rede = transacao.Rede;
			NSU = transacao.NSU;
			// Data is read as DDMMYYYY: "25122013" gives year 2013, month 12, day 25. A shorter
			// string throws ArgumentOutOfRangeException.
			Data = new DateTime(int.Parse(transacao.Data.Substring(4, 4)), int.Parse(transacao.Data.Substring(2, 2)), int.Parse(transacao.Data.Substring(0, 2)));
			// Hora is read as HHMMSS: "143005" gives 14:30:05.
			Hora = new TimeSpan(int.Parse(transacao.Hora.Substring(0, 2)), int.Parse(transacao.Hora.Substring(2, 2)), int.Parse(transacao.Hora.Substring(4, 2)));
			Valor = Conversoes.StringNumericToDecimal(transacao.Valor);
			// int.Parse throws FormatException when the receipt number is empty or not numeric.
			CupomVinculado = int.Parse(transacao.CupomVinculado);

			// Cheque fields are set only when present, so a card cancellation leaves them empty
			// and AtualizarBuffer is never called for them.
			if(transacao.CMC7.Length > 0)
			{
				CMC7 = transacao.CMC7;
			}

			if(transacao.TipoPessoa.Length > 0)
			{
				TipoPessoa = transacao.TipoPessoa;
			}

			if(transacao.CPF_CNPJ.Length > 0)
			{
				CPF_CNPJ = transacao.CPF_CNPJ;
			}

			// The cheque date uses the same DDMMYYYY layout as the transaction date.
			if(transacao.DataCheque.Length > 0)
			{
				DataCheque = new DateTime(int.Parse(transacao.DataCheque.Substring(4, 4)), int.Parse(transacao.DataCheque.Substring(2, 2)), int.Parse(transacao.DataCheque.Substring(0, 2)));
			}

			if(transacao.Banco.Length > 0)
			{
				Banco = transacao.Banco;
			}

			if(transacao.Agencia.Length > 0)
			{
				Agencia = transacao.Agencia;
			}

			if(transacao.DigitoAgencia.Length > 0)
			{
				DigitoAgencia = transacao.DigitoAgencia;
			}

			if(transacao.ContaCarrente.Length > 0)
			{
				ContaCorrente = transacao.ContaCarrente;
			}

			if(transacao.DigitoContaCorrente.Length > 0)
			{
				DigitoContaCorrente = transacao.DigitoContaCorrente;
			}

			if(transacao.NumeroCheque.Length > 0)
			{
				NumeroCheque = transacao.NumeroCheque;
			}

			if(transacao.DigitoCheque.Length > 0)
			{
				DigitoCheque = transacao.DigitoCheque;
			}
		}

		/// <summary>
		/// Indicação da Agência à qual a conta pertence.
		/// </summary>
		public string Agencia
		{
			get 
			{
				return(agencia);
			}
			set
			{
				// The old value goes in before the field is overwritten, so the buffer can find
				// and replace the earlier entry.
				AtualizarBuffer(CODIGO_CAMPO_AGENCIA, agencia, value);
				agencia = value;
			}
		}
		/// <summary>
		/// Propriedade que armazena o nome do arquivo de resposta criado para a comunicação.
		/// </summary>
		internal	string	ArquivoResposta
		{
			get { return( arquivoResposta ); }
		}
		/// <summary>
		/// Propriedade que armazena o nome do arquivo de solicitação criado para a comunicação.
		/// </summary>
		internal	string	ArquivoSolicitacao
		{
			get { return( arquivoSolicitacao ); }
		}
		/// <summary>
		/// Propriedade que armazena o nome do arquivo de status criado para a comunicação.
		/// </summary>
		internal	string	ArquivoStatus
		{
			get { return( arquivoStatus ); }
		}
		/// <summary>
		/// Indicação da Instituição Financeira à qual a conta pertence.
		/// </summary>
		public string Banco
		{
			get 
			{
				return(banco);
			}
			set
			{
				AtualizarBuffer(CODIGO_CAMPO_BANCO, banco, value);
				banco = value;
			}
		}
		/// <summary>
		/// Número do cheque com a codificação eletrônica conforme norma CMC7. Para os casos do mês de fevereiro se o dia for maior que o máximo do mês, 
		/// a operadora irá contabilizar o último dia do mês e irá enviar esta informação no campo fin028(financeira).
		/// </summary>
		public string CMC7
		{
			get 
			{
				return(cmc7);
			}
			set
			{
				AtualizarBuffer(CODIGO_CAMPO_CMC7, cmc7, value);
				cmc7 = value;
			}
		}
		/// <summary>
		/// Número da conta do comprador que será debitada.
		/// </summary>
		public string ContaCorrente
		{
			get 
			{
				return(contaCorrente);
			}
			set
			{
				AtualizarBuffer(CODIGO_CAMPO_CONTA_CORRENTE, contaCorrente, value);
				contaCorrente = value;
			}
		}
		/// <summary>
		/// CPF (pessoa física) ou CGC (pessoa jurídica) do comprador.
		/// </summary>
		public string CPF_CNPJ
		{
			get 
			{
				return(cpf_cnpj);
			}
			set
			{
				AtualizarBuffer(CODIGO_CAMPO_CPF_CNPJ, cpf_cnpj, value);
				cpf_cnpj = value;
			}
		}
		/// <summary>
		/// Número do cupom fiscal emitido pelo ECF, posição 6 a 7 da segunda linha do Cupom Fiscal.
		/// </summary>
		public int CupomVinculado
		{
			get
			{
				return(cupomVinculado);
			}
			set
			{				
				// Zero or a negative receipt number is refused before the buffer is touched.
				if(value <= 0)
				{
					throw(new ArgumentException("Valor inválido para a propriedade", "CupomVinculado"));
				}
				AtualizarBuffer(CODIGO_CAMPO_CUPOM_VINCULADO, cupomVinculado, value);
				cupomVinculado = value;
			}
		}
		/// <summary>
		/// Data da transação - Formato DDMMAAAA.
		/// </summary>
		public DateTime Data
		{
			get
			{
				return(data);
			}
			set
			{
				// DateTime.MinValue, the default of an unset date, is refused.
				if(value <= DateTime.MinValue)
				{
					throw(new ArgumentException("Valor inválido para a propriedade", "Data"));
				}
				AtualizarBuffer(CODIGO_CAMPO_DATA, data, value);
				data = value;
			}
		}
		/// <summary>
		/// Data do cheque - Formato DDMMAAAA.
		/// </summary>
		public DateTime DataCheque
		{
			get
			{
				return(dataCheque);
			}
			set
			{
				AtualizarBuffer(CODIGO_CAMPO_DATA_CHEQUE, dataCheque, value);
				dataCheque = value;
			}
		}
		/// <summary>
		/// Número do dígito da agência.
		/// </summary>
		public string DigitoAgencia
		{
			get 
			{
				return(digitoAgencia);
			}
			set
			{
				AtualizarBuffer(CODIGO_CAMPO_DIGITO_AGENCIA, digitoAgencia, value);
				digitoAgencia = value;
			}
		}
		/// <summary>
		/// Número do dígito do cheque.
		/// </summary>
		public string DigitoCheque
		{
			get 
			{
				return(digitoCheque);
			}
			set
			{
				AtualizarBuffer(CODIGO_CAMPO_DIGITO_CHEQUE, digitoCheque, value);
				digitoCheque = value;
			}
		}
		/// <summary>
		/// Número do dígito da conta corrente.
		/// </summary>
		public string DigitoContaCorrente
		{
			get 
			{
				return(digitoContaCorrente);
			}
			set
			{
				AtualizarBuffer(CODIGO_CAMPO_DIGITO_CONTA, digitoContaCorrente, value);
				digitoContaCorrente = value;
			}
		}
		/// <summary>
		/// Hora da transação - Formato HHMMSS.
		/// </summary>
		public TimeSpan Hora
		{
			get
			{
				return(hora);
			}
			set
			{
				// Only TimeSpan.MinValue is refused; zero, which is midnight, is accepted.
				if(value <= TimeSpan.MinValue)
				{
					throw(new ArgumentException("Valor inválido para a propriedade", "Hora"));
				}
				AtualizarBuffer(CODIGO_CAMPO_HORA, hora, value);
				hora = value;
			}
		}
		/// <summary>
		/// NSU original da transação a ser cancelada.
		/// </summary>
		public string NSU
		{
			get
			{
				return(nsu);
			}
			set
			{
				// NSU and network identify the transaction to cancel, so null or empty is refused.
				if((value == null) || (value.Length == 0))
				{
					throw(new ArgumentException("Valor inválido para a propriedade", "NSU"));
				}
				AtualizarBuffer(CODIGO_CAMPO_NSU, nsu, value);
				nsu = value;
			}
		}
		/// <summary>
		/// Número do cheque.
		/// </summary>
		public string NumeroCheque
		{
			get 
			{
				return(numeroCheque);
			}
			set
			{
				AtualizarBuffer(CODIGO_CAMPO_NUMERO_CHEQUE, numeroCheque, value);
				numeroCheque = value;
			}
		}
		/// <summary>
		/// Nome da rede original da transação a ser cancelada.
		/// </summary>
		public string Rede
		{
			get
			{
				return(rede);
			}
			set
			{
				if((value == null) || (value.Length == 0))
				{
					throw(new ArgumentException("Valor inválido para a propriedade", "Rede"));
				}
				AtualizarBuffer(CODIGO_CAMPO_REDE, rede, value);
				rede = value;
			}
		}
		/// <summary>
		/// Tipo de pessoa (Física ou Jurídica)
		/// </summary>
		public string TipoPessoa
		{
			get 
			{
				return(tipoPessoa);
			}
			set
			{
				AtualizarBuffer(CODIGO_CAMPO_TIPO_PESSOA, tipoPessoa, value);
				tipoPessoa = value;
			}
		}
		/// <summary>
		/// Valor original da transação a ser cancelada: sem ponto e vírgula. Deve ser informado na máscara R$ 9(10)V99
		/// </summary>
		public decimal Valor
		{
			get
			{
				return(valor);
			}
			set
			{
				// The value must be positive; the buffer layout for the decimal is up to
				// AtualizarBuffer.
				if((value <= 0))
				{
					throw(new ArgumentException("Valor inválido para a propriedade", "Valor"));
				}
				AtualizarBuffer(CODIGO_CAMPO_VALOR, valor, value);
				valor = value;
			}
		}
	}
}
