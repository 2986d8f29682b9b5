/*
 * Pairs an insert command with a select command, both supplied at construction and exposed
 * read-only; this class itself never executes them.
 */
namespace Pririro.Fiscal.GerenciamentoDados
{
	using System.Data;

	public class ComandoCliente
	{
		private IDbCommand insertCommand;	
		private IDbCommand selectCommand;	

		public ComandoCliente(IDbCommand insert, IDbCommand select) 
		{
			insertCommand = insert;
			selectCommand = select;
		}

		public IDbCommand InsertCommand
		{
			get 
			{
				return(insertCommand);
			}
		}

		public IDbCommand SelectCommand
		{
			get 
			{
				return(selectCommand);
			}
		}
	}
}
