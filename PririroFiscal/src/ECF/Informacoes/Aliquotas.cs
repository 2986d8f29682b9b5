using System;
using System.Collections;
using System.Text;

namespace Pririro.Fiscal.ECF.Informacoes
{
	/// <summary>Representa as alíquotas da impressora</summary>
	public sealed class Aliquotas : IEnumerable
	{
		/// <summary>TAMANHO_RESPOSTA_IMPRESSORA armazena o tamanho máximo da resposta da impressora em bytes</summary>
		internal const int TAMANHO_RESPOSTA_IMPRESSORA = 33;

		/// <summary>aliquotas instancia um objeto da classe Queue. Armazena as aliquotas da impressora nesta fila.</summary>
		internal Queue aliquotas;

		private object[] arrayAliquotas;

		internal Aliquotas()
		{
			aliquotas = new Queue(5);
		}

		/// <summary>Construtor que inicializa a filas de aliquotas </summary>
		/// <param name="aliquotas">Array de byte com as aliquotas</param>
		/// <param name="valorAcumuladoAliquotas">Array de byte com os valores acumulados da aliquota</param>
		/// <param name="flagIss">Array de byte com as flags das aliquotas cadastradas como ISS</param>
		internal Aliquotas(byte[] aliquotas, byte[] valorAcumuladoAliquotas, byte[] flagIss)
		{
			this.aliquotas = new Queue(5);
			Montar(aliquotas, ValorAcumuladoAliquotas(valorAcumuladoAliquotas), flagIss);
		}

		//
		// Summary:
		//     Construtor que inicializa a filas de alíquotas
		//
		// Parameters:
		//   aliquotas:
		//     Array de byte com as aliquotas.
		//
		//   valorAcumuladoAliquotas:
		//     Array decimal com os valores acumulados da aliquota.
		//
		//   flagIss:
		//     Array de bytes com as flags das aliquotas cadastradas como ISS.
		internal Aliquotas(byte[] aliquotas, decimal[] valorAcumuladoAliquotas, byte[] flagIss)
		{
			this.aliquotas = new Queue(5);
			Montar(aliquotas, valorAcumuladoAliquotas, flagIss);
		}

		//
		// Summary:
		//     Adiciona uma alíquota.
		//
		// Parameters:
		//   aliquota:
		//     Alíquota a ser adicionada.
		internal void AdicionarAliquota(Aliquota aliquota)
		{
			// A clone is stored, so later changes to the caller's object do not reach the queue.
			// The cached array is cleared so the indexer rebuilds it.
			aliquotas.Enqueue(aliquota.Clone());
			arrayAliquotas = null;
		}

		//
		// Summary:
		//     Realiza uma cópia deste objeto.
		//
		// Returns:
		//     Cópia deste objeto.
		public object Clone()
		{
			Aliquotas aliquotas = new Aliquotas();
			foreach (Aliquota item in this)
			{
				aliquotas.AdicionarAliquota((Aliquota)item.Clone());
			}
			return aliquotas;
		}

		//
		// Summary:
		//     Retorna um enumerador para a navegar pelas as alíquotas.
		//
		// Returns:
		//     Um enumerador que navega pelas alíquotas.
		public IEnumerator GetEnumerator()
		{
			return aliquotas.GetEnumerator();
		}

		private void Montar(byte[] aliquotas, decimal[] valorAcumuladoAliquotas, byte[] flagIss)
		{
			// Anything other than a 33-byte response leaves the queue empty: one count byte
			// followed by 16 rates of 2 bytes each.
			if (aliquotas != null && aliquotas.Length == TAMANHO_RESPOSTA_IMPRESSORA)
			{
				int quantidade = aliquotas[0];
				int posicao = 0;
				int byteFlag = 0;
				int bitFlag = 0;
				int indice = 0;
				while (posicao < quantidade)
				{
					Aliquota aliquota = new Aliquota();
					// Indexes start at 1 and follow the order of the rates in the response.
					aliquota.indice = ++indice;
					byte[] dado = new byte[2];
					Array.Copy(aliquotas, posicao * 2 + 1, dado, 0, 2);
					// Each rate is 4 BCD digits with two decimals. For example, bytes that give
					// "1800" become 18.00.
					aliquota.valor = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
					aliquota.valorAcumulado = valorAcumuladoAliquotas[posicao];
					// The ISS flags are one bit per rate, starting from the high bit. Rates 1 to 8
					// use flagIss[0] and rates 9 to 16 use flagIss[1].
					if (posicao == 8)
					{
						byteFlag = 1;
						bitFlag = 0;
					}
					if ((flagIss[byteFlag] & (128 >> bitFlag++)) != 0)
					{
						aliquota.tipo = Aliquota.TipoAliquota.ISS;
					}
					else
					{
						aliquota.tipo = Aliquota.TipoAliquota.ICMS;
					}
					AdicionarAliquota(aliquota);
					posicao++;
				}
			}
		}

		//
		// Summary:
		//     Returna uma representação deste objeto para impressão.
		//
		// Returns:
		//     Representação deste objeto para impressão, com "Tamanho Fixo" igual a 384
		public override string ToString()
		{
			StringBuilder stringBuilder = new StringBuilder(384);
			foreach (Aliquota item in this)
			{
				stringBuilder.Append(item.ToString());
			}
			return stringBuilder.ToString();
		}

		private decimal[] ValorAcumuladoAliquotas(byte[] valorAcumuladoAliquotas)
		{
			// Expects 16 BCD fields of 7 bytes each, at least 112 bytes. A shorter array makes
			// Array.Copy throw.
			decimal[] valores = new decimal[16];
			byte[] dado = new byte[7];
			for (int i = 0; i < 16; i++)
			{
				Array.Copy(valorAcumuladoAliquotas, i * 7, dado, 0, 7);
				valores[i] = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
			}
			return valores;
		}

		/// <summary>Retorna o número de alíquotas cadastradas na impressora</summary>
		public int Count
		{
			get
			{
				return aliquotas.Count;
			}
		}

		/// <summary>Retorna a Aliquota cadastrada na posição indice do protocolo</summary>
		/// <param name="indice">Índice da Aliquota.</param>
		public Aliquota this[int indice]
		{
			get
			{
				Aliquota aliquota = null;
				try
				{
					if (arrayAliquotas == null)
					{
						arrayAliquotas = aliquotas.ToArray();
					}
					// The index starts at zero, unlike Aliquota.indice. An index out of range
					// returns null instead of throwing.
					aliquota = (Aliquota)arrayAliquotas[indice];
				}
				catch (IndexOutOfRangeException)
				{
				}
				Logger.LogProperty(this, "Aliquota", aliquota);
				return aliquota;
			}
		}
	}
}
