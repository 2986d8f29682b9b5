using System;
using System.Collections.Generic;
using System.Collections;
using System.Globalization;
using System.Runtime.Serialization;
using System.IO;
using System.Text.RegularExpressions;
using System.Runtime.Serialization.Formatters.Binary;

using Pririro.Fiscal;
using Pririro.Fiscal.ECF;
using Pririro.Fiscal.ECF.Informacoes;
using Pririro.Fiscal.ECF.OperacoesNaoFiscais;
using Pririro.Util;
using Pririro.Texto;

namespace Pririro.Fiscal.ECF.CupomFiscal
{
    /// <summary>
    /// A classe CupomFiscal é utilizada para realizar a operação de emissão de cupons fiscais. 
    /// Esta operação é iniciada com o comando Abrir, a partir de então os itens de venda poderão ser registrados com o comando Vender. 
    /// Ajustes de acréscimo e desconto podem ser realizados por item ou por subtotal, 
    /// assim como cancelamentos de itens ou até mesmo do cupom completo. 
    /// Será possível efetuar custumização dos itens de venda como cancelamento de registro de item, 
    /// inibição de cálculo dos tributos, substituição do símbolo da unidade de medida (como litro, kilo, etc), 
    /// aumento da capacidade de caracteres da descrição dos itens e o recebimento dos pagamentos utilizados no cancelamento.(1)
    /// 
    /// Durante a operação do cupom fiscal os estados do mesmo podem ser consultados, sendo possível verificar se ele está: 
    /// aberto ou fechado, se está vazio ou recebendo itens, ou ainda, se está em pagamento ou subtotalizado.(2)
    /// 
    /// O pagamento de um cupom fiscal aberto pode ser efetuado com diversas formas (ex. dinheiro, cheque, cartão de crédito).(3)
    /// 
    /// Após finalizar os recebimentos de todas as formas, o cupom poderá ser fechado com ou sem a inclusão de mensagens promocionais ou publicitárias.
    /// 
    /// Os comandos desta classe permitem o controle dos estados de um cupom fiscal, sendo possível consultar todos os estados e a qualquer momento uma operação nova pode ser iniciada,
    ///  mesmo que o cupom anterior não tenha sido fechado.(2)
    /// </summary>
    [Serializable]
    public sealed class CupomFiscal : System.Runtime.Serialization.ISerializable
    {
        /// <summary>
        /// The receipt state is written to this file name relative to the process working
        /// directory. Each save replaces the whole file, so it always holds only the latest
        /// snapshot of the open receipt.
        /// </summary>
        internal const string CUPOM_FISCAL_FILE = "cupomFiscal.bin";

        private decimal acrescimoSubTotal;
        private Aliquotas aliquotas;
        private decimal auxAcrescimo;

        private decimal auxDesconto;
        private Bilhete bilhete;
        internal bool cooInicialJaSalvo;
        private RefreshStatus countersRefreshed;
        private decimal descontoSubTotal;
        private bool dirtyData;
        private int numeroItensValidos;


        private int codVendedor;
        private Cliente cliente;
        private ComunicacaoFiscal comunicacao;
        internal PagamentosEfetuados pagamentos;
        private ImpressoraFiscal printer;
        private StatusCupom status;
        private EstadoCupom statusClass;
        private decimal subTotal;
        private TipoAcrescimoDesconto tipoAcrescimoSubTotal;
        private TipoAcrescimoDesconto tipoDescontoSubTotal;
        private bool truncamento;
        private Item ultimoItemCancelado;
        private decimal valorPago;
        private Itens itens;
        private Itens listaAcrescidos;
        private Itens listaCancelados;
        private Itens listaDescontados;
        private Itens listaVendidos;
        private int numero;
        private FormasPagamento formasPagamento;
        private decimal totalVendido;

        #region Constructors
        internal CupomFiscal()
        {
            this.status = StatusCupom.NaoInicializado;
            this.itens = new Itens();
            this.cliente = new Cliente();
            this.truncamento = true;
            this.pagamentos = new PagamentosEfetuados();
            this.codVendedor = -1;
        }

        internal CupomFiscal(ComunicacaoFiscal comunicacao, ImpressoraFiscal printer)
        {
            this.status = StatusCupom.NaoInicializado;
            this.itens = new Itens();
            this.cliente = new Cliente();
            this.truncamento = true;
            this.pagamentos = new PagamentosEfetuados();
            this.codVendedor = -1;
            this.comunicacao = comunicacao;
            this.printer = printer;
            this.RecuperarStatusInfo();
        }


        /// <summary>
        /// Deserialization constructor used when the state file is read back. The defaults are set
        /// first so that every field has a value before the stored ones are applied. Every key read
        /// here must match a key written in GetObjectData.
        /// </summary>
        internal CupomFiscal(SerializationInfo info, StreamingContext context)
        {
            this.status = StatusCupom.NaoInicializado;
            this.itens = new Itens();
            this.cliente = new Cliente();
            this.truncamento = true;
            this.pagamentos = new PagamentosEfetuados();
            this.codVendedor = -1;

            // Status flags are stored as uint and cast back, so the StatusCupom values must not be
            // renumbered once state files exist.
            this.status = (StatusCupom)info.GetUInt32("status");
            this.acrescimoSubTotal = info.GetDecimal("acrescimoSubTotal");
            this.descontoSubTotal = info.GetDecimal("descontoSubTotal");
            this.valorPago = info.GetDecimal("valorPago");
            this.subTotal = info.GetDecimal("subTotal");
            this.countersRefreshed = (RefreshStatus)info.GetUInt32("countersRefreshed");
            this.itens = (Itens)info.GetValue("itens", this.itens.GetType());
            this.pagamentos = (PagamentosEfetuados)info.GetValue("pagamentos", this.pagamentos.GetType());
            this.numero = info.GetInt32("numero");
            this.dirtyData = info.GetBoolean("dirtyData");
            this.numeroItensValidos = info.GetInt32("numeroItensValidos");
            this.totalVendido = info.GetDecimal("totalVendido");
            this.auxAcrescimo = info.GetDecimal("auxAcrescimo");
            this.auxDesconto = info.GetDecimal("auxDesconto");

            // "cliente" is written only when the customer is not null, so a missing key is
            // expected here. Any failure reading it leaves the customer null.
            try
            {
                this.cliente = (Cliente)info.GetValue("cliente", this.cliente.GetType());
            }
            catch
            {
                this.cliente = null;
            }
            // The last cancelled item is not serialized on its own. It is rebuilt by scanning the
            // items from the end and cloning the first cancelled one found.
            if (this.itens.Count > 0)
            {
                for (int i = this.itens.Count - 1; i >= 0; i--)
                {
                    if (this.itens[i].Status.Cancelado)
                    {
                        this.ultimoItemCancelado = (Item)this.itens[i].Clone();
                        break;
                    }
                }
            }
        }
        #endregion
        #region Members

        /// <summary>
        /// Inicia uma venda, iniciando a impressão de um cupom fiscal. 
        /// Caso o cupom esteja formatado com mensagens de rodapé, as mesmas serão impressas em um Cupom Adicional.
        /// </summary>
        /// <returns>Número do cupom da venda aberta</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso já tenha cupom aberto</exception>
        public int Abrir()
        {
            // Convenience overload that opens the receipt with an empty customer, which sends no
            // CPF/CNPJ field.
            ImpressoraFiscal.Logger.LogMethod(this, "Abrir");
            return this.Abrir(new Cliente());
        }

        /// <summary>
        /// Inicia uma venda, iniciando a impressão de um cupom fiscal. 
        /// Caso o cupom esteja formatado com mensagens de rodapé, as mesmas serão impressas em um Cupom Adicional.
        /// </summary>
        /// <param name="cliente">Objeto representando o cliente</param>
        /// <returns>Número do cupom da venda aberta</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="ParametroInvalidoException">Cpf fornecido é inválido</exception>
        /// <exception cref="FiscalException">Caso já tenha cupom aberto</exception>
        public int Abrir(Cliente cliente)
        {
            // Builds the identification field sent with command 0 and opens the receipt. The local
            // state is reset only after the printer accepts the command, so a refused open leaves
            // the previous receipt's state untouched.
            ImpressoraFiscal.Logger.LogMethod(this, "Abrir", cliente);
            this.cliente = cliente;
            string cpfCnpj = "";
            // The CPF/CNPJ may contain only digits, '/', '-' and '.', and at most 29 characters.
            // It is padded to a fixed 29-character field.
            if (cliente.CpfCgc.Length > 0)
            {
                Regex rgx = new Regex("[^0-9/\\-.]");
                if (rgx.IsMatch(cliente.CpfCgc) || cliente.CpfCgc.Length > 29)
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                }
                cpfCnpj = cliente.CpfCgc.PadRight(29, ' ');
            }

            // Name and address are sent only under the new convention. The name is a 30-character
            // field after the 29-character document, and the address is an 80-character field
            // starting at position 59. With every field filled, the string is 29 + 30 + 80 = 139
            // characters.
            if (this.comunicacao.ConvenioNovo)
            {
                if (cliente.Nome.Length > 0)
                {
                    // PadLeft(29) fills the document slot with spaces when no CPF was given, so
                    // the name still starts at position 29.
                    cpfCnpj = cpfCnpj.PadLeft(29, ' ') + cliente.Nome.PadRight(30, ' ');
                }
                if (cliente.Endereco.Length > 0)
                {
                    // PadRight(59) brings the string to 59 characters before the 80-character
                    // address is appended.
                    cpfCnpj = cpfCnpj.PadRight(59, ' ') + cliente.Endereco.PadRight(80, ' ');
                }
            }
            // Decides whether this open must record the first COO of the period. If the printer
            // already shows gross sales, the initial COO counts as already saved. Otherwise this
            // is the first receipt and its number becomes the initial COO.
            bool salvaCooInicial = false;
            // Keeps the logger from closing between the several printer exchanges of this
            // operation. It is set back to false at the end of the method.
            ImpressoraFiscal.Logger.SkipClosing = true;
            if (!this.cooInicialJaSalvo)
            {
                try
                {
                    if (this.printer.Informacao.VendaBruta > 0)
                    {
                        this.cooInicialJaSalvo = true;
                    }
                    else
                    {
                        salvaCooInicial = true;
                    }
                }
                catch(FiscalException fse)
                {
                    // When the fiscal memory is not initialized, the stored COO range is checked
                    // instead, and the initial COO is not saved by this open. Other
                    // FiscalException codes are swallowed here and the open goes ahead.
                    if (fse.Codigo == PririroException.CodigoErro.FISCAL_NAO_INICIALIZADO)
                    {
                        VerificaCOOs();
                        salvaCooInicial = false;
                    }
                }
            }

            // Command 0 opens the receipt. With an empty identification string, the printer
            // receives no customer data.
            Comando comando = new Comando((byte)0, cpfCnpj);
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL;

            StatusImpressora status = this.comunicacao.Envia(comando);

            this.status = StatusCupom.Aberto;
            this.itens = new Itens();
            this.pagamentos.Clear();
            status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);

            this.valorPago = 0;
            this.acrescimoSubTotal = 0;
            this.descontoSubTotal = 0;
            // Setting the number to 0 makes the Numero property query the printer the next time it
            // is read. The save and SalvarCOOs below both read Numero, so the returned value is
            // the new receipt's number.
            this.numero = 0;
            this.subTotal = 0;
            this.numeroItensValidos = 0;
            this.totalVendido = 0;
            this.auxDesconto = 0;
            this.auxAcrescimo = 0;

            this.dirtyData = false;
            // Dropping the cached item lists together with RefreshStatus.Ninguem means each list
            // is rebuilt from the empty item set the first time it is read.
            this.listaAcrescidos = this.listaCancelados = this.listaDescontados = this.listaVendidos = null;
            this.countersRefreshed = RefreshStatus.Ninguem;

            // State is saved before the COOs so the file reflects the open receipt even if writing
            // the XML fields fails.
            this.SalvarEstadoCupom();
            SalvarCOOs(salvaCooInicial);

            // Closes any pending management-report status after the receipt is opened.
            this.printer.OperacaoNaoFiscal.FecharStatusRelatorio();
            
            ImpressoraFiscal.Logger.SkipClosing = false;

            return this.numero;
        }

        /// <summary>
        /// Inicia uma venda para o vendedor passado como parametro, iniciando a impressão de um cupom fiscal. 
        /// Caso o cupom esteja formatado com mensagens de rodapé, as mesmas serão impressas em um Cupom Adicional.
        /// </summary>
        /// <param name="codVendedor">Codigo vendedor iniciando o cupom</param>
        /// <returns>Número do cupom da venda aberta</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso já tenha cupom aberto</exception>
        public int Abrir(int codVendedor)
        {
            return this.Abrir(codVendedor, new Cliente());
        }

        #region Deprecated Methods
        public int Abrir(string cpfCliente)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Abrir", cpfCliente);
            return this.Abrir(new Cliente(cpfCliente));
        }

        public int Abrir(int codVendedor, Cliente cliente)
        {
            // The seller code is kept on the instance and is not sent to the printer here.
            this.codVendedor = codVendedor;
            return this.Abrir(cliente);
        }

        public int Abrir(string cpfCliente, string nomeCliente)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Abrir", cpfCliente, nomeCliente);
            return this.Abrir(new Cliente(cpfCliente, nomeCliente));
        }

        public int Abrir(string cpfCliente, string nomeCliente, string enderecoCliente)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Abrir", cpfCliente, nomeCliente, enderecoCliente);
            return this.Abrir(new Cliente(cpfCliente, nomeCliente, enderecoCliente));
        }
        #endregion Deprecated Methods


        /// <summary>
        /// Inicia uma venda de bilhete de passagem, iniciando a impressão de um cupom fiscal. 
        /// </summary>
        /// <param name="bilhete">Objeto representando o bilhete</param>
        /// <returns>Número do cupom da venda aberta</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="ParametroInvalidoException">Caso o objeto não esteja preenchido corretamente</exception>
        /// <exception cref="FiscalException">Caso a operação não seja permitida</exception>
        public int AbrirBilhetePassagem(Bilhete bilhete)
        {
            // Opens a passenger-ticket receipt with command 37. Field limits: origin, destination,
            // line, prefix, agent and agency up to 40 characters; seat 1–2; platform 1–3. Origin,
            // destination, seat and platform are required.
            ImpressoraFiscal.Logger.LogMethod(this, "AbrirBilhetePassagem", bilhete);

            this.bilhete = bilhete;

            // Valida o objeto / valores contidos no objeto
            if (
                bilhete.Origem == null
                || bilhete.Origem.Length == 0
                || bilhete.Origem.Length > 40
                )
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            if (
                bilhete.Destino == null
                || bilhete.Destino.Length == 0
                || bilhete.Destino.Length > 40
                )
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            if (
                bilhete.Poltrona == null
                || bilhete.Poltrona.Length == 0
                || bilhete.Poltrona.Length > 2
                )
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            if (
                bilhete.Plataforma == null
                || bilhete.Plataforma.Length == 0
                || bilhete.Plataforma.Length > 3
                )
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            if (
                bilhete.Linha != null
                && bilhete.Linha.Length > 40
                )
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            if (
                bilhete.Prefixo != null
                && bilhete.Prefixo.Length > 40
                )
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            if (
                bilhete.Agente != null
                && bilhete.Agente.Length > 40
                )
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            if (
                bilhete.Agencia != null
                && bilhete.Agencia.Length > 40
                )
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }
            // Extra limits for the extended ticket: destination state up to 2 characters,
            // passenger ID up to 29, address up to 80.
            if (bilhete is BilheteExtendido)
            {
                if (
                    ((BilheteExtendido)bilhete).UFDestino != null
                    && ((BilheteExtendido)bilhete).UFDestino.Length > 2
                    )
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                }

                if (
                    ((BilheteExtendido)bilhete).RGPassageiro != null
                    && ((BilheteExtendido)bilhete).RGPassageiro.Length > 29
                    )
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                }

                if (
                    ((BilheteExtendido)bilhete).EnderecoPassageiro != null
                    && ((BilheteExtendido)bilhete).EnderecoPassageiro.Length > 80
                    )
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                }
            }

            // Monta a string com os parâmetros de acordo com o convênios
            string bilheteFormatado = null;
            // New-convention layout: "000", origin, destination, line and three more 40-character
            // blocks (two left blank), agency, boarding time as 12 digits day first, seat as 2
            // digits, platform as 3 characters, and one transport-type digit. That fixed part is 3
            // + 6×40 + 12 + 2 + 3 + 1 = 261 characters.
            if (this.comunicacao.ConvenioNovo && bilhete is BilheteExtendido)
            {
                bilheteFormatado += "000" + bilhete.Origem.PadRight(40, ' ') +
                    bilhete.Destino.PadRight(40, ' ');

                if (bilhete.Linha != null)
                    bilheteFormatado += bilhete.Linha.PadRight(40, ' ');
                else
                    bilheteFormatado = bilheteFormatado.PadRight(bilheteFormatado.Length + 40, ' ');

                // Two blank 40-character blocks stand in the positions of the prefix and agent,
                // which this layout does not carry.
                bilheteFormatado = bilheteFormatado.PadRight(bilheteFormatado.Length + 40, ' ');
                bilheteFormatado = bilheteFormatado.PadRight(bilheteFormatado.Length + 40, ' ');

                if (bilhete.Agencia != null)
                    bilheteFormatado += bilhete.Agencia.PadRight(40, ' ');
                else
                    bilheteFormatado = bilheteFormatado.PadRight(bilheteFormatado.Length + 40, ' ');

                // The seat is zero-padded on the left, so "7" is sent as "07".
                bilheteFormatado += bilhete.Embarque.ToString("ddMMyyHHmmss") +
                    bilhete.Poltrona.PadLeft(2, '0');

                if (bilhete.Plataforma != null)
                    bilheteFormatado += bilhete.Plataforma.PadRight(3, ' ');
                else
                    bilheteFormatado = bilheteFormatado.PadRight(bilheteFormatado.Length + 3, ' ');

                // One digit per transport type. If no listed type matches, no digit is appended
                // and every later field shifts left by one.
                if (((BilheteExtendido)bilhete).Tipo == TipoBilhete.RodoviarioIntermunicipal)
                    bilheteFormatado += "0";
                else if (((BilheteExtendido)bilhete).Tipo == TipoBilhete.FerroviarioIntermunicipal)
                    bilheteFormatado += "1";
                else if (((BilheteExtendido)bilhete).Tipo == TipoBilhete.AquaviarioIntermunicipal)
                    bilheteFormatado += "2";
                else if (((BilheteExtendido)bilhete).Tipo == TipoBilhete.RodoviarioInterestadual)
                    bilheteFormatado += "3";
                else if (((BilheteExtendido)bilhete).Tipo == TipoBilhete.FerroviarioInterestadual)
                    bilheteFormatado += "4";
                else if (((BilheteExtendido)bilhete).Tipo == TipoBilhete.AquaviarioInterestadual)
                    bilheteFormatado += "5";
                else if (((BilheteExtendido)bilhete).Tipo == TipoBilhete.RodoviarioInternacional)
                    bilheteFormatado += "6";
                else if (((BilheteExtendido)bilhete).Tipo == TipoBilhete.FerroviarioInternacional)
                    bilheteFormatado += "7";
                else if (((BilheteExtendido)bilhete).Tipo == TipoBilhete.AquaviarioInternacional)
                    bilheteFormatado += "8";

                // These trailing fields are appended only when filled, so a missing one also drops
                // its width from the string. An empty state code means the passenger ID starts
                // where the state code would have been.
                if (((BilheteExtendido)bilhete).UFDestino != null && ((BilheteExtendido)bilhete).UFDestino.Length > 0)
                {
                    bilheteFormatado += ((BilheteExtendido)bilhete).UFDestino.PadRight(2, ' ');
                }
                if (((BilheteExtendido)bilhete).RGPassageiro != null && ((BilheteExtendido)bilhete).RGPassageiro.Length > 0)
                {
                    bilheteFormatado += ((BilheteExtendido)bilhete).RGPassageiro.PadRight(29, ' ');
                }
                if (((BilheteExtendido)bilhete).NomePassageiro != null && ((BilheteExtendido)bilhete).NomePassageiro.Length > 0)
                {
                    bilheteFormatado += ((BilheteExtendido)bilhete).NomePassageiro.PadRight(30, ' ');
                }
                if (((BilheteExtendido)bilhete).EnderecoPassageiro != null && ((BilheteExtendido)bilhete).EnderecoPassageiro.Length > 0)
                {
                    bilheteFormatado += ((BilheteExtendido)bilhete).EnderecoPassageiro.PadRight(80, ' ');
                }
            }
            else
            {
                // Old-convention layout: a leading "0", a flag for whether the amount paid is
                // printed at the end, a flag for emphasized printing, six 40-character text
                // blocks, boarding time, seat and platform. That is 3 + 240 + 12 + 2 + 3 = 260
                // characters.
                bilheteFormatado += "0";
                if (this.bilhete.ValorPagoFinalCupom)
                    bilheteFormatado += "1";
                else
                    bilheteFormatado += "0";

                if (this.bilhete.Enfatizado)
                    bilheteFormatado += "1";
                else bilheteFormatado += "0";

                bilheteFormatado += bilhete.Origem.PadRight(40, ' ') +
                    bilhete.Destino.PadRight(40, ' ');

                if (bilhete.Linha != null)
                    bilheteFormatado += bilhete.Linha.PadRight(40, ' ');
                else
                    bilheteFormatado = bilheteFormatado.PadRight(bilheteFormatado.Length + 40, ' ');

                if (bilhete.Prefixo != null)
                    bilheteFormatado += bilhete.Prefixo.PadRight(40, ' ');
                else
                    bilheteFormatado = bilheteFormatado.PadRight(bilheteFormatado.Length + 40, ' ');

                if (bilhete.Agente != null)
                    bilheteFormatado += bilhete.Agente.PadRight(40, ' ');
                else
                    bilheteFormatado = bilheteFormatado.PadRight(bilheteFormatado.Length + 40, ' ');

                if (bilhete.Agencia != null)
                    bilheteFormatado += bilhete.Agencia.PadRight(40, ' ');
                else
                    bilheteFormatado = bilheteFormatado.PadRight(bilheteFormatado.Length + 40, ' ');

                bilheteFormatado += bilhete.Embarque.ToString("ddMMyyHHmmss") +
                    bilhete.Poltrona.PadLeft(2, '0');

                if (bilhete.Plataforma != null)
                    bilheteFormatado += bilhete.Plataforma.PadRight(3, ' ');
                else
                    bilheteFormatado = bilheteFormatado.PadRight(bilheteFormatado.Length + 3, ' ');
            }
            // Same initial-COO handling as in Abrir.
            bool salvaCooInicial = false;

            ImpressoraFiscal.Logger.SkipClosing = true;
            if (!this.cooInicialJaSalvo)
            {
                try
                {
                    if (this.printer.Informacao.VendaBruta > 0)
                    {
                        this.cooInicialJaSalvo = true;
                    }
                    else
                    {
                        salvaCooInicial = true;
                    }
                }
                catch (FiscalException fse)
                {
                    if (fse.Codigo == PririroException.CodigoErro.FISCAL_NAO_INICIALIZADO)
                    {
                        VerificaCOOs();
                        salvaCooInicial = false;
                    }
                }
            }

            Comando comando = new Comando((byte)37, bilheteFormatado);
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL;

            StatusImpressora status = this.comunicacao.Envia(comando);

            this.status = StatusCupom.Aberto;
            this.itens = new Itens();
            this.pagamentos.Clear();
            status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);

            // As in Abrir, auxAcrescimo and auxDesconto are reset as well.
            this.valorPago = 0;
            this.acrescimoSubTotal = 0;
            this.descontoSubTotal = 0;
            this.numero = 0;
            this.subTotal = 0;
            this.numeroItensValidos = 0;
            this.totalVendido = 0;
            this.auxDesconto = 0;
            this.auxAcrescimo = 0;

            this.dirtyData = false;
            this.listaAcrescidos = this.listaCancelados = this.listaDescontados = this.listaVendidos = null;
            this.countersRefreshed = RefreshStatus.Ninguem;

            this.SalvarEstadoCupom();
            SalvarCOOs(salvaCooInicial);

            this.printer.OperacaoNaoFiscal.FecharStatusRelatorio();

            ImpressoraFiscal.Logger.SkipClosing = false;

            return this.numero;
        }

        /// <summary>
        /// Opens a linked (credit/debit) report for the first payment that is not cash and still
        /// allows linked reports. Without such a payment, VINCULADO_INEXISTENTE is thrown.
        /// </summary>
        public Relatorio AbrirVinculado()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "AbrirVinculado");
            ImpressoraFiscal.Logger.SkipClosing = true;

            PagamentoEfetuado pagamento = null;
            foreach (PagamentoEfetuado pag in this.pagamentos)
            {
                // The match ignores case, so "Dinheiro" and "DINHEIRO" are both treated as cash.
                if (pag.Descricao.ToUpper().CompareTo("DINHEIRO") != 0
                    && pag.vinculadosPermitidos > 0)
                {
                    pagamento = pag;
                    break;
                }
            }
            if (pagamento == null)
            {
                throw new FiscalException(PririroException.OrigemException.OP_NAO_FISCAL, PririroException.CodigoErro.VINCULADO_INEXISTENTE);
            }

            Relatorio relatorio = null;
            if (!this.comunicacao.ConvenioNovo)
            {
                // Under the old convention, the one-argument open is tried first. If the printer
                // answers OPERACAO_INVALIDA, the three-argument form is retried with the model
                // temporarily set to PRIRIRO_MP20MI. The saved model is restored on both the
                // success and the failure path.
                try
                {
                    relatorio = this.printer.OperacaoNaoFiscal.AbrirVinculado(pagamento.Descricao);
                }
                catch (FiscalException fse)
                {
                    if (fse.Codigo == PririroException.CodigoErro.OPERACAO_INVALIDA)
                    {
                        ModeloImpressora modeloSalvo = comunicacao.ModeloImpressora;
                        try
                        {
                            this.comunicacao.ModeloImpressora = ModeloImpressora.PRIRIRO_MP20MI;

                            relatorio = this.printer.OperacaoNaoFiscal.AbrirVinculado(pagamento.Descricao, pagamento.Valor, this.Numero);
                            this.comunicacao.ModeloImpressora = modeloSalvo;
                        }
                        catch
                        {
                            this.comunicacao.ModeloImpressora = modeloSalvo;
                            throw;
                        }
                    }
                    else
                    {
                        throw;
                    }
                }
            }
            else
            {
                relatorio = this.printer.OperacaoNaoFiscal.AbrirVinculado(pagamento.Descricao, pagamento.Valor, this.Numero);
            }
            this.SalvarEstadoCupom();
            ImpressoraFiscal.Logger.SkipClosing = false;
            return relatorio;
        }

        /// <summary>
        /// Realiza um acréscimo ou desconto em um item específico do cupom fiscal.
        /// </summary>
        /// <param name="numeroSequencial">Número sequencial(1-999) do item a sofrer o acréscimo ou desconto</param>
        /// <param name="tipoOperacao">Acréscimo ou desconto</param>
        /// <param name="tipo">Tipo do valor(Percentual ou Valor)</param>
        /// <param name="valorAcresDesc">Valor do acréscimo ou desconto</param>
        /// <returns>Item com acrescimo/desconto efetuado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item AcrescerDescontarItem(string numeroSequencial, TipoOperacao tipoOperacao, TipoAcrescimoDesconto tipo, decimal valorAcresDesc)
        {
            // Per-item surcharge or discount with command 93, accepted only under the new
            // convention. The parameter is 1 operation byte ('A' or 'D'), 3 digits of sequence
            // number, then the value: 4 characters for a percentage, 8 for an amount.
            ImpressoraFiscal.Logger.LogMethod(this, "AcrescerDescontarItem", numeroSequencial, tipoOperacao, tipo, valorAcresDesc);
            if (!this.comunicacao.ConvenioNovo)
            {
                throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_ITEM, PririroException.CodigoErro.IMPRESSORA_INVALIDA);
            }
            // The sequence number must be numeric and at most 3 digits; it is zero-padded to 3
            // later. A longer value would not fit the field.
            if (numeroSequencial.Length > 3)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_ITEM, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }
            if (!Validacao.IsNumber(numeroSequencial))
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_ITEM, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }
            if (valorAcresDesc < 0)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_ITEM, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            string valor = "";
            Validacao validacao = new Validacao(this.truncamento, false);
            // The value is rounded or truncated to the receipt's decimal places before formatting,
            // so the local item gets the same amount the printer applies.
            valorAcresDesc = validacao.FormataCasasDecimais(valorAcresDesc);

            if (tipo == TipoAcrescimoDesconto.Percentual)
            {
                valor = validacao.FormataValor(valorAcresDesc, 4);
            }
            else
            {
                valor = validacao.FormataValor(valorAcresDesc, 8);
            }

            if (valor.Length < 1 || valor.Length > ((tipo == TipoAcrescimoDesconto.Percentual) ? 4 : 8))
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_ITEM, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }
            numeroSequencial = numeroSequencial.PadLeft(3, '0');

            Comando comando = new Comando((byte)93);
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_ITEM;

            byte[] parametro = new byte[4 + valor.Length];
            parametro[0] = ((tipoOperacao == TipoOperacao.Acrescimo) ? (byte)'A' : (byte)'D');
            Conversoes.StringToArray(numeroSequencial).CopyTo(parametro, 1);
            Conversoes.StringToArray(valor).CopyTo(parametro, 4);

            comando.ParametrosEntrada = parametro;

            StatusImpressora status = this.comunicacao.Envia(comando);

            // Items are stored in sale order, so sequence N is at index N-1. The local item is
            // updated only after the printer accepts the command.
            Item itemModificado = this.itens[(Convert.ToInt32(numeroSequencial) - 1)];
            if (itemModificado != null)
            {
                if (tipoOperacao == TipoOperacao.Acrescimo)
                {
                    itemModificado.Acrescer(tipo, valorAcresDesc);
                }
                else
                {
                    itemModificado.Descontar(tipo, valorAcresDesc);
                }
                this.countersRefreshed = RefreshStatus.TodoMundo;
            }
            else
            {
                // When the local item is missing, dirtyData makes SubTotal read the value from the
                // printer from then on.
                this.dirtyData = true;
            }
            status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);

            this.SalvarEstadoCupom();
            return (itemModificado != null) ? (Item)itemModificado.Clone() : null;
        }

        /// <summary>
        /// Realiza um acréscimo ou desconto sobre o subtotal do cupom fiscal. 
        /// Os valores totais modelos antigos das impressoras não são atualizados através de um subtotal. 
        /// Este ajuste é refletido apenas no cupom recebido na venda.
        /// </summary>
        /// <param name="tipoOperacao">Acréscimo ou desconto</param>
        /// <param name="tipo">Tipo do valor(Percentual ou Valor)</param>
        /// <param name="valorAcresDesc">Valor do acréscimo ou desconto</param>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public void AcrescerDescontarSubTotal(TipoOperacao tipoOperacao, TipoAcrescimoDesconto tipo, decimal valorAcresDesc)
        {
            // Subtotal surcharge or discount. A percentage uses uppercase 'A'/'D' with 4
            // characters. An amount uses lowercase 'a'/'d' with 14 characters.
            ImpressoraFiscal.Logger.LogMethod(this, "AcrescerDescontarSubTotal", tipoOperacao, tipo, valorAcresDesc);
            if (valorAcresDesc < 0)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_ITEM, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            Validacao val = new Validacao(this.truncamento, false);
            valorAcresDesc = val.FormataCasasDecimais(valorAcresDesc);

            string valor = "";
            if (tipo == TipoAcrescimoDesconto.Percentual)
            {
                valor = val.FormataValor(valorAcresDesc, 4);
            }
            else
            {
                valor = val.FormataValor(valorAcresDesc, 14);
            }
            if (valor == null)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_ITEM, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }
            if (valor.Length < 1 || valor.Length > (tipo == TipoAcrescimoDesconto.Percentual ? 4 : 14))
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_ITEM, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }
            byte op;
            if (tipo == TipoAcrescimoDesconto.Percentual)
            {
                op = (tipoOperacao == TipoOperacao.Acrescimo) ? (byte)'A' : (byte)'D';
            }
            else
            {
                op = (tipoOperacao == TipoOperacao.Acrescimo) ? (byte)'a' : (byte)'d';
            }

            StatusImpressora status;
            // Under the new convention the adjustment is sent at once with command 104.
            if (this.comunicacao.ConvenioNovo)
            {
                Comando comando = new Comando((byte)104);
                comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_SUBTOTAL;

                byte[] parametros = new byte[1 + (valor).Length];
                parametros[0] = op;
                Conversoes.StringToArray(valor).CopyTo(parametros, 1);

                comando.ParametrosEntrada = parametros;
                status = this.comunicacao.Envia(comando);
                this.countersRefreshed = RefreshStatus.TodoMundo;
            }
            else
            {
                // Under the old convention nothing is sent here. The StatusImpressora objects with
                // printer-style codes report the state conditions locally, and the adjustment is
                // only stored until Totalizar sends it.
                if ((this.status & StatusCupom.Totalizado) != 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 64, PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_SUBTOTAL);
                }
                if ((this.status & StatusCupom.SubTotalizado) == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 171, PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_SUBTOTAL);
                }
                if (tipoOperacao == TipoOperacao.Acrescimo && acrescimoSubTotal > 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 172, PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_SUBTOTAL);
                }
                else if (tipoOperacao == TipoOperacao.Acrescimo && valorAcresDesc == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 174, PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_SUBTOTAL);
                }
                else if (tipoOperacao == TipoOperacao.Desconto && descontoSubTotal > 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 173, PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_SUBTOTAL);
                }
                else if (tipoOperacao == TipoOperacao.Desconto && valorAcresDesc == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 175, PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_SUBTOTAL);
                }
                status = new StatusImpressora(0x06, 0x00, 0x00, PririroException.OrigemException.CUPOM_FISCAL_ACRESCER_DESCONTAR_SUBTOTAL);
            }

            // The type is stored before CalcularAcrescimo or CalcularDesconto runs, because both
            // read the stored type and value.
            if (tipoOperacao == TipoOperacao.Acrescimo)
            {
                tipoAcrescimoSubTotal = tipo;
                acrescimoSubTotal = valorAcresDesc;
                CalcularAcrescimo();
            }
            else
            {
                tipoDescontoSubTotal = tipo;
                descontoSubTotal = valorAcresDesc;
                CalcularDesconto();
            }

            status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);
            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// Acrescenta o valor passado como argumento ao item passado como argumento.
        /// </summary>
        /// <param name="item">Objeto Item a receber o acréscimo</param>
        /// <param name="tipo">Tipo do Acréscimo</param>
        /// <param name="valor">Valor do Acréscimo</param>
        /// <returns>Item com acrescimo efetuado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item AcrescerItem(Item item, TipoAcrescimoDesconto tipo, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "AcrescerItem", item, tipo, valor);
            // Same as AcrescerDescontarItem with the item's own sequence number.
            return this.AcrescerDescontarItem(item.NumeroSequencial.ToString(), TipoOperacao.Acrescimo, tipo, valor);
        }

        /// <summary>
        /// Acrescenta o valor passado como argumento ao item, identificado pelo seu respectivo número sequencial no cupom, passado como argumento.
        /// </summary>
        /// <param name="numeroSequencial">Número sequencial do item a receber o acréscimo</param>
        /// <param name="tipo">Tipo do Acréscimo</param>
        /// <param name="valor">Valor do Acréscimo</param>
        /// <returns>Item com acrescimo efetuado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item AcrescerItem(int numeroSequencial, TipoAcrescimoDesconto tipo, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "AcrescerItem", numeroSequencial, tipo, valor);
            return this.AcrescerDescontarItem(numeroSequencial.ToString(), TipoOperacao.Acrescimo, tipo, valor);
        }

        /// <summary>
        /// Acrescenta o valor passado como argumento ao subtotal do cupom fiscal.
        /// </summary>
        /// <param name="tipo">Tipo do Acréscimo</param>
        /// <param name="valor">Valor do Acréscimo</param>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public void AcrescerSubTotal(TipoAcrescimoDesconto tipo, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "AcrescerSubTotal", tipo, valor);
            this.AcrescerDescontarSubTotal(TipoOperacao.Acrescimo, tipo, valor);
        }

        /// <summary>
        /// Records a payment locally. Linked reports are allowed only for forms flagged as TEF and
        /// never for index "01" (cash). The allowed count equals the number of installments.
        /// </summary>
        private void AddFormaToList(string descricao, decimal valor, string indice, int parcelas)
        {
            PagamentoEfetuado pagamento = new PagamentoEfetuado();
            pagamento.valor = valor;
            pagamento.descricao = descricao.TrimEnd();
            pagamento.parcelas = parcelas;

            // The printer's payment-form table is read once and cached until BuscarIndiceForma
            // clears it.
            if (this.formasPagamento == null)
            {
                formasPagamento = printer.Informacao.FormasPagamento;
            }
            
            bool flagTEF = false;

            foreach (FormaPagamento form in formasPagamento)
            {
                // The description is compared after trimming, because descriptions reach here
                // padded to 16 characters.
                if (pagamento.descricao == form.Descricao.Trim())
                {
                    flagTEF = form.flagTEF;
                    break;
                }
            }

            if (indice != "01")
            {
                if (flagTEF)
                    pagamento.vinculadosPermitidos = parcelas;
            }

            this.pagamentos.Adicionar(pagamento);
        }

        /// <summary>
        /// A clone is stored so later changes by the caller to its Item do not alter the recorded
        /// sale.
        /// </summary>
        private void AddItemToList(Item item)
        {
            this.itens.Adicionar((Item)item.Clone());
            this.countersRefreshed = RefreshStatus.TodoMundo;
        }

        /// <summary>
        /// Sends command 62 with sub-code 52 to extend the description of the next item. Null is
        /// sent as an empty text.
        /// </summary>
        public void AumentarDescricaoItem(string descricao)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "AumentarDescricaoItem", descricao);

            if (descricao == null)
                descricao = "";

            Comando comando = new Comando(new byte[] { 62, 52 }, descricao);
            comando.Origem = PririroException.OrigemException.CUPOM_AUMENTAR_DESCRICAO;
            this.comunicacao.Envia(comando);
        }

        /// <summary>
        /// Finds a tax rate by percentage, such as 18.00. The printer table is read once and
        /// cached. Under the old convention with no items sold yet, the table is read again and
        /// that fresh result takes precedence, so rates programmed before the first item are seen.
        /// </summary>
        private Aliquota BuscaAliquota(decimal percentual)
        {
            Aliquota aliquotaRet = null;
            if (this.aliquotas == null)
            {
                this.aliquotas = new Informacao(this.comunicacao, this.printer).Aliquotas;
            }
            foreach (Aliquota aliquota in this.aliquotas)
            {
                if (percentual == aliquota.Valor)
                {
                    aliquotaRet = aliquota;
                    break;
                }
            }
            if (!this.comunicacao.ConvenioNovo && this.itens.Count == 0)
            {

                this.aliquotas = new Informacao(this.comunicacao, this.printer).Aliquotas;
                foreach (Aliquota aliquota in this.aliquotas)
                {
                    if (percentual == aliquota.Valor)
                    {
                        return aliquota;
                    }
                }
            }
            return aliquotaRet;
        }

        /// <summary>
        /// Same lookup as BuscaAliquota, restricted to ISS rates, so an ICMS rate with the same
        /// percentage is never chosen.
        /// </summary>
        private Aliquota BuscaAliquotaIss(decimal percentual)
        {
            Aliquota aliquotaRet = null;
            if (this.aliquotas == null)
            {
                this.aliquotas = new Informacao(this.comunicacao, this.printer).Aliquotas;
            }
            foreach (Aliquota aliquota in this.aliquotas)
            {
                if (aliquota.Tipo == Aliquota.TipoAliquota.ISS && percentual == aliquota.Valor)
                {
                    aliquotaRet = aliquota;
                    break;
                }
            }
            if (!this.comunicacao.ConvenioNovo && this.itens.Count == 0)
            {

                this.aliquotas = new Informacao(this.comunicacao, this.printer).Aliquotas;
                foreach (Aliquota aliquota in this.aliquotas)
                {
                    if (aliquota.Tipo == Aliquota.TipoAliquota.ISS && percentual == aliquota.Valor)
                    {
                        return aliquota;
                    }
                }
            }
            return aliquotaRet;
        }

        /// <summary>
        /// Same cache-and-refresh rule as BuscaAliquota, matching by printer index.
        /// </summary>
        private Aliquota BuscaAliquotaIndice(int indice)
        {
            Aliquota aliquotaRet = null;
            if (this.aliquotas == null)
            {
                this.aliquotas = new Informacao(this.comunicacao, this.printer).Aliquotas;
            }
            foreach (Aliquota aliquota in this.aliquotas)
            {
                if (indice == aliquota.Indice)
                {
                    aliquotaRet = aliquota;
                    break;
                }
            }
            if (!this.comunicacao.ConvenioNovo && this.itens.Count == 0)
            {

                this.aliquotas = new Informacao(this.comunicacao, this.printer).Aliquotas;
                foreach (Aliquota aliquota in this.aliquotas)
                {
                    if (indice == aliquota.Indice)
                    {
                        return aliquota;
                    }
                }
            }
            return aliquotaRet;
        }

        /// <summary>
        /// Turns a payment-form name into its 2-digit printer index. The cached table is tried
        /// first with a trimmed, exact, case-sensitive match. Otherwise the printer is asked, and
        /// "XX" means the form is not programmed.
        /// </summary>
        private string BuscarIndiceForma(string forma)
        {
            if (this.formasPagamento == null)
            {
                formasPagamento = printer.Informacao.FormasPagamento;
            }

            foreach (FormaPagamento f in formasPagamento)
            {
                if (forma == f.Descricao.Trim())
                {
                    return f.indice.ToString().PadLeft(2, '0');
                }
            }

            string indice = printer.Informacao.BuscarIndiceFormaPagamento(forma);

            if (indice == "XX")
            {
                throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO, PririroException.CodigoErro.FORMA_PAGAMENTO_NAO_DEFINIDA);
            }

            // The cache is cleared after a lookup that missed it, so the next lookup reloads the
            // forms from the printer.
            formasPagamento = null;

            return indice;
        }

        /// <summary>
        /// Stores the percentage surcharge as an amount in auxAcrescimo, which TotalAcrescido
        /// prefers when it is positive. For these models it is forced to 0, so the total is always
        /// recomputed from the items. Example: subtotal 200.00 with 5% gives 10.00.
        /// </summary>
        private void CalcularAcrescimo()
        {
            if (printer.Informacao.ModeloImpressora == ModeloImpressora.ELGIN_IF8000
                || printer.Informacao.ModeloImpressora == ModeloImpressora.ELGIN_IF7000
                || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA026
                || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA007SL
                || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA106SL
                || printer.Informacao.ModeloImpressora == ModeloImpressora.PRIRIRO_MP20MI
                || printer.Informacao.ModeloImpressora == ModeloImpressora.PRIRIRO_MP20MI_TH
                || printer.Informacao.ModeloImpressora == ModeloImpressora.PRIRIRO_DP20MI
                || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA026_T
                || printer.Informacao.ModeloImpressora == ModeloImpressora.ELGIN_IF7000_TH)
            {
                auxAcrescimo = 0;
                return;
            }
            decimal tot = this.subTotal;
            // For an amount-type surcharge, auxAcrescimo keeps its previous value.
            if (this.tipoAcrescimoSubTotal == TipoAcrescimoDesconto.Percentual)
            {
                tot *= acrescimoSubTotal / 100;
                this.auxAcrescimo = Validacao.FormataCasasDecimais(tot, this.truncamento, false);
            }
        }
        /// <summary>
        /// Mirror of CalcularAcrescimo for discounts. Example: subtotal 200.00 with 2.5% gives
        /// 5.00, subject to the truncation rule.
        /// </summary>
        private void CalcularDesconto()
        {
            if (printer.Informacao.ModeloImpressora == ModeloImpressora.ELGIN_IF8000
                || printer.Informacao.ModeloImpressora == ModeloImpressora.ELGIN_IF7000
                || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA026
                || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA007SL
                || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA106SL
                || printer.Informacao.ModeloImpressora == ModeloImpressora.PRIRIRO_MP20MI
                || printer.Informacao.ModeloImpressora == ModeloImpressora.PRIRIRO_MP20MI_TH
                || printer.Informacao.ModeloImpressora == ModeloImpressora.PRIRIRO_DP20MI
                || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA026_T
                || printer.Informacao.ModeloImpressora == ModeloImpressora.ELGIN_IF7000_TH)
            {
                auxDesconto = 0;
                return;
            }

            decimal tot = this.subTotal;
            if (this.tipoDescontoSubTotal == TipoAcrescimoDesconto.Percentual)
            {
                tot *= descontoSubTotal / 100;
                this.auxDesconto = Validacao.FormataCasasDecimais(tot, this.truncamento, false);
            }
        }

        /// <summary>
        /// Cancela o cupom fiscal aberto. 
        /// </summary>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public void Cancelar()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Cancelar");
            this.Cancelar((Cliente)null);
        }

        /// <summary>
        /// Cancela o cupom fiscal aberto. 
        /// </summary>
        /// <param name="cliente">Dados do cliente a ser incluso no cupom ou nos relatórios gerenciais caso seja o cancelamento de um cupom vinculado</param>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public void Cancelar(Cliente cliente)
        {
            // Cancels the receipt with command 14. Under the old convention, an empty parameter is
            // always sent. Under the new convention, customer data is sent only when at least one
            // field is filled, as fixed fields of 29, 30 and 80 characters, 139 in total.
            ImpressoraFiscal.Logger.LogMethod(this, "Cancelar", cliente);
            string param = null;

            if (!this.comunicacao.ConvenioNovo)
            {
                param = "";
            }
            else if (cliente != null)
            {
                if (cliente.CpfCgc.Length > 0 || cliente.Nome.Length > 0 || cliente.Endereco.Length > 0)
                {
                    param = cliente.CpfCgc.PadRight(29, ' ') +
                        cliente.Nome.PadRight(30, ' ') +
                        cliente.Endereco.PadRight(80, ' ');
                }
            }
            // Read before the status changes. A receipt that was already closed updates its stored
            // record, while a receipt still open is saved as a new one.
            bool alterarBanco = this.Status.Encerrado;
            ImpressoraFiscal.Logger.SkipClosing = true;
            // Any pending report status is closed before the cancel command is sent.
            this.printer.OperacaoNaoFiscal.FecharStatusRelatorio();
            Comando comando = new Comando((byte)14, param);
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_CANCELAR;
            this.comunicacao.Envia(comando);

            // After a cancel, status holds only Cancelado, so every other flag is cleared.
            this.countersRefreshed = RefreshStatus.TodoMundo;
            this.status = StatusCupom.Cancelado;
            this.SalvarEstadoCupom();
            // Marks the printer information as needing a refresh, since the counters change after
            // a cancel.
            this.printer.Informacao.ToUpdate();
            ImpressoraFiscal.Logger.SkipClosing = false;

            if (this.printer.GerenciamentoDados != null && this.printer.GerenciamentoDados.GerenciaSintegra)
            {
                if (alterarBanco)
                {
                    this.printer.GerenciamentoDados.DataManager.UpdateCupom(this);
                }
                else
                {
                    this.printer.GerenciamentoDados.DataManager.SaveCupom(this);
                }
                // Database errors are reported after the printer cancel has already happened, so
                // the receipt stays cancelled even when this throws.
                if (this.printer.GerenciamentoDados.DataManager.OnError)
                {
                    throw this.printer.GerenciamentoDados.DataManager.Excecao;
                }
            }
            
            // The cached percentage amounts belong to the cancelled receipt and are cleared so the
            // next one starts from zero.
            this.auxAcrescimo = 0;
            this.auxDesconto = 0;
        }

        #region Deprecated Methods
        /// <summary>
        /// Cancela o cupom fiscal aberto. 
        /// </summary>
        /// <param name="cpfCliente">Cpf do cliente</param>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public void Cancelar(string cpfCliente)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Cancelar", cpfCliente);
            Cliente cliente = new Cliente(cpfCliente);
            this.Cancelar(cliente);
        }

        /// <summary>
        /// Cancela o cupom fiscal aberto. 
        /// </summary>
        /// <param name="cpfCliente">Cpf do cliente</param>
        /// <param name="nomeCliente">Nome do cliente</param>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public void Cancelar(string cpfCliente, string nomeCliente)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Cancelar", cpfCliente, nomeCliente);
            Cliente cliente = new Cliente(cpfCliente, nomeCliente);
            this.Cancelar(cliente);
        }

        /// <summary>
        /// Cancela o cupom fiscal aberto. 
        /// </summary>
        /// <param name="cpfCliente">Cpf do cliente</param>
        /// <param name="nomeCliente">Nome do cliente</param>
        /// <param name="enderecoCliente">Endereço do cliente</param>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public void Cancelar(string cpfCliente, string nomeCliente, string enderecoCliente)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Cancelar", cpfCliente, nomeCliente, enderecoCliente);
            Cliente cliente = new Cliente(cpfCliente, nomeCliente, enderecoCliente);
            this.Cancelar(cliente);
        }
        #endregion Deprecated Methods


        /// <summary>
        /// Cancela um acréscimo ou desconto em um item específico do cupom fiscal
        /// </summary>
        /// <param name="numeroSequencial">Número sequencial do item a ter o desconto cancelado</param>
        /// <param name="tipoOperacao">Acréscimo ou desconto</param>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item CancelarAcrescimoDescontoItem(string numeroSequencial, TipoOperacao tipoOperacao)
        {
            // Cancels an item surcharge or discount with command 114, accepted only under the new
            // convention. The parameter is 'A' or 'D' followed by the 3-digit sequence, so item 7
            // is sent as "D007".
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarAcrescimoDescontoItem", numeroSequencial, tipoOperacao);

            if (!this.comunicacao.ConvenioNovo)
            {
                throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ACRESCER_DESCONTAR_ITEM, PririroException.CodigoErro.IMPRESSORA_INVALIDA);
            }
            if (numeroSequencial.Length > 3)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ACRESCER_DESCONTAR_ITEM, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }
            if (!Validacao.IsNumber(numeroSequencial))
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ACRESCER_DESCONTAR_ITEM, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            string valor = (tipoOperacao == TipoOperacao.Acrescimo) ? "A" : "D";

            valor += numeroSequencial.PadLeft(3, '0');

            Comando comando = new Comando((byte)114, valor);
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ACRESCER_DESCONTAR_ITEM;

            StatusImpressora status = this.comunicacao.Envia(comando);

            // As in AcrescerDescontarItem, the local item at index N-1 is updated only after the
            // printer accepts the command.
            Item itemModificado = this.itens[(Convert.ToInt32(numeroSequencial) - 1)];
            if (itemModificado != null)
            {
                if (tipoOperacao == TipoOperacao.Acrescimo)
                {
                    itemModificado.CancelarAcrescimo();
                }
                else
                {
                    itemModificado.CancelarDesconto();
                }
                this.countersRefreshed = RefreshStatus.TodoMundo;
            }
            else
            {
                this.dirtyData = true;
            }
            status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);

            this.SalvarEstadoCupom();
            return (itemModificado != null) ? (Item)itemModificado.Clone() : null;
        }

        /// <summary>
        /// Cancela o acréscimo ou desconto realizado sobre o subtotal do cupom fiscal. 
        /// Os valores retornados nos parâmetros deste método para serem utilizados nos impostos e rodapé são do cupom sem o acréscimo ou desconto.
        /// </summary>
        /// <param name="tipoOperacao">Acréscimo ou desconto</param>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public void CancelarAcrescimoDescontoSubTotal(TipoOperacao tipoOperacao)
        {
            // Cancels a subtotal adjustment. Under the new convention command 105 is sent with 'A'
            // or 'D'. Under the old convention the adjustment was only stored, so the local checks
            // followed by clearing the stored value are enough.
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarAcrescimoDescontoSubTotal", tipoOperacao);

            StatusImpressora status;

            if (this.comunicacao.ConvenioNovo)
            {
                Comando comando = new Comando((byte)105, (tipoOperacao == TipoOperacao.Acrescimo) ? (byte)'A' : (byte)'D');
                comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ACRESCIMO_DESCONTO_SUBTOTAL;

                status = this.comunicacao.Envia(comando);
                this.countersRefreshed = RefreshStatus.TodoMundo;
            }
            else
            {
                if ((this.status & StatusCupom.Totalizado) != 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 64, PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ACRESCIMO_DESCONTO_SUBTOTAL);
                }
                if ((this.status & StatusCupom.SubTotalizado) == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 171, PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ACRESCIMO_DESCONTO_SUBTOTAL);
                }
                if (tipoOperacao == TipoOperacao.Acrescimo && acrescimoSubTotal == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 176, PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ACRESCIMO_DESCONTO_SUBTOTAL);
                }
                else if (tipoOperacao == TipoOperacao.Desconto && descontoSubTotal == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 176, PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ACRESCIMO_DESCONTO_SUBTOTAL);
                }
                status = new StatusImpressora(0x06, 0x00, 0x00, PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ACRESCIMO_DESCONTO_SUBTOTAL);
                status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);
            }

            // The stored value and the cached amount are both cleared, so SubTotal and
            // TotalAcrescido/TotalDescontado stop applying the adjustment.
            if (tipoOperacao == TipoOperacao.Acrescimo)
            {
                this.acrescimoSubTotal = 0;
                this.auxAcrescimo = 0;
            }
            else
            {
                this.descontoSubTotal = 0;
                this.auxDesconto = 0;
            }

            status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);
            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// Cancela o acréscico do item, passado como argumento, do cupom fiscal.
        /// </summary>
        /// <param name="item">Objeto Item a receber o cancelamento do acréscimo</param>
        /// <returns>Item com o acrescimo cancelado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item CancelarAcrescimoItem(Item item)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarAcrescimoItem", item);
            return this.CancelarAcrescimoDescontoItem(item.NumeroSequencial.ToString(), TipoOperacao.Acrescimo);
        }

        /// <summary>
        /// Cancela o acréscimo ou desconto do cupom fiscal em algum item específico através do seu número sequencial no cupom. 
        /// Os valores retornados nos parâmetros deste método para serem utilizados nos impostos e rodapé são do cupom sem o acréscimo ou desconto.
        /// </summary>
        /// <param name="numeroSequencial">Número sequencial do item a ter o desconto cancelado</param>
        /// <returns>Item com o acrescimo cancelado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item CancelarAcrescimoItem(int numeroSequencial)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarAcrescimoItem", numeroSequencial);
            return this.CancelarAcrescimoDescontoItem(numeroSequencial.ToString(), TipoOperacao.Acrescimo);
        }

        /// <summary>
        /// Cancela o acréscimo ou desconto do cupom fiscal em algum item específico através do seu número sequencial no cupom. 
        /// Os valores retornados nos parâmetros deste método para serem utilizados nos impostos e rodapé são do cupom sem o acréscimo ou desconto.
        /// </summary>
        /// <param name="numeroSequencial">Número sequencial do item a ter o desconto cancelado</param>
        /// <returns>Item com o acrescimo cancelado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item CancelarAcrescimoItem(string numeroSequencial)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarAcrescimoItem", numeroSequencial);
            return this.CancelarAcrescimoDescontoItem(numeroSequencial, TipoOperacao.Acrescimo);
        }

        /// <summary>
        /// Cancela o acréscimo realizado sobre o subtotal do cupom fiscal. 
        /// Os valores retornados nos parâmetros deste método para serem utilizados nos impostos e rodapé são do cupom sem o acréscimo.
        /// </summary>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public void CancelarAcrescimoSubTotal()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarAcrescimoSubTotal");
            this.CancelarAcrescimoDescontoSubTotal(TipoOperacao.Acrescimo);
        }

        /// <summary>
        /// Cancela o desconto do item, passado como argumento, do cupom fiscal.
        /// </summary>
        /// <param name="item">Objeto Item a receber o cancelamento do desconto</param>
        /// <returns>Item com o desconto cancelado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item CancelarDescontoItem(Item item)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarDescontoItem", item);
            return this.CancelarAcrescimoDescontoItem(item.NumeroSequencial.ToString(), TipoOperacao.Desconto);
        }

        /// <summary>
        /// Cancela o desconto do cupom fiscal em algum item específico através do seu número sequencial no cupom. 
        /// Os valores retornados nos parâmetros deste método para serem utilizados nos impostos e rodapé são do cupom sem o desconto.
        /// </summary>
        /// <param name="numeroSequencial">Número sequencial do item a ter o desconto cancelado</param>
        /// <returns>Item com o desconto cancelado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item CancelarDescontoItem(int numeroSequencial)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarDescontoItem", numeroSequencial);
            return this.CancelarAcrescimoDescontoItem(numeroSequencial.ToString(), TipoOperacao.Desconto);
        }

        /// <summary>
        /// Cancela o desconto do cupom fiscal em algum item específico através do seu número sequencial no cupom. 
        /// Os valores retornados nos parâmetros deste método para serem utilizados nos impostos e rodapé são do cupom sem o desconto.
        /// </summary>
        /// <param name="numeroSequencial">Número sequencial do item a ter o desconto cancelado</param>
        /// <returns>Item com o desconto cancelado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item CancelarDescontoItem(string numeroSequencial)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarDescontoItem", numeroSequencial);
            return this.CancelarAcrescimoDescontoItem(numeroSequencial, TipoOperacao.Desconto);
        }

        /// <summary>
        /// Cancela o acréscimo ou desconto do cupom fiscal realizado sobre o subtotal. 
        /// Os valores retornados nos parâmetros deste método para serem utilizados nos impostos e rodapé são do cupom sem o acréscimo ou desconto.
        /// </summary>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public void CancelarDescontoSubTotal()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarDescontoSubTotal");
            this.CancelarAcrescimoDescontoSubTotal(TipoOperacao.Desconto);
        }

        /// <summary>
        /// Cancela o último item vendido no cupom fiscal.
        /// </summary>
        /// <returns>Último item vendido no cupom cancelado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item CancelarItem()
        {
            // Cancels the last item sold with command 13. Under the old convention, the state
            // checks mirror the printer's rules: the receipt must be open and not subtotalized or
            // totalized.
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarItem");
            ImpressoraFiscal.Logger.SkipClosing = true;
            if (!this.comunicacao.ConvenioNovo)
            {
                if ((this.status & StatusCupom.Aberto) == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 008, PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ITEM);
                }
                if ((this.status & Pririro.Fiscal.ECF.CupomFiscal.CupomFiscal.StatusCupom.Totalizado) != 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 64, PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ITEM);
                }
                if ((this.status & StatusCupom.SubTotalizado) != 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 170, PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ITEM);
                }
            }

            Comando comando = new Comando((byte)13);
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ITEM;

            StatusImpressora status = this.comunicacao.Envia(comando);

            // Peek returns the last item recorded, the one command 13 cancels.
            Item item = this.itens.Peek();
            if (item != null)
            {
                item.SetarStatus(Item.StatusItem.Cancelado);
                this.ultimoItemCancelado = (Item)item.Clone();
                this.countersRefreshed = RefreshStatus.TodoMundo;
            }
            else
            {
                this.dirtyData = true;
            }
            this.SalvarEstadoCupom();

            status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);
            ImpressoraFiscal.Logger.SkipClosing = false;
            // The count of valid items drives the ItensVendidos flag. When it reaches 0,
            // ItensVendidos is cleared so the old-convention SubTotalizar check rejects an empty
            // receipt.
            this.status |= StatusCupom.ItensCancelados;
            this.numeroItensValidos--;
            if (this.numeroItensValidos <= 0)
            {
                this.status &= ~StatusCupom.ItensVendidos;
            }

            return this.ultimoItemCancelado;
        }


        /// <summary>
        /// Cancela item específico do cupom fiscal.
        /// </summary>
        /// <param name="item">Objeto Item a ser cancelado</param>
        /// <returns>Item cancelado(uma cópia do Item cancelado)</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item CancelarItem(Item item)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarItem", item);
            return this.CancelarItem(item.NumeroSequencial);
        }

        /// <summary>
        /// Cancela item específico do cupom fiscal através do seu número sequencial no cupom.
        /// </summary>
        /// <param name="numeroSeq">Número sequencial(1-999) do item a ser cancelado</param>
        /// <returns>Item cancelado(uma cópia do Item cancelado)</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item CancelarItem(int numeroSeq)
        {
            // Cancels any item by sequence number with command 31. The number is sent as 4
            // zero-padded digits, so 12 becomes "0012".
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarItem", numeroSeq);
            ImpressoraFiscal.Logger.SkipClosing = true;
            if (!this.comunicacao.ConvenioNovo)
            {
                if ((this.status & StatusCupom.Aberto) == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 008, PririroException.OrigemException.CUPOM_FISCAL_VENDER);
                }
            }

            if (numeroSeq < 0 || numeroSeq > 999)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ITEM, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }
            Comando comando = new Comando((byte)31);
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ITEM;
            comando.ParametrosEntrada = Conversoes.StringToArray(numeroSeq.ToString().PadLeft(4, '0'));
            StatusImpressora status = this.comunicacao.Envia(comando);

            // Sequence N is at index N-1, following the numbering assigned in Vender.
            Item item = this.itens[numeroSeq - 1];
            if (item != null)
            {
                item.SetarStatus(Item.StatusItem.Cancelado);
                this.ultimoItemCancelado = (Item)item.Clone();
                this.countersRefreshed = RefreshStatus.TodoMundo;
            }
            else
            {
                this.dirtyData = true;
            }
            status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);
            this.SalvarEstadoCupom();
            ImpressoraFiscal.Logger.SkipClosing = false;
            this.status |= StatusCupom.ItensCancelados;
            this.numeroItensValidos--;
            if (this.numeroItensValidos <= 0)
            {
                this.status &= ~StatusCupom.ItensVendidos;
            }

            return this.ultimoItemCancelado;
        }


        /// <summary>
        /// Cancela item específico do cupom fiscal através do seu número sequencial no cupom.
        /// </summary>
        /// <param name="numeroSeq">Número sequencial(1-999) do item a ser cancelado</param>
        /// <returns>Item cancelado(uma cópia do Item cancelado)</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item CancelarItem(string numeroSeq)
        {
            // Parses the text and delegates to the numeric overload. Anything non-numeric,
            // including values int.Parse cannot hold, is reported as PARAMETRO_NAO_NUMERICO.
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarItem", numeroSeq);
            if (!Validacao.IsNumber(numeroSeq))
            {
                throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ITEM, PririroException.CodigoErro.PARAMETRO_NAO_NUMERICO);
            }

            int numberSeq = 0;

            try
            {
                numberSeq = int.Parse(numeroSeq);
            }
            catch (Exception)
            {
                throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_CANCELAR_ITEM, PririroException.CodigoErro.PARAMETRO_NAO_NUMERICO);
            }

            return CancelarItem(numberSeq);
        }

        /// <summary>
        /// Desconta o valor passado como argumento ao item passado como argumento.
        /// </summary>
        /// <param name="item">Objeto Item a receber o desconto</param>
        /// <param name="tipo">Tipo do desconto</param>
        /// <param name="valor">Valor do desconto</param>
        /// <returns>Item com o desconto efetuado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item DescontarItem(Item item, TipoAcrescimoDesconto tipo, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "DescontarItem", item, tipo, valor);
            return this.AcrescerDescontarItem(item.NumeroSequencial.ToString(), TipoOperacao.Desconto, tipo, valor);
        }

        /// <summary>
        /// Desconta o valor passado como argumento ao item, identificado pelo seu respectivo número sequencial no cupom, passado como argumento.
        /// </summary>
        /// <param name="numeroSequencial">Número sequencial do item a receber o desconto</param>
        /// <param name="tipo">Tipo do desconto</param>
        /// <param name="valor">Valor do desconto</param>
        /// <returns>Item com o desconto efetuado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public Item DescontarItem(int numeroSequencial, TipoAcrescimoDesconto tipo, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "DescontarItem", numeroSequencial, tipo, valor);
            return this.AcrescerDescontarItem(numeroSequencial.ToString(), TipoOperacao.Desconto, tipo, valor);
        }

        /// <summary>
        /// Desconta o valor passado como argumento ao subtotal do cupom fiscal.
        /// </summary>
        /// <param name="tipo">Tipo do desconto</param>
        /// <param name="valor">Valor do desconto</param>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public void DescontarSubTotal(TipoAcrescimoDesconto tipo, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "DescontarSubTotal", tipo, valor);
            this.AcrescerDescontarSubTotal(TipoOperacao.Desconto, tipo, valor);
        }

        /// <summary>
        /// Método que efetua um pagamento no Cupom Fiscal. 
        /// </summary>  
        /// <param name="indiceForma">Forma que está sendo utilizada como pagamento deste cupom. Deve ser passado o índice referente a ela impresso/cadastrado na impressora.</param>
        /// <param name="valor">Valor apurado com a utilização dessa forma de pagamento</param>
        /// <returns>Valor restante de todas as formas de pagamento, ainda não pagas.</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso as formas de pagamento já tenham sido totalmente efetuadas ou o cupom esteja cancelado</exception>
        public decimal EfetuarPagamento(int indiceForma, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "EfetuarPagamento", indiceForma, valor);
            // The index is passed as text with isIndex = true, so EfetuarPagamentoGeral checks it
            // against the printer's form table.
            return this.EfetuarPagamentoGeral(indiceForma.ToString(), valor, null, 0, true);
        }

        /// <summary>
        /// Método que efetua um pagamento no Cupom Fiscal. 
        /// </summary>  
        /// <param name="forma">Nome da Forma que está sendo utilizada como pagamento deste cupom. Deve ser passado o índice referente a ela impresso/cadastrado na impressora.</param>
        /// <param name="valor">Valor apurado com a utilização dessa forma de pagamento</param>
        /// <returns>Valor restante de todas as formas de pagamento, ainda não pagas.</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso as formas de pagamento já tenham sido totalmente efetuadas ou o cupom esteja cancelado</exception>
        public decimal EfetuarPagamento(string forma, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "EfetuarPagamento", forma, valor);
            // The name is passed with isIndex = false. "Dinheiro" in any case maps straight to
            // index "01", and other names are looked up.
            return this.EfetuarPagamentoGeral(forma, valor, null, 0, false);
        }

        /// <summary>
        /// Método que efetua um pagamento no Cupom Fiscal. 
        /// </summary>  
        /// <param name="indiceForma">Forma que está sendo utilizada como pagamento deste cupom. Deve ser passado o índice referente a ela impresso/cadastrado na impressora.</param>
        /// <param name="valor">Valor apurado com a utilização dessa forma de pagamento</param>
        /// <param name="parcelas">Número de parcelas do pagamento</param>
        /// <returns>Valor restante de todas as formas de pagamento, ainda não pagas.</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso as formas de pagamento já tenham sido totalmente efetuadas ou ocupom esteja cancelado</exception>
        public decimal EfetuarPagamento(int indiceForma, decimal valor, int parcelas)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "EfetuarPagamento", indiceForma, valor, parcelas);
            return this.EfetuarPagamentoGeral(indiceForma.ToString(), valor, null, parcelas, true);
        }

        /// <summary>
        /// Método que efetua um pagamento no Cupom Fiscal. 
        /// </summary>  
        /// <param name="indiceForma">Forma que está sendo utilizada como pagamento deste cupom. Deve ser passado o índice referente a ela impresso/cadastrado na impressora.</param>
        /// <param name="valor">Valor apurado com a utilização dessa forma de pagamento</param>
        /// <param name="descricao">Descrição do pagamento a ser impresso no Cartão de Crédito na impressora</param>
        /// <returns>Valor restante de todas as formas de pagamento, ainda não pagas.</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso as formas de pagamento já tenham sido totalmente efetuadas ou o cupom esteja cancelado</exception>
        public decimal EfetuarPagamento(int indiceForma, decimal valor, string descricao)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "EfetuarPagamento", indiceForma, valor, descricao);
            return this.EfetuarPagamentoGeral(indiceForma.ToString(), valor, descricao, 0, true);
        }

        /// <summary>
        /// Método que efetua um pagamento no Cupom Fiscal. 
        /// </summary>  
        /// <param name="forma">Forma que está sendo utilizada como pagamento deste cupom. Deve ser passado o índice referente a ela impresso/cadastrado na impressora.</param>
        /// <param name="valor">Valor apurado com a utilização dessa forma de pagamento</param>
        /// <param name="parcelas">Número de parcelas do pagamento</param>
        /// <returns>Valor restante de todas as formas de pagamento, ainda não pagas.</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso as formas de pagamento já tenham sido totalmente efetuadas ou ocupom esteja cancelado</exception>
        public decimal EfetuarPagamento(string forma, decimal valor, int parcelas)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "EfetuarPagamento", forma, valor, parcelas);
            return this.EfetuarPagamentoGeral(forma, valor, null, parcelas, false);
        }

        /// <summary>
        /// Método que efetua um pagamento no Cupom Fiscal. 
        /// </summary>  
        /// <param name="forma">Forma que está sendo utilizada como pagamento deste cupom. Deve ser passado o índice referente a ela impresso/cadastrado na impressora.</param>
        /// <param name="valor">Valor apurado com a utilização dessa forma de pagamento</param>
        /// <param name="descricao">Descrição do pagamento a ser impresso no Cartão de Crédito na impressora</param>
        /// <returns>Valor restante de todas as formas de pagamento, ainda não pagas.</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso as formas de pagamento já tenham sido totalmente efetuadas ou o cupom esteja cancelado</exception>
        public decimal EfetuarPagamento(string forma, decimal valor, string descricao)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "EfetuarPagamento", forma, valor, descricao);
            return this.EfetuarPagamentoGeral(forma, valor, descricao, 0, false);
        }

        /// <summary>
        /// Método que efetua um pagamento no Cupom Fiscal. 
        /// </summary>  
        /// <param name="indiceForma">Forma que está sendo utilizada como pagamento deste cupom. Deve ser passado o índice referente a ela impresso/cadastrado na impressora.</param>
        /// <param name="valor">Valor apurado com a utilização dessa forma de pagamento</param>
        /// <param name="parcelas">Número de parcelas do pagamento</param>
        /// <param name="descricao">Descrição do pagamento a ser impresso no Cartão de Crédito na impressora</param>
        /// <returns>Valor restante de todas as formas de pagamento, ainda não pagas.</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso as formas de pagamento já tenham sido totalmente efetuadas ou o cupom esteja cancelado</exception>
        public decimal EfetuarPagamento(int indiceForma, decimal valor, string descricao, int parcelas)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "EfetuarPagamento", indiceForma, valor, descricao, parcelas);
            return this.EfetuarPagamentoGeral(indiceForma.ToString(), valor, descricao, parcelas, true);
        }

        /// <summary>
        /// Método que efetua um pagamento no Cupom Fiscal. 
        /// </summary>  
        /// <param name="forma">Forma que está sendo utilizada como pagamento deste cupom. Deve ser passado o índice referente a ela impresso/cadastrado na impressora.</param>
        /// <param name="valor">Valor apurado com a utilização dessa forma de pagamento</param>
        /// <param name="descricao">Descrição do pagamento a ser impresso no Cartão de Crédito na impressora</param>
        /// <param name="parcelas">Número de parcelas do pagamento</param>
        /// <returns>Valor restante de todas as formas de pagamento, ainda não pagas.</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso as formas de pagamento já tenham sido totalmente efetuadas ou ocupom esteja cancelado</exception>
        public decimal EfetuarPagamento(string forma, decimal valor, string descricao, int parcelas)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "EfetuarPagamento", forma, valor, descricao, parcelas);
            return this.EfetuarPagamentoGeral(forma, valor, descricao, parcelas, false);
        }

        /// <summary>
        /// Shared payment path. Installments must be 0–99, with 0 meaning a single payment. The
        /// description is at most 80 characters. The amount must be non-negative and fit 14 digits
        /// after formatting.
        /// </summary>
        private decimal EfetuarPagamentoGeral(string forma, decimal valorPagamento, string descricao, int parcelas, bool isIndex)
        {
            ImpressoraFiscal.Logger.SkipClosing = true;
            if (forma == null || forma.Length == 0)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO, "Forma Invalida");
            }
            if (parcelas < 0 || parcelas > 99)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO, "Parcelas Inválidas");
            }
            if (descricao != null && descricao.Length > 80)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO, "Descrição inválida");
            }
            if (valorPagamento < 0)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO, "Valor Invalido");
            }
            // Installments are rejected under the old convention. There, payment is allowed only
            // after the receipt is totalized.
            if (!this.comunicacao.ConvenioNovo)
            {
                if (parcelas > 0)
                {
                    throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO, PririroException.CodigoErro.IMPRESSORA_INVALIDA);
                }
                if ((this.status & StatusCupom.Totalizado) == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 23, PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO);
                }
            }
            Validacao validacao = new Validacao(this.truncamento, false);
            // The amount is adjusted to the receipt's decimal places first, so valorPago adds up
            // exactly what the printer received.
            valorPagamento = validacao.FormataCasasDecimais(valorPagamento);
            string valor = validacao.FormataValor(valorPagamento, 14);
            if (valor.Length != 14)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO, "Valor Invalido");
            }

            string indice = "01";
            if (!isIndex)
            {
                if (forma.ToUpper().CompareTo("DINHEIRO") != 0)
                {
                    indice = this.BuscarIndiceForma(forma);
                }
                
            }
            else
            {
                indice = forma.PadLeft(2, '0');

                int ind = 0;

                try
                {
                    ind = int.Parse(indice);
                }
                catch (Exception ex)
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO, "Indíce Forma Pagamento Invalida", ex);
                }

                // Valid index range is 1–20 under the new convention and 1–50 under the old.
                if (ind < 1 || ind > (this.comunicacao.ConvenioNovo ? 20 : 50))
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO, "Indíce Forma Pagamento Invalida");
                }


                if (this.formasPagamento == null)
                {
                    formasPagamento = printer.Informacao.FormasPagamento;
                }
            
                bool encontrou = false;

                // A numeric index must exist in the printer's table. Its description replaces the
                // index, so the local payment record carries the name.
                foreach (FormaPagamento f in formasPagamento)
                {
                    if (indice == f.indice.ToString().PadLeft(2, '0'))
                    {
                        encontrou = true;
                        forma = f.Descricao;
                        break;
                    }
                }

                if (!encontrou)
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO, "Forma Pagamento Invalida");
                }
            }
            // Padded to 16 characters. AddFormaToList trims it again before matching and storing.
            forma = forma.PadRight(16);
            if (descricao == null)
                descricao = "";

            Comando comando;
            // Without installments, command 72 is sent as index (2) + amount (14) + description,
            // and the payment is recorded as 1 installment. With installments, command 90 adds a
            // 2-digit count before the description.
            if (parcelas == 0)
            {
                comando = new Comando((byte)72, indice + valor + descricao);
                parcelas = 1;
            }
            else
            {
                string qtde = parcelas.ToString().PadLeft(2, '0');
                comando = new Comando((byte)90,
                    indice + valor + qtde + descricao);
            }
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_EFETUAR_PAGAMENTO;

            this.comunicacao.Envia(comando);

            // The local state changes only after the printer accepts the payment.
            this.status |= StatusCupom.EmPagamento;
            this.AddFormaToList(forma, valorPagamento, indice, parcelas);
            this.valorPago += valorPagamento;

            this.SalvarEstadoCupom();

            ImpressoraFiscal.Logger.SkipClosing = false;

            // Returns what is still owed and never a negative value. Overpayment shows up as
            // change in TerminarFechamento. Example: subtotal 50.00 and 60.00 paid returns 0.
            if (this.subTotal >= this.valorPago)
            {
                return this.subTotal - this.valorPago;
            }
            return 0;
        }

        /// <summary>
        /// Método utilizado para emitir um cupom adicional caso necessário. 
        /// </summary>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de impressora não suportada</exception>
        public void EmitirCupomAdicional()
        {
            // Prints an additional receipt with command 85, accepted only under the new
            // convention.
            ImpressoraFiscal.Logger.LogMethod(this, "EmitirCupomAdicional");
            if (!this.comunicacao.ConvenioNovo)
            {
                throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_EMITIR_CUPOM_ADICIONAL, PririroException.CodigoErro.IMPRESSORA_INVALIDA);
            }
            Comando comando = new Comando((byte)85);
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_EMITIR_CUPOM_ADICIONAL;
            this.comunicacao.Envia(comando);
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento Dinheiro. 
        /// Caso essa forma de pagamento não esteja impressa na impressora, um FiscalException será lançada.
        /// </summary>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public decimal Fechar()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar");
            // Closes paying any remainder in "Dinheiro" and prints no message.
            return this.Fechar("Dinheiro", (byte[])null);
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento Dinheiro e cupomImpresso a mensagem recebida
        /// </summary>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public decimal Fechar(IMensagem mensagem)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", mensagem);
            return this.Fechar("Dinheiro", mensagem);
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento Dinheiro e cupomImpresso a array de mensagens recebidas
        /// </summary>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public decimal Fechar(Mensagens mensagens)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", mensagens);
            return this.Fechar("Dinheiro", mensagens);
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento passada como argumento.
        /// </summary>
        /// <param name="forma">Forma de pagamento atribuída ao cupom</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public decimal Fechar(string forma)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", forma);
            return this.Fechar(forma, (byte[])null);
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento passada como argumento, cupomImpresso com a mensagem recebida.
        /// </summary>
        /// <param name="forma">Forma de pagamento atribuída ao cupom</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public decimal Fechar(string forma, IMensagem mensagem)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", forma, mensagem);

            byte[] mensagemFormatada = null;
            if (mensagem != null)
            {
                mensagemFormatada = mensagem.Preparar(this.comunicacao.ModeloImpressora);
            }

            return this.Fechar(forma, mensagemFormatada);
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento passada como argumento, cupomImpresso com a array de mensagens recebida.
        /// </summary>
        /// <param name="forma">Forma de pagamento atribuída ao cupom</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public decimal Fechar(string forma, Mensagens mensagens)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", forma, mensagens);

            // All prepared messages are joined in order into one byte array for the closing
            // command. No messages gives null, not an empty array.
            Queue msgQueue = new Queue(50);

            if (mensagens != null)
            {
                foreach (IMensagem msg in mensagens)
                {
                    byte[] bmsg = msg.Preparar(this.comunicacao.ModeloImpressora);

                    foreach (byte ch in bmsg)
                        msgQueue.Enqueue(ch);
                }
            }

            byte[] mensagemFormatada = null;
            if (msgQueue.Count > 0)
            {
                mensagemFormatada = new byte[msgQueue.Count];
                msgQueue.CopyTo(mensagemFormatada, 0);
            }

            return this.Fechar(forma, mensagemFormatada);
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento passada como argumento.
        /// </summary>
        /// <param name="forma">Forma de pagamento atribuída ao cupom</param>
        /// <param name="mensagem">Texto que deverá sair como mensagem promocional ou publicitária no cupom</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public decimal Fechar(string forma, string mensagem)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", forma);

            // The text is converted as given, with no null check on the message.
            return this.Fechar(forma, Conversoes.StringToArray(mensagem));
        }

        /// <summary>
        /// Full closing in order: subtotalize, totalize, pay the remainder, then finish. Each step
        /// runs only if its flag is not yet set. The listed error codes are tolerated because they
        /// mean the printer is already past that step or there is no programmed adjustment to send.
        /// </summary>
        private decimal Fechar(string forma, byte[] mensagemFormatada)
        {
            ImpressoraFiscal.Logger.SkipClosing = true;
            if ((this.status & StatusCupom.SubTotalizado) == 0)
            {
                try
                {
                    this.SubTotalizar();
                }
                catch (FiscalException fe)
                {
                    if (fe.Codigo != PririroException.CodigoErro.SUBTOTAL_EMITIDO &&
                        fe.Codigo != PririroException.CodigoErro.CUPOM_FISCAL_NAO_ABERTO)
                        throw;
                }
            }

            if ((this.status & StatusCupom.Totalizado) == 0)
            {
                try
                {
                    this.Totalizar();
                }
                catch (FiscalException fe)
                {
                    if (fe.Codigo != PririroException.CodigoErro.ACRESCIMO_DESCONTO_PROGRAMADO_SUBTOTAL_INEXISTENTE)
                        throw;
                }
            }

            // Only the missing amount is paid with the given form. A receipt already fully paid
            // goes straight to TerminarFechamento.
            if (this.valorPago < this.SubTotal)
            {
                try
                {
                    this.EfetuarPagamento(forma, this.SubTotal - this.valorPago);
                }
                catch (FiscalException fe)
                {
                    if (fe.Codigo != PririroException.CodigoErro.TOTAL_PAGO_MAIOR_VALOR_CUPOM)
                        throw;
                }
            }

            decimal troco = this.TerminarFechamento(mensagemFormatada);
            ImpressoraFiscal.Logger.SkipClosing = false;
            // The cached percentage amounts are cleared only after a successful close.
            this.auxAcrescimo = 0;
            this.auxDesconto = 0;

            return troco;
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento Dinheiro e aplica acréscimo/desconto em seguida. 
        /// Caso a forma de pagamento recebida não esteja impressa na impressora, um FiscalException será lançada.
        /// </summary>
        /// <param name="forma">Forma de pagamento atribuída ao cupom</param>
        /// <param name="tipoOperacao">Indica se o ajuste será um acréscimo ou um desconto</param>
        /// <param name="tipo">Indica se o valor aplicado será uma percentagem ou um valor a ser somado/subtraído</param>
        /// <param name="valorAcresDesc">Valor a ser aplicado no cupom fiscal. 
        /// O valor será somado caso seja um acréscimo ou subtraído caso seja desconto.</param>
        /// <param name="valorPago">Valor pago com essa forma de pagamento</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public decimal Fechar(string forma, TipoOperacao tipoOperacao, TipoAcrescimoDesconto tipo, decimal valorAcresDesc, decimal valorPago)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", forma, tipoOperacao, tipo, valorAcresDesc, valorPago);

            return this.Fechar(forma, tipoOperacao, tipo, valorAcresDesc, valorPago, (byte[])null);
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento Dinheiro e aplica acréscimo/desconto em seguida, cupomImpresso com a array de mensagens recebida.
        /// Caso a forma de pagamento recebida não esteja impressa na impressora, um FiscalException será lançada.
        /// </summary>
        /// <param name="forma">Forma de pagamento atribuída ao cupom</param>
        /// <param name="tipo">Indica se o valor aplicado será uma percentagem ou um valor a ser somado/subtraído</param>
        /// <param name="valorAcrescimo">Valor a ser acrescento ao cupom fiscal.</param>
        /// <param name="valorDesconto">Valor a ser descontado no cupom fiscal.</param>
        /// <param name="valorPago">Valor pago com essa forma de pagamento</param>
        /// <param name="mensagens">Mensagens a serem impressas a serem impressas na tela</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public decimal Fechar(string forma, TipoAcrescimoDesconto tipo, decimal valorAcrescimo, decimal valorDesconto, decimal valorPago, Mensagens mensagens)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", forma, tipo, valorAcrescimo, valorDesconto, valorPago, mensagens);
            ImpressoraFiscal.Logger.SkipClosing = true;

            // Sends both adjustments in one command, pays the given amount, then closes with the
            // messages.
            this.IniciarFechamento(tipo, valorAcrescimo, valorDesconto);
            this.EfetuarPagamento(forma, valorPago);

            decimal troco = this.TerminarFechamento(mensagens);
            ImpressoraFiscal.Logger.SkipClosing = false;
            return troco;
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento Dinheiro e aplica acréscimo/desconto em seguida, cupomImpresso com a mensage recebida.
        /// Caso a forma de pagamento recebida não esteja impressa na impressora, um FiscalException será lançada.
        /// </summary>
        /// <param name="forma">Forma de pagamento atribuída ao cupom</param>
        /// <param name="tipo">Indica se o valor aplicado será uma percentagem ou um valor a ser somado/subtraído</param>
        /// <param name="valorAcrescimo">Valor a ser acrescento ao cupom fiscal.</param>
        /// <param name="valorDesconto">Valor a ser descontado no cupom fiscal.</param>
        /// <param name="valorPago">Valor pago com essa forma de pagamento</param>
        /// <param name="mensagem">Mensagens a serem impressas a serem impressas na tela</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public decimal Fechar(string forma, TipoAcrescimoDesconto tipo, decimal valorAcrescimo, decimal valorDesconto, decimal valorPago, string mensagem)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", forma, tipo, valorAcrescimo, valorDesconto, valorPago, mensagem);
            ImpressoraFiscal.Logger.SkipClosing = true;

            this.IniciarFechamento(tipo, valorAcrescimo, valorDesconto);
            this.EfetuarPagamento(forma, valorPago);

            decimal troco = this.TerminarFechamento(mensagem);
            ImpressoraFiscal.Logger.SkipClosing = false;

            return troco;
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento passada como argumento e aplica acréscimo/desconto em seguida.
        /// </summary>
        /// <param name="forma">Forma de pagamento atribuída ao cupom</param>
        /// <param name="tipo">Indica se o valor aplicado será uma percentagem ou um valor a ser somado/subtraído</param>
        ///  <param name="tipoOperacao">Indica se o ajuste será um acréscimo ou um desconto</param>
        /// <param name="valorAcresDesc">Valor a ser aplicado no cupom fiscal. 
        /// O valor será somado caso seja um acréscimo ou subtraído caso seja desconto.</param>
        /// <param name="valorPago">Valor pago com essa forma de pagamento</param>
        /// <param name="mensagem">Texto que deverá sair como mensagem promocional ou publicitária no cupom</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public decimal Fechar(string forma, TipoOperacao tipoOperacao, TipoAcrescimoDesconto tipo, decimal valorAcresDesc, decimal valorPago, string mensagem)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", forma, tipoOperacao, tipo, valorAcresDesc, mensagem);

            byte[] msgFormatada = null;
            if (mensagem != null)
            {
                msgFormatada = Conversoes.StringToArray(mensagem);
            }

            return this.Fechar(forma, tipoOperacao, tipo, valorAcresDesc, valorPago, msgFormatada);
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento passada como argumento e aplica acréscimo/desconto em seguida, cupomImpresso com a mensagem recebida.
        /// </summary>
        /// <param name="forma">Forma de pagamento atribuída ao cupom</param>
        /// <param name="tipo">Indica se o valor aplicado será uma percentagem ou um valor a ser somado/subtraído</param>
        /// <param name="tipoOperacao">Indica se o ajuste será um acréscimo ou um desconto</param>
        /// <param name="valorAcresDesc">Valor a ser aplicado no cupom fiscal. 
        /// O valor será somado caso seja um acréscimo ou subtraído caso seja desconto.</param>
        /// <param name="valorPago">Valor pago com essa forma de pagamento</param>
        /// <param name="mensagem">Mensagem a ser impressa no cupom na impressora</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public decimal Fechar(string forma, TipoOperacao tipoOperacao, TipoAcrescimoDesconto tipo, decimal valorAcresDesc, decimal valorPago, IMensagem mensagem)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", forma, tipoOperacao, tipo, valorAcresDesc, valorPago, mensagem);

            byte[] msgFormatada = null;
            if (mensagem != null)
            {
                msgFormatada = mensagem.Preparar(this.comunicacao.ModeloImpressora);
            }

            return this.Fechar(forma, tipoOperacao, tipo, valorAcresDesc, valorPago, msgFormatada);
        }

        /// <summary>
        /// Fecha o cupom emitido com a forma de pagamento passada como argumento e aplica acréscimo/desconto em seguida, cupomImpresso com a Array de mensagens recebida.
        /// </summary>
        /// <param name="forma">Forma de pagamento atribuída ao cupom</param>
        /// <param name="tipo">Indica se o valor aplicado será uma percentagem ou um valor a ser somado/subtraído</param>
        /// <param name="tipoOperacao">Indica se o ajuste será um acréscimo ou um desconto</param>
        /// <param name="valorAcresDesc">Valor a ser aplicado no cupom fiscal. O valor será somado caso seja um acréscimo ou subtraído caso seja desconto.</param>
        /// <param name="valorPago">Valor pago com essa forma de pagamento</param>
        /// <param name="mensagens">Mensagemns a serem impressas no cupom fiscal</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Em caso de atributos inválidos, valores incorretos ou operação não permitida</exception>
        public decimal Fechar(string forma, TipoOperacao tipoOperacao, TipoAcrescimoDesconto tipo, decimal valorAcresDesc, decimal valorPago, Mensagens mensagens)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", forma, tipoOperacao, tipo, valorAcresDesc, valorPago, mensagens);
            ImpressoraFiscal.Logger.SkipClosing = true;

            this.IniciarFechamento(tipoOperacao, tipo, valorAcresDesc);
            this.EfetuarPagamento(forma, valorPago);

            decimal troco = this.TerminarFechamento(mensagens);
            ImpressoraFiscal.Logger.SkipClosing = false;
            return troco;
        }

        private decimal Fechar(string forma, TipoOperacao tipoOperacao, TipoAcrescimoDesconto tipo, decimal valorAcresDesc, decimal valorPago, byte[] mensagemFormatada)
        {
            ImpressoraFiscal.Logger.SkipClosing = true;
            this.IniciarFechamento(tipoOperacao, tipo, valorAcresDesc);
            this.EfetuarPagamento(forma, valorPago);

            decimal troco = this.TerminarFechamento(mensagemFormatada);
            ImpressoraFiscal.Logger.SkipClosing = false;
            return troco;
        }

        #region ISerializable Members

        /// <summary>
        /// Writes the state read back by the deserialization constructor, and every key must match.
        /// SubTotal and Numero are written through their properties, so saving may recompute the
        /// subtotal or query the printer for the number. Type and seller are not stored.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("status", (uint)this.status);
            info.AddValue("acrescimoSubTotal", this.acrescimoSubTotal);
            info.AddValue("descontoSubTotal", this.descontoSubTotal);
            info.AddValue("valorPago", this.valorPago);
            info.AddValue("subTotal", this.SubTotal);
            info.AddValue("countersRefreshed", (uint)this.countersRefreshed);
            info.AddValue("itens", this.itens, this.itens.GetType());
            info.AddValue("pagamentos", this.pagamentos, this.pagamentos.GetType());
            info.AddValue("numero", this.Numero, numero.GetType());
            info.AddValue("dirtyData", this.dirtyData, this.dirtyData.GetType());
            info.AddValue("numeroItensValidos", this.numeroItensValidos);
            info.AddValue("totalVendido", this.totalVendido);
            info.AddValue("auxAcrescimo", this.auxAcrescimo);
            info.AddValue("auxDesconto", this.auxDesconto);

            // The customer is optional, matching the tolerant read in the constructor.
            if (this.cliente != null)
            {
                info.AddValue("cliente", this.cliente, this.cliente.GetType());
            }
        }

        #endregion


        /// <summary>
        /// Inicia o fechamento do cupom fiscal.
        /// </summary>
        /// <param name="tipoAcrescimoDesconto">Tipo do valor</param>
        /// <param name="valorAcrescimo">Valor do acréscimo</param>
        /// <param name="valorDesconto">Valor do desconto</param>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora.</exception>
        /// <exception cref="ParametroInvalidoException">Em caso de parâmetros incorretos para a função.</exception>
        /// <exception cref="FiscalException">Caso já tenha sido iniciado o fechamento do cupom fiscal.</exception>
        public void IniciarFechamento(TipoAcrescimoDesconto tipoAcrescimoDesconto, decimal valorAcrescimo, decimal valorDesconto)
        {
            // Starts closing with a surcharge and a discount of the same type in one command 32,
            // accepted only under the new convention. The parameter is 't' (amounts, 14 characters
            // each) or 'T' (percentages, 4 characters each), then the surcharge, then the
            // discount.
            if (this.itens.Count == 0)
            {
                throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO, PririroException.CodigoErro.INICIAR_SEM_ITENS);
            }
            ImpressoraFiscal.Logger.LogMethod(this, "IniciarFechamento", tipoAcrescimoDesconto, valorAcrescimo, valorDesconto);

            if (!this.comunicacao.ConvenioNovo)
            {
                throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO, PririroException.CodigoErro.IMPRESSORA_INVALIDA);
            }
            if (valorAcrescimo < 0 || valorDesconto < 0)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }
            Validacao validacao = new Validacao(this.truncamento, false);
            // Zero values skip decimal adjustment but are still formatted and sent, as zero-filled
            // fields.
            if (valorAcrescimo > 0)
                valorAcrescimo = validacao.FormataCasasDecimais(valorAcrescimo);
            if (valorDesconto > 0)
                valorDesconto = validacao.FormataCasasDecimais(valorDesconto);

            string valorDes = "";
            string valorAcres = "";
            char opcao = 't';
            if (tipoAcrescimoDesconto == TipoAcrescimoDesconto.Percentual)
            {
                valorDes = validacao.FormataValor(valorDesconto, 4);
                if (valorDes.Length != 4)
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                }
                valorAcres = validacao.FormataValor(valorAcrescimo, 4);
                if (valorAcres.Length != 4)
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                }
                opcao = 'T';
            }
            else
            {
                valorDes = validacao.FormataValor(valorDesconto);
                if (valorDes.Length != 14)
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                }
                valorAcres = validacao.FormataValor(valorAcrescimo);
                if (valorAcres.Length != 14)
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                }
                opcao = 't';
            }

            Comando comando = new Comando((byte)32, opcao + valorAcres + valorDes);
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO;

            this.comunicacao.Envia(comando);

            // Command 32 subtotalizes and totalizes at once, so both flags are set and later calls
            // to SubTotalizar or Totalizar from Fechar are skipped.
            this.status |= StatusCupom.SubTotalizado;
            this.status |= StatusCupom.Totalizado;
            this.countersRefreshed = RefreshStatus.TodoMundo;
            this.tipoAcrescimoSubTotal = this.tipoDescontoSubTotal = tipoAcrescimoDesconto;
            acrescimoSubTotal = valorAcrescimo;
            descontoSubTotal = valorDesconto;
            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// Inicia o fechamento do cupom fiscal.
        /// </summary>
        /// <param name="tipoOperacao">Indica se o ajuste será um acréscimo ou um desconto</param>
        /// <param name="tipo">Indica se o valor aplicado será uma percentagem ou um valor a ser somado/subtraído</param>
        /// <param name="valorAcresDesc">Valor a ser aplicado no cupom fiscal. O valor será somado caso seja um acréscimo ou subtraído caso seja desconto.</param>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora.</exception>
        /// <exception cref="ParametroInvalidoException">Em caso de parâmetros incorretos para a função.</exception>
        /// <exception cref="FiscalException">Caso já tenha sido iniciado o fechamento do cupom fiscal.</exception>        
        public void IniciarFechamento(TipoOperacao tipoOperacao, TipoAcrescimoDesconto tipo, decimal valorAcresDesc)
        {
            //Verifica se o cupom tem itens, caso não tenha, lança um erro avisando
            if (this.itens.Count == 0)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            // Starts closing with a single adjustment. The parameter is one letter ('A'/'D' for a
            // percentage of 4 characters, 'a'/'d' for an amount of 14) followed by the value.
            ImpressoraFiscal.Logger.LogMethod(this, "IniciarFechamento", tipoOperacao, tipo, valorAcresDesc);
            if (valorAcresDesc < 0)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }
            Validacao validacao = new Validacao(this.truncamento, false);
            valorAcresDesc = validacao.FormataCasasDecimais(valorAcresDesc);

            string valor = "";
            char opcao;
            if (tipo == TipoAcrescimoDesconto.Percentual)
            {
                valor = validacao.FormataValor(valorAcresDesc, 4);
                if (valor.Length != 4)
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                }
                if (tipoOperacao == TipoOperacao.Acrescimo)
                {
                    opcao = 'A';
                }
                else
                {
                    opcao = 'D';
                }
            }
            else
            {
                valor = validacao.FormataValor(valorAcresDesc);
                if (valor.Length != 14)
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                }
                if (tipoOperacao == TipoOperacao.Acrescimo)
                {
                    opcao = 'a';
                }
                else
                {
                    opcao = 'd';
                }
            }
            Comando comando = new Comando((byte)32, opcao + valor);
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_INICIAR_FECHAMENTO;

            this.comunicacao.Envia(comando);

            this.status |= StatusCupom.SubTotalizado;
            this.status |= StatusCupom.Totalizado;
            // The cached percentage amount is computed right away, so TotalAcrescido or
            // TotalDescontado match what was sent.
            if (tipoOperacao == TipoOperacao.Acrescimo)
            {
                tipoAcrescimoSubTotal = tipo;
                acrescimoSubTotal = valorAcresDesc;
                this.CalcularAcrescimo();
            }
            else
            {
                tipoDescontoSubTotal = tipo;
                descontoSubTotal = valorAcresDesc;
                this.CalcularDesconto();
            }
            this.countersRefreshed = RefreshStatus.TodoMundo;
            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// Fills an Item with the basic fields. Validation and formatting happen in Vender.
        /// </summary>
        private Item MontarItemBasico(string codigo, string descricao, string aliquota,
            TipoQuantidade tipoQuantidade, decimal quantidade, int casasDecimais, decimal valorUnitario,
            TipoAcrescimoDesconto tipoDesconto, decimal valorDesconto)
        {
            Item item = new Item();
            item.Codigo = codigo;
            item.Descricao = descricao;
            item.Aliquota = aliquota;
            item.TipoQuantidade = tipoQuantidade;
            item.Quantidade = quantidade;
            item.CasasDecimais = casasDecimais;
            item.ValorUnitario = valorUnitario;
            item.TipoDesconto = tipoDesconto;
            item.ValorDesconto = valorDesconto;
            return item;
        }


        /// <summary>
        /// Spreads the subtotal surcharge and discount over the non-cancelled items in TotalRateio.
        /// The base is the gross subtotal (SubTotal minus surcharge plus discount). Each share is
        /// truncated to 2 decimals, and any leftover cents go to the largest item, so the shares
        /// add up to SubTotal.
        /// </summary>
        private void RateioItens()
        {
            ModeloImpressora modelo = this.printer.Modelo;
            Item itemMaior = null;

            decimal totalRateio = 0;
            
            decimal subTotal = this.SubTotal - this.AcrescimoSubTotal + this.DescontoSubTotal;

            switch (modelo)
            {
                // These models apply only the discount, as a factor 1 - discount/base truncated to
                // 4 decimals.
                case ModeloImpressora.SWEDA106SL:
                case ModeloImpressora.SWEDA007SL:
                    decimal percDesconto = 1;
                    if (this.DescontoSubTotal != 0)
                        percDesconto = 1 - Pririro.Util.Validacao.Truncar(this.DescontoSubTotal / subTotal, 4);

                    foreach (Item i in this.itens)
                    {
                        if (!i.Status.Cancelado)
                        {
                            i.TotalRateio = Pririro.Util.Validacao.Truncar((i.ValorTotal * percDesconto), 2);

                            totalRateio += i.TotalRateio;

                            if ((itemMaior == null) || (i.TotalRateio > itemMaior.TotalRateio))
                                itemMaior = i;
                        }
                    }
                    break;
                default:
                    // Other models apply both ratios. Example: base 100.00 with discount 10.00
                    // gives ratio 0.1. Items 33.33, 33.33 and 33.34 give 30.00, 30.00 and 30.01,
                    // total 90.01. The largest item gets -0.01, so the shares total 90.00.
                    decimal percentualDesconto = 0;
                    decimal percentualAcrescimo = 0;

                    if (this.DescontoSubTotal != 0)
                        percentualDesconto = Pririro.Util.Validacao.Truncar(this.DescontoSubTotal / subTotal, 4);
                    
                    if (this.AcrescimoSubTotal != 0)
                        percentualAcrescimo = Pririro.Util.Validacao.Truncar(this.AcrescimoSubTotal / subTotal, 4);

                    foreach (Item i in this.itens)
                    {
                        if (!i.Status.Cancelado)
                        {
                            decimal[] totaisItem = new decimal[] { Pririro.Util.Validacao.Truncar((i.ValorTotal * percentualDesconto), 2), 
                            Pririro.Util.Validacao.Truncar((i.ValorTotal * percentualAcrescimo), 2)};

                            i.TotalRateio = i.ValorTotal - totaisItem[0] + totaisItem[1];

                            totalRateio += i.TotalRateio;

                            if ((itemMaior == null) || (i.TotalRateio > itemMaior.TotalRateio))
                                itemMaior = i;
                        }
                    }
                    break;
            }

            // Only the first item with the highest share gets the difference. On a tie, the
            // earlier item in sale order wins.
            if (totalRateio != SubTotal)
            {
                itemMaior.TotalRateio += SubTotal - totalRateio;
            }
        }
        
        /// <summary>
        /// Only raises the status to Aberto when the printer reports an open receipt. A
        /// FiscalException leaves the status as NaoInicializado.
        /// </summary>
        private void RecuperarStatusInfo()
        {
            /*
             * Recupera a ultima informacao de estado da Impressora
             */
            try
            {
                // verifica se tem um cupom aberto
                if ((this.printer.Informacao.EstadoAtual.Status & StatusImpressora.InfoStatus.CupomFiscalAberto) != 0)
                {
                    this.status = StatusCupom.Aberto;
                }
            }
            catch (FiscalException) { }
        }

        /// <summary>
        /// Clears the receipt to its uninitialized state and saves it, so the state file no longer
        /// describes an open receipt.
        /// </summary>
        public void Reset()
        {
            this.status = StatusCupom.NaoInicializado;
            this.itens = new Itens();
            this.pagamentos.Clear();
            this.valorPago = 0;
            this.acrescimoSubTotal = 0;
            this.descontoSubTotal = 0;
            this.numero = 0;
            this.subTotal = 0;
            this.dirtyData = false;
            this.listaAcrescidos = this.listaCancelados = this.listaDescontados = this.listaVendidos = null;
            this.countersRefreshed = RefreshStatus.Ninguem;
            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// When the initial COO is saved, the previous range under "Informacoes" is first copied to
        /// "DadosReducao", or zeros are written if it cannot be read. The current number then
        /// becomes the new initial COO. The final COO is always moved to the current number.
        /// </summary>
        private void SalvarCOOs(bool salvaInicial)
        {
            if (salvaInicial)
            {
                try
                {
                    string coo = this.printer.ReadXmlField("Informacoes", "COOInicial");
                    this.printer.WriteXmlField("DadosReducao", "COOInicial", coo);
                    coo = this.printer.ReadXmlField("Informacoes", "COOFinal");
                    this.printer.WriteXmlField("DadosReducao", "COOFinal", coo);
                }
                catch
                {
                    this.printer.WriteXmlField("DadosReducao", "COOInicial", "0");
                    this.printer.WriteXmlField("DadosReducao", "COOFinal", "0");
                }

                printer.WriteXmlField("Informacoes", "COOInicial", this.Numero.ToString());
                this.cooInicialJaSalvo = true;
            }

            printer.WriteXmlField("Informacoes", "COOFinal", this.Numero.ToString());
        }

        /// <summary>
        /// Serializes the whole receipt with BinaryFormatter into the state file. The logger flag
        /// is raised only if it was not already raised, and lowered only by the call that raised
        /// it, so an enclosing operation keeps its own setting.
        /// </summary>
        internal void SalvarEstadoCupom()
        {
            bool foiEngado = false;
            if (!ImpressoraFiscal.Logger.SkipClosing)
            {
                ImpressoraFiscal.Logger.SkipClosing = true;
                foiEngado = true;
            }
            IFormatter formatter = new BinaryFormatter();
            // FileShare.None keeps other readers out while the file is being written.
            Stream stream = new FileStream(CupomFiscal.CUPOM_FISCAL_FILE,
                FileMode.Create, FileAccess.Write, FileShare.None);
            try
            {
                formatter.Serialize(stream, this);
            }
            finally
            {
                stream.Close();
            }

            if (foiEngado)
                ImpressoraFiscal.Logger.SkipClosing = false;
        }

        /// <summary>
        /// Subtotaliza o cupom fiscal.
        /// </summary>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public void SubTotalizar()
        {
            // Under the old convention subtotalizing is only a local state change after the rule
            // checks: not yet subtotalized or totalized, receipt open, and at least one valid
            // item. Under the new convention command 103 is sent.
            ImpressoraFiscal.Logger.LogMethod(this, "SubTotalizar");
            ImpressoraFiscal.Logger.SkipClosing = true;

            if (!this.comunicacao.ConvenioNovo)
            {
                if ((this.status & StatusCupom.Totalizado) != 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 64, PririroException.OrigemException.CUPOM_FISCAL_SUBTOTALIZAR);
                }
                if ((this.status & StatusCupom.SubTotalizado) != 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 170, PririroException.OrigemException.CUPOM_FISCAL_SUBTOTALIZAR);
                }
                if ((this.status & StatusCupom.Aberto) == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 008, PririroException.OrigemException.CUPOM_FISCAL_SUBTOTALIZAR);
                }
                if ((this.status & StatusCupom.ItensVendidos) == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 017, PririroException.OrigemException.CUPOM_FISCAL_SUBTOTALIZAR);
                }
                StatusImpressora status = new StatusImpressora(0x06, 0x00, 0x00, PririroException.OrigemException.CUPOM_FISCAL_SUBTOTALIZAR);
                status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);
            }
            else
            {
                Comando comando = new Comando((byte)103);
                comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_SUBTOTALIZAR;
                this.comunicacao.Envia(comando);
            }
            this.status |= StatusCupom.SubTotalizado;

            this.SalvarEstadoCupom();
            ImpressoraFiscal.Logger.SkipClosing = false;
        }

        /// <summary>
        /// Efetua o fechamento de um cupom propriamente dito. Após a subtotalizacão e pagamento, 
        /// este comando finaliza o fechamento do cupom e incrementa com a impressão de mensagens no rodape.
        /// </summary>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        /// <exception cref="FiscalException">Caso o valor pago seja menor que o valor do cupom</exception>
        public decimal TerminarFechamento()
        {
            // Closes with no message, sending null parameters.
            return this.TerminarFechamento((byte[])null);
        }

        /// <summary>
        /// Efetua o fechamento de um cupom propriamente dito. Após a subtotalizacão e pagamento, 
        /// este comando finaliza o fechamento do cupom e incrementa com a impressão de mensagens no rodape.
        /// </summary>
        /// <param name="mensagem">Mensagem</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        /// <exception cref="FiscalException">Caso o valor pago seja menor que o valor do cupom</exception>
        public decimal TerminarFechamento(IMensagem mensagem)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "TerminarFechamento", mensagem);

            byte[] mensagemFormatada = null;
            if (mensagem != null)
            {
                mensagemFormatada = mensagem.Preparar(this.comunicacao.ModeloImpressora);
            }

            return this.TerminarFechamento(mensagemFormatada);
        }

        /// <summary>
        /// Efetua o fechamento de um cupom propriamente dito. Após a subtotalizacão e pagamento, 
        /// este comando finaliza o fechamento do cupom e incrementa com a impressão de mensagens no rodape.
        /// </summary>
        /// <param name="mensagens">Array de Mensagens</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        /// <exception cref="FiscalException">Caso o valor pago seja menor que o valor do cupom</exception>
        public decimal TerminarFechamento(Mensagens mensagens)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "TerminarFechamento", mensagens);

            Queue msgQueue = new Queue(50);

            if (mensagens != null)
            {
                foreach (IMensagem msg in mensagens)
                {
                    byte[] bmsg = msg.Preparar(this.comunicacao.ModeloImpressora);

                    foreach (byte ch in bmsg)
                        msgQueue.Enqueue(ch);
                }
            }

            byte[] mensagemFormatada = null;
            if (msgQueue.Count > 0)
            {
                mensagemFormatada = new byte[msgQueue.Count];
                msgQueue.CopyTo(mensagemFormatada, 0);
            }

            return this.TerminarFechamento(mensagemFormatada);

        }

        /// <summary>
        /// Sends command 34 to finish the receipt. Status holds only Encerrado afterwards, so every
        /// earlier flag is cleared. The state is saved before the apportionment and database steps,
        /// so a failure there does not reopen the receipt locally.
        /// </summary>
        private decimal TerminarFechamento(byte[] parametros)
        {
            ImpressoraFiscal.Logger.SkipClosing = true;
            Comando comando = new Comando((byte)34);
            comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_FECHAR;
            comando.ParametrosEntrada = parametros;
            this.comunicacao.Envia(comando);

            this.status = StatusCupom.Encerrado;
            this.SalvarEstadoCupom();
            this.printer.Informacao.ToUpdate();
            ImpressoraFiscal.Logger.SkipClosing = false;

            // The apportionment runs after the close, using the final SubTotal.
            this.RateioItens();

            if (this.printer.GerenciamentoDados != null)
            {
                if(this.printer.GerenciamentoDados.GerenciaSintegra)
                {
                    // The database receives the printer's current receipt object, not necessarily
                    // this instance.
                    this.printer.GerenciamentoDados.DataManager.SaveCupom(this.printer.Cupom);
                }
                if (this.printer.GerenciamentoDados.DataManager.OnError)
                {
                    throw this.printer.GerenciamentoDados.DataManager.Excecao;
                }
            }
                        
            // The change is paid minus subtotal. It is negative when less than the subtotal was
            // paid. Example: paid 60.00 on 52.40 gives 7.60.
            return (this.valorPago - this.SubTotal);
        }

        /// <summary>
        /// Efetua o fechamento de um cupom propriamente dito. Após a subtotalizacão e pagamento, 
        /// este comando finaliza o fechamento do cupom e incrementa com a impressão de mensagens no rodape.
        /// </summary>
        /// <param name="mensagem">Mensagem</param>
        /// <returns>Valor do troco, caso este seja maior do que 0.0</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        /// <exception cref="FiscalException">Caso o valor pago seja menor que o valor do cupom</exception>
        public decimal TerminarFechamento(string mensagem)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "TerminarFechamento", mensagem);

            byte[] mensagemFormatada = null;
            // An empty text is treated like null and sends no message.
            if (mensagem != null && mensagem.Length > 0)
            {
                mensagemFormatada = Conversoes.StringToArray(mensagem);
            }

            return this.TerminarFechamento(mensagemFormatada);

        }

        /// <summary>
        /// Totaliza o cupom fiscal.
        /// </summary>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="FiscalException">Caso não exista cupom fiscal aberto</exception>
        public void Totalizar()
        {
            // Under the old convention the stored subtotal adjustments are sent now with command
            // 32. Under the new convention command 106 only confirms totalization, because the
            // adjustments were already sent.
            ImpressoraFiscal.Logger.LogMethod(this, "Totalizar");
            ImpressoraFiscal.Logger.SkipClosing = true;
            if (!this.comunicacao.ConvenioNovo)
            {
                if ((this.status & StatusCupom.Totalizado) != 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 064, PririroException.OrigemException.CUPOM_FISCAL_TOTALIZAR);
                }
                if ((this.status & StatusCupom.SubTotalizado) == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 171, PririroException.OrigemException.CUPOM_FISCAL_TOTALIZAR);
                }

                char op;
                string valor = "";


                // With both a surcharge and a discount stored, they are combined into one net
                // amount, so the printer receives a single adjustment. Example: subtotal 100.00,
                // 10% surcharge gives 10.00; an amount discount of 15.00 gives net -5.00, sent as
                // 'd' "00000000000500".
                if (this.descontoSubTotal != 0 && this.acrescimoSubTotal != 0)
                {

                    decimal tot = this.SubTotal, total;
                    total = 0;

                    if (this.tipoAcrescimoSubTotal == TipoAcrescimoDesconto.Percentual)
                    {
                        total = tot * this.acrescimoSubTotal / 100;
                    }
                    else
                    {
                        total = this.acrescimoSubTotal;
                    }
                    total = Validacao.FormataCasasDecimais(total, this.truncamento, false);
                    
                    if (this.tipoDescontoSubTotal == TipoAcrescimoDesconto.Percentual)
                    {
                        total -= Validacao.FormataCasasDecimais(tot * this.descontoSubTotal / 100, this.truncamento, false);
                    }
                    else
                    {
                        total -= Validacao.FormataCasasDecimais(this.descontoSubTotal, this.truncamento, false);
                    }

                    if (total < 0)
                    {
                        op = 'd';
                        total *= -1;
                    }
                    else
                        op = 'a';

                    total = Validacao.FormataCasasDecimais(total, this.truncamento, false);
                    // The decimal separator is removed and the digits padded to 14, so 5.00
                    // becomes "00000000000500".
                    valor = (String.Format("{0:#0.00}", total)).Replace(",", "").Replace(".", "").PadLeft(14, '0');

                }
                else if (this.descontoSubTotal != 0)
                {
                    // A percentage is sent with 4 digits, so 2.50% becomes "0250".
                    if (this.tipoDescontoSubTotal == TipoAcrescimoDesconto.Percentual)
                    {
                        op = 'D';
                        valor = (String.Format("{0:#0.00}", this.descontoSubTotal)).Replace(",", "").Replace(".", "").PadLeft(4, '0');
                    }
                    else
                    {
                        op = 'd';
                        valor = (String.Format("{0:#0.00}", this.descontoSubTotal)).Replace(",", "").Replace(".", "").PadLeft(14, '0');
                    }
                }
                else
                {
                    // When neither value is set, this branch sends a zero surcharge. Fechar
                    // tolerates the code the printer returns for that case.
                    if (this.tipoAcrescimoSubTotal == TipoAcrescimoDesconto.Percentual)
                    {
                        op = 'A';
                        valor = (String.Format("{0:#0.00}", this.acrescimoSubTotal)).Replace(",", "").Replace(".", "").PadLeft(4, '0');
                    }
                    else
                    {
                        op = 'a';
                        valor = (String.Format("{0:#0.00}", this.acrescimoSubTotal)).Replace(",", "").Replace(".", "").PadLeft(14, '0');
                    }
                }

                Comando comando = new Comando((byte)32, op + valor);
                comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_TOTALIZAR;

                this.comunicacao.Envia(comando);

                this.countersRefreshed = RefreshStatus.TodoMundo;
            }
            else
            {
                Comando comando = new Comando((byte)106);
                comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_TOTALIZAR;
                this.comunicacao.Envia(comando);
            }

            // The flag is set only after the printer accepts the command.
            this.status |= StatusCupom.Totalizado;

            this.SalvarEstadoCupom();

            ImpressoraFiscal.Logger.SkipClosing = false;
        }


        /// <summary>
        /// Vender um item no cupom fiscal com as configurações passadas através do objeto.
        /// </summary>
        /// <param name="item">Objeto Item com os dados do item a comercializar</param>
        /// <returns>Item já negociado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="ParametroInvalidoException">Caso algum parâmetro não seja válido</exception>
        /// <exception cref="FiscalException">Caso a operação não seja permitida</exception>
        public Item Vender(Item item)
        {
            // Registers an item. The item is validated and formatted, its tax rate resolved, the
            // layout chosen by item type, and the item is recorded only after the printer accepts
            // it.
            ImpressoraFiscal.Logger.LogMethod(this, "Vender", item);
            ImpressoraFiscal.Logger.SkipClosing = true;
            if (!this.comunicacao.ConvenioNovo && (this.status & StatusCupom.Totalizado) != 0)
            {
                new StatusImpressora(0x06, 0x00, 0x01, 64, PririroException.OrigemException.CUPOM_FISCAL_VENDER);
            }

            if (!item.Status.Validado && item.Validar().Count > 0)
            {
                throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_VENDER, PririroException.CodigoErro.PARAMETRO_INVALIDO);
            }

            // The receipt's truncation setting is copied to the item before formatting, so its
            // values are cut the same way as the receipt totals.
            item.Truncamento = this.truncamento;

            item.FormatarValores();

            // A 4-digit rate is read as a percentage with 2 decimals and replaced by the printer's
            // 2-digit index. Example: "1800" becomes "18,00" with the current culture's separator,
            // and that is 18.00. Rates of any other length are sent as given.
            if (item.TipoAliquota == "ICMS")
            {
                if (item.Aliquota.Length == 4)
                {
                    decimal percentual = 0;
                    try
                    {
                        percentual = decimal.Parse(item.Aliquota.Insert(2,
                            NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator));
                    }
                    catch (FormatException)
                    {
                        throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_VENDER, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                    }
                    Aliquota aliquota = this.BuscaAliquota(percentual);

                    if (aliquota == null)
                    {
                        throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_VENDER,
                            PririroException.CodigoErro.ALIQUOTA_NAO_DEFINIDA);
                    }

                    item.Aliquota = aliquota.Indice.ToString().PadLeft(2, '0');
                    item.AjustaPercentualAliquota(percentual);
                    item.AjustaTipoAliquota(aliquota.Tipo.ToString());
                }
            }
            else
            {
                if (item.Aliquota.Length == 4)
                {
                    decimal percentual = 0;
                    try
                    {
                        percentual = decimal.Parse(item.Aliquota.Insert(2,
                            NumberFormatInfo.CurrentInfo.CurrencyDecimalSeparator));
                    }
                    catch (FormatException)
                    {
                        throw new ParametroInvalidoException(PririroException.OrigemException.CUPOM_FISCAL_VENDER, PririroException.CodigoErro.PARAMETRO_INVALIDO);
                    }
                    Aliquota aliquota = this.BuscaAliquotaIss(percentual);
                    if (aliquota == null)
                    {
                        throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_VENDER,
                            PririroException.CodigoErro.ALIQUOTA_NAO_DEFINIDA);
                    }

                    item.Aliquota = aliquota.Indice.ToString().PadLeft(2, '0');
                    item.AjustaPercentualAliquota(percentual);
                    item.AjustaTipoAliquota(aliquota.Tipo.ToString());
                }
            }

            if (!this.comunicacao.ConvenioNovo && (this.status & StatusCupom.Aberto) == 0)
            {
                new StatusImpressora(0x06, 0x00, 0x01, 008, PririroException.OrigemException.CUPOM_FISCAL_VENDER);
            }

            Comando comando;
            //Testa se o objeto passado é do tipo ItemExtendido
            if (item.GetType().FullName.ToString() == "Pririro.Fiscal.ECF.CupomFiscal.ItemExtendido")
            {
                // Command 63 layout: rate (2), unit price, quantity, discount (10), surcharge
                // (10), "01", 20 zeros, unit (2), then code and description each followed by a 0
                // byte. The fixed 62 bytes assume the price and quantity together take 16
                // characters.
                comando = new Comando((byte)63);
                comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_VENDER;

                int lenght = 62 + item.Codigo.Length + 1 + item.Descricao.Length + 1;

                string valorDesconto = "";
                // An absent discount or surcharge is sent as 10 zeros so the fields keep their
                // width.
                if (item.ValorDesconto == 0)
                {
                    valorDesconto = valorDesconto.PadLeft(10, '0');
                }
                else
                {
                    valorDesconto = item.ValorDescontoFormatado;
                }
                string valorAcrescimo = "";
                if (item.ValorAcrescimo == 0)
                {
                    valorAcrescimo = valorAcrescimo.PadLeft(10, '0');
                }
                else
                {
                    valorAcrescimo = item.ValorAcrescimoFormatado;
                }

                byte[] parametros = new byte[lenght];
                int i = 0;

                Conversoes.StringToArray(item.Aliquota).CopyTo(parametros, i); i += 2;
                Conversoes.StringToArray(item.ValorUnitarioFormatado).CopyTo(parametros, i);
                i += item.ValorUnitarioFormatado.Length;
                Conversoes.StringToArray(item.QuantidadeFormatada).CopyTo(parametros, i);
                i += item.QuantidadeFormatada.Length;
                Conversoes.StringToArray(valorDesconto).CopyTo(parametros, i);
                i += valorDesconto.Length;
                Conversoes.StringToArray(valorAcrescimo).CopyTo(parametros, i);
                i += valorAcrescimo.Length;
                parametros[i++] = (byte)'0';
                parametros[i++] = (byte)'1';

                int j = i;
                for (; j < i + 20; j++)
                {
                    parametros[j] = (byte)'0';
                }

                i = j;
                // The unit defaults to "UN". A one-character unit is followed by a 0 byte to fill
                // the 2-byte field.
                if (((ItemExtendido)item).UnidadeMedida == null
                    || ((ItemExtendido)item).UnidadeMedida.Length < 1)
                {
                    parametros[i++] = (byte)'U';
                    parametros[i++] = (byte)'N';

                }
                else
                {
                    parametros[i++] = (byte)((ItemExtendido)item).UnidadeMedida[0];
                    if (((ItemExtendido)item).UnidadeMedida.Length > 1)
                    {
                        parametros[i++] = (byte)((ItemExtendido)item).UnidadeMedida[1];
                    }
                    else
                    {
                        parametros[i++] = 0;
                    }
                }

                Conversoes.StringToArray(item.Codigo).CopyTo(parametros, i);
                i += item.Codigo.Length;
                parametros[i++] = 0;
                Conversoes.StringToArray(item.Descricao).CopyTo(parametros, i);
                i += item.Descricao.Length;
                parametros[i] = 0;
                comando.ParametrosEntrada = parametros;
            }
            else if (item.GetType().FullName.ToString() == "Pririro.Fiscal.ECF.CupomFiscal.ItemArredondamento")
            {
                // Layout with rounding or truncation flag: 'W', code (14), rate (2), unit (2), 'A'
                // or 'T', quantity, unit price, discount, 0 byte, surcharge, 0 byte, description,
                // newline, 0 byte. The listed models reject it.
                int lenght = 0;
                if (printer.Informacao.ModeloImpressora == ModeloImpressora.ELGIN_IF8000
                        || printer.Informacao.ModeloImpressora == ModeloImpressora.ELGIN_IF7000
                        || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA026
                        || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA007SL
                        || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA106SL
                        || printer.Informacao.ModeloImpressora == ModeloImpressora.PRIRIRO_MP20MI
                        || printer.Informacao.ModeloImpressora == ModeloImpressora.PRIRIRO_MP20MI_TH
                        || printer.Informacao.ModeloImpressora == ModeloImpressora.PRIRIRO_DP20MI
                        || printer.Informacao.ModeloImpressora == ModeloImpressora.SWEDA026_T
                        || printer.Informacao.ModeloImpressora == ModeloImpressora.ELGIN_IF7000_TH)
                {
                    throw new FiscalException(PririroException.OrigemException.CUPOM_FISCAL_VENDER, PririroException.CodigoErro.IMPRESSORA_INVALIDA);
                }
                string valorAcrescimo = "";
                if (item.ValorAcrescimo == 0)
                {
                    lenght += 4;
                    valorAcrescimo = "0000";
                }
                else
                {
                    lenght += item.ValorAcrescimoFormatado.Length;
                    valorAcrescimo = item.ValorAcrescimoFormatado;
                }

                string valorDesconto = "";
                if (item.ValorDesconto == 0)
                {
                    lenght += 4;
                    valorDesconto = "0000";
                }
                else
                {
                    lenght += item.ValorDescontoFormatado.Length;
                    valorDesconto = item.ValorDescontoFormatado;
                }
                lenght += 14;
                lenght += item.Aliquota.Length;
                lenght += ItemArredondamento.TAMANHO_UNIDADE_MEDIDA + 1;
                lenght += item.QuantidadeFormatada.Length - 1;
                lenght += item.ValorUnitarioFormatado.Length + 1;
                // The 'W', the 0 bytes after the discount and the surcharge, the newline and the last 0 byte.
                lenght += item.Descricao.Length + 5;

                byte[] parametros = new byte[lenght];
                int i = 0;
                parametros[i++] = (byte)'W';

                Conversoes.StringToArray(item.Codigo.PadRight(14, ' ')).CopyTo(parametros, i);
                i += 14;

                Conversoes.StringToArray(item.Aliquota).CopyTo(parametros, i);
                i += 2;

                if (((ItemArredondamento)item).UnidadeMedida == null
                    || ((ItemArredondamento)item).UnidadeMedida.Length < 1)
                {
                    parametros[i++] = (byte)'U';
                    parametros[i++] = (byte)'N';
                }
                else
                {
                    parametros[i++] = (byte)((ItemArredondamento)item).UnidadeMedida[0];
                    if (((ItemArredondamento)item).UnidadeMedida.Length > 1)
                    {
                        parametros[i++] = (byte)((ItemArredondamento)item).UnidadeMedida[1];
                    }
                    else
                    {
                        parametros[i++] = (byte)'0';
                    }
                }

                // The item's truncation follows the flag sent, so local totals match the
                // printer's: 'A' rounds and 'T' truncates.
                if (((ItemArredondamento)item).Arredondamento)
                {
                    parametros[i++] = (byte)'A';
                    item.Truncamento = false;
                }
                else
                {
                    parametros[i++] = (byte)'T';
                    item.Truncamento = true;
                }
                Conversoes.StringToArray(item.QuantidadeFormatada).CopyTo(parametros, i);
                i += item.QuantidadeFormatada.Length;
                Conversoes.StringToArray(item.ValorUnitarioFormatado).CopyTo(parametros, i);
                i += item.ValorUnitarioFormatado.Length;
                Conversoes.StringToArray(valorDesconto).CopyTo(parametros, i);
                i += valorDesconto.Length;
                parametros[i++] = 0;
                Conversoes.StringToArray(valorAcrescimo).CopyTo(parametros, i);
                i += valorAcrescimo.Length;
                parametros[i++] = 0;
                Conversoes.StringToArray(item.Descricao).CopyTo(parametros, i);
                i += item.Descricao.Length;
                parametros[i++] = (byte)'\n';
                parametros[i++] = (byte)0;

                comando = new Comando((byte)62);
                comando.ParametrosEntrada = parametros;
            }
            else
            {
                // Quantities with 3 decimals use command 56, and all others use command 9.
                if (item.CasasDecimais == 3)
                {
                    comando = new Comando((byte)56);
                }
                else
                {
                    comando = new Comando((byte)9);
                }
                comando.Origem = PririroException.OrigemException.CUPOM_FISCAL_VENDER;

                // Fixed layout: code (13, or 14 on SWEDA007SL), description (29), rate (2),
                // quantity, unit price, then the discount, or "0000" when there is none.
                int lenght;
                if (this.comunicacao.ModeloImpressora != ModeloImpressora.SWEDA007SL)
                {
                    lenght = 13 + 29 + 2 + item.QuantidadeFormatada.Length + item.ValorUnitarioFormatado.Length;
                }
                else
                {
                    lenght = 14 + 29 + 2 + item.QuantidadeFormatada.Length + item.ValorUnitarioFormatado.Length;
                }
                string valorDesconto = "";
                if (item.ValorDesconto == 0)
                {
                    lenght += 4;
                    valorDesconto = "0000";
                }
                else
                {
                    lenght += item.ValorDescontoFormatado.Length;
                    valorDesconto = item.ValorDescontoFormatado;
                }
                byte[] parametros = new byte[lenght];
                int i = 0;

                if (this.comunicacao.ModeloImpressora != ModeloImpressora.SWEDA007SL)
                {
                    Conversoes.StringToArray(item.Codigo.PadRight(13, ' ')).CopyTo(parametros, i);
                    i += 13;
                }
                else
                {
                    Conversoes.StringToArray(item.Codigo.PadRight(14, ' ')).CopyTo(parametros, i);
                    i += 14;
                }

                Conversoes.StringToArray(item.Descricao.PadRight(29, ' ')).CopyTo(parametros, i);
                i += 29;
                Conversoes.StringToArray(item.Aliquota).CopyTo(parametros, i);
                i += 2;
                Conversoes.StringToArray(item.QuantidadeFormatada).CopyTo(parametros, i);
                i += item.QuantidadeFormatada.Length;
                Conversoes.StringToArray(item.ValorUnitarioFormatado).CopyTo(parametros, i);
                i += item.ValorUnitarioFormatado.Length;
                Conversoes.StringToArray(valorDesconto).CopyTo(parametros, i);

                comando.ParametrosEntrada = parametros;
            }

            StatusImpressora status = this.comunicacao.Envia(comando);

            // Sequence numbers start at 1 and follow the local list. This assumes every item the
            // printer registered was recorded here.
            item.SetarNumeroSequencial(this.itens.Count + 1);
            item.SetarStatus(Item.StatusItem.Registrado);
            this.AddItemToList(item);
            // PermitidoCancelar and ItensVendidos stay set until cancellations bring the valid
            // count to 0.
            this.status |= StatusCupom.ItensVendidos | StatusCupom.PermitidoCancelar;
            totalVendido += item.ValorTotal;

            this.SalvarEstadoCupom();

            status.AdicionaStatus(StatusImpressora.InfoStatus.CupomFiscalAberto);
            ImpressoraFiscal.Logger.SkipClosing = false;
            this.numeroItensValidos++;

            return item;
        }

        /// <summary>
        /// Vender um item no cupom fiscal com uma unidade de medida, valor unitário e alíquota específicos.
        /// Os demais dados relativos ao item serão definidos de acordo com as configurações do Modo Item.
        /// </summary>
        /// <param name="codigo">Código do item a ser comercializado</param>
        /// <param name="descricao">Descrição do item a ser comercializado</param>
        /// <param name="aliquota">Indice da aliquota que está sendo utilizada no item</param>
        /// <param name="quantidade">Quantidade adquirida do item</param>
        /// <param name="valorUnitario">Valor Unitário do item</param>
        /// <returns>Item já negociado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="ParametroInvalidoException">Caso algum parâmetro não seja válido</exception>
        /// <exception cref="FiscalException">Caso a operação não seja permitida</exception>
        public Item Vender(string codigo, string descricao, int aliquota, int quantidade,
            decimal valorUnitario)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Vender", codigo, descricao, aliquota, quantidade, valorUnitario);
            Item item = this.MontarItemBasico(codigo, descricao, aliquota.ToString(),
                TipoQuantidade.Inteira, quantidade, Validacao.CasasDecimais(valorUnitario),
                valorUnitario, TipoAcrescimoDesconto.Valor, 0);
            return this.Vender(item);
        }

        /// <summary>
        /// Vender um item no cupom fiscal com uma unidade de medida, valor unitário e alíquota específicos.
        /// Os demais dados relativos ao item serão definidos de acordo com as configurações do Modo Item.
        /// </summary>
        /// <param name="codigo">Código do item a ser comercializado</param>
        /// <param name="descricao">Descrição do item a ser comercializado</param>
        /// <param name="aliquota">Indice da aliquota que está sendo utilizada no item</param>
        /// <param name="quantidade">Quantidade adquirida do item</param>
        /// <param name="valorUnitario">Valor Unitário do item</param>
        /// <returns>Item já negociado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="ParametroInvalidoException">Caso algum parâmetro não seja válido</exception>
        /// <exception cref="FiscalException">Caso a operação não seja permitida</exception>
        public Item Vender(string codigo, string descricao, string aliquota, int quantidade,
            decimal valorUnitario)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Vender", codigo, descricao, aliquota, quantidade, valorUnitario);
            Item item = this.MontarItemBasico(codigo, descricao, aliquota,
                TipoQuantidade.Inteira, quantidade, Validacao.CasasDecimais(valorUnitario),
                valorUnitario, TipoAcrescimoDesconto.Valor, 0);
            return this.Vender(item);
        }

        /// <summary>
        /// Vender um item no cupom fiscal com uma unidade de medida, valor unitário e alíquota específicos, além de indicar tipo e valor do desconto no item.
        /// Os demais dados relativos ao item serão definidos de acordo com as configurações do Modo Item.
        /// </summary>
        /// <param name="codigo">Código do item a ser comercializado</param>
        /// <param name="descricao">Descrição do item a ser comercializado</param>
        /// <param name="aliquota">Indice da aliquota que está sendo utilizada no item</param>
        /// <param name="quantidade">Quantidade adquirida do item</param>
        /// <param name="valorUnitario">Valor Unitário do item</param>
        /// <param name="tipoDesconto">Tipo da aplicação do desconto sobre o item</param>
        /// <param name="valorDesconto">Valor do desconto aplicado sobre o item</param>
        /// <returns>Item já negociado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="ParametroInvalidoException">Caso algum parâmetro não seja válido</exception>
        /// <exception cref="FiscalException">Caso a operação não seja permitida</exception>
        public Item Vender(string codigo, string descricao, int aliquota, int quantidade,
            decimal valorUnitario, TipoAcrescimoDesconto tipoDesconto, decimal valorDesconto)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Vender", codigo, descricao, aliquota, quantidade,
                valorUnitario, tipoDesconto, valorDesconto);
            Item item = this.MontarItemBasico(codigo, descricao, aliquota.ToString(),
                TipoQuantidade.Inteira, quantidade, Validacao.CasasDecimais(valorUnitario),
                valorUnitario, tipoDesconto, valorDesconto);
            return this.Vender(item);
        }

        /// <summary>
        /// Vender um item no cupom fiscal com uma unidade de medida, valor unitário e alíquota específicos, tipo e valor do desconto e quantidade e no número de casas decimais.
        /// Os demais dados relativos ao item serão definidos de acordo com as configurações do Modo Item.
        /// </summary>
        /// <param name="codigo">Código do item a ser comercializado</param>
        /// <param name="descricao">Descrição do item a ser comercializado</param>
        /// <param name="aliquota">Indice da aliquota que está sendo utilizada no item</param>
        /// <param name="tipoQuantidade">Tipo da quantidade do item</param>
        /// <param name="quantidade">Quantidade adquirida do item</param>
        /// <param name="casasDecimais">Número de casas decimais a serem impressas na quantidade</param>
        /// <param name="valorUnitario">Valor Unitário do item</param>
        /// <param name="tipoDesconto">Tipo da aplicação do desconto sobre o item</param>
        /// <param name="valorDesconto">Valor do desconto aplicado sobre o item</param>
        /// <returns>Item já negociado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="ParametroInvalidoException">Caso algum parâmetro não seja válido</exception>
        /// <exception cref="FiscalException">Caso a operação não seja permitida</exception>
        public Item Vender(string codigo, string descricao, string aliquota, TipoQuantidade tipoQuantidade,
            decimal quantidade, int casasDecimais, decimal valorUnitario, TipoAcrescimoDesconto tipoDesconto,
            decimal valorDesconto)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Vender", codigo, descricao, aliquota, tipoQuantidade,
                quantidade, casasDecimais, valorUnitario, tipoDesconto, valorDesconto);
            Item item = MontarItemBasico(codigo, descricao, aliquota, tipoQuantidade,
                quantidade, casasDecimais, valorUnitario, tipoDesconto, valorDesconto);
            return this.Vender(item);
        }

        /// <summary>
        /// Vender um item no cupom fiscal com uma unidade de medida, valor unitário e alíquota específicos, tipo e valor do desconto e quantidade e no número de casas decimais.
        /// Os demais dados relativos ao item serão definidos de acordo com as configurações do Modo Item.
        /// </summary>
        /// <param name="codigo">Código do item a ser comercializado</param>
        /// <param name="descricao">Descrição do item a ser comercializado</param>
        /// <param name="aliquota">Indice da aliquota que está sendo utilizada no item</param>
        /// <param name="tipoQuantidade">Tipo da quantidade do item</param>
        /// <param name="quantidade">Quantidade adquirida do item</param>
        /// <param name="casasDecimais">Número de casas decimais a serem impressas na quantidade</param>
        /// <param name="valorUnitario">Valor Unitário do item</param>
        /// <param name="tipoDesconto">Tipo da aplicação do desconto sobre o item</param>
        /// <param name="valorDesconto">Valor do desconto aplicado sobre o item</param>
        /// <param name="tipoAcrescimo">Tipo da aplicação do acréscimo sobre o item</param>
        /// <param name="valorAcrescimo">Valor do acréscimo aplicado sobre o item</param>
        /// <returns>Item já negociado</returns>
        /// <exception cref="ImpressoraNaoFiscalException">Em caso de erro de comunicação com a impressora</exception>
        /// <exception cref="ParametroInvalidoException">Caso algum parâmetro não seja válido</exception>
        /// <exception cref="FiscalException">Caso a operação não seja permitida</exception>
        public Item Vender(string codigo, string descricao, string aliquota, TipoQuantidade tipoQuantidade,
            decimal quantidade, int casasDecimais, decimal valorUnitario, TipoAcrescimoDesconto tipoDesconto,
            decimal valorDesconto, TipoAcrescimoDesconto tipoAcrescimo, decimal valorAcrescimo)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Vender", codigo, descricao, aliquota, tipoQuantidade,
                quantidade, casasDecimais, valorUnitario, tipoDesconto, valorDesconto, tipoAcrescimo, valorAcrescimo);
            ItemExtendido item = new ItemExtendido();
            item.Codigo = codigo;
            item.Descricao = descricao;
            item.Aliquota = aliquota;
            item.TipoQuantidade = tipoQuantidade;
            item.Quantidade = quantidade;
            item.CasasDecimais = casasDecimais;
            item.ValorUnitario = valorUnitario;
            item.TipoDesconto = tipoDesconto;
            item.ValorDesconto = valorDesconto;
            item.ValorAcrescimo = valorAcrescimo;
            item.TipoAcrescimo = tipoAcrescimo;

            return this.Vender(item);
        }

        /// <summary>
        /// If the stored initial COO is lower than the final COO of the last reduction, it belongs
        /// to an earlier period, so it is replaced by the current number and marked as saved.
        /// Unreadable or non-numeric values reset the reduction range to zeros.
        /// </summary>
        private void VerificaCOOs()
        {
            try
            {
                string coo = this.printer.ReadXmlField("Informacoes", "COOInicial");
                string cooF = this.printer.ReadXmlField("DadosReducao", "COOFinal");
                if (Convert.ToInt32(coo) < Convert.ToInt32(cooF))
                {
                    printer.WriteXmlField("Informacoes", "COOInicial", this.Numero.ToString());
                    this.cooInicialJaSalvo = true;
                }
            }
            catch
            {
                this.printer.WriteXmlField("DadosReducao", "COOInicial", "0");
                this.printer.WriteXmlField("DadosReducao", "COOFinal", "0");
            }
        }
        #endregion Members

        #region Properties
        /// <summary>
        /// Retorna o acrescimo no papel sobre o cupom
        /// </summary>
        public decimal AcrescimoSubTotal
        {
            get { return this.acrescimoSubTotal; }
        }

        public Cliente Cliente
        {
            get
            {
                return this.cliente;
            }
        }

        public int CodigoVendedor
        {
            get
            {
                return this.codVendedor;
            }
            set
            {
                this.codVendedor = value;
            }
        }

        internal ComunicacaoFiscal Comunicacao
        {
            get { return this.comunicacao; }
            set { this.comunicacao = value; }
        }

        /// <summary>
        /// Retorna o desconto no papel sobre o cupom
        /// </summary>
        public decimal DescontoSubTotal
        {
            get { return this.descontoSubTotal; }
        }

        /// <summary>
        /// Retorna uma lista dos itens acrescidos no cupom.
        /// </summary>
        public Itens ItensAcrescidos
        {
            // Rebuilt only when missing or when its RefreshStatus bit is set, and the bit is
            // cleared after rebuilding. The returned list holds copies, so edits to it do not
            // reach the receipt.
            get
            {
                if (this.listaAcrescidos == null || (this.countersRefreshed & RefreshStatus.ListaAcrescidos) != 0)
                {
                    Itens itensAcresc = new Itens();

                    foreach (Item item in this.itens)
                    {
                        if (item.TotalAcrescido != 0)
                        {
                            itensAcresc.Adicionar((Item)item.Clone());
                        }
                    }
                    this.countersRefreshed &= ~RefreshStatus.ListaAcrescidos;
                    this.listaAcrescidos = (Itens)itensAcresc.Clone();
                }
                return this.listaAcrescidos;
            }
        }

        /// <summary>
        /// Retorna uma lista dos itens cancelados no cupom.
        /// </summary>
        public Itens ItensCancelados
        {
            get
            {
                // Same caching rule, listing items whose status is Cancelado.
                if (this.listaCancelados == null || (this.countersRefreshed & RefreshStatus.ListaCancelados) != 0)
                {
                    Itens itensCanceled = new Itens();

                    foreach (Item item in itens)
                    {
                        if (item.Status.Cancelado)
                        {
                            itensCanceled.Adicionar((Item)item.Clone());
                        }
                    }
                    this.listaCancelados = (Itens)itensCanceled.Clone();
                    this.countersRefreshed &= ~RefreshStatus.ListaCancelados;
                }
                return this.listaCancelados;
            }
        }

        /// <summary>
        /// Retorna uma lista dos itens descontados no cupom.
        /// </summary>
        public Itens ItensDescontados
        {
            get
            {
                // Same caching rule, listing items with a non-zero discount total.
                if (this.listaDescontados == null || (this.countersRefreshed & RefreshStatus.ListaDescontados) != 0)
                {
                    Itens itensDesc = new Itens();

                    foreach (Item item in this.itens)
                    {
                        if (item.TotalDescontado != 0)
                        {
                            itensDesc.Adicionar((Item)item.Clone());
                        }
                    }
                    this.countersRefreshed &= ~RefreshStatus.ListaDescontados;
                    this.listaDescontados = (Itens)itensDesc.Clone();
                }
                return this.listaDescontados;
            }
        }

        /// <summary>
        /// Retorna uma lista dos itens vendidos no cupom.
        /// </summary>
        public Itens ItensVendidos
        {
            get
            {
                // Same caching rule, listing items whose status is Registrado.
                if (this.listaVendidos == null || (this.countersRefreshed & RefreshStatus.ListaVendidos) != 0)
                {
                    Itens itensSelled = new Itens();

                    foreach (Item item in this.itens)
                    {
                        if (item.Status.Registrado)
                        {
                            itensSelled.Adicionar((Item)item.Clone());
                        }
                    }
                    this.listaVendidos = (Itens)itensSelled.Clone();
                    this.countersRefreshed &= ~RefreshStatus.ListaVendidos;
                }
                return this.listaVendidos;
            }
        }


        /// <summary>
        /// Read lazily from the printer while the stored number is 0. Setting it to 0 forces a
        /// fresh read.
        /// </summary>
        public int Numero
        {
            get
            {
                if (this.numero == 0)
                {
                    this.numero = this.printer.Informacao.NumeroCupom;
                }
                return this.numero;
            }
        }

        /// <summary>
        /// Retorna a coleção de formas de pagamento efetuadas.
        /// </summary>
        /// <returns>Coleção de formas de pagamento efetuadas.</returns>
        public PagamentosEfetuados PagamentosEfetuados
        {
            get { return this.pagamentos; }
        }

        internal ImpressoraFiscal Printer
        {
            get { return this.printer; }
            set { this.printer = value; }
        }



        /// <summary>
        /// Retorna o status atual do cupom fiscal.
        /// </summary>
        public EstadoCupom Status
        {
            get
            {
                // Created once. It reads the receipt's live status, so it never needs refreshing.
                if (this.statusClass == null)
                {
                    this.statusClass = new EstadoCupom(this);
                }
                return this.statusClass;
            }
        }

        /// <summary>
        /// Retorna o subtotal do cupom fiscal.
        /// </summary>
        public decimal SubTotal
        {
            // With dirtyData set, the printer's own subtotal is trusted. Otherwise the sum of
            // registered items is recomputed when the SubTotal bit is set. Adjustments are added
            // once the receipt is totalized, or always under the new convention.
            get
            {
                if (this.dirtyData)
                {
                    this.subTotal = printer.Informacao.SubTotal;
                }
                else
                {
                    if ((this.countersRefreshed & RefreshStatus.SubTotal) != 0)
                    {
                        subTotal = 0;
                        foreach (Item i in this.itens)
                        {
                            if (i.Status.Registrado)
                            {
                                subTotal += i.ValorTotal;
                            }
                        }
                        if ((this.status & StatusCupom.Totalizado) != 0 || this.comunicacao.ConvenioNovo)
                        {
                            decimal tot = this.subTotal;
                            decimal tot2 = tot;

                            if (this.tipoAcrescimoSubTotal == TipoAcrescimoDesconto.Valor)
                            {
                                subTotal += this.acrescimoSubTotal;
                            }
                            else
                            {
                                // A percentage surcharge is taken on the item total. Example:
                                // items 200.00 with 10% gives +20.00, for 220.00.
                                tot = tot * (this.acrescimoSubTotal / 100);
                                tot = Validacao.FormataCasasDecimais(tot, this.truncamento, false);
                                subTotal += tot;
                            }

                            if (this.tipoDescontoSubTotal == TipoAcrescimoDesconto.Valor)
                            {
                                subTotal -= this.descontoSubTotal;
                            }
                            else
                            {
                                // A percentage discount normally uses the pre-surcharge total: 5%
                                // of 200.00 is 10.00, giving 210.00. On PRIRIRO_MP2000TH it uses
                                // the total after the surcharge: 5% of 220.00 is 11.00, giving
                                // 209.00.
                                if (printer.Informacao.ModeloImpressora == ModeloImpressora.PRIRIRO_MP2000TH)
                                {
                                    tot2 = this.subTotal;
                                }
                                tot2 = tot2 * (this.descontoSubTotal / 100);
                                tot2 = Validacao.FormataCasasDecimais(tot2, this.truncamento, false);
                                subTotal -= tot2;
                            }
                        }
                        this.countersRefreshed &= ~RefreshStatus.SubTotal;
                    }
                    ImpressoraFiscal.Logger.LogProperty(this, "SubTotal", this.subTotal);
                }
                return this.subTotal;
            }
        }

        public TipoAcrescimoDesconto TipoAcrescimoSubTotal
        {
            get { return this.tipoAcrescimoSubTotal; }
        }

        public TipoAcrescimoDesconto TipoDescontoSubTotal
        {
            get { return this.tipoDescontoSubTotal; }
        }

        public Itens TodosItens
        {
            // Returns a copy, so callers cannot add to or remove from the receipt's own list.
            get { return (Itens)itens.Clone(); }
        }

        public decimal TotalAcrescido
        {
            // An amount surcharge is returned as stored. A percentage is recomputed over the
            // registered items, but a positive cached amount from CalcularAcrescimo takes
            // precedence.
            get
            {
                if (this.tipoAcrescimoSubTotal == TipoAcrescimoDesconto.Valor)
                {
                    return this.acrescimoSubTotal;
                }
                else
                {
                    decimal tot = 0;
                    foreach (Item i in this.itens)
                    {
                        if (i.Status.Registrado)
                        {
                            tot += i.ValorTotal;
                        }
                    }
                    tot = tot * (this.acrescimoSubTotal / 100);
                    tot = Validacao.FormataCasasDecimais(tot, this.truncamento, false);
                    if (auxAcrescimo > 0)
                        tot = auxAcrescimo;
                    return tot;
                }
            }
        }

        public decimal TotalDescontado
        {
            // Mirror of TotalAcrescido for discounts, with auxDesconto taking precedence when
            // positive.
            get
            {
                if (this.tipoDescontoSubTotal == TipoAcrescimoDesconto.Valor)
                {
                    return this.descontoSubTotal;
                }
                else
                {
                    decimal tot = 0;
                    foreach (Item i in this.itens)
                    {
                        if (i.Status.Registrado)
                        {
                            tot += i.ValorTotal;
                        }
                    }
                    tot = tot * (this.descontoSubTotal / 100);
                    tot = Validacao.FormataCasasDecimais(tot, this.truncamento, false);
                    if (auxDesconto > 0)
                        tot = auxDesconto;
                    return tot;
                }
            }
        }
        
        internal bool Truncamento
        {
            get { return this.truncamento; }
            set { this.truncamento = value; }
        }

        public Item UltimoItemCancelado
        {
            get { return this.ultimoItemCancelado; }
        }
        /// <summary>
        /// Retorna o valor ja pago no cupom
        /// </summary>
        public decimal ValorPago
        {
            get { return this.valorPago; }
        }
        #endregion Properties

        #region Inner Classes
        /// <summary>
        /// Read-only view of the receipt's status flags. Each property tests one StatusCupom bit.
        /// </summary>
        public class EstadoCupom
        {
            private CupomFiscal cupom;

            private EstadoCupom()
            {
            }

            internal EstadoCupom(CupomFiscal cupom)
            {
                this.cupom = cupom;
            }

            /// <summary>
            /// Verifica se o cupom está aberto
            /// </summary>
            public bool Aberto
            {
                get { return (this.cupom.status & StatusCupom.Aberto) != 0; }
            }

            /// <summary>
            /// Verifica se o cupom está cancelado
            /// </summary>
            public bool Cancelado
            {
                get { return (this.cupom.status & StatusCupom.Cancelado) != 0; }
            }

            /// <summary>
            /// Verifica se o cupom está em pagamento
            /// </summary>
            public bool EmPagamento
            {
                get { return (this.cupom.status & StatusCupom.EmPagamento) != 0; }
            }

            /// <summary>
            /// Verifica se o cupom está encerrado
            /// </summary>
            public bool Encerrado
            {
                get { return (this.cupom.status & StatusCupom.Encerrado) != 0; }
            }

            /// <summary>
            /// Retorna o estado atual do cupom 
            /// </summary>
            public StatusCupom Estado
            {
                get { return this.cupom.status; }
            }

            /// <summary>
            /// Verifica se ele contém itens cancelados
            /// </summary>
            public bool ItensCancelados
            {
                get { return (this.cupom.status & StatusCupom.ItensCancelados) != 0; }
            }

            /// <summary>
            /// Verifica se ele contém itens "negociados".
            /// </summary>
            public bool ItensVendidos
            {
                get { return (this.cupom.status & StatusCupom.ItensVendidos) != 0; }
            }

            /// <summary>
            ///  Retorna falso caso o cupom já tenha algum item vendido.
            /// </summary>
            public bool NaoInicializado
            {
                get { return (this.cupom.status & StatusCupom.NaoInicializado) != 0; }
            }

            /// <summary>
            /// Verifica se ele está a espera de itens
            /// </summary>
            public bool PermitidoCancelar
            {
                get { return (this.cupom.status & StatusCupom.PermitidoCancelar) != 0; }
            }

            /// <summary>
            /// Verifica se ele está subtotalizado
            /// </summary>
            public bool SubTotalizado
            {
                get { return (this.cupom.status & StatusCupom.SubTotalizado) != 0; }
            }

            /// <summary>
            /// Verifica se ele está totalizado
            /// </summary>
            public bool Totalizado
            {
                get { return (this.cupom.status & StatusCupom.Totalizado) != 0; }
            }
        }

        [Flags]
        private enum RefreshStatus
        {
            ListaAcrescidos = 0x00000008,
            ListaCancelados = 0x00000004,
            ListaDescontados = 0x00000010,
            ListaVendidos = 0x00000002,
            Ninguem = 0x00000000,
            SubTotal = 0x00000001,
            TodoMundo = 0x0000FFFF
        }

        /// <summary>
        /// Flags combined in the status field. Some operations add bits with |=, while Cancelar and
        /// TerminarFechamento replace the whole value. The values are persisted as uint in the
        /// state file.
        /// </summary>
        [Flags]
        public enum StatusCupom
        {
            Aberto = 0x00000002,
            Cancelado = 0x00000004,
            EmPagamento = 0x00000040,
            Encerrado = 0x00000200,
            ItensCancelados = 0x00000100,
            ItensVendidos = 0x00000008,
            NaoInicializado = 0x00000001,
            PermitidoCancelar = 0x00000010,
            SubTotalizado = 0x00000020,
            Totalizado = 0x00000080
        }
        #endregion Inner Classes
    }
}
