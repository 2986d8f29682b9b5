using System;
using System.Globalization;

namespace Pririro.Fiscal.ECF.CupomFiscal
{
	/// <summary>
	/// Classe representa um item extendido do cupom fiscal. Utilizado por impressoras fiscais com capacidade superior a 9 digitos.
	/// </summary>
	[Serializable]
	public class ItemExtendido: Item 
	{
		
		/// <summary>
		/// Constante de tamanho maximo a ser utilizado em cada valor unitario.
		/// </summary>
		public const short TAMANHO_VALOR_UNITARIO_EXTENDIDO = 9;

		/// <summary>
		/// Constante de tamanho máximo a ser utilizado em cada desconto (valor).
		/// </summary>
		public const short TAMANHO_DESCONTO_VALOR_EXTENDIDO = 10;

		/// <summary>
		/// Constante de tamanho máximo a ser utilizado em cada codigo.
		/// </summary>
		public const short TAMANHO_MAXIMO_CODIGO_EXTENDIDO = 48;
		
		/// <summary>
		/// Constante de tamanho máximo a ser utilizado em cada descrição.
		/// </summary>
		public const short TAMANHO_MAXIMO_DESCRICAO_EXTENDIDA = 200;
		
		/// <summary>
		/// Constante de tamanho máximo da descrição da unidade de medida.
		/// </summary>
		public const short TAMANHO_UNIDADE_MEDIDA = 2;

		protected string unidadeMedida;
		/// <summary>
		/// Clona o item indicado.
		/// </summary>
		/// <returns>Objeto clonado.</returns>
		public override object Clone()
		{
			ItemExtendido item = new ItemExtendido();
			this.Clone(item);
			item.unidadeMedida = unidadeMedida;
			return item;
		}

		/// <summary>
		/// Verifica se o codigo cumpre os requisitos de cada modelo.
		/// </summary>
		/// <returns></returns>
		protected override bool CodigoValido()
		{
			if (m_codigo.Length > TAMANHO_MAXIMO_CODIGO_EXTENDIDO)
				return false;

			return true;
		}

		/// <summary>
		/// Verifica se a descriao cumpre os requisitos de cada modelo.
		/// </summary>
		/// <returns></returns>
		protected override bool DescricaoValida()
		{
			if (m_descricao.Length > TAMANHO_MAXIMO_DESCRICAO_EXTENDIDA)
				return false;

			return true;
		}

		internal override void FormatarValores()
		{
			base.FormatarValores();

			// Quando eh um Item de Arredondamento eh utilizado o tamanho máximo de 8
			Validacao val = new Validacao(m_truncamento, (m_casasDecimaisDescontoAcrescimo == 3));

			// An undefined type with a nonzero surcharge is taken as a percentage of unit price
			// times quantity and turned into a value: 10 on 3 x 5.00 gives 1.50, and the type
			// becomes Valor so this runs only once.
			if (m_valorAcrescimo != 0 && m_tipoAcrescimo == TipoAcrescimoDesconto.Indefinido)
			{
				m_tipoAcrescimo = TipoAcrescimoDesconto.Valor;
				decimal valorAux = m_valorAcrescimo * val.FormataCasasDecimais(m_valorUnitario * m_quantidade)/100;
				m_valorAcrescimo = val.FormataCasasDecimais(valorAux);

				// The check compares the exact type name, so a renamed or moved
				// ItemArredondamento, or a subclass of it, gets the wider width.
				if(this.GetType().FullName.ToString() != "Pririro.Fiscal.ECF.CupomFiscal.ItemArredondamento")
					m_valorAcrescimoFormatado = val.FormataValor(m_valorAcrescimo, TAMANHO_DESCONTO_VALOR_EXTENDIDO);
				else
					m_valorAcrescimoFormatado = val.FormataValor(m_valorAcrescimo, 8);
			}

			// Same conversion as the surcharge: an undefined discount is a percentage of the item
			// total, stored as a value.
			if (m_valorDesconto != 0 && m_tipoDesconto == TipoAcrescimoDesconto.Indefinido)
			{
				m_tipoDesconto = TipoAcrescimoDesconto.Valor;
				decimal valorAux = m_valorDesconto * val.FormataCasasDecimais(m_valorUnitario * m_quantidade)/100;
				m_valorDesconto = val.FormataCasasDecimais(valorAux);

				if(this.GetType().FullName.ToString() != "Pririro.Fiscal.ECF.CupomFiscal.ItemArredondamento")
					m_valorDescontoFormatado = val.FormataValor(m_valorDesconto, TAMANHO_DESCONTO_VALOR_EXTENDIDO);
				else
					m_valorDescontoFormatado = val.FormataValor(m_valorDesconto, 8);
			}

		}

		/// <summary>
		/// Retorna valores do Item extendido para um String.
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			System.Text.StringBuilder item = new System.Text.StringBuilder(600);
			
			item.Append(base.ToString());
			item.AppendFormat(CultureInfo.CurrentCulture, "TipoAcrescimo={0}, ", m_tipoAcrescimo);
			item.AppendFormat(CultureInfo.CurrentCulture, "ValorAcrescimo={0}, ", m_valorAcrescimo);
			item.AppendFormat(CultureInfo.CurrentCulture, "UnidadeMedida={0}, ", unidadeMedida);

			return item.ToString();
		}
		
		/// <summary>
		/// Verifica se a unidade de Medida cumpre os requisitos de cada modelo.
		/// </summary>
		/// <returns></returns>		
		protected override bool UnidadeMedidaValida()
		{
			// A null unit of measure is accepted; only lengths over 2 characters fail.
			if (unidadeMedida != null && unidadeMedida.Length > TAMANHO_UNIDADE_MEDIDA)
				return false;
			
			return true;
		}

		/// <summary>
		/// Valida todos os valores utilizados no Item, esta funcao é chamada pelos métodos de venda (items completos).
		/// Não tem a necessidade de ser chamado explicitamente.
		/// </summary>
		/// <returns>Retorna o item com os atributos validados.</returns>
		public override ParametrosInvalidos Validar()
		{
			/*  if qt enviada for 2 convert pra 3 pois na ecf a qtde NAO PODE SER 2 casas decimais
			 */
			if (m_casasDecimais == 2)
				m_casasDecimais = 3;

			if (m_tipoQtde == TipoQuantidade.Indefinido)
				m_tipoQtde = TipoQuantidade.Fracionaria;

			return base.Validar ();
		}

		#region Property

		/// <summary>
		/// See base class.
		/// </summary>
		protected override short TamanhoMaximoValorUnitario
		{
			get
			{
				return TAMANHO_VALOR_UNITARIO_EXTENDIDO;
			}
		}

		/// <summary>
		/// See base class.
		/// </summary>
		protected override short TamanhoMaximoDescontoValor
		{
			get
			{
				return TAMANHO_DESCONTO_VALOR_EXTENDIDO;
			}
		}

		/// <summary>
		/// Representa o indicador de Tipo de Desconto do Item.
		/// </summary>
		/// <seealso cref="Pririro.Fiscal.ECF.TipoAcrescimoDesconto"/>
		public override TipoAcrescimoDesconto TipoAcrescimo
		{
			get
			{
				return m_tipoAcrescimo;
			}
			set
			{
				// Setters mark the item NaoValidado only on a real change, forcing revalidation
				// before printing.
				if(m_tipoAcrescimo != value)
				{
					m_tipoAcrescimo = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}
		
		/// <summary>
		/// Representa a unidade de medida utilizada no item.
		/// </summary>		
		public string UnidadeMedida
		{
			get
			{
				return unidadeMedida;	
			}
			set
			{
				if(unidadeMedida != value)
				{
					unidadeMedida = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}

		/// <summary>
		/// Representa o valor com acrescimo do item.
		/// </summary>		
		public override decimal ValorAcrescimo
		{
			get
			{
				return m_valorAcrescimo;
			}
			set
			{
				if(m_valorAcrescimo != value)
				{
					m_valorAcrescimo = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}
		#endregion

	}
}
