/*
 * Resolves the database key of the fiscal printer identified by its serial number, looking up
 * cod_ecf and inserting an ecf row with serial and cash-register number when none exists. Every
 * statement either uses the manager's prepared ECFCommand or builds a text command on its
 * connection, and both run inside the manager's current DataManager transaction.
 */
using System;
using System.Data;

namespace Pririro.Fiscal.GerenciamentoDados
{
	[Serializable]
	class DBECF
	{
		/// <summary>
		/// Only the serial and cash-register number are serialized, so a deserialized instance has
		/// a null manager and idECF 0 until SetarGerenciador is assigned.
		/// </summary>
		[NonSerialized]
		GerenciadorDados	gerenciador		= null ;
		/// <summary>
		/// -1 means the key has not been looked up yet.
		/// </summary>
		[NonSerialized]
		int					idECF			= -1 ;
		string				numeroSerie		= "" ;
		int					numeroCaixa ;

		public DBECF(GerenciadorDados gerenciador)
		{
			this.gerenciador = gerenciador ;
			this.numeroSerie = gerenciador.NumeroSerie ;
			this.numeroCaixa = gerenciador.NumeroCaixa ;
		}

		private static void AdicionarParametro(IDbCommand command, string nome, object valor)
		{
			IDbDataParameter parametro = command.CreateParameter() ;
			parametro.ParameterName = nome ;
			// A null value is sent as an empty string rather than as a null parameter.
			parametro.Value = valor == null ? (object)string.Empty : valor ;
			command.Parameters.Add(parametro) ;
		}

		private void InsertECF()
		{
			// The prepared InsertCommand is filled by position (0 serial, 1 cash register), so its
			// parameter order must match.
			if (this.gerenciador.ECFCommand == null)
			{
				using (IDbCommand insertCommand = this.gerenciador.Conexao.CreateCommand())
				{
				insertCommand.CommandType = CommandType.Text ;

				insertCommand.CommandText = "INSERT INTO ecf (numero_serie, numero_caixa) " 
					+ "VALUES(@numeroSerie,@numeroCaixa)" ;
				AdicionarParametro(insertCommand, "@numeroSerie", this.numeroSerie) ;
				AdicionarParametro(insertCommand, "@numeroCaixa", this.numeroCaixa) ;

				insertCommand.Transaction = this.gerenciador.DataManager.Transaction ;

				insertCommand.ExecuteNonQuery() ;
				}
			}
			else
			{
				((IDataParameter)this.gerenciador.ECFCommand.InsertCommand.Parameters[0]).Value = 
					this.numeroSerie ;
				((IDataParameter)this.gerenciador.ECFCommand.InsertCommand.Parameters[1]).Value = 
					this.numeroCaixa ;
				this.gerenciador.ECFCommand.InsertCommand.Transaction = this.gerenciador.DataManager.Transaction ;
				this.gerenciador.ECFCommand.InsertCommand.ExecuteNonQuery() ;
			}
		}

		private void LerCodigoECF()
		{
			if (this.gerenciador.ECFCommand == null)
			{
				using (IDbCommand selectCommand = this.gerenciador.Conexao.CreateCommand())
				{
				selectCommand.CommandType = CommandType.Text ;

				selectCommand.CommandText = "SELECT cod_ecf FROM ecf WHERE numero_serie = @numeroSerie" ;
				AdicionarParametro(selectCommand, "@numeroSerie", this.numeroSerie) ;

				selectCommand.Transaction = this.gerenciador.DataManager.Transaction ;

				// With no matching row ExecuteScalar gives null, which Convert.ToInt32 turns into
				// 0, the value IDECF reads as "not registered".
				this.idECF = Convert.ToInt32(selectCommand.ExecuteScalar()) ;
				}
			}
			else
			{
				((IDataParameter)this.gerenciador.ECFCommand.SelectCommand.Parameters[0]).Value = 
					this.numeroSerie ;
				this.gerenciador.ECFCommand.SelectCommand.Transaction = this.gerenciador.DataManager.Transaction ;
				this.idECF = Convert.ToInt32(this.gerenciador.ECFCommand.SelectCommand.ExecuteScalar()) ;
			}
		}

		public int IDECF
		{
			get
			{
				// Example: with idECF -1 and no row, the first read gives 0, the insert runs and
				// the second read returns the new key; later calls reuse it.
				if (this.idECF == -1 || this.idECF == 0)
				{
					this.LerCodigoECF() ;
					if (this.idECF == 0)
					{
						this.InsertECF() ;
						this.LerCodigoECF() ;
					}
				}

				return this.idECF ;
			}
		}

		public string NumeroSerie
		{
			get
			{
				return this.numeroSerie ;
			}
		}

		public GerenciadorDados SetarGerenciador
		{
			set
			{
				// A new manager may point at another database, so the cached key is discarded and
				// looked up again.
				this.idECF = -1 ;
				this.gerenciador = value ;
			}
			get
			{
				return this.gerenciador ;
			}
		}
	}	
}
