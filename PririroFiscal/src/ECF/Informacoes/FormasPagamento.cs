/*
 * Turns the printer's payment-method table into a list of FormaPagamento entries and exposes it as
 * an enumerable, indexable and cloneable collection. Montar picks the reply layout by length:
 * exactly 620 bytes is read as the 20-slot layout, any other length as the 52-slot one, and slots
 * with empty descriptions are left out. Entries are stored as copies in a queue, and the indexer
 * reads a cached array snapshot that each addition discards.
 */
#region using
using System;
using Pririro.Util;
using System.Collections;
using System.Text;
#endregion

namespace Pririro.Fiscal.ECF.Informacoes
{
	public sealed class FormasPagamento : IEnumerable, ICloneable
	{
		#region Constantes internas

		private const byte FLAG_TEF = 0x55;

		private const int TAMANHO_RETORNO_CONVENIO_85 = 620;
		private const int NUMERO_FORMAS_CONVENIO_85 = 20;
		private const int NUMERO_FORMAS_CONVENIO_156 = 52;

		private const int OFFSET_ACUMULADO_CONVENIO_85 = 320;
		private const int OFFSET_ACUMULADO_CONVENIO_156 = 833;

		private const int OFFSET_FLAGTEF_CONVENIO_85 = 600;

		private const int OFFSET_ULTIMO_CUPOM_CONVENIO_85 = 460;
		private const int OFFSET_ULTIMO_CUPOM_CONVENIO_156 = 1353;

		#endregion

		#region Variáveis internas

		/// <summary>
		/// Holds copies, in slot order, of the methods that had a description.
		/// </summary>
		internal Queue formasPagamento;
		private object[] arrayFormasPagamento;

		#endregion 

		#region Métodos

		internal FormasPagamento()
		{
			formasPagamento = new Queue(5);
		}

		internal FormasPagamento(byte[] dados, int tamanhoDados) 
		{
			formasPagamento = new Queue(5);
			Montar(dados, tamanhoDados);
		}
		
		/// <summary>
		/// A clone is stored so later changes to the caller's object do not reach the collection;
		/// clearing the snapshot makes the indexer see the new entry.
		/// </summary>
		internal void AdicionarForma(FormaPagamento forma)
		{
			formasPagamento.Enqueue(forma.Clone());
			arrayFormasPagamento = null;
		}

		public object Clone()
		{
			FormasPagamento retorno = new FormasPagamento();
			foreach(FormaPagamento c in this)
			{
				retorno.AdicionarForma((FormaPagamento)c.Clone());
			}
			return retorno;
		}

		public IEnumerator GetEnumerator()
		{
			return formasPagamento.GetEnumerator();
		}

		private void Montar(byte[] dados, int tamanhoDados)
		{
			// A null array or a length other than tamanhoDados leaves the collection empty without
			// error.
			if(dados == null || dados.Length != tamanhoDados)
				return;

			int numeroFormas;
			int indice;
			if(tamanhoDados != TAMANHO_RETORNO_CONVENIO_85)
			{
				numeroFormas = NUMERO_FORMAS_CONVENIO_156;
				indice = 0;
				
				for(int i = 0; i < numeroFormas; i++)
				{
					byte[] descricaoForma = new byte[16];
					// In this layout descriptions start one byte in, so slot 2 reads bytes 33 to
					// 48.
					Array.Copy(dados, 1 + i * 16, descricaoForma, 0, 16);
					string descricao = Conversoes.ArrayToString(descricaoForma);
					
					if(descricao.Length > 0)
					{
						FormaPagamento formaPagamento = new FormaPagamento();
						formaPagamento.indice = i + 1;
						// Only the first slot is marked as non-TEF; the others are all marked TEF.
						formaPagamento.flagTEF = (i == 0) ? false : true;
						formaPagamento.descricao = descricao;
						byte[] valorAcumuladoForma = new byte[10];
						Array.Copy(dados, OFFSET_ACUMULADO_CONVENIO_156 + i * 10, valorAcumuladoForma, 0, valorAcumuladoForma.Length);
						// Example: slot 2 reads its accumulated total from bytes 853 to 862; a BCD
						// string ending in 1234500 divided by 10000 gives 123.45.
						formaPagamento.valorAcumulado = decimal.Parse(ParametroRetorno.BCDtoString(valorAcumuladoForma)) / 10000;
						Array.Copy(dados, OFFSET_ULTIMO_CUPOM_CONVENIO_156 + i * 10, valorAcumuladoForma, 0, valorAcumuladoForma.Length);
						formaPagamento.valorUltimoCupom = decimal.Parse(ParametroRetorno.BCDtoString(valorAcumuladoForma)) / 10000;

						AdicionarForma(formaPagamento);
						indice++;
					}
				}
					
			}
			else
			{
				numeroFormas = NUMERO_FORMAS_CONVENIO_85;
				indice = 0;
				
				for(int i = 0; i < numeroFormas; i++)
				{
					byte[] descricaoForma = new byte[16];
					// Descriptions are read at i * 16, the same slot number used by the flag
					// and totals.
					Array.Copy(dados, i * 16, descricaoForma, 0, 16);
					string descricao = Conversoes.ArrayToString(descricaoForma);
					
					if(descricao.Length > 0)
					{
						FormaPagamento formaPagamento = new FormaPagamento();
						// indice is the 1-based slot number, so after skipped empty slots it can
						// differ from the position used by the indexer.
						formaPagamento.indice = i + 1;
						// TEF is set only when the slot's byte at 600 + i equals 0x55.
						formaPagamento.flagTEF = (dados[OFFSET_FLAGTEF_CONVENIO_85 + i] == FLAG_TEF) ? true : false;
						formaPagamento.descricao = descricao;
						byte[] valorAcumuladoForma = new byte[7];
						Array.Copy(dados, OFFSET_ACUMULADO_CONVENIO_85 + i * 7, valorAcumuladoForma, 0, valorAcumuladoForma.Length);
						// Seven-byte totals with two decimals: a string ending in 12345 becomes
						// 123.45.
						formaPagamento.valorAcumulado = decimal.Parse(ParametroRetorno.BCDtoString(valorAcumuladoForma)) / 100;
						Array.Copy(dados, OFFSET_ULTIMO_CUPOM_CONVENIO_85 + i * 7, valorAcumuladoForma, 0, valorAcumuladoForma.Length);
						formaPagamento.valorUltimoCupom = decimal.Parse(ParametroRetorno.BCDtoString(valorAcumuladoForma)) / 100;

						AdicionarForma(formaPagamento);
						indice++;
					}
				}
			}
		}

		public override string ToString()
		{
			StringBuilder retorno = new StringBuilder(2444);
			foreach(FormaPagamento formaPagamento in this)
			{
				retorno.Append(formaPagamento);
			}  
			return retorno.ToString();
		}

		#endregion
	
		#region Propriedades

		public int Count
		{
			get
			{
				return formasPagamento.Count;
			}
		}
		public FormaPagamento this[int indice]
		{
			get
			{
				FormaPagamento pagamento = null;
				try
				{
					if (this.arrayFormasPagamento == null)
						this.arrayFormasPagamento = formasPagamento.ToArray();

					// Out-of-range positions, negative included, are caught and give null instead
					// of throwing.
					pagamento = (FormaPagamento)this.arrayFormasPagamento[indice];
				}
				catch(IndexOutOfRangeException)
				{}

				// Each read is logged, including null results.
				ImpressoraFiscal.Logger.LogProperty(this, "FormaPagamento", pagamento, null);
			
				return pagamento;			
			}
		}

		#endregion 
	}
}
