using System;
using System.Text;
using System.Globalization;

namespace Pririro.Fiscal.ECF.Informacoes
{
	/// <summary>
	/// Informações sobre a forma de pagamento no ECF.
	/// </summary>
	public sealed class FormaPagamento : ICloneable
	{
		#region Membros de dados

		/// <summary>
		/// Armazena o índice da forma de pagamento
		/// </summary>
		internal int indice;

		/// <summary>
		/// Armazena a descrição escrita ao lado da forma de pagamento durante o cupom
		/// </summary>
		internal string descricao;

		/// <summary>
		/// Armazena o fato da forma de pagamento fazer TEF ou não
		/// </summary>
		internal bool flagTEF;

		/// <summary>
		/// Armazena o valor acumulado para esta forma de pagamento na ultima redução Z
		/// </summary>
		internal decimal valorAcumulado;

		/// <summary>
		/// Armazena o último valor acumulado nesta forma de pagamento no último cupom fiscal
		/// </summary>
		internal decimal valorUltimoCupom;

		#endregion
		#region Construtores e Destrutores

		/// <summary>
		/// Construtor particular que evita a criação de instâncias da classe fora da assembly.
		/// </summary>
		internal FormaPagamento()
		{
		}

		#endregion
		#region Métodos

		/// <summary>
		/// Cria uma cópia desta instância da classe atual
		/// </summary>
		/// <returns>Retorna o clone desta instância</returns>
		public Object Clone() 
		{
			// Cópia rasa. A descrição é string imutável, então compartilhar a referência não expõe
			// alteração.
			FormaPagamento formaPagamentoClonada = new FormaPagamento();
			
			formaPagamentoClonada.indice = this.indice;
			formaPagamentoClonada.descricao = this.descricao;
			formaPagamentoClonada.flagTEF = this.flagTEF;
			formaPagamentoClonada.valorAcumulado = this.valorAcumulado;
			formaPagamentoClonada.valorUltimoCupom = this.valorUltimoCupom;

			return formaPagamentoClonada;
		}

		/// <summary>
		/// Converte uma info sobre forma de pagamento para string
		/// </summary>
		/// <returns>Retorna a forma de pagamento em formato string</returns>
		public override string ToString() 
		{
			// O tamanho total é 2 + 16 + 14 + 14 + 1 = 47 caracteres, igual à capacidade inicial.
			Validacao validador = new Validacao();
			
			StringBuilder parametros = new StringBuilder(47);

			//montando a string de parametros
            // Formatar com tamanho fixo para evitar IndexOutOfRange na chamada do método Substring() da classe EscritaEmDemaisPortas.
			parametros.AppendFormat(CultureInfo.CurrentCulture, "{0:00}", this.indice);
			// A largura 16 é mínima: descrições mais curtas recebem espaços à direita, e uma
			// descrição mais longa não é cortada e alarga a string.
			parametros.AppendFormat(CultureInfo.CurrentCulture, "{0,-16:G}", this.descricao);
			parametros.Append(validador.FormataValor(this.valorAcumulado, 14));
			parametros.Append(validador.FormataValor(this.valorUltimoCupom, 14));

			// O último caractere indica TEF: "1" faz TEF e "0" não faz.
			if (this.flagTEF)
				parametros.Append("1");
			else
				parametros.Append("0");		

			return parametros.ToString();
		}
		#endregion
		#region Membros acessadores

		/// <summary>
		/// Obtém a descrição da forma de pagamento.
		/// </summary>
		public string Descricao 
		{
		
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this, "Descricao", this.descricao);
				return this.descricao;
			}
		}

		/// <summary>
		/// Informa se esta forma de pagamento realiza TEF
		/// </summary>
		public bool FazTEF 
		{
		
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this, "FazTEF", this.flagTEF);
				return this.flagTEF;
			}
		}

		/// <summary>
		/// Obtém o índice desta forma de pagamento
		/// </summary>
		public int Indice 
		{
		
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this, "Indice", this.indice);
				return this.indice;
			}
		}

		/// <summary>
		/// Obtém o valor acumulado nesta forma de pagamento como acumulador de todos os cupons desde a última redução Z
		/// </summary>
		public decimal ValorAcumulado 
		{
		
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this, "ValorAcumulado", this.valorAcumulado);
				return this.valorAcumulado;
			}
		}

		/// <summary>
		/// Obtém o valor referente a esta forma de pagamento no último cupom fiscal finalizado
		/// </summary>
		public decimal ValorUltimoCupom 
		{
		
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this, "ValorUltimoCupom", this.valorUltimoCupom);
				return this.valorUltimoCupom;
			}
		}

		#endregion
	}
}
