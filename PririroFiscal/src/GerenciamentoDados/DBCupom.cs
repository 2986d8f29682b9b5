/*
 * Writes one fiscal receipt to the cupom table, either inserting it with its items or marking an
 * existing row cancelled. DBCupom copies the receipt's totals, status, client and seller when it
 * is built, and Execute then picks insert or update. Each statement runs either as SQL text built
 * from those values or, when the manager has a ComandoCupom, through its prepared commands. Every
 * statement gets the DataManager transaction. IDCupom resolves the database key lazily and inserts
 * the row if the lookup finds none.
 */
namespace Pririro.Fiscal.GerenciamentoDados {
    using System;
    using System.Data;
    using Pririro.Fiscal.ECF.CupomFiscal;

    /// <summary>
    /// gerenciador and idCupom are not serialized. After deserialization, the Gerenciador setter
    /// must run before Execute or IDCupom, because it reattaches the manager and resets the cached
    /// key.
    /// </summary>
    [Serializable]
    internal class DBCupom {
        private decimal acrescimo;
        private DBCliente clienteManager;
        /// <summary>
        /// -1 means not looked up yet and 0 means the last lookup found no row. IDCupom queries
        /// again in both cases.
        /// </summary>
        [NonSerialized]
        private int idCupom = -1;
        /// <summary>
        /// -1 means no seller and is written as NULL. It is only filled when the manager manages
        /// reports.
        /// </summary>
        private int idVendedor = -1;
        /// <summary>
        /// Taken from the manager's movement date, not from the receipt. It serves as a key in both
        /// the lookup and the update.
        /// </summary>
        private DateTime data;
        /// <summary>
        /// Stays null in update mode.
        /// </summary>
        private DBItem[] dbItens;
        private decimal desconto;
        private DBECF ecfManager;
        [NonSerialized]
        private GerenciadorDados gerenciador;
        private bool isUpdate;
        private int numero;
        /// <summary>
        /// "CA" for a cancelled receipt, "CO" otherwise.
        /// </summary>
        private string status;
        private decimal subTotal;

        /// <summary>
        /// The receipt's values are copied at once, so later changes to the CupomFiscal are not
        /// seen by this object.
        /// </summary>
        internal DBCupom(GerenciadorDados gerenciador, DBECF ecfManager, CupomFiscal cupom, bool isUpdate) {
            this.gerenciador = gerenciador;
            this.ecfManager = ecfManager;
            this.numero = cupom.Numero;
            this.data = gerenciador.DataMovimento;
            this.desconto = cupom.TotalDescontado;
            this.acrescimo = cupom.TotalAcrescido;
            this.subTotal = cupom.SubTotal;
            this.isUpdate = isUpdate;
            if (cupom.Status.Cancelado) {
                this.status = "CA";
            }else{
                this.status = "CO";  
            }
            // A client record is created only when the receipt has a client whose address or
            // CpfCgc is non-empty.
            if (this.gerenciador.GerenciaRelatorio) {
                if (cupom.Cliente != null) {
                    if (cupom.Cliente.Endereco != "" || cupom.Cliente.CpfCgc != ""||cupom.Cliente.Endereco!="") {
                        clienteManager = new DBCliente(this.gerenciador,cupom.Cliente);
                    }
                }
                this.idVendedor = cupom.CodigoVendedor;
            }
            // Items are wrapped in receipt order, and extended items also pass their unit of
            // measure to the product record.
            if (!isUpdate) {
                this.dbItens = new DBItem[cupom.TodosItens.Count];
                int i = 0;
                DBProduto dbproduto;
                foreach (Item item in cupom.TodosItens) {
                                        if (item is ItemExtendido) {
                        dbproduto = new DBProduto(this.gerenciador, item.Descricao, item.Codigo, ((ItemExtendido)item).UnidadeMedida);
                    } else {
                        dbproduto = new DBProduto(this.gerenciador, item.Descricao, item.Codigo);
                    }
                    this.dbItens[i++] = new DBItem(this.gerenciador, this, dbproduto, item);
                }
            }
        }

        /// <summary>
        /// An update only sets the status to cancelled and writes no totals or items.
        /// </summary>
        public void Execute() {
            if (this.isUpdate) {
                this.UpdateCupom();
                return;
            }
            this.InsertCupom();
        }

        private void InsertCupom() {
            if (this.gerenciador.CupomCommand == null) {
                using (IDbCommand dbCmd = this.gerenciador.Conexao.CreateCommand()) {
                dbCmd.CommandType = CommandType.Text;
                // The full schema also stores client and seller, written as the literal NULL when
                // absent. The compact schema has no such columns.
                if (this.gerenciador.GerenciaRelatorio) {
                    string clienteID,vendedorID;
                    if (clienteManager == null) {
                        clienteID = "NULL";
                    } else {
                        clienteID = clienteManager.IDCliente.ToString();
                    }
                    if (idVendedor == -1) {
                        vendedorID = "NULL";
                    } else {
                        vendedorID = idVendedor.ToString();
                    }
                    // Values are formatted with the manager's culture. Any '$' in the formatted
                    // date becomes a single quote, so $X$ becomes the literal 'X'; the parameter
                    // paths drop the '$' instead.
                    dbCmd.CommandText = "INSERT INTO cupom (cod_ecf, numero, acrescimo, desconto, data, subtotal, status, cod_cliente, cod_vendedor) " +
                                         string.Format("VALUES({0},{1},{2},{3},{4},{5},'{6}',{7},{8})", this.ecfManager.IDECF, this.numero,
                                        this.acrescimo.ToString(this.gerenciador.CulturaInfo),
                                        this.desconto.ToString(this.gerenciador.CulturaInfo),
                                        this.data.ToString(this.gerenciador.CulturaInfo).Replace("$", "'"),
                                        this.subTotal.ToString(this.gerenciador.CulturaInfo),
                                        this.status, clienteID, vendedorID);
                } else { // VERSAO COMPACTA
                    dbCmd.CommandText = "INSERT INTO cupom (cod_ecf, numero, acrescimo, desconto, data, subtotal, status) " +
                                         string.Format("VALUES({0},{1},{2},{3},{4},{5},'{6}')", this.ecfManager.IDECF, this.numero,
                                         this.acrescimo.ToString(this.gerenciador.CulturaInfo),
                                        this.desconto.ToString(this.gerenciador.CulturaInfo),
                                        this.data.ToString(this.gerenciador.CulturaInfo).Replace("$", "'"),
                                        this.subTotal.ToString(this.gerenciador.CulturaInfo),
                                        this.status);
                }
                dbCmd.Transaction = this.gerenciador.DataManager.Transaction;
                dbCmd.ExecuteNonQuery();
                }
                // Items are written only after the cupom row, and only on this path.
                foreach (DBItem item in this.dbItens) {
                    item.InsertItem();
                }
            } else {
                ((IDataParameter)this.gerenciador.CupomCommand.InsertCommand.Parameters[0]).Value = this.ecfManager.IDECF;
                ((IDataParameter)this.gerenciador.CupomCommand.InsertCommand.Parameters[1]).Value = this.numero;
                ((IDataParameter)this.gerenciador.CupomCommand.InsertCommand.Parameters[2]).Value = this.acrescimo;
                ((IDataParameter)this.gerenciador.CupomCommand.InsertCommand.Parameters[3]).Value = this.desconto;
                ((IDataParameter)this.gerenciador.CupomCommand.InsertCommand.Parameters[4]).Value = this.data.ToString(this.gerenciador.CulturaInfo).Replace("$", "");
                ((IDataParameter)this.gerenciador.CupomCommand.InsertCommand.Parameters[5]).Value = this.subTotal;
                ((IDataParameter)this.gerenciador.CupomCommand.InsertCommand.Parameters[6]).Value = this.status;
                // Parameters are set by index, so the prepared insert must list its columns in the
                // same order as the text above. Indices 7 and 8 exist only in the full schema, and
                // a missing client or seller becomes DBNull.
                if (this.gerenciador.GerenciaRelatorio) {
                    if (clienteManager != null) {
                        ((IDataParameter)this.gerenciador.CupomCommand.InsertCommand.Parameters[7]).Value = clienteManager.IDCliente;  
                    } else {
                        ((IDataParameter)this.gerenciador.CupomCommand.InsertCommand.Parameters[7]).Value = DBNull.Value;  
                    }
                    if (this.idVendedor != -1) {
                        ((IDataParameter)this.gerenciador.CupomCommand.InsertCommand.Parameters[8]).Value=this.idVendedor;
                    } else {
                        ((IDataParameter)this.gerenciador.CupomCommand.InsertCommand.Parameters[8]).Value = DBNull.Value;
                    }
                }
                
                // The transaction is set on each call because the command belongs to the manager
                // and is reused by every receipt.
                this.gerenciador.CupomCommand.InsertCommand.Transaction = this.gerenciador.DataManager.Transaction;
                this.gerenciador.CupomCommand.InsertCommand.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Finds the key by ECF serial number, receipt number and movement date. ExecuteScalar
        /// returns null when no row matches, and Convert.ToInt32 turns that into 0, which IDCupom
        /// reads as not found.
        /// </summary>
        private void LerCodigoCupom() {
            if (this.gerenciador.CupomCommand == null) {
                using (IDbCommand dbCmd = this.gerenciador.Conexao.CreateCommand()) {
                dbCmd.CommandType = CommandType.Text;
                dbCmd.CommandText = "SELECT cod_cupom FROM cupom INNER JOIN ecf ON ecf.cod_ecf = cupom.cod_ecf WHERE " +
                                                "ecf.numero_serie = '" + EscaparTexto(this.ecfManager.NumeroSerie) + "' AND cupom.numero = " +
                                                this.numero + " AND cupom.data = " +
                                                this.data.ToString(this.gerenciador.CulturaInfo).Replace("$", "'");
                dbCmd.Transaction = this.gerenciador.DataManager.Transaction;
                this.idCupom = Convert.ToInt32(dbCmd.ExecuteScalar());
                }
            } else {
                ((IDataParameter)this.gerenciador.CupomCommand.SelectCommand.Parameters[0]).Value = this.ecfManager.NumeroSerie;
                ((IDataParameter)this.gerenciador.CupomCommand.SelectCommand.Parameters[1]).Value = this.numero;
                ((IDataParameter)this.gerenciador.CupomCommand.SelectCommand.Parameters[2]).Value = this.data.ToString(this.gerenciador.CulturaInfo).Replace("$", "");
                // Select parameters are ordered serial, number, date, unlike the update's order of
                // number, date, serial.
                this.gerenciador.CupomCommand.SelectCommand.Transaction = this.gerenciador.DataManager.Transaction;
                this.idCupom = Convert.ToInt32(this.gerenciador.CupomCommand.SelectCommand.ExecuteScalar());
            }
        }

        /// <summary>
        /// Cancels the matching row and finds the ECF by serial number through a subquery rather
        /// than by its cached ID.
        /// </summary>
        private void UpdateCupom() {
            if(this.gerenciador.CupomCommand==null){
            IDbCommand dbCmd;
            dbCmd = this.gerenciador.Conexao.CreateCommand();
            dbCmd.CommandType = CommandType.Text;
            dbCmd.CommandText = "UPDATE cupom SET cupom.status = 'CA' WHERE cupom.numero = " + this.numero + " AND cupom.data = " +
                                                this.data.ToString(this.gerenciador.CulturaInfo).Replace("$", "'") +
                                                " AND cupom.cod_ecf = (SELECT ecf.cod_ecf FROM ecf WHERE ecf.numero_serie = '" + EscaparTexto(this.ecfManager.NumeroSerie) + "')";
            dbCmd.Transaction = this.gerenciador.DataManager.Transaction;
            dbCmd.ExecuteNonQuery();
            } else {
                ((IDataParameter)this.gerenciador.CupomCommand.UpdateCommand.Parameters[0]).Value = this.numero;
                ((IDataParameter)this.gerenciador.CupomCommand.UpdateCommand.Parameters[1]).Value = this.data.ToString(this.gerenciador.CulturaInfo).Replace("$", "");
                ((IDataParameter)this.gerenciador.CupomCommand.UpdateCommand.Parameters[2]).Value = this.ecfManager.NumeroSerie;
                this.gerenciador.CupomCommand.UpdateCommand.Transaction = this.gerenciador.DataManager.Transaction;
                this.gerenciador.CupomCommand.UpdateCommand.ExecuteNonQuery();
            }
        }

        /// <summary>
        /// Doubles each single quote, so a'b becomes a''b inside the SQL literal. Null stays null
        /// and concatenates as an empty string.
        /// </summary>
        private static string EscaparTexto(string valor) {
            return valor == null ? valor : valor.Replace("'", "''");
        }

        public GerenciadorDados Gerenciador {
            get {
                return this.gerenciador;
            }
            // Resets the cached key so the next IDCupom reads it again through the new manager.
            // The manager is passed on to the ECF and client helpers, while the items are given
            // this cupom.
            set {
                this.idCupom = -1;
                this.gerenciador = value;
                this.ecfManager.SetarGerenciador = this.gerenciador;
                if (this.clienteManager != null) {
                    this.clienteManager.SetarGerenciador = this.gerenciador;
                }
                if (this.dbItens != null)
                foreach (DBItem dbItem in this.dbItens) {
                    dbItem.SetarCupom = this;
                }
            }
        }

        /// <summary>
        /// Example: a new instance holds -1, so the lookup runs. If it returns 57, that key is
        /// cached; if it returns 0, the receipt is inserted and looked up once more.
        /// </summary>
        public int IDCupom {
            get {
                if (this.idCupom == -1 || this.idCupom == 0) {
                    LerCodigoCupom();
                    if (this.idCupom == 0) {
                        this.InsertCupom();
                        this.LerCodigoCupom();
                    }
                }
                return this.idCupom;
            }
        }
    }
}
