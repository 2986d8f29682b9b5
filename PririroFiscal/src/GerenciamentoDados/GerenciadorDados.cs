/*
 * Holds the database connection, a set of optional prepared commands and the settings the data
 * classes share. DBInfoDiaria and similar classes read the connection, the lazily created
 * DataManager and its transaction, and CulturaInfo for formatting values into SQL. Printer facts
 * (serial number, register number, movement date) are pulled from the printer given by SetPrinter
 * on first use and cached until ToUpdate clears them. Two flags are tied so that report handling
 * is on only while Sintegra handling is on.
 */
using System;
using System.Data;
using System.Globalization;
using Pririro.Fiscal.ECF;

namespace Pririro.Fiscal.GerenciamentoDados
{
    public class GerenciadorDados : IDisposable
    {
        #region Atributos

        private bool assincrono;
        private ComandoCliente clienteCommand;
        private IDbConnection conexao;
        private bool controlaConexao;
        private CultureInfo cultura;
        private ComandoCupom cupomCommand;

        private DataManager dataManager;
        private DateTime dataMovimento = DateTime.MinValue;
        private ComandoECF ecfCommand;
        private bool gerenciaRelatorio;
        private bool gerenciaSintegra = true;
        private ComandoInfoDiaria infoDiariaCommand;
        private ComandoItem itemCommand;
        private int numeroCaixa;
        private string numeroSerie;
        private ImpressoraFiscal printer;
        private ComandoProduto produtoCommand;

        #endregion

        #region Construtores

        /// <summary>
        /// A null connection throws ArgumentNullException; ControlaConexaoBanco is true only when
        /// the connection arrived closed.
        /// </summary>
        public GerenciadorDados(IDbConnection conexao)
        {
            if(conexao == null)
            {
                throw new ArgumentNullException("conexao");
            }
            this.conexao = conexao;
            if(this.conexao.State == ConnectionState.Closed)
            {
                this.controlaConexao = true;
            }
            else
            {
                this.controlaConexao = false;
            }
        }

        #endregion

        #region Metodos Publicos
        /// <summary>
        /// Builds a parameter through the command's own factory but does not add it to
        /// command.Parameters; the caller must add it, in the position the SQL expects.
        /// </summary>
        internal IDbDataParameter CreateParameter(IDbCommand command, string name, DbType dataType, int size, string srcColumn)
        {
            IDbDataParameter param = command.CreateParameter();
            param.ParameterName = name;
            param.DbType = dataType;
            param.Size = size;
            param.SourceColumn = srcColumn;
            return param;
        }

        /// <summary>
        /// Only the DataManager, and only if it was created, is disposed; the connection passed in
        /// is not closed here.
        /// </summary>
        public void Dispose()
        {
            if(this.dataManager != null)
            {
                this.dataManager.Dispose();
            }
        }

        #endregion

        #region Destrutor

        /// <summary>
        /// The finalizer runs the same Dispose.
        /// </summary>
        ~GerenciadorDados()
        {
            this.Dispose();
        }

        #endregion

        #region Propriedades

        public bool Assincrono
        {
            get { return this.assincrono; }
            set { this.assincrono = value; }
        }

        public ComandoCliente ClienteCommand
        {
            get { return this.clienteCommand; }
            set { this.clienteCommand = value; }
        }

        public IDbConnection Conexao
        {
            get { return this.conexao; }
        }

        internal bool ControlaConexaoBanco
        {
            get { return this.controlaConexao; }
        }

        /// <summary>
        /// Built once from the current culture's LCID without user overrides. The dot separator
        /// makes 15.23 print as 15.23 in any locale. The $-wrapped short date with an empty long
        /// time makes DateTime.ToString print month/day/year between $ marks, which callers turn
        /// into quotes or strip. A culture given through the setter is used as is.
        /// </summary>
        public CultureInfo CulturaInfo
        {
            get
            {
                if(this.cultura == null)
                {
                    this.cultura = new CultureInfo(CultureInfo.CurrentCulture.LCID, false);
                    this.cultura.NumberFormat.NumberDecimalSeparator = ".";
                    this.cultura.DateTimeFormat.ShortDatePattern = "$MM/dd/yyyy$";
                    this.cultura.DateTimeFormat.LongTimePattern = "";
                }
                return this.cultura;
            }
            set { this.cultura = value; }
        }

        public ComandoCupom CupomCommand
        {
            get { return this.cupomCommand; }
            set { this.cupomCommand = value; }
        }

        /// <summary>
        /// Created on first access and kept until Dispose.
        /// </summary>
        internal DataManager DataManager
        {
            get
            {
                if(this.dataManager == null)
                {
                    this.dataManager = new DataManager(this);
                }

                return this.dataManager;
            }
        }

        /// <summary>
        /// SetPrinter must be called first; each read returns the printer's current movement date.
        /// </summary>
        internal DateTime DataMovimento
        {
            get
            {
                if(this.dataMovimento == DateTime.MinValue)
                {
                    dataMovimento = printer.Informacao.DataMovimento;
                }
                return printer.Informacao.DataMovimento;

            }
        }

        public ComandoECF ECFCommand
        {
            get { return this.ecfCommand; }
            set { this.ecfCommand = value; }
        }

        /// <summary>
        /// Turning reports on also turns Sintegra on; the call back into GerenciaSintegra with true
        /// does not recurse.
        /// </summary>
        public bool GerenciaRelatorio
        {
            get { return this.gerenciaRelatorio; }
            set
            {
                if(value)
                {
                    GerenciaSintegra = true;
                }
                this.gerenciaRelatorio = value;
            }
        }

        /// <summary>
        /// Defaults to true; turning it off also turns reports off, keeping reports on only while
        /// Sintegra is on.
        /// </summary>
        public bool GerenciaSintegra
        {
            get { return this.gerenciaSintegra; }
            set
            {
                if(!value)
                    GerenciaRelatorio = false;
                this.gerenciaSintegra = value;
            }
        }

        public ComandoInfoDiaria InfoDiariaCommand
        {
            get { return this.infoDiariaCommand; }
            set { this.infoDiariaCommand = value; }
        }

        public ComandoItem ItemCommand
        {
            get { return this.itemCommand; }
            set { this.itemCommand = value; }
        }

        internal int NumeroCaixa
        {
            get
            {
                // Zero means not fetched, so a printer reporting register 0 is asked again on
                // every read.
                if(this.numeroCaixa == 0)
                {
                    this.numeroCaixa = printer.Informacao.NumeroCaixa;
                }
                return this.numeroCaixa;
            }
        }

        internal string NumeroSerie
        {
            get
            {
                // Null means not fetched; a null printer throws NullReferenceException here.
                if(this.numeroSerie == null)
                {
                    this.numeroSerie = printer.Informacao.NumeroSerie;
                }

                return numeroSerie;
            }
        }

        public ComandoProduto ProdutoCommand
        {
            get { return this.produtoCommand; }
            set { this.produtoCommand = value; }
        }

        public string StringConexao
        {
            get { return this.conexao.ConnectionString; }
        }

        #endregion

        /// <summary>
        /// Needed before NumeroCaixa, NumeroSerie or DataMovimento are read.
        /// </summary>
        internal void SetPrinter(ImpressoraFiscal printer)
        {
            this.printer = printer;
        }

        /// <summary>
        /// Resets each cache to its not-fetched value so the next reads query the printer again,
        /// for example after switching printers.
        /// </summary>
        internal void ToUpdate()
        {
            this.numeroSerie = null;
            this.numeroCaixa = 0;
            this.dataMovimento = DateTime.MinValue;
        }
    }
}
