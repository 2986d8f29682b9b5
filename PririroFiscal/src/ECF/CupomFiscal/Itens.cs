namespace Pririro.Fiscal.ECF.CupomFiscal
{
	using System; 
	using System.Collections; 
	
	/// <summary>
	/// Serializable so a sale's item list can be copied or stored along with the receipt that holds
	/// it.
	/// </summary>
	[Serializable]	
	public class Itens : IEnumerable, ICloneable
	{
		/// <summary>
		/// Internal constructor: only this assembly can create a collection and add items to it.
		/// </summary>
		internal Itens() 
		{
		}		
		
		/// <summary>
		/// Busca um item através do número sequencial dele.
		/// </summary>
		/// <param name="numeroSequencial">Número sequencial do item</param>
		/// <returns>O item correspondente caso ele exista. Caso não exista, retorno nulo</returns>
		public Item BuscarPorNumeroSequencial(int numeroSequencial) 
		{
			// Linear scan in insertion order; if two items share a number, the first one added is
			// returned.
			foreach(Item item in this) 
			{
				if(item.NumeroSequencial == numeroSequencial) 
				{
					return item;
				}
			}
			return null;
		}

		/// <summary>
		/// Retorna um novo objeto do tipo Itens, constituído de uma nova coleção de objetos Item
		/// clonados a partir dos itens deste objeto Itens.
		/// </summary>
		/// <returns>Coleção de itens com conteúdo igual ao desta coleção.</returns>
		public object Clone() 
		{
			// Deep copy: each Item is cloned, so changes to the copy never reach the original
			// items.
			Itens clone = new Itens();
			foreach(Item item in this) 
			{
				clone.Adicionar((Item)item.Clone());
			}
			return clone;
		}		
							

		public IEnumerator GetEnumerator() 
		{
			return this._itens.GetEnumerator();
		}

		internal	void	Adicionar(	Item	item	)
		{
			// The Queue keeps insertion order, so index 0 is the first item added and Count-1 the
			// last.
			this._itens.Enqueue( item );
			//Já que o array não é mais válido, pois incluímos um novo item, o seta
			//como inválido, obrigando na próxima leitura dos itens a converte-lo novamente.
			this.itensArray = null;
		}

		/// <summary>
		/// Retorna o último item que foi inserido na lista, sem remove-lo da lista.
		/// </summary>
		/// <returns>Ultimo Item</returns>
		internal	Item	Peek()
		{
			// On an empty list this reads index -1, which the indexer turns into null rather than
			// an exception.
			return this[this._itens.Count-1];
		}



		/// <summary>
		/// Retorna a quantidade de objetos do tipo Item da coleção.
		/// </summary>
		/// <value>Quantidade de itens da coleção</value>
		public	int	Count
		{
			get { return this._itens.Count; }
		}
		/// <summary>
		/// Retorna o objeto Item no índice determinado. Caso o índice seja inválido, retorna nulo.
		/// </summary>
		/// <value>Item localizado no índice especificado</value>
		public Item	this		[	int indice	]
		{			
			get
			{				
				// The queue is copied to an array only when it is read after a change, so repeated
				// indexed reads share one copy.
				try
				{
					if ( this.itensArray == null )
					{
						this.itensArray = this._itens.ToArray();
					}
					// A negative or too-large index raises IndexOutOfRangeException, which is
					// caught so the caller gets null.
					return (Item)this.itensArray[ indice ];
				}
				catch( IndexOutOfRangeException ) {}
				return null;
			}
		}
		
		
		private object[] itensArray;
		private	Queue	_itens	= new Queue( 4 );
	}
}
