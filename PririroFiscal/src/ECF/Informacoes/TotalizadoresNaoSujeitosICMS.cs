using System;
using System.Collections;
using System.Text;

using Pririro.Fiscal.ECF;
using Pririro.Util;

namespace Pririro.Fiscal.ECF.Informacoes
{
	/// <summary>
	/// Classe que representa a lista de Totalizadores nao sujeitos ao ICMS de uma impressora.
	/// </summary>
	/// 
	/// <seealso cref="Pririro.Fiscal.ECF.ImpressoraFiscal.TotalizadoresNaoSujeitosICMS"/>
	public sealed class TotalizadoresNaoSujeitosICMS : IEnumerable
	{
		#region .:: Constantes ::.

		private const int NUMERO_TOTALIZADORES_CONVENIO_156  = 50;
		private const int NUMERO_TOTALIZADORES_CONVENIO_85  = 30;

		#endregion

		#region .:: Atributos ::.

		/// <summary>
		/// Cached snapshot of the queue for indexed reads; it is null until first indexed access
		/// and is reset to null whenever an item is added, so it never lags the queue.
		/// </summary>
		private object[] arrayTotalizadores;
		internal Queue totalizadores;

		#endregion

		#region .:: Propriedades ::.

		/// <summary>
		/// Obtem o total de Totalizadores Nao Sujeitos ao ICMS encontrados na Impressora.<br></br>
		/// Valor deste Count ‚ dependente da marca da impressora, modelo de bobina, ou retorno do comando Leitura X serial entre outros atributos.
		/// </summary>
		public int Count
		{
			get { return totalizadores.Count; }
		}

		/// <summary>
		/// Obtem um Totalizador Nao Sujeito ao ICMS na posi‡Æo indicada.
		/// </summary>
		/// <param name="indice">Indice do elemento na array de Totalizadores.<br></br>
		/// Indice est handosetado como base zero(data[0].)
		/// </param>
		/// <returns>Clone do objeto Totalizador na posi‡Æo indicada.</returns>
		public TotalizadorNaoSujeitoICMS this [int indice]
		{
			get
			{
				TotalizadorNaoSujeitoICMS ret = null;
				try
				{
					//verifica se ja eh necessario recriar a	Array
					if (arrayTotalizadores == null)
						arrayTotalizadores = totalizadores.ToArray();

					// Only IndexOutOfRangeException is swallowed, so an index outside 0..Count-1
					// returns null instead of throwing.
					ret = (TotalizadorNaoSujeitoICMS)arrayTotalizadores[indice];
				}
				catch(IndexOutOfRangeException)
				{}

				// The logged value is the same object held in the collection, not a copy.
				ImpressoraFiscal.Logger.LogProperty(this, "TotalizadorNaoSujeitoICMS", ret, null);
				return ret;
			}
		}

		#endregion

		#region .:: Construtores ::.

		internal TotalizadoresNaoSujeitosICMS()
		{
			totalizadores = new Queue(5);
		}

		internal TotalizadoresNaoSujeitosICMS(byte[] descricaoTotalizadores, byte[] valorAcumulado, byte[] contadoresTotalizadores, int numeroTotalizadores)
		{
			totalizadores = new Queue(5);
			this.Montar(descricaoTotalizadores, valorAcumulado, contadoresTotalizadores, numeroTotalizadores);
		}
		#endregion

		#region .:: Metodos ::.

		internal void AdicionarTotalizador(TotalizadorNaoSujeitoICMS totalizador)
		{
			// The collection keeps its own copy, so later changes to the caller's object do not
			// reach it.
			totalizadores.Enqueue(totalizador.Clone());
			arrayTotalizadores = null;
		}

		/// <summary>
		/// Retorna uma cópia deste objeto.
		/// </summary>
		/// <returns></returns>
		public object Clone()
		{
			TotalizadoresNaoSujeitosICMS totalizadores = new TotalizadoresNaoSujeitosICMS();
			
			foreach (TotalizadorNaoSujeitoICMS totalizador in this)
				totalizadores.AdicionarTotalizador((TotalizadorNaoSujeitoICMS)totalizador.Clone());

			return totalizadores;
		}

		/// <summary>
		/// Retorna um enumerador que pode ser usado para ler a lista atraves de um construtor foreach.
		/// </summary>
		/// <returns></returns>
		public IEnumerator GetEnumerator()
		{
			return totalizadores.GetEnumerator();
		}

		private void Montar(byte[] totalizadores)
		{
			int i = 0; //Ordem dos totalizadores usados na impressora

			//Cupom Fiscal BR
			for(int j = 0; j < NUMERO_TOTALIZADORES_CONVENIO_156; j++)
			{
				byte[] buffer = new byte[19];
				// Descricao
				Array.Copy(totalizadores, j * 31 + 12, buffer, 0, 19);
				String descricao = Conversoes.ArrayToString(buffer);
				// Empty description slots are skipped, but i still advances so indice keeps the
				// printer's slot position (slot 5 gives indice 6 even if earlier slots are empty).
				if(descricao.Length > 0)
				{
					TotalizadorNaoSujeitoICMS total = new TotalizadorNaoSujeitoICMS();
					total.indice = i + 1;
					total.descricao = descricao;
					// Valor
					buffer = new byte[10];
					Array.Copy(totalizadores, j * 31 + 2, buffer, 0, 10);
					total.valorAcumulado = Decimal.Parse(ParametroRetorno.BCDtoString(buffer)); 
					// The value carries four implied decimals: BCD digits 0000000000000012345000
					// parse to 12345000, giving 1234.5.
					total.valorAcumulado = total.valorAcumulado / 10000;
					// Contador
					buffer = new byte[2];
					Array.Copy(totalizadores, j * 31 + 0, buffer, 0, 2);
					total.contador = Int32.Parse(ParametroRetorno.BCDtoString(buffer)); 

					//Adiciona a lista
					AdicionarTotalizador(total);
				}
				i++;
			}
		}

		private void Montar(byte[] totalizadores, byte[] qtdUsada)
		{
			int i = 0; //Ordem dos totalizadores usados na impressora

			//Cupom Fiscal BR
			for(int j = 0; j < NUMERO_TOTALIZADORES_CONVENIO_85; j++)
			{
				byte[] buffer = new byte[19];
				// Descricao
				Array.Copy(totalizadores, j * 19, buffer, 0, 19);
				String descricao = Conversoes.ArrayToString(buffer);
				if(descricao.Length > 0)
				{
					TotalizadorNaoSujeitoICMS total = new TotalizadorNaoSujeitoICMS();
					total.indice = i + 1;
					total.descricao = descricao;
					// Valor
					buffer = new byte[7];
					// Values sit after the 30 descriptions of 19 bytes (30 * 19 = 570), 7 BCD
					// bytes each with two implied decimals.
					Array.Copy(totalizadores, j * 7 + 570, buffer, 0, 7);
					total.valorAcumulado = Decimal.Parse(ParametroRetorno.BCDtoString(buffer)); 
					total.valorAcumulado = total.valorAcumulado / 100;
					// Contador
					buffer = new byte[2];
					Array.Copy(qtdUsada, j * 2, buffer, 0, 2);
					total.contador = Int32.Parse(ParametroRetorno.BCDtoString(buffer)); 

					//Adiciona a lista
					AdicionarTotalizador(total);
				}
				i++;
			}
		}

		private void Montar(byte[] totalizadores, byte[] qtdUsada, int numeroTotalizadores)
		{
			int i = 0; //Ordem dos totalizadores usados na impressora

			//Cupom Fiscal BR
			for(int j = 0; j < numeroTotalizadores; j++)
			{
				byte[] buffer = new byte[19];
				// Descricao
				Array.Copy(totalizadores, j * 19, buffer, 0, 19);
				String descricao = Conversoes.ArrayToString(buffer);
				if(descricao.Length > 0)
				{
					TotalizadorNaoSujeitoICMS total = new TotalizadorNaoSujeitoICMS();
					total.indice = i + 1;
					total.descricao = descricao;
					// Valor
					buffer = new byte[7];
					// The value block always starts at byte 570, whatever numeroTotalizadores is.
					Array.Copy(totalizadores, j * 7 + 570, buffer, 0, 7);
					total.valorAcumulado = Decimal.Parse(ParametroRetorno.BCDtoString(buffer)); 
					total.valorAcumulado = total.valorAcumulado / 100;
					// Contador
					buffer = new byte[2];
					Array.Copy(qtdUsada, j * 2, buffer, 0, 2);
					total.contador = Int32.Parse(ParametroRetorno.BCDtoString(buffer)); 

					//Adiciona a lista
					AdicionarTotalizador(total);
				}
				i++;
			}
		}

		private void Montar(byte[] descricaoTotalizadores, byte[] valorAcumulado, byte[] contadoresTotalizadores, int numeroTotalizadores)
		{
			int i = 0; //Ordem dos totalizadores usados na impressora

			//Cupom Fiscal BR
			for(int j = 0; j < numeroTotalizadores; j++)
			{
				byte[] buffer = new byte[19];
				// Descricao
				Array.Copy(descricaoTotalizadores, j * 19, buffer, 0, 19);
				String descricao = Conversoes.ArrayToString(buffer);
				if(descricao.Length > 0)
				{
					TotalizadorNaoSujeitoICMS total = new TotalizadorNaoSujeitoICMS();
					total.indice = i + 1;
					total.descricao = descricao;
					// Valor
					buffer = new byte[7];
					Array.Copy(valorAcumulado, j * 7, buffer, 0, 7);
					total.valorAcumulado = Decimal.Parse(ParametroRetorno.BCDtoString(buffer)); 
					// Only the 50-totalizer layout uses four implied decimals; any other count
					// uses two.
					if (numeroTotalizadores == NUMERO_TOTALIZADORES_CONVENIO_156)
						total.valorAcumulado = total.valorAcumulado/10000;
					else
						total.valorAcumulado = total.valorAcumulado / 100;
					// Contador
					buffer = new byte[2];
					Array.Copy(contadoresTotalizadores, j * 2, buffer, 0, 2);
					
					// Here the counter is a little-endian binary value, not BCD: bytes 0x10 0x01
					// give 16 + 256 = 272.
					total.contador = buffer[0] + buffer[1] * 256; 

					//Adiciona a lista
					AdicionarTotalizador(total);
				}
				i++;
			}
		}

		/// <summary>
		/// Obtem a lista de Totalizadores.
		/// </summary>
		/// <returns>String que representa o objeto.</returns>
		public override string ToString()
		{
			// Capacity is an initial size only; the builder grows if the totals are longer.
			StringBuilder ret = new StringBuilder(1950);
			
			foreach(TotalizadorNaoSujeitoICMS total in this)
				ret.Append(total.ToString());

			return ret.ToString();
		}

		#endregion
	}
}
