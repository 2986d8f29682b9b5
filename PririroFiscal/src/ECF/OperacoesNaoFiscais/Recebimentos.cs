namespace Pririro.Fiscal.ECF.OperacoesNaoFiscais
{
	using System;
	using System.Collections;

	/// <summary>
	/// Class <c>Recebimentos</c>.
	/// Lista de todos os Recebimentos do ECF, com os métodos que implementam as funcionalidades referentes aos Recebimentos não fiscais.
	/// </summary>
    [Serializable]
    public class Recebimentos : IEnumerable, System.ICloneable
	{
		#region Constructors and Destructors

		#endregion

		#region Properties

		/// <summary>
		/// Retorna todos os recebimentos cadastrados na impressora.
		/// </summary>
		public Recebimento this[int indice]
		{
			get
			{
				// An index outside the range throws ArgumentOutOfRangeException from ArrayList,
				// and the cast throws InvalidCastException if a non-Recebimento was stored.
				return (Recebimento)this.listaRecebimentos[indice];
			}
		}

		#endregion

		#region Public Properties

		/// <summary>Número de recebimentos válidos "Registrados".</summary>
		public int Count
		{
			get
			{
				// Count includes every entry, not just the ones with status Registrado, despite
				// the property's summary.
				return this.listaRecebimentos.Count;
			}
		}

		/// <summary>Subtotal atual dos recebimentos "Registrados"</summary>
		public decimal SubTotal
		{
			get
			{
				decimal subTotal = 0;

				foreach (Recebimento recebimento in this.listaRecebimentos)
				{
					// status is tested as bit flags, so a receipt carrying Registrado together
					// with other flags still counts. For example, values of 10.00 and 5.50
					// registered with 3.00 unregistered give 15.50.
					if ((recebimento.status & Recebimento.RecebimentoStatus.Registrado) != 0)
					{
						subTotal += recebimento.ValorTotal;
					}
				}
				return subTotal;
			}
		}

		#endregion

		#region Public Members

		/// <summary>Adiciona um Recebimento a lista de Recebimentos do PAF
		/// <para>O elemento vai no fim da lista Chamada de Sistema.</para></summary>
		/// <param name='recebimento'>Recebimento que será adicionado na lista de recebimentos do PAF.</param>
		public int Adicionar(Recebimento recebimento)
		{
			// This returns the new entry's position in the list; duplicates and null are accepted
			// without any check.
			return this.listaRecebimentos.Add(recebimento);
		}

		/// <summary>
		/// Faz a busca atraves do número de Sequência que identifica o Recebimento na ECF.
		/// </summary>
		/// <param name="NumeroSequencial">Número de sequência do Recebimento na ECF.</param>
		/// <returns>Retorna o Recebimento identificado pelo número de sequência.</returns>
		public Recebimento BuscarPorNumeroSequencial(int NumeroSequencial)
		{
			// When sequence numbers repeat, the first match wins, and null is returned if none
			// matches.
			int index = this.getIndex(NumeroSequencial);
			if (index != -1)
				return this[index];
			return null;
		}
		/// <summary>
		/// Método para limpar a lista de Recebimentos da ECF.
		/// </summary>
		public void Clear()
		{
			// A new list replaces the old one, so an enumerator taken before Clear keeps walking
			// the old items.
			this.listaRecebimentos = new ArrayList();
		}

		/// <summary>
		/// Realiza os métodos Clone da lista de Recebimentos da ECF.
		/// </summary>
		/// <returns>Um objeto do tipo Object.</returns>
        public object Clone()
        {
            Recebimentos listaClone = new Recebimentos();

            foreach (Recebimento recebimento in this)
            {
                // Each item is cloned, so the copy shares no Recebimento instances with the
                // source.
                listaClone.Adicionar((Recebimento)recebimento.Clone());
            }

            return listaClone;
        }

		/// <summary>
		/// Conta os recebimentos que têm o status de entrada na lista de recebimentos da ECF.
		/// </summary>
		/// <param name="status">Status do Recebimento (Registrado, Comprovante não processado).</param>
		/// <returns>Retorna a quantidade de Recebimentos contabilizados na lista.</returns>
		public int ContadorStatus(Recebimento.RecebimentoStatus status)
		{
			int contador = 0;

			foreach (Recebimento recebimento in this.listaRecebimentos)
			{
				// Passing several flags combined counts items that have any one of them, and
				// passing 0 always counts zero.
				if ((recebimento.status & status) != 0)
					contador++;
			}

			return contador;
		}
		/// <summary>
		/// Método GetEnumerator da lista de Recebimentos da ECF.
		/// </summary>
		/// <returns>retorna uma coleção que implementa IEnumerator.</returns>
		public IEnumerator GetEnumerator()
		{
			return this.listaRecebimentos.GetEnumerator();
		}

		/// <summary>
		/// Método privado para faze buscas na lista de recebimentos.
		/// </summary>
		private int getIndex(int NumeroSequencial)
		{
			for (int i = 0; i < this.listaRecebimentos.Count; i++)
				if (((Recebimento)this.listaRecebimentos[i]).numeroSeq == NumeroSequencial)
					return i;
			return -1;
		}

		/// <summary>
		/// Método para remover um elemento da lista de Recebimentos.
		/// </summary>
		/// <param name="indice">Indice do elemento a ser removido.</param>
		public void Remover(int indice)
		{
			this.listaRecebimentos.RemoveAt(indice);
		}

		/// <summary>
		/// Método que cria um array de objetos com os elementos da lista de Recebimentos.
		/// </summary>
		/// <returns>Retorna um objeto do tipo Object.</returns>
		public object[] ToArray()
		{
			return this.listaRecebimentos.ToArray();
		}

		#endregion

		#region Private Members

		/// <summary>Coleção de itens do tipo Recebimento</summary>
		private ArrayList listaRecebimentos = new ArrayList();

		/// <summary>
		/// Construtor da lista de Recebimentos.
		/// </summary>
		public Recebimentos()
		{
		}
		#endregion
	}
}
