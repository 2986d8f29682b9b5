using System;
using System.IO;
using System.Xml;

using Pririro.Fiscal.ECF.CupomFiscal;
using Pririro.Fiscal.ECF.Informacoes;
using Pririro.Fiscal.ECF.Inicializacao;
using Pririro.Fiscal.ECF.OperacoesNaoFiscais;
using Pririro.Fiscal.ECF.RelatoriosFiscais;
using Pririro.Fiscal.GerenciamentoDados;
using Pririro.Fiscal.TEF;

namespace Pririro.Fiscal.ECF
{
    /// <summary>
    /// The fiscal printer (ECF): one object per process, built by Construir, that joins the port
    /// and every part of the library (cupom, informações, relatórios, operações não fiscais, TEF).
    /// The port and the model are read from the settings file PririroFiscal.xml (section
    /// Configuracao, fields Porta and Modelo) in the current folder; without a model the printer
    /// is asked for it.
    /// </summary>
    public sealed class ImpressoraFiscal
    {
        /// <summary>
        /// Kind of printer (MFD, thermal) as Informacao.TipoImpressora reads it: the value is the
        /// sum that property builds from the reply flags, 1 to 8.
        /// </summary>
        public enum TipoDeImpressora
        {
        }

        internal const string ARQUIVO_CONFIGURACAO = "PririroFiscal.xml";

        private static ImpressoraFiscal instancia;
        private static bool skipEvent;

        private readonly ComunicacaoFiscal comunicacao;
        private Cheque cheque;
        private CupomFiscal.CupomFiscal cupom;
        private Informacao informacao;
        private Inicia inicializacao;
        private OperacaoNaoFiscal operacaoNaoFiscal;
        private RelatorioFiscal relatoriosFiscais;
        private TEFDiscado tef;
        private GerenciadorDados gerenciamentoDados;
        private ModeloImpressora modelo;

        /// <summary>Raised when the printer reports low paper (bit 0x40 of ST1).</summary>
        public event PoucoPapelHandler PoucoPapel;

        private ImpressoraFiscal(string porta, ModeloImpressora modelo)
        {
            this.modelo = modelo;
            comunicacao = new ComunicacaoFiscal(porta, modelo, this);
        }

        /// <summary>
        /// Returns the process's printer, building it on the first call from PririroFiscal.xml.
        /// </summary>
        public static ImpressoraFiscal Construir()
        {
            if (instancia == null)
            {
                string porta = LerCampo("Configuracao", "Porta");
                string nomeModelo = LerCampo("Configuracao", "Modelo");
                ModeloImpressora modelo = ModeloImpressora.MP4000;
                bool detectar = String.IsNullOrEmpty(nomeModelo);
                if (!detectar)
                    modelo = (ModeloImpressora)Enum.Parse(typeof(ModeloImpressora), nomeModelo, true);

                ImpressoraFiscal impressora = new ImpressoraFiscal(String.IsNullOrEmpty(porta) ? "COM1" : porta, modelo);
                if (detectar)
                    impressora.Modelo = impressora.Informacao.ModeloImpressora;
                instancia = impressora;
            }
            return instancia;
        }

        internal static ImpressoraFiscal Instancia
        {
            get { return instancia; }
        }

        /// <summary>The library's call log, as the classes of this namespace name it.</summary>
        internal sealed class Logger : Pririro.Fiscal.ECF.Logger
        {
        }

        /// <summary>
        /// Set while a member reads the printer through other members, so the inner reads raise
        /// no events of their own.
        /// </summary>
        internal static bool SkipEvent
        {
            get { return skipEvent; }
            set { skipEvent = value; }
        }

        public ModeloImpressora Modelo
        {
            get { return modelo; }
            set
            {
                modelo = value;
                comunicacao.ModeloImpressora = value;
            }
        }

        public Cheque Cheque
        {
            get
            {
                if (cheque == null)
                    cheque = new Cheque(comunicacao);
                return cheque;
            }
        }

        public CupomFiscal.CupomFiscal Cupom
        {
            get
            {
                if (cupom == null)
                    cupom = new CupomFiscal.CupomFiscal(comunicacao, this);
                return cupom;
            }
        }

        public Informacao Informacao
        {
            get
            {
                if (informacao == null)
                    informacao = new Informacao(comunicacao, this);
                return informacao;
            }
        }

        public Inicia Inicializacao
        {
            get
            {
                if (inicializacao == null)
                    inicializacao = new Inicia(comunicacao, this);
                return inicializacao;
            }
        }

        public OperacaoNaoFiscal OperacaoNaoFiscal
        {
            get
            {
                if (operacaoNaoFiscal == null)
                    operacaoNaoFiscal = new OperacaoNaoFiscal(comunicacao, this);
                return operacaoNaoFiscal;
            }
        }

        public RelatorioFiscal RelatoriosFiscais
        {
            get
            {
                if (relatoriosFiscais == null)
                    relatoriosFiscais = new RelatorioFiscal(comunicacao, this);
                return relatoriosFiscais;
            }
        }

        public TEFDiscado TEF
        {
            get
            {
                if (tef == null)
                    tef = new TEFDiscado(this);
                return tef;
            }
        }

        /// <summary>
        /// Optional data manager that records cupons and daily data in a database.
        /// </summary>
        public GerenciadorDados GerenciamentoDados
        {
            get { return gerenciamentoDados; }
            set
            {
                gerenciamentoDados = value;
                if (value != null)
                    value.SetPrinter(this);
            }
        }

        /// <summary>
        /// Reads the printer status with the state of the day (open cupom, Z reduction done,
        /// fiscal memory full); throws on any error bit.
        /// </summary>
        public StatusImpressora VerificarEstado()
        {
            Logger.LogMethod(this, "VerificarEstado");
            return Informacao.EstadoAtual;
        }

        /// <summary>
        /// Opens the cash drawer (command 22, pulse length in milliseconds).
        /// </summary>
        public void AbrirGavetaDinheiro()
        {
            Logger.LogMethod(this, "AbrirGavetaDinheiro");
            Comando comando = new Comando(0x16, (byte)200);
            comando.Origem = PririroException.OrigemException.FISCAL;
            comunicacao.Envia(comando);
        }

        internal void OnPoucoPapel(EventArgs e)
        {
            if (PoucoPapel != null && !SkipEvent)
                PoucoPapel(this, e);
        }

        #region Arquivo de configuração
        internal string ReadXmlField(string secao, string campo)
        {
            // A field never written can't be read: the callers then start it at zero.
            string valor = LerCampo(secao, campo);
            if (valor == null)
                throw new FiscalException(PririroException.OrigemException.FISCAL, PririroException.CodigoErro.ArquivoNaoLido);
            return valor;
        }

        internal void WriteXmlField(string secao, string campo, string valor)
        {
            XmlDocument documento = AbrirConfiguracao();
            XmlElement raiz = documento.DocumentElement;
            XmlElement elementoSecao = raiz[secao];
            if (elementoSecao == null)
                elementoSecao = (XmlElement)raiz.AppendChild(documento.CreateElement(secao));
            XmlElement elementoCampo = elementoSecao[campo];
            if (elementoCampo == null)
                elementoCampo = (XmlElement)elementoSecao.AppendChild(documento.CreateElement(campo));
            elementoCampo.InnerText = valor;
            documento.Save(ARQUIVO_CONFIGURACAO);
        }

        private static string LerCampo(string secao, string campo)
        {
            XmlElement elementoSecao = AbrirConfiguracao().DocumentElement[secao];
            if (elementoSecao == null || elementoSecao[campo] == null)
                return null;
            return elementoSecao[campo].InnerText;
        }

        private static XmlDocument AbrirConfiguracao()
        {
            XmlDocument documento = new XmlDocument();
            if (File.Exists(ARQUIVO_CONFIGURACAO))
                documento.Load(ARQUIVO_CONFIGURACAO);
            else
                documento.AppendChild(documento.CreateElement("PririroFiscal"));
            return documento;
        }
        #endregion
    }
}
