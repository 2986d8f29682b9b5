/*
 * Holds one insert and one select database command, given at construction and exposed read-only;
 * this class only stores them and never executes either.
 */
using System.Data;

namespace Pririro.Fiscal.GerenciamentoDados
{
    public class ComandoProduto
    {
        IDbCommand insertCommand;
        public IDbCommand InsertCommand
        {
            get
            {
                return insertCommand;
            }
        }

        IDbCommand selectCommand;
        public IDbCommand SelectCommand
        {
            get
            {
                return selectCommand;
            }
        }


        public ComandoProduto(IDbCommand insert, IDbCommand select)
        {
            insertCommand = insert;
            selectCommand = select;
        }
    }
}
