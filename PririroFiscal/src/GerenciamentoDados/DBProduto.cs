/*
 * Resolves the database key of a product by its description, looking up cod_produto and inserting
 * a produto row with description, unit and barcode when none is found. IDProduto drives this: it
 * reads, inserts only when the read yields 0, and reads again to get the generated key. Statements
 * use the manager's prepared ProdutoCommand when present, otherwise a text command on its
 * connection, always inside the DataManager transaction. The manager and the key are not
 * serialized, so a deserialized product needs SetarGerenciador before IDProduto is read.
 */
using System;
using System.Data;

namespace Pririro.Fiscal.GerenciamentoDados
{
	[Serializable]
	class DBProduto
	{
		[NonSerialized]
		GerenciadorDados gerenciador				 =  null ;
		[NonSerialized]
		int				 idProduto					 = -1 ;
		string			 descricao					 = "" ;
		/// <summary>
		/// The unit stays "UN" unless the four-argument constructor supplies one.
		/// </summary>
		string			 unidadeMedida				 = "UN" ;
		string			 codigoBarras				 = "" ;

		public DBProduto(GerenciadorDados gerenciador, string descricao, string codigoBarras)
		{
			this.gerenciador = gerenciador ;
			this.descricao = descricao ;
			this.codigoBarras = codigoBarras ;
		}

		public DBProduto(GerenciadorDados gerenciador, string descricao, string codigoBarras, string unidadeMedida)
		{
			this.gerenciador = gerenciador ;
			this.descricao = descricao ;
			this.unidadeMedida = unidadeMedida ;
			this.codigoBarras = codigoBarras ;
		}

		private static void AdicionarParametro(IDbCommand command, string nome, object valor)
		{
			IDbDataParameter parametro = command.CreateParameter() ;
			parametro.ParameterName = nome ;
			// A null description, unit or barcode is stored as an empty string.
			parametro.Value = valor == null ? (object)string.Empty : valor ;
			command.Parameters.Add(parametro) ;
		}

		private void InsertProduto()
		{
			// The prepared InsertCommand is filled by position (0 description, 1 unit, 2 barcode),
			// so its parameters must be declared in that order.
			if (this.gerenciador.ProdutoCommand == null)
			{
				using (IDbCommand insertCommand = gerenciador.Conexao.CreateCommand())
				{
				insertCommand.CommandType = CommandType.Text ;

				insertCommand.CommandText = "INSERT INTO produto (descricao, unidade_medida,cod_barras) "
					+ "VALUES(@descricao,@unidadeMedida,@codigoBarras)" ;
				AdicionarParametro(insertCommand, "@descricao", descricao) ;
				AdicionarParametro(insertCommand, "@unidadeMedida", unidadeMedida) ;
				AdicionarParametro(insertCommand, "@codigoBarras", codigoBarras) ;
				insertCommand.Transaction = gerenciador.DataManager.Transaction ;
				insertCommand.ExecuteNonQuery() ;
				}
			}
			else
			{
				((IDataParameter)this.gerenciador.ProdutoCommand.InsertCommand.Parameters[0]).Value =
					this.descricao ;
				((IDataParameter)this.gerenciador.ProdutoCommand.InsertCommand.Parameters[1]).Value =
					this.unidadeMedida ;
				((IDataParameter)this.gerenciador.ProdutoCommand.InsertCommand.Parameters[2]).Value =
					this.codigoBarras ;
				this.gerenciador.ProdutoCommand.InsertCommand.Transaction = this.gerenciador.DataManager.Transaction ;
				this.gerenciador.ProdutoCommand.InsertCommand.ExecuteNonQuery() ;
			}
		}

		private void LerCodigoProduto()
		{
			if (this.gerenciador.ProdutoCommand == null)
			{
				using (IDbCommand selectCommand = this.gerenciador.Conexao.CreateCommand())
				{
				selectCommand.CommandType = CommandType.Text ;

				// Only the description is matched, so unit and barcode play no part in which key
				// is returned.
				selectCommand.CommandText = "Select cod_produto from produto where descricao = @descricao" ;
				AdicionarParametro(selectCommand, "@descricao", this.descricao) ;
				selectCommand.Transaction = this.gerenciador.DataManager.Transaction ;
				// No matching row gives null from ExecuteScalar and therefore 0 here.
				this.idProduto = Convert.ToInt32(selectCommand.ExecuteScalar()) ;
				}
			}
			else
			{
				((IDataParameter)this.gerenciador.ProdutoCommand.SelectCommand.Parameters[0]).Value = this.descricao ;
				this.gerenciador.ProdutoCommand.SelectCommand.Transaction = this.gerenciador.DataManager.Transaction ;
				this.idProduto = Convert.ToInt32(this.gerenciador.ProdutoCommand.SelectCommand.ExecuteScalar()) ;
			}		
		}

		public int IDProduto
		{
			get
			{
				// Example: a new "ARROZ" with no row reads 0, is inserted and read again,
				// returning its new cod_produto; a key found once is cached for later calls.
				if (this.idProduto == -1 || this.idProduto == 0)
				{
					this.LerCodigoProduto() ;
					if (this.idProduto == 0)
					{
						this.InsertProduto() ;
						this.LerCodigoProduto() ;
					}
				}

				return this.idProduto ;
			}
		}

		public GerenciadorDados SetarGerenciador
		{
			set
			{
				// Setting a new manager clears the cached key so the next IDProduto read queries
				// that manager's database.
				this.idProduto = -1 ;
				this.gerenciador = value ;
			}
			get
			{
				return this.gerenciador ;
			}
		}
	}
}
