using System;
using System.Collections;

namespace Pririro.Fiscal.ECF.CupomFiscal
{
	/// <summary>
	/// Enumerador para os parametros inválidos
	/// </summary>
	public sealed class ParametrosInvalidos: IEnumerable
	{
		#region Variáveis
		/// <summary>
		/// Invalid parameters are kept in the order they were added; duplicates are not filtered.
		/// </summary>
		internal ArrayList parametrosInvalidos = new ArrayList(2);
		#endregion

		#region Construtor
		/// <summary>
		/// Construtor interno
		/// </summary>
		internal ParametrosInvalidos()
		{
		}
		#endregion

		#region Métodos Internos
		/// <summary>
		/// Adiciona o parametro inválido ao ArrayList
		/// </summary>
		/// <param name="parametro"></param>
		internal void Adiciona(ParametroInvalido parametro)
		{
			this.parametrosInvalidos.Add(parametro);
		}
		#endregion
  
		#region Métodos Públicos
		/// <summary>
		/// Retorna um enumerador para os parametros inválidos.
		/// </summary>
		/// <returns>Retorna um enumerador para os parametros inválidos.</returns>
		public IEnumerator GetEnumerator()
		{
			return parametrosInvalidos.GetEnumerator();
		}
		#endregion

		#region Propriedades Públicas
		/// <summary>
		/// Número de itens no Enumerador
		/// </summary>
		/// <returns>Número de parametros inválidos existentes no Enumerador</returns>
		public int Count
		{
			get
			{
				return this.parametrosInvalidos.Count;
			}
		}

		/// <summary>
		/// Acessor Default de um ParametroInvalido no Enumerador.
		/// </summary>
		public ParametroInvalido this[int index]
		{
			get
			{
				try
				{
					return (ParametroInvalido) parametrosInvalidos[index];
				}
				catch(ArgumentOutOfRangeException){}
				return null;
			}
		}
		#endregion
	}
}
