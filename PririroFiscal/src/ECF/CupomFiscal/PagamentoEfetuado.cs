using System;

namespace Pririro.Fiscal.ECF.CupomFiscal
{
	/// <summary>
	/// Classe para o pagamento efetuado no cupom. Assim o consumidor pode finalizar o cupom como quiser.<br></br>
	/// Caso a forma de pagamento seja dinheiro (Index 02), pode informar além do valor, quantas parcelas, e quantos vinculados.
	/// </summary>
	[Serializable]
	public class PagamentoEfetuado : ICloneable
	{
		#region Membros de Dados

		//Nome da forma de pagamento.
		internal string descricao = "";
		//Número de parcelas no pagamento. Esta opção é apenas para pagamento em dinheiro (Index 02).
		internal int parcelas = 0;
		/// <summary>
		/// Valor a ser descontado na forma de pagamento
		/// </summary>
		internal decimal valor = 0;
		/// <summary>
		/// Número de comprovantes de crédito ou débito não-fiscais que podem se vincular ha este pagamento.
		/// </summary>
		internal int vinculadosPermitidos = 0;

		#endregion
		#region Construtores

		/// <summary>
		/// Construtor que evita a criação de instâncias da classe fora da assembly.
		/// </summary>
		internal PagamentoEfetuado()
		{
		}

		#endregion
		#region Métodos
	
		/// <summary>
		/// Clona a classe atual.
		/// </summary>
		/// <returns></returns>
		public object Clone()
		{
			PagamentoEfetuado clone = new PagamentoEfetuado();
			clone.descricao = this.descricao;
			clone.parcelas = this.parcelas;
			clone.valor = this.valor;
			clone.vinculadosPermitidos = this.vinculadosPermitidos;

			return clone;
		}
		#endregion
		#region Membros Acessadores
	
		/// <summary>
		/// Obtém a descrição da forma de pagamento.
		/// </summary>
		public string Descricao 
		{
			get { return this.descricao; }
		}

		/// <summary>
		/// Obtém o número de parcelas em dinheiro.
		/// </summary>
		public int Parcelas { get { return this.parcelas; } }

		/// <summary>
		/// Obtém o valor que foi pago nesta forma de pagamento.
		/// </summary>
		public decimal Valor { get { return this.valor; } }

		/// <summary>
		/// Obtém o número de comprovantes de crédito ou débito não-fiscais que podem se vincular na forma de pagamento.
		/// </summary>
		public int VinculadosPermitidos { get { return this.vinculadosPermitidos; } }
		#endregion
	}
}
