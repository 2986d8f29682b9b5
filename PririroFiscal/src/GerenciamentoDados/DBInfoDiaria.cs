/*
 * Records one daily-summary row for a fiscal printer: the reduction counter, the operation-restart
 * counter, gross sales, grand total and movement date copied from a DadosReducaoZ.
 * insertInfoDiaria first asks ExisteInfoDiaria whether a row already exists for the printer's
 * serial number and date, and inserts only if none does. Both steps use the shared
 * GerenciadorDados: its InfoDiariaCommand when set, with values bound by position, or otherwise
 * SQL text built on its connection, formatted with CulturaInfo. Every command is enlisted in the
 * DataManager's transaction.
 */
using System;
using System.Data;
using Pririro.Fiscal.ECF.Informacoes;

namespace Pririro.Fiscal.GerenciamentoDados
{
    /// <summary>
    /// The gerenciador field is skipped by serialization, so a deserialized instance has it null
    /// and must get it back through the Gerenciador setter before insertInfoDiaria is called.
    /// </summary>
    [Serializable]
    internal class DBInfoDiaria
    {
        #region Atributos

        private DateTime dataMovimento = DateTime.MinValue;

        [NonSerialized]
        private GerenciadorDados gerenciador;

        private DBECF ecfManager;

        private int contadorReducao;
        private int contadorReinicioOperacao;
        private decimal vendaBruta;
        private decimal grandeTotal;

        #endregion

        #region Construtores

        /// <summary>
        /// The counters, amounts and date are value types, so later changes to dadosReducao are not
        /// seen here; a null dadosReducao throws at the first read.
        /// </summary>
        public DBInfoDiaria(GerenciadorDados gerenciador, DBECF ecfManager, DadosReducaoZ dadosReducao)
        {
            this.gerenciador = gerenciador;
            this.ecfManager = ecfManager;
            this.contadorReducao = dadosReducao.NumeroReducoes;
            this.contadorReinicioOperacao = dadosReducao.ContadorReinicioOperacao;
            this.vendaBruta = dadosReducao.VendaBruta;
            this.grandeTotal = dadosReducao.GrandeTotal;
            this.dataMovimento = dadosReducao.DataMovimento;
        }

        #endregion

        #region Métodos Privados
        /// <summary>
        /// Returns whether any info_diaria row, joined to ecf, matches this printer's serial number
        /// and movement date.
        /// </summary>
        private bool ExisteInfoDiaria()
        {
            int count;
            if(this.gerenciador.InfoDiariaCommand == null)
            {
                using (IDbCommand command = (gerenciador.Conexao.CreateCommand()))
                {
                    command.CommandType = CommandType.Text;
                    // A null serial becomes an empty string and apostrophes are doubled so it
                    // stays inside the SQL literal; the date is formatted as month/day/year
                    // between $ marks by CulturaInfo, and each $ becomes a single quote.
                    command.CommandText = "SELECT COUNT(*) FROM info_diaria INNER JOIN ecf ON ecf.cod_ecf = info_diaria.cod_ecf where ecf.numero_serie = '" +
                                          (this.ecfManager.NumeroSerie ?? string.Empty).Replace("'", "''") + "' and info_diaria.data = " + this.dataMovimento.ToString(gerenciador.CulturaInfo).Replace("$", "'");
                    command.Transaction = gerenciador.DataManager.Transaction;
                    count = Convert.ToInt32(command.ExecuteScalar());
                }
            }
            else
            {
                ((IDataParameter) this.gerenciador.InfoDiariaCommand.SelectCommand.Parameters[0]).Value = this.ecfManager.NumeroSerie;
                ((IDataParameter) this.gerenciador.InfoDiariaCommand.SelectCommand.Parameters[1]).Value = this.dataMovimento;
                // Parameter 0 takes the serial and parameter 1 the DateTime itself, so the
                // prepared select must declare them in that order.
                this.gerenciador.InfoDiariaCommand.SelectCommand.Transaction = gerenciador.DataManager.Transaction;
                count = Convert.ToInt32(this.gerenciador.InfoDiariaCommand.SelectCommand.ExecuteScalar());
            }

            // Any count above zero, including duplicates, counts as existing.
            return (count == 0) ? false : true;
        }
        #endregion

        #region Métodos Internos
        public void insertInfoDiaria()
        {
            // Checking first means repeated calls for the same serial and date add only one row.
            if(!ExisteInfoDiaria())
            {
                if(gerenciador.InfoDiariaCommand == null)
                {
                    using (IDbCommand command = gerenciador.Conexao.CreateCommand())
                    {
                        command.CommandType = CommandType.Text;
                        command.CommandText = "INSERT INTO info_diaria (cod_ecf, cont_reducao_z, cont_reinicio_operacao, venda_bruta, grande_total, data) " +
                                              "VALUES({0},{1},{2},{3},{4},{5})";
                        // CulturaInfo makes the decimals use a dot, so 1234.5 is written as
                        // 1234.5, and turns the date into a quoted literal; IDECF fills cod_ecf.
                        command.CommandText = string.Format(command.CommandText, this.ecfManager.IDECF, this.contadorReducao,
                                                            this.contadorReinicioOperacao, this.vendaBruta.ToString(gerenciador.CulturaInfo),
                                                            this.grandeTotal.ToString(gerenciador.CulturaInfo), dataMovimento.ToString(gerenciador.CulturaInfo).Replace("$", "'"));
                        command.Transaction = gerenciador.DataManager.Transaction;
                        command.ExecuteNonQuery();
                    }
                }
                else
                {
                    ((IDataParameter) this.gerenciador.InfoDiariaCommand.InsertCommand.Parameters[0]).Value = this.ecfManager.IDECF;
                    ((IDataParameter) this.gerenciador.InfoDiariaCommand.InsertCommand.Parameters[1]).Value = this.contadorReducao;
                    ((IDataParameter) this.gerenciador.InfoDiariaCommand.InsertCommand.Parameters[2]).Value = this.contadorReinicioOperacao;
                    ((IDataParameter) this.gerenciador.InfoDiariaCommand.InsertCommand.Parameters[3]).Value = this.vendaBruta;
                    ((IDataParameter) this.gerenciador.InfoDiariaCommand.InsertCommand.Parameters[4]).Value = this.grandeTotal;
                    ((IDataParameter) this.gerenciador.InfoDiariaCommand.InsertCommand.Parameters[5]).Value = dataMovimento.ToString(gerenciador.CulturaInfo).Replace("$","");
                    // Unlike the select, the insert's sixth parameter gets the date as text with
                    // the $ marks removed, not as a DateTime.
                    this.gerenciador.InfoDiariaCommand.InsertCommand.Transaction = gerenciador.DataManager.Transaction;
                    this.gerenciador.InfoDiariaCommand.InsertCommand.ExecuteNonQuery();
                }
            }
        }
        #endregion

        #region Propriedades

        public GerenciadorDados Gerenciador
        {
            get { return this.gerenciador; }
            set
            {
                this.gerenciador = value;
                // Reattaching also passes the new manager to ecfManager so both use the same
                // connection and transaction.
                this.ecfManager.SetarGerenciador = this.gerenciador;
            }
        }

        #endregion
    }
}
