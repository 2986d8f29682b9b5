/*
 * Maps an ECF Cliente onto a row of the cliente table and resolves its cod_cliente on demand.
 * IDCliente looks the row up by CPF/CGC, inserts it when nothing is found, then reads it again to
 * get the key. Both queries use the manager's prepared ClienteCommand when it exists, or otherwise
 * build a parameterized command on the connection; either way they run on DataManager.Transaction.
 */
using System;
using System.Data;
using Pririro.Fiscal.ECF;
using System.Data.Odbc;
using System.Data.SqlClient;
using Pririro.Util;

namespace Pririro.Fiscal.GerenciamentoDados
{
	[Serializable]
	internal class DBCliente
	{
		[NonSerialized]
		private GerenciadorDados gerenciador;
		/// <summary>
		/// Not serialized, so after deserialization it becomes 0, which IDCliente also treats as
		/// not yet read.
		/// </summary>
		[NonSerialized]
		private int idCliente = -1;
		private string CPF;
		private string nome;
		private string endereco;

		public DBCliente(GerenciadorDados gerenciador, Pririro.Fiscal.ECF.Cliente cliente)
		{
			this.gerenciador = gerenciador;
			this.CPF = Pririro.Util.Conversoes.StringAlphanumericToNumeric(cliente.CpfCgc);// Pode ter Pontos
			this.endereco = cliente.Endereco.Trim();
			this.nome = cliente.Nome.Trim();
		}

		public int IDCliente
		{
			get
			{
				// When no row matches, ExecuteScalar returns null and Convert.ToInt32 turns that
				// into 0, which triggers the insert.
				if((idCliente == -1) || (idCliente == 0))
				{
					this.LerCodigoCliente();
					if(idCliente == 0)
					{
						this.InsertCliente();
						this.LerCodigoCliente();
					}
				}	
				return idCliente;
			}	
		}
		public GerenciadorDados SetarGerenciador
		{
			get{ return gerenciador;}
			set
			{ 
				// Resetting to -1 forces the next IDCliente read to query again through the new
				// manager.
				idCliente = -1;
				gerenciador = value;
			}
		}

		private static string AdicionarParametro(IDbCommand comando, string nome, string valor)
		{
			IDbDataParameter parametro = comando.CreateParameter();
			parametro.ParameterName = "@" + nome;
			parametro.Value = valor == null ? string.Empty : valor;
			comando.Parameters.Add(parametro);
			// SqlCommand takes named placeholders, giving VALUES(@cpf_cgc,@nome,@endereco); other
			// providers get VALUES(?,?,?), which bind by position, so parameters must be added in
			// placeholder order.
			return (comando is SqlCommand) ? parametro.ParameterName : "?";
		}
		
		private void InsertCliente()
		{
			if(gerenciador.ClienteCommand == null)
			{
				using(IDbCommand comandoIDB = gerenciador.Conexao.CreateCommand())
				{
				comandoIDB.CommandType = CommandType.Text;
				string pCpf = AdicionarParametro(comandoIDB, "cpf_cgc", CPF);
				string pNome = AdicionarParametro(comandoIDB, "nome", nome);
				string pEndereco = AdicionarParametro(comandoIDB, "endereco", endereco);
				comandoIDB.CommandText = "INSERT INTO cliente(cpf_cgc, nome, endereco) " +
										string.Format("VALUES({0},{1},{2})", pCpf, pNome, pEndereco); 
				comandoIDB.Transaction = gerenciador.DataManager.Transaction;
				comandoIDB.ExecuteNonQuery();
				}
			}
			else
			{
				((IDataParameter) gerenciador.ClienteCommand.InsertCommand.Parameters[0]).Value  = CPF;
				((IDataParameter) gerenciador.ClienteCommand.InsertCommand.Parameters[1]).Value  = nome;
				((IDataParameter) gerenciador.ClienteCommand.InsertCommand.Parameters[2]).Value  = endereco;	
				// The prepared insert is filled by index, so its parameters must be declared in
				// the order CPF, nome, endereco.
				gerenciador.ClienteCommand.InsertCommand.Transaction = gerenciador.DataManager.Transaction;
				gerenciador.ClienteCommand.InsertCommand.ExecuteNonQuery();
			}
		}

		private void LerCodigoCliente()
		{
			if(gerenciador.ClienteCommand == null)
			{
				using(IDbCommand comandoIDB = gerenciador.Conexao.CreateCommand())
				{
				comandoIDB.CommandType = CommandType.Text;
				comandoIDB.CommandText = "SELECT cod_cliente FROM cliente WHERE cpf_cgc = " + AdicionarParametro(comandoIDB, "cpf_cgc", CPF);
				comandoIDB.Transaction = gerenciador.DataManager.Transaction;
				idCliente = Convert.ToInt32(comandoIDB.ExecuteScalar());
				}
			}
			else
			{
				((IDataParameter) gerenciador.ClienteCommand.SelectCommand.Parameters[0]).Value = CPF;
				gerenciador.ClienteCommand.SelectCommand.Transaction = gerenciador.DataManager.Transaction;
				idCliente = Convert.ToInt32(gerenciador.ClienteCommand.SelectCommand.ExecuteScalar());
			}
		}

	}
}
