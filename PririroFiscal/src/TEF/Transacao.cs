/*
 * Reads one response file line by line, takes the three-character code at the start of each line
 * and the trimmed text after its first '=', and stores that text in a string field or appends it
 * to a list. The parameterized constructor resets every field, records the file names and
 * encoding, then parses at once. The parameterless constructor exists so Clone can start from a
 * blank object. After parsing, callers can attach the receipt number, the payment amount and the
 * payment method through the internal setters; all other values are exposed read-only.
 */
using System;
using System.Collections;
using System.Text;
using System.IO;

namespace Pririro.Fiscal.TEF
{
	/// <summary>
	/// One card-payment transaction, loaded from a response file made of "NNN-..." = value lines.
	/// </summary>
	[Serializable]
	public class Transacao: ICloneable
	{
		/// <summary>
		/// Every field starts as an empty string or an empty list, so the getters never return null
		/// on a new instance; Clone depends on this constructor.
		/// </summary>
		internal Transacao()
		{
			// numeroCupom, valorFormaPagamento and encoding are not assigned here, so a new
			// instance has 0, 0 and null for them.
			arquivoResposta = "";
			arquivoSolicitacao = "";
			arquivoStatus = "";
			formaPagamento = "";
			header = "";
			identificacao = "";
			cupomVinculado = "";
			valor = "";
			moeda = "";
			cmc7 = "";
			tipoPessoa = "";
			cpfCnpj = "";
			dataCheque = "";
			status = "";
			rede = "";
			tipo = "";
			nsu = "";
			codigoAutorizacao = "";
			numeroLote = "";
			timeStampHost = "";
			timeStampLocal = "";
			tipoParcelamento = "";
			quantidadeParcelas = "";
			// The three installment lists are filled independently by codes 019, 020 and 021;
			// nothing here keeps their counts equal.
			dataVencimentoParcela = new ArrayList();
			valorParcela = new ArrayList();
			nsuParcela = new ArrayList();
			data = "";
			hora = "";
			dataPreDatado = "";
			nsuTransacaoCancelada = "";
			timeStampCancelamento = "";
			finalizacao = "";
			quantidadeLinhas = "";
			// Receives one entry per 029 line, whatever count a 028 line states, so
			// LinhasComprovante.Count and QuantidadeLinhas can differ.
			linhasComprovante = new ArrayList();
			textoOperador = "";
			textoCliente = "";
			autenticacao = "";
			banco = "";
			agencia = "";
			digitoAgencia = "";
			contaCorrente = "";
			digitoContaCorrente = "";
			numeroCheque = "";
			digitoCheque = "";
			administradora = "";
			trailer = "";
		}

		/// <summary>
		/// Reads arquivoResposta right away and lets any I/O or parsing exception reach the caller.
		/// formaPagamento stays null until SetarFormaPagamento is called.
		/// </summary>
		internal Transacao(Encoding encoding, string arquivoSolicitacao, string arquivoResposta, string arquivoStatus)
		{
			// Fields are reset the same way as in the parameterless constructor, so any code
			// missing from the file leaves its field as an empty string rather than null.
			this.arquivoResposta = "";
			this.arquivoSolicitacao = "";
			this.arquivoStatus = "";
			formaPagamento = "";
			header = "";
			identificacao = "";
			cupomVinculado = "";
			valor = "";
			moeda = "";
			cmc7 = "";
			tipoPessoa = "";
			cpfCnpj = "";
			dataCheque = "";
			status = "";
			rede = "";
			tipo = "";
			nsu = "";
			codigoAutorizacao = "";
			numeroLote = "";
			timeStampHost = "";
			timeStampLocal = "";
			tipoParcelamento = "";
			quantidadeParcelas = "";
			dataVencimentoParcela = new ArrayList();
			valorParcela = new ArrayList();
			nsuParcela = new ArrayList();
			data = "";
			hora = "";
			dataPreDatado = "";
			nsuTransacaoCancelada = "";
			timeStampCancelamento = "";
			finalizacao = "";
			quantidadeLinhas = "";
			linhasComprovante = new ArrayList();
			textoOperador = "";
			textoCliente = "";
			autenticacao = "";
			banco = "";
			agencia = "";
			digitoAgencia = "";
			contaCorrente = "";
			digitoContaCorrente = "";
			numeroCheque = "";
			digitoCheque = "";
			administradora = "";
			trailer = "";

			// Overrides the empty string set just above.
			this.formaPagamento = null;
			this.arquivoSolicitacao = arquivoSolicitacao;
			this.arquivoResposta = arquivoResposta;
			this.arquivoStatus = arquivoStatus;
			// MontarTransacao opens the file with this encoding and this.arquivoResposta, so both
			// must be assigned before the call below.
			this.encoding = encoding;
			

			// Preset to "0"; a 028 line overwrites it, and an empty 028 value is turned back into
			// "0" after parsing.
			quantidadeLinhas = "0";

			// Runs last because it reads the fields set above; an exception here aborts
			// construction, so the caller never gets a half-built object.
			MontarTransacao();
		}

		/// <summary>
		/// Shallow copy: the installment and receipt-line lists are shared with the source object,
		/// so a change made through one is seen by the other.
		/// </summary>
		public object Clone()
		{
			// Starting from the parameterless constructor gives fresh lists, but they are replaced
			// below by the source's own lists. Strings are immutable, so sharing them is harmless;
			// numeroCupom and valorFormaPagamento are copied by value.
			Transacao retorno = new Transacao();
			retorno.administradora = this.administradora;
			retorno.agencia = this.agencia;
			retorno.arquivoResposta = this.arquivoResposta;
			retorno.arquivoSolicitacao = this.arquivoSolicitacao;
			retorno.arquivoStatus = this.arquivoStatus;
			retorno.autenticacao = this.autenticacao;
			retorno.banco = this.banco;
			retorno.cmc7 = this.cmc7;
			retorno.codigoAutorizacao = this.codigoAutorizacao;
			retorno.contaCorrente = this.contaCorrente;
			retorno.cpfCnpj = this.cpfCnpj;
			retorno.cupomVinculado = this.cupomVinculado;
			retorno.data = this.data;
			retorno.dataCheque = this.dataCheque;
			retorno.dataPreDatado = this.dataPreDatado;
			retorno.dataVencimentoParcela = this.dataVencimentoParcela;
			retorno.digitoAgencia = this.digitoAgencia;
			retorno.digitoCheque = this.digitoCheque;
			retorno.digitoContaCorrente = this.digitoContaCorrente;
			retorno.encoding = this.encoding;
			retorno.finalizacao = this.finalizacao;
			retorno.formaPagamento = this.formaPagamento;
			retorno.header = this.header;
			retorno.hora = this.hora;
			retorno.identificacao = this.identificacao;
			retorno.linhasComprovante = this.linhasComprovante;
			retorno.moeda = this.moeda;
			retorno.nsu = this.nsu;
			retorno.nsuParcela = this.nsuParcela;
			retorno.nsuTransacaoCancelada = this.nsuTransacaoCancelada;
			retorno.numeroCheque = this.numeroCheque;
			retorno.numeroCupom = this.numeroCupom;
			retorno.numeroLote = this.numeroLote;
			retorno.quantidadeLinhas = quantidadeLinhas;
			retorno.quantidadeParcelas = quantidadeParcelas;
			retorno.rede = rede;
			retorno.status = status;
			retorno.textoCliente = textoCliente;
			retorno.textoOperador = textoOperador;
			retorno.timeStampCancelamento = timeStampCancelamento;
			retorno.timeStampHost = timeStampHost;
			retorno.timeStampLocal = timeStampLocal;
			retorno.tipo = tipo;
			retorno.tipoParcelamento = tipoParcelamento;
			retorno.tipoPessoa = tipoPessoa;
			retorno.valorParcela = valorParcela;
			retorno.valor = valor;
			retorno.valorFormaPagamento = valorFormaPagamento;
			retorno.trailer = trailer;

			return retorno;
		}

	    /// <summary>
	    /// Parsed fields hold the file text after Trim, with no numeric or date conversion; only
	    /// numeroCupom and valorFormaPagamento are typed values, and neither comes from the file.
	    /// </summary>
	    private  string administradora;
		private  string agencia;
		private  string arquivoResposta;
		private  string arquivoSolicitacao;
		private  string arquivoStatus;
		private  string autenticacao;
		private  string banco;
		private  string cmc7;
		private  string codigoAutorizacao;
		private  string contaCorrente;
		private  string cpfCnpj;
		private  string cupomVinculado;
		private  string data;
		private  string dataCheque;
		private  string dataPreDatado;
		private  ArrayList dataVencimentoParcela;
		private  string digitoAgencia;
		private  string digitoCheque;
		private  string digitoContaCorrente;
		private  Encoding encoding;
		private  string finalizacao;
		private  string formaPagamento;	    
		private  string header;
		private  string hora;
		private  string identificacao;
		private  ArrayList linhasComprovante;
		private  string moeda;
		private  string nsu;
		private  ArrayList nsuParcela;
		private  string nsuTransacaoCancelada;
		private  string numeroCheque;
		private  int numeroCupom;
		private  string numeroLote;
		private  string quantidadeLinhas;
		private  string quantidadeParcelas;
		private  string rede;
		private  string status;
		private  string textoCliente;
		private  string textoOperador;
		private  string timeStampCancelamento;
		private  string timeStampHost;
		private  string timeStampLocal;
		private  string tipo;
		private  string tipoParcelamento;
		private  string tipoPessoa;
		private  string trailer;
		private  string valor;
		private  decimal valorFormaPagamento;
		private  ArrayList valorParcela;

		public string Administradora{get{return administradora;}}

		public string Agencia{get{return agencia;}}

		internal string ArquivoResposta{get{return arquivoResposta;}}

		internal string ArquivoSolicitacao{get{return arquivoSolicitacao;}}

		internal string ArquivoStatus{get{return arquivoStatus;}}

		public  string Autenticacao{get{return autenticacao;}}

		public  string Banco{get{return banco;}}

		public  string CMC7{get{return cmc7;}}

		public  string CodigoAutorizacao{get{return codigoAutorizacao;}}

		public  string ContaCarrente{get{return contaCorrente;}}

		public  string CPF_CNPJ{get{return cpfCnpj;}}

		public  string CupomVinculado{get{return cupomVinculado;}}

		public  string Data{get{return data;}}

		public  string DataCheque{get{return dataCheque;}}

		public  string DataPreDatado{get{return dataPreDatado;}}

		/// <summary>
		/// Returns the object's own list, not a copy, so adding to or removing from it changes this
		/// transaction and any clone that shares the list.
		/// </summary>
		public  ArrayList DataVencimentoParcela{get{return dataVencimentoParcela;}}

		public  string DigitoAgencia{get{return digitoAgencia;}}

		public  string DigitoCheque{get{return digitoCheque;}}

		public  string DigitoContaCorrente{get{return digitoContaCorrente;}}

		public  string Finalizacao{get{return finalizacao;}}

		public  string FormaPagamento{get{return formaPagamento;}}

		public 	string Header{get{return header;}}

		public 	string Hora{get{return hora;}}

		public 	string Identificacao{get{return identificacao;}}

		public  ArrayList LinhasComprovante{get{return linhasComprovante;}}

		public  string Moeda{get{return moeda;}}

		public  string NSU{get{return nsu;}}

		public  ArrayList NSUParcela{get{return nsuParcela;}}

		public  string NSUTransacaoCancelada{get{return nsuTransacaoCancelada;}}

		public  string NumeroCheque{get{return numeroCheque;}}

		/// <summary>
		/// Not read from the response file; it stays 0 until a caller sets it.
		/// </summary>
		internal int NumeroCupom{get{return numeroCupom;} set{numeroCupom = value;}}

		public  string NumeroLote{get{return numeroLote;}}

		public  string QuantidadeLinhas{get{return quantidadeLinhas;}}

		public  string QuantidadeParcelas{get{return quantidadeParcelas;}}

		public 	string Rede{get{return rede;}}

		public 	string Status{get{return status;}}

		public 	string TextoCliente{get{return textoCliente;}}

		public 	string TextoOperador{get{return textoOperador;}}

		public 	string TimeStampCancelamento{get{return timeStampCancelamento;}}

		public 	string TimeStampHost{get{return timeStampHost;}}

		public 	string TimeStampLocal{get{return timeStampLocal;}}

		public 	string Tipo{get{return tipo;}}

		public 	string TipoParcelamento{get{return tipoParcelamento;}}

		public 	string TipoPessoa{get{return tipoPessoa;}}

		public string Trailer{get{return trailer;}}

		public 	string Valor{get{return valor;}}

		/// <summary>
		/// Set only by callers after parsing; MontarTransacao never touches it.
		/// </summary>
		internal decimal ValorFormaPagamento{get{return valorFormaPagamento;} set{valorFormaPagamento = value;}}

		public ArrayList ValorParcela{get{return valorParcela;}}

		private void LerXmlTEF()
		{
		}

		/// <summary>
		/// The field code is the first three characters of each line; unknown codes are skipped.
		/// Codes 019, 020, 021 and 029 may repeat and are appended in file order.
		/// </summary>
		private void MontarTransacao()
		{
			StreamReader sr = null;
			try
			{
				// StreamReader throws if the file cannot be opened; sr then stays null, and the
				// finally block skips Close.
				sr = new StreamReader(arquivoResposta, encoding);
				string linha = "";
				linha = sr.ReadLine();
				// ReadLine returns null at end of file. An empty file leaves every field at its
				// reset value, then the defaults below still apply.
				while(linha != null)
				{
					// With no '=' in the line, IndexOf returns -1, so the whole line is taken as
					// the value. A line shorter than three characters throws at Substring.
					int posicaoAux = linha.IndexOf("=") + 1;
					// Example: in "003-000 = 1500", '=' is at index 8, so posicaoAux is 9 and
					// Substring gives " 1500", trimmed to "1500". Only the first '=' splits the
					// line, so a value can itself contain '='.
					string resultado = linha.Substring(posicaoAux).Trim();
					// Only the first three characters decide the field, so the characters between
					// the code and the '=', such as "-000", do not change which field is set.
					string campo = linha.Substring(0,3);
					// Single-value codes overwrite, so if such a code appears twice the later line
					// wins.
					switch (campo)
					{
						case "000":
							header = resultado;
							break;
						case "001":
							identificacao = resultado;
							break;
						case "002":
							cupomVinculado = resultado;
							break;
						case "003":
							valor = resultado;
							break;
						case "004":
							// An empty currency field is stored as "0"; Trim has already turned a
							// single space into an empty string.
							if(resultado  == null || resultado == " " || resultado == "")
							{
								moeda = "0";
							}
							else
							{
								moeda = resultado;
							}
							break;
						case "005":
							cmc7 = resultado;
							break;
						case "006":
							tipoPessoa = resultado;
							break;
						case "007":
							cpfCnpj = resultado;
							break;
						case "008":
							dataCheque = resultado;
							break;
						case "009":
							status = resultado;
							break;
						case "010":
							rede = resultado;
							break;
						case "011":
							tipo = resultado;
							break;
						case "012":
							nsu = resultado;
							break;
						case "013":
							codigoAutorizacao = resultado;
							break;
						case "014":
							numeroLote = resultado;
							break;
						case "015":
							timeStampHost = resultado;
							break;
						case "016":
							timeStampLocal = resultado;
							break;
						case "017":
							tipoParcelamento = resultado;
							break;
						case "018":
							quantidadeParcelas = resultado;
							break;
						case "019":
							// Position i in each installment list is the i-th line with that code
							// in the file.
							dataVencimentoParcela.Add(resultado);
							break;
						case "020":
							valorParcela.Add(resultado);
							break;
						case "021":
							nsuParcela.Add(resultado);	
							break;
						case "022":
							data = resultado;
							break;
						case "023":
							hora = resultado;
							break;
						case "024":
							dataPreDatado = resultado;
							break;
						case "025":
							nsuTransacaoCancelada = resultado;
							break;
						case "026":
							timeStampCancelamento = resultado;
							break;
						case "027":
							finalizacao = resultado;
							break;
						case "028":
							quantidadeLinhas = resultado;
							break;
						case "029":
							// Surrounding quotes are removed and CRLF is appended, so the receipt
							// lines can be concatenated directly for printing.
							linhasComprovante.Add(resultado.Trim('"') + "\r\n");
							break;
						case "030":
							textoOperador = resultado;
							break;
						case "031":
							textoCliente = resultado;
							break;
						case "032":
							autenticacao = resultado;
							break;
						case "033":
							banco = resultado;
							break;
						case "034":
							agencia = resultado;
							break;
						case "035":
							digitoAgencia = resultado;
							break;
						case "036":
							contaCorrente = resultado;
							break;
						case "037":
							digitoContaCorrente = resultado;
							break;
						case "038":
							numeroCheque = resultado;
							break;
						case "039":
							digitoCheque = resultado;
							break;
						case "040":
							administradora = resultado;
							break;
						case "999":
							// Code 999 is stored like any other code; reading continues after it
							// until end of file.
							trailer = resultado;
							break;
					}
					linha = sr.ReadLine();
				}
				// Closing here and again in finally is allowed, because closing an already closed
				// StreamReader does nothing.
				sr.Close();
				// Defaults applied after reading: the operator gets a wait message and the line
				// count becomes "0" when the file did not provide them.
				if(textoOperador == "")
				{
					textoOperador = "AGUARDE IMPRESSÃO";
				}
				if(quantidadeLinhas == "")
				{
					quantidadeLinhas = "0";
				}
			}
			catch
			{
				// The bare throw keeps the original exception and stack trace; the finally block
				// still runs before it leaves the constructor.
				throw;
			}
			finally
			{
				if(sr != null)
				{
					sr.Close();
				}
			}
			
		}

		internal void SetarFormaPagamento(string formaPagamento)
		{
			// No check is made, so null or an empty string is stored as given; clones made
			// afterwards copy the value set here.
			this.formaPagamento = formaPagamento;
		}
	}
}
