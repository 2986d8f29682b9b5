/*
 * Holds the prepared insert, select and update commands for cupom rows. DBCupom fills their
 * parameters by index and sets their transaction before each run.
 */
namespace Pririro.Fiscal.GerenciamentoDados {
    using System.Data;

    public class ComandoCupom {
        #region Atributos
        private IDbCommand insertCommand;
        private IDbCommand selectCommand;
        private IDbCommand updateCommand;
        #endregion

        /// <summary>
        /// Nothing is checked here, and null commands are stored as given.
        /// </summary>
        public ComandoCupom(IDbCommand insert, IDbCommand select,IDbCommand update) {
            this.insertCommand = insert;
            this.selectCommand = select;
            this.updateCommand = update;
        }

        #region Propriedades
        public IDbCommand InsertCommand {
            get { return this.insertCommand; }
            
        }

        public IDbCommand SelectCommand {
            get { return this.selectCommand; }
        }
        public IDbCommand UpdateCommand {
            get { return this.updateCommand; }
        }
        
        #endregion
    }
}
