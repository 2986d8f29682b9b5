/*
 * Holds one database command for insert and one for select, both given at construction and exposed
 * read-only; the class neither runs nor disposes them.
 */
using System.Data;

namespace Pririro.Fiscal.GerenciamentoDados
{
	/// <summary>
	/// Summary description for ComandoInfoDiaria.
	/// </summary>
	public class ComandoInfoDiaria
	{
		public ComandoInfoDiaria(IDbCommand insert, IDbCommand select)
		{
			this.insertCommand = insert;
			this.selectCommand = select;
		}

		public IDbCommand InsertCommand
		{
			get
			{
				return this.insertCommand;
			}
		}

		public IDbCommand SelectCommand
		{
			get
			{
				return this.selectCommand;
			}
		}

		private IDbCommand insertCommand;
		private IDbCommand selectCommand;
	}
}
