/*
 * Runs one unit of storage work, either a cupom or a daily information record, inside a single
 * database transaction on the connection held by GerenciadorDados. ExecuteCommand opens the
 * connection if it is closed, starts a transaction, hands it to DataManager so the commands issued
 * by the cupom or infoDiaria object join it, and commits. On a failure it rolls back, passes the
 * manager back down through the Gerenciador setter, and raises GerenciadorDadosException built
 * from the provider's error messages.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.OleDb;
using System.Data.Odbc;

namespace Pririro.Fiscal.GerenciamentoDados
{
	/// <summary>
	/// Classe responsável por criar tratar comandos do sintegra de forma transacional, onde uma falha desfaz todo o procedimento.
	/// </summary>
	[Serializable]
	internal class CommandManager
	{
		/// <summary>
		/// Not serialized, so after deserialization this field is null and Gerenciador must be
		/// assigned before ExecuteCommand is called.
		/// </summary>
		[NonSerialized]
		private GerenciadorDados sintegra;
		/// <summary>
		/// Each constructor sets only one of these two; ExecuteCommand stores the cupom when it is
		/// non-null and otherwise the daily information.
		/// </summary>
		private DBCupom cupom;
		private DBInfoDiaria infoDiaria;

		#region Construtores
		public CommandManager(GerenciadorDados sintegra, DBCupom cupom)
		{
			this.sintegra = sintegra;
			this.cupom = cupom;
		}

		public CommandManager(GerenciadorDados sintegra, DBInfoDiaria infoDiaria)
		{
			this.sintegra = sintegra;
			this.infoDiaria = infoDiaria;
		}
		#endregion
		public void ExecuteCommand()
		{
			IDbTransaction transaction = null;
			try
			{
				//Verificar se há conexão com o banco de dados
				if(sintegra.Conexao.State == ConnectionState.Closed)
					sintegra.Conexao.Open();

				//Inicia Transaction
				transaction = sintegra.Conexao.BeginTransaction();
				// The transaction is shared through DataManager rather than passed as an argument,
				// so every command run by Execute or insertInfoDiaria must read it from there.
				sintegra.DataManager.Transaction = transaction;

				// Executa a transacao
				if(cupom != null)
					cupom.Execute(); // Armazena um cupom
					// Se Ocorrer um erro será retornado um Exceção e o método
					// vai lhe retornar uma exceção também
				else
					infoDiaria.insertInfoDiaria(); // Armazena informações Diária

				// Reached only when the storage call did not throw, so a partial cupom is never
				// committed.
				transaction.Commit();
			}
			catch(GerenciadorDadosException)
			{
				if(transaction != null)
				{
					transaction.Rollback();
					this.Gerenciador = this.sintegra;
				}
				throw;
			}
			catch(SqlException sqlException)
			{
				if(transaction != null)
				{
					transaction.Rollback();
					this.Gerenciador = this.sintegra;
				}
				string mensagem = null;
				// The message starts as null, and concatenating onto null acts like an empty
				// string, so it ends up as each error message followed by a newline.
				for(int i = 0; i < sqlException.Errors.Count; i++)
					mensagem += sqlException.Errors[i].Message + "\n";
				
				throw new GerenciadorDadosException(PririroException.OrigemException.DATA_MANAGER, PririroException.CodigoErro.ERRO_EXECUTANDO_COMANDO, mensagem, sqlException, sqlException.Number);
			}
			catch(OleDbException oleException)
			{
				if(transaction != null)
				{
					transaction.Rollback();
					this.Gerenciador = this.sintegra;
				}
				string mensagem = null;
				for(int i = 0; i < oleException.Errors.Count; i++)
					mensagem += oleException.Errors[i].Message + "\n";
				
				throw new GerenciadorDadosException(PririroException.OrigemException.DATA_MANAGER, PririroException.CodigoErro.ERRO_EXECUTANDO_COMANDO, mensagem, oleException, oleException.ErrorCode);
			}
			catch(OdbcException oleException)
			{
				if(transaction != null)
				{
					transaction.Rollback();
					this.Gerenciador = this.sintegra;
				}
				string mensagem = null;
				for(int i = 0; i < oleException.Errors.Count; i++)
					mensagem += oleException.Errors[i].Message + "\n";
				
				// The error code is the native error of the first entry in the collection.
				throw new GerenciadorDadosException(PririroException.OrigemException.DATA_MANAGER, PririroException.CodigoErro.ERRO_EXECUTANDO_COMANDO, mensagem, oleException, oleException.Errors[0].NativeError);
			}
			catch(Exception ex)
			{
				if(transaction != null)
				{
					transaction.Rollback();
					this.Gerenciador = this.sintegra;
				}
				string mensagem = null;
				Exception excecao = ex;
				// Walks the inner exception chain so wrapped causes appear in the message,
				// outermost first.
				while(excecao != null)
				{
					mensagem += excecao.Message + "\n";
					excecao = excecao.InnerException;
				}
				throw new GerenciadorDadosException(PririroException.OrigemException.DATA_MANAGER, PririroException.CodigoErro.ERRO_EXECUTANDO_COMANDO, mensagem, ex);
			}
			finally
			{
				// Runs after the rethrows as well, so the connection is left open only when
				// ControlaConexaoBanco is false.
				if((sintegra.ControlaConexaoBanco) && (sintegra.Conexao != null))
					sintegra.Conexao.Close();
			}
		}

		public GerenciadorDados Gerenciador
		{
			set
			{
				// Pushes the same manager down to whichever storage object is set, keeping it
				// consistent with the connection used here.
				this.sintegra = value;
				if(cupom != null)
					cupom.Gerenciador = this.sintegra;
				if(infoDiaria != null)
					infoDiaria.Gerenciador = this.sintegra;
			}
			get
			{
				return	this.sintegra;
			}
		}
	}
}
