/*
 * Holds a pair of caller-supplied database commands, one for inserting and one for selecting,
 * fixed at construction and only readable afterwards; GerenciadorDados keeps one in its ECFCommand
 * property.
 */
using System.Data;

namespace Pririro.Fiscal.GerenciamentoDados
{
    public class ComandoECF
    {
        #region Atributos

        private IDbCommand insertCommand;
        private IDbCommand selectCommand;
        #endregion

        #region Construtores

        /// <summary>
        /// Either command may be null; nothing here checks, prepares or runs them.
        /// </summary>
        public ComandoECF(IDbCommand insertCommand, IDbCommand selectCommand)
        {
            this.insertCommand = insertCommand;
            this.selectCommand = selectCommand;
        }

        #endregion

        #region Propriedades

        public IDbCommand InsertCommand
        {
            get { return this.insertCommand; }
        }

        public IDbCommand SelectCommand
        {
            get { return this.selectCommand; }
        }

        #endregion
    }
}
