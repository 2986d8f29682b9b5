using System;
using System.Collections;
using System.Text;

using Pririro.Fiscal.ECF;
using Pririro.Util;

namespace Pririro.Fiscal.ECF.Informacoes
{
	/// <summary>
	/// Enumerador para os relatórios gerenciais
	/// </summary>
	public sealed class RelatoriosGerenciais : IEnumerable
	{
		#region Constantes
		/// <summary>
		/// The printer reply holds 30 fixed records of 19 bytes: 2 bytes of BCD counter followed by
		/// a 17-byte description (30 × 19 = 570).
		/// </summary>
		private const int NUMERO_RELATORIOS_GERENCIAIS = 30;
		/// <summary>
		/// Replies of any other length are ignored and leave the collection empty.
		/// </summary>
		internal const int TAMANHO_RESPOSTA_IMPRESSORA = 570;
		#endregion
	
		#region Variáveis
		private object[] arrayRelatoriosGerenciais;
		internal Queue relatoriosGerenciais;
		#endregion
	
		#region Construtor
		/// <summary>
		/// Construtor interno
		/// </summary>
		internal RelatoriosGerenciais()
		{
			this.relatoriosGerenciais = new Queue(5);
		}
	
		/// <summary>
		/// Construtor interno passando os dados da impressora
		/// </summary>
		/// <param name="dados"></param>
		internal RelatoriosGerenciais(byte[] dados)
		{
			this.relatoriosGerenciais = new Queue(5);
			this.Montar(dados);
		}
		#endregion

		#region Métodos Internos
		/// <summary>
		/// Adiciona o relatório gerencial à fila
		/// </summary>
		/// <param name="relatorioGerencial"></param>
		internal void AdicionarGerencial(RelatorioGerencial relatorioGerencial)
		{
			this.relatoriosGerenciais.Enqueue(relatorioGerencial.Clone());
			// Drops the cached array so the indexer rebuilds it with the new item.
			this.arrayRelatoriosGerenciais = null;
		}
		#endregion
	
		#region Métodos Públicos
		/// <summary>
		/// Clona um objeto com as mesmas propriedades e valores
		/// </summary>
		/// <returns>Retorna um objeto com as mesmas propriedades e valores.</returns>
		public Object Clone()
		{
			RelatoriosGerenciais relatoriosGerenciais = new RelatoriosGerenciais();
			foreach(RelatorioGerencial relatorioGerencial in this)
			{
				relatoriosGerenciais.AdicionarGerencial((RelatorioGerencial) relatorioGerencial.Clone());
			}
			return relatoriosGerenciais;
		}
	
		/// <summary>
		/// Retorna um enumerador para os relatórios gerenciais.
		/// </summary>
		/// <returns>Retorna um enumerador para os relatórios gerenciais.</returns>
		public IEnumerator GetEnumerator()
		{
			return relatoriosGerenciais.GetEnumerator();
		}
	
		private void Montar(byte[] dados)
		{
			if (dados != null && dados.Length == TAMANHO_RESPOSTA_IMPRESSORA)
			{
				//Variável auxiliar para manter o indice do relatorio gerencial
				int indice = 0;
				for (int i = 0; i < NUMERO_RELATORIOS_GERENCIAIS; i++)
				{
					byte[] auxiliar = new byte[17];
					// Record i starts at i × 19; the description begins 2 bytes in, e.g. record 3
					// covers bytes 57–75 and its text 59–75.
					Array.Copy(dados, (i * 19) + 2, auxiliar, 0, 17);
					string relatorio = Conversoes.ArrayToString(auxiliar);
		
					//Só adiciona se o relatorio for preenchido
					if (relatorio.Length > 0)
					{
						RelatorioGerencial relatorioGerencial = new RelatorioGerencial();
						// The index is the slot position plus one, counted over empty slots too,
						// so indices can skip numbers (for example 1, 2, 5).
						relatorioGerencial.indice = indice + 1;
						relatorioGerencial.descricao = relatorio;

						byte[] auxiliar2 = new byte[2];
						Array.Copy(dados, (i * 19), auxiliar2, 0, auxiliar2.Length);
						// The 2 BCD bytes become a decimal string, e.g. bytes 0x01 0x23 give
						// "0123", which parses to 123.
						relatorioGerencial.contador = int.Parse(ParametroRetorno.BCDtoString(auxiliar2));
	
						this.AdicionarGerencial(relatorioGerencial);
					}
					// Incremented for every slot, filled or not, so each report keeps its printer
					// slot number.
					indice += 1;
				}//for
			}//if
		}
	
		/// <summary>
		/// String dos relatórios gerenciais
		/// </summary>
		/// <returns></returns>
		public override string ToString()
		{
			StringBuilder texto = new StringBuilder(750);
			foreach(RelatorioGerencial relatorioGerencial in this)
			{
				texto.Append(relatorioGerencial.ToString());
			}
			return texto.ToString();
		}
		#endregion

		#region Propriedades Públicas
		/// <summary>
		/// Número de itens no Enumerador
		/// </summary>
		/// <returns>Número de relatórios gerenciais existentes no Enumerador</returns>
		public int Count
		{
			get
			{
				return this.relatoriosGerenciais.Count;
			}
		}
	
		/// <summary>
		/// Acessor Default de um RelatorioGerencial no Enumerador.
		/// </summary>
		public RelatorioGerencial this[int indice]
		{
			get
			{
				RelatorioGerencial relatorioGerencial = null;
				try
				{
                    if (this.arrayRelatoriosGerenciais == null)
                    {
                        // The queue cannot be indexed, so a snapshot array is built lazily and
                        // reused until the next addition.
                        this.arrayRelatoriosGerenciais = this.relatoriosGerenciais.ToArray();
                    }
					relatorioGerencial = (RelatorioGerencial) this.arrayRelatoriosGerenciais[indice];
				}
				catch(IndexOutOfRangeException){}
				
				ImpressoraFiscal.Logger.LogProperty(this, "RelatorioGerencial", relatorioGerencial, null);
	
				return relatorioGerencial;
			}
                     }
		#endregion
	}
}
