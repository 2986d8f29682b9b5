using System;
using System.Data;

using Pririro.Fiscal.ECF.CupomFiscal;

namespace Pririro.Fiscal.GerenciamentoDados
{
	/// <summary>
	/// Objeto relacionado a tabela item no Banco de Dados do Gerenciador de Dados.
	/// </summary>
	[Serializable]
	internal class DBItem
	{
		#region Membros de Campos private

		/// <summary>
		/// instancia do Gerenciador de Dados.
		/// </summary>
		[NonSerialized] private GerenciadorDados gerenciador;
		/// <summary>
		/// Código de Barras do Produto.
		/// </summary>
		private string codigoBarras;
        /// <summary>
        /// Não é serializado. Depois de desserializar, é preciso religar o item por SetarCupom
        /// antes de chamar InsertItem.
        /// </summary>
        [NonSerialized] private DBCupom cupomManager;
		private DBProduto produtoManager;
		/// <summary>
		/// Quantidade na venda do produto.
		/// </summary>
		private decimal quantidade;
		/// <summary>
		/// Número de Sequência do produto no cupom.
		/// </summary>
		private int numeroSequencial;
		/// <summary>
		/// Valor Unitário do produto.
		/// </summary>
		private decimal valorUnitario;
		/// <summary>
		/// Total de Desconto do produto.
		/// </summary>
		private decimal desconto;
		/// <summary>
		/// Total de Acréscimo do produto.
		/// </summary>
		private decimal acrescimo;
		/// <summary>
		/// Rateio sobre o valor total do cupom fiscal
		/// </summary>
		private decimal totalRateio;
		/// <summary>
		/// Valor da aliquota do produto.
		/// </summary>
		private decimal aliquota;
		/// <summary>
		/// Tipo da Aliquota: ICMS (I), ISS (S) ou Não Incidência (N)
		/// </summary>
		private string tipoAliquota;
		/// <summary>
		/// Item cancelado ou registrado
		/// </summary>
		private string status;

		#endregion
		#region Construtores internos

        /// <summary>
        /// Cria os dados do <see cref="DBItem"/>.
        /// </summary>
        /// <param name="gerenciador">Gerenciador de dados.</param>
        /// <param name="cupomManager">O cupom na qual este item pertence.</param>
        /// <param name="produtoManager">Produto que describe este item.</param>
        /// <param name="item">O item.</param>
		internal DBItem(GerenciadorDados gerenciador, DBCupom cupomManager, DBProduto produtoManager, Item item)
		{
			this.gerenciador = gerenciador;
			this.cupomManager = cupomManager;
			this.produtoManager = produtoManager;
			this.codigoBarras = item.Codigo;
			this.quantidade = item.Quantidade;
			this.numeroSequencial = item.NumeroSequencial;
			this.valorUnitario = item.ValorUnitario;
			this.desconto = item.TotalDescontado;
			this.acrescimo = item.TotalAcrescido;
			this.totalRateio = item.TotalRateio;
			this.aliquota = item.PercentualAliquota;
			this.tipoAliquota = item.TipoAliquota;
			// Status gravado no banco: "CO" para item registrado e "CA" para cancelado.
			if (item.Status.Registrado)
				this.status = "CO";
			else
				this.status = "CA";
		}
		#endregion
		#region Métodos

		/// <summary>
		/// Insere os dados do item.
		/// </summary>
		public void InsertItem() 
		{
			// Sem um comando preparado, o INSERT é montado como texto. Os números são formatados
			// com CulturaInfo, cujo separador decimal precisa ser aceito pelo banco.
			if (gerenciador.ItemCommand == null) 
			{
                // Gerencia o Item sem comandos.
				using (IDbCommand command = gerenciador.Conexao.CreateCommand())
				{
				command.CommandType = CommandType.Text;

                // Quando GerenciaRelatorio é true, a coluna total_rateio entra junto. Os dois
                // ramos do comando preparado precisam seguir essa mesma regra.
                if (gerenciador.GerenciaRelatorio)
                {
					command.CommandText =
						"INSERT INTO item(cod_cupom, cod_produto, numero_sequencial, quantidade, valor_unitario, acrescimo, desconto, valor_aliquota, tipo_aliquota, status,total_rateio) " + 
						string.Format(
						"VALUES({0},{1},{2},{3},{4},{5},{6},{7},'{8}','{9}',{10})",
						this.cupomManager.IDCupom,
						this.produtoManager.IDProduto,
						this.numeroSequencial,
						this.quantidade.ToString(gerenciador.CulturaInfo),
						this.valorUnitario.ToString(gerenciador.CulturaInfo),
						this.acrescimo.ToString(gerenciador.CulturaInfo),
						this.desconto.ToString(gerenciador.CulturaInfo),
						this.aliquota.ToString(gerenciador.CulturaInfo),
						EscaparTexto(this.tipoAliquota),
						this.status,
						this.totalRateio.ToString(gerenciador.CulturaInfo));
                }
                else
                {
					command.CommandText =
						"INSERT INTO item(cod_cupom, cod_produto, numero_sequencial, quantidade, valor_unitario, acrescimo, desconto, valor_aliquota, tipo_aliquota, status) " +
						string.Format(
						"VALUES({0},{1},{2},{3},{4},{5},{6},{7},'{8}','{9}')",
						this.cupomManager.IDCupom,
						this.produtoManager.IDProduto,
						this.numeroSequencial,
						this.quantidade.ToString(gerenciador.CulturaInfo),
						this.valorUnitario.ToString(gerenciador.CulturaInfo),
						this.acrescimo.ToString(gerenciador.CulturaInfo),
						this.desconto.ToString(gerenciador.CulturaInfo),
						this.aliquota.ToString(gerenciador.CulturaInfo),
						EscaparTexto(this.tipoAliquota),
						this.status);
                }

				// A transação vem do DataManager, então este INSERT só fica gravado se essa
				// transação for confirmada.
				command.Transaction = gerenciador.DataManager.Transaction; 
				command.ExecuteNonQuery();
				}
			} 
			else 
			{
                // Gerencia o Item com comando.
                ((IDataParameter)gerenciador.ItemCommand.InsertCommand.Parameters[0]).Value = this.cupomManager.IDCupom;
                ((IDataParameter)gerenciador.ItemCommand.InsertCommand.Parameters[1]).Value = this.produtoManager.IDProduto;
                ((IDataParameter)gerenciador.ItemCommand.InsertCommand.Parameters[2]).Value = this.numeroSequencial;
				((IDataParameter)gerenciador.ItemCommand.InsertCommand.Parameters[3]).Value = this.quantidade;
				((IDataParameter)gerenciador.ItemCommand.InsertCommand.Parameters[4]).Value = this.valorUnitario;
				((IDataParameter)gerenciador.ItemCommand.InsertCommand.Parameters[5]).Value = this.acrescimo;
				((IDataParameter)gerenciador.ItemCommand.InsertCommand.Parameters[6]).Value = this.desconto;
				((IDataParameter)gerenciador.ItemCommand.InsertCommand.Parameters[7]).Value = this.aliquota;
				((IDataParameter)gerenciador.ItemCommand.InsertCommand.Parameters[8]).Value = this.tipoAliquota;
				((IDataParameter)gerenciador.ItemCommand.InsertCommand.Parameters[9]).Value = this.status;
                // O parâmetro 10 só existe quando há relatório. A ordem dos parâmetros 0 a 9
                // precisa coincidir com a ordem das colunas do InsertCommand.
                if (gerenciador.GerenciaRelatorio)
                {
					((IDataParameter)gerenciador.ItemCommand.InsertCommand.Parameters[10]).Value = this.totalRateio;
                }
				// O comando preparado é compartilhado, por isso a transação atual é atribuída de
				// novo a cada inserção.
				gerenciador.ItemCommand.InsertCommand.Transaction = gerenciador.DataManager.Transaction; 
				gerenciador.ItemCommand.InsertCommand.ExecuteNonQuery();
			}
		}

		/// <summary>
		/// Duplica os apóstrofos de um texto para uso em literal SQL.
		/// </summary>
		private static string EscaparTexto(string texto)
		{
			// Um valor nulo continua nulo. Dentro do formato entre aspas ele resulta em '' no SQL.
			return texto == null ? null : texto.Replace("'", "''");
		}

		#endregion
		#region Propriedades

        /// <summary>
        /// Sets the cupom.
        /// </summary>
        /// <value>The cupom.</value>
		public DBCupom SetarCupom { set {cupomManager = value; gerenciador = cupomManager.Gerenciador; produtoManager.SetarGerenciador = gerenciador; } get {return (cupomManager);}}

		#endregion
	}
}
