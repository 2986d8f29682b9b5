/*
 * Builds a request as a list of field lines of the form code = value, each ending in CRLF except
 * the trailer line. The constructor seeds the header, identification and trailer lines. Derived
 * classes then add, change or drop fields through the AtualizarBuffer overloads, which turn typed
 * values into text and keep the list sorted so binary search can find a field line.
 */
using System;
using System.Collections;
using Pririro.Util;

namespace Pririro.Fiscal.TEF
{
	/// <summary>
	/// Classe que representa uma solicitação para um gerenciador padrão.
	/// </summary>
	public abstract class Solicitacao
	{
		private const string CODIGO_CAMPO_HEADER = "000-000";

		private const string CODIGO_CAMPO_IDENTIFICACAO = "001-000";

		private const string CODIGO_CAMPO_TRAILER = "999-999";

		protected const string CRLF = "\r\n";

		private ArrayList buffer;

		private string header = "";

		private long identificacao;

		private int trailer;

		/// <summary>
		/// Header and identification are stored before MontarBuffer runs, because it reads both
		/// fields to build the first lines.
		/// </summary>
		internal Solicitacao(string header)
		{
			this.header = header;
			this.identificacao = GerarIdentificacao();
			this.trailer = 0;
			this.MontarBuffer();
		}

		protected void AtualizarBuffer(string codigoCampo, DateTime valorAtual, DateTime novoValor)
		{
			AtualizarBuffer(codigoCampo, valorAtual.ToString("ddMMyyyy"), novoValor.ToString("ddMMyyyy"));
		}

		protected void AtualizarBuffer(string codigoCampo, decimal valorAtual, decimal novoValor)
		{
			AtualizarBuffer(codigoCampo, Conversoes.StringAlphanumericToNumeric(valorAtual.ToString("n")), Conversoes.StringAlphanumericToNumeric(novoValor.ToString("n")));
		}

		protected void AtualizarBuffer(string codigoCampo, long valorAtual, long novoValor)
		{
			AtualizarBuffer(codigoCampo, Conversoes.StringAlphanumericToNumeric(valorAtual.ToString()), Conversoes.StringAlphanumericToNumeric(novoValor.ToString()));
		}

		protected void AtualizarBuffer(string codigoCampo, string valorAtual, string novoValor)
		{
			// Nothing happens when both the old and the new value are null or empty. The search
			// key is the full current line, so it matches only while the stored value equals
			// valorAtual. With no old value the key is the bare code, which gives a negative
			// complement pointing at the insertion spot.
			if ((!(((valorAtual == null) || (valorAtual.Length == 0)) && ((novoValor == null) || (novoValor.Length == 0)))))
			{
				string campoSemValor;
				if ((valorAtual == null) || (valorAtual.Length == 0))
					campoSemValor = codigoCampo;
				else
					campoSemValor = codigoCampo + " = " + valorAtual + CRLF;

				int indice = this.Buffer.BinarySearch(campoSemValor);
				if ((novoValor == null) || (novoValor.Length == 0))
				{
					this.Buffer.RemoveAt(indice);
					return;
				}
				string campoComValor = codigoCampo + " = " + novoValor + CRLF;
				// A found line is replaced in place; otherwise ~indice turns the negative search
				// result into the position that keeps the list sorted, e.g. -3 becomes 2.
				if (indice >= 0)
				{
					this.Buffer.RemoveAt(indice);
					this.Buffer.Insert(indice, campoComValor);
				}
				else
				{
					this.Buffer.Insert(~indice, campoComValor);
				}
			}
		}

		protected void AtualizarBuffer(string codigoCampo, TimeSpan valorAtual, TimeSpan novoValor)
		{
			AtualizarBuffer(codigoCampo, Conversoes.StringAlphanumericToNumeric(valorAtual.ToString()), Conversoes.StringAlphanumericToNumeric(novoValor.ToString()));
		}

		private long GerarIdentificacao()
		{
			// Reads local time as month, day, hour, minute and second, so a request made 5 March
			// at 14:07:09 gets 305140709, at most ten digits.
			return Int64.Parse(DateTime.Now.ToString("MMddHHmmss"));
		}

		private void MontarBuffer()
		{
			this.buffer = new ArrayList();

			//Campo Header
			this.buffer.Add(CODIGO_CAMPO_HEADER + " = " + header + CRLF);

			//Campo Identificação
			this.buffer.Add(CODIGO_CAMPO_IDENTIFICACAO + " = " + identificacao.ToString() + CRLF);

			//Campo Trailler
			this.buffer.Add(CODIGO_CAMPO_TRAILER + " = " + trailer.ToString());
		}

		public ArrayList Buffer
		{
			get
			{
				return this.buffer;
			}
		}

		public string Header
		{
			get {return header;}
			set 
			{
				if(value == null || value.Length == 0)
					throw new ArgumentException("Valor inválido para a propriedade","Header");
		
				this.AtualizarBuffer(CODIGO_CAMPO_HEADER, this.header, value);
				this.header = value;
			}
		}

		public long Identificacao
		{
			get {return identificacao;}
			set
			{
				if(value <= 0)
					throw new ArgumentException("Valor inválido para a propriedade","Identificacao");
				
				this.AtualizarBuffer(CODIGO_CAMPO_IDENTIFICACAO, this.identificacao, value);
				this.identificacao = value;
			}
		}

		public int Trailer
		{
			get {return trailer;}
			set
			{
				if(value < 0)
					throw new ArgumentException("Valor inválido para a propriedade","Trailer");

				// The trailer line has no CRLF, so it is found by exact text with IndexOf and
				// overwritten instead of going through AtualizarBuffer.
				int indice = this.Buffer.IndexOf(CODIGO_CAMPO_TRAILER + " = " + this.trailer.ToString());
				this.Buffer[indice] = CODIGO_CAMPO_TRAILER + " = " + value.ToString();
				this.trailer = value;
			}
		}
	}
}
