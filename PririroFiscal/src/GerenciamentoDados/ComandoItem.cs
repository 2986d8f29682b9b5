using System;
using System.Data;
using System.Diagnostics.CodeAnalysis;

namespace Pririro.Fiscal.GerenciamentoDados
{
    /// <summary>
    /// Mantém os comandos de INSERT para manipular a gravação no DB
    /// </summary>
    public class ComandoItem
    {
        /// <summary>
        /// Holds whatever the constructor received; only the property setter rejects null.
        /// </summary>
        private IDbCommand insertCommand;

        /// <summary>
        /// Cria um novo objeto de Insert passando os objetos <see cref="IDbCommand"/> de insert.
        /// </summary>
        public ComandoItem(IDbCommand insert)
        {
            // Unlike the setter, the constructor does not check for null, so InsertCommand can
            // still return null.
            insertCommand = insert;
        }

        /// <summary>
        /// Comando para efetuar o INSERT na base de dados
        /// </summary>
        public IDbCommand InsertCommand
        {
            get { return insertCommand; }
            set 
            {
                // Assigning null throws, so after a set the command is never null.
                if (value == null)
                {
                    throw new ArgumentNullException("value");
                }
                insertCommand = value; 
            }
        }
    }
}
