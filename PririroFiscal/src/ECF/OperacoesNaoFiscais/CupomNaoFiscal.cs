/*
 * Keeps the state of a non-fiscal receipt issued on a fiscal printer: the receipts (Recebimento)
 * registered, per-item and subtotal increases and discounts, and payments, with the progress held
 * as StatusCupom bit flags that the nested EstadoCupomNaoFiscal exposes read-only. Each operation
 * checks those flags. When the communication link reports ConvenioNovo, it sends one printer
 * command through ComunicacaoFiscal; otherwise it only records the data, and closing replays each
 * registered receipt as its own command with the subtotal adjustments spread across them. A
 * typical run is Abrir (or the implicit open inside Receber), Receber, optional SubTotalizar with
 * subtotal adjustments, Totalizar, EfetuarPagamento and Fechar. After each change the whole object
 * is written to a binary file through its own ISerializable members.
 */
using System;
using System.Text;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.IO;
using Pririro.Texto;
using Pririro.Fiscal.ECF.Informacoes;

namespace Pririro.Fiscal.ECF.OperacoesNaoFiscais
{
    /// <summary>
    /// Classe que representa o Cupom Não Fiscal.
    /// </summary>
    [Serializable]
    public sealed class CupomNaoFiscal : ISerializable
    {
        /// <summary>
        /// Relative file name, so SalvarEstadoCupom writes it into the process's current working
        /// directory and overwrites it on every save.
        /// </summary>
        internal const string cupomNaoFiscalFile = "cupomNaoFiscal.bin"; 
        /// <summary>
        /// Origin attached to every command sent and to most errors raised here, so failures from
        /// this class are tagged as receipt printing.
        /// </summary>
        private const PririroException.OrigemException tipoErro = PririroException.OrigemException.PrintReceipt;

        /// <summary>
        /// Classe que encapsula o estado do cupom não fiscal.
        /// </summary>
        public class EstadoCupomNaoFiscal
        {
            /// <summary>
            /// Owning receipt whose statusCupom field every property below reads live, so one
            /// wrapper keeps reflecting later state changes.
            /// </summary>
            private CupomNaoFiscal cupomNaoFiscal;

            /// <summary>
            /// Leaves the owner reference unset; the properties read through it, so they need an
            /// instance built with the other constructor.
            /// </summary>
            internal EstadoCupomNaoFiscal()
            {
            }

            /// <summary>
            /// Used by CupomNaoFiscal.Status, which creates one wrapper per receipt object and
            /// reuses it.
            /// </summary>
            internal EstadoCupomNaoFiscal(CupomNaoFiscal cupomNaoFiscal)
            {
                this.cupomNaoFiscal = cupomNaoFiscal;
            }

            #region Properties

            /// <summary>
            /// Retorna se o cupom não fiscal está aberto.
            /// </summary>
            public bool Aberto
            {
                get
                {                    
                    // Each property masks one StatusCupom bit. The enum values are distinct powers
                    // of two, so several flags can be set at once; for example Aberto plus
                    // RecebimentoEfetuado plus SubTotalizado is 0x0002 + 0x0008 + 0x0080 = 0x008A.
                    return ((this.cupomNaoFiscal.statusCupom & StatusCupom.Aberto) != 0);
                }
            }

            /// <summary>
            /// Retorna se foi efetuado acréscimo no subtotal do cupom não fiscal.
            /// </summary>
            public bool AcrescimoSubTotal
            {
                get
                {
                    return ((this.cupomNaoFiscal.statusCupom & StatusCupom.AcrescimoSubTotal) != 0);
                }
            }

            /// <summary>
            /// Retorna se o cupom não fiscal foi cancelado.
            /// </summary>
            public bool Cancelado
            {
                get
                {
                    return ((this.cupomNaoFiscal.statusCupom & StatusCupom.Cancelado) != 0);
                }
            }

            /// <summary>
            /// Retorna se foi efetuado desconto no subtotal do cupom não fiscal.
            /// </summary>
            public bool DescontoSubTotal
            {
                get
                {
                    return ((this.cupomNaoFiscal.statusCupom & StatusCupom.DescontoSubTotal) != 0);
                }
            }

            /// <summary>
            /// Retorna se o cupom está em processo de pagamento.
            /// </summary>
            public bool EmPagamento
            {
                get
                {
                    return ((this.cupomNaoFiscal.statusCupom & StatusCupom.EmPagamento) != 0);
                }
            }

            /// <summary>
            /// Retorna se o cupom está fechado.
            /// </summary>
            public bool Fechado
            {
                get
                {
                    return ((this.cupomNaoFiscal.statusCupom & StatusCupom.Fechado) != 0);
                }
            }

            /// <summary>
            /// Retorna se o cupom não está inicializado.
            /// </summary>
            public bool NaoInicializado
            {
                get
                {
                    // Only true while the receipt is in its initial or reset state, because Abrir
                    // replaces the whole flag set with Aberto.
                    return ((this.cupomNaoFiscal.statusCupom & StatusCupom.NaoInicializado) != 0);
                }
            }

            /// <summary>
            /// Retorna se o pagamento do cupom foi efetuado.
            /// </summary>
            public bool RecebimentoEfetuado
            {
                get
                {
                    return ((this.cupomNaoFiscal.statusCupom & StatusCupom.RecebimentoEfetuado) != 0);
                }
            }

            /// <summary>
            /// retorna se o cupom esta subtotalizado.
            /// </summary>
            public bool SubTotalizado
            {
                get
                {
                    return ((this.cupomNaoFiscal.statusCupom & StatusCupom.SubTotalizado) != 0);
                }
            }

            /// <summary>
            /// Retorna se o cupom esta totalizado.
            /// </summary>
            public bool Totalizado
            {
                get
                {
                    return ((this.cupomNaoFiscal.statusCupom & StatusCupom.Totalizado) != 0);
                }
            }

            #endregion
        }
 

        /// <summary>
        /// Status do Cupom Não Fiscal.
        /// </summary>
        internal enum StatusCupom
        {
            /// <summary>
            /// Indica que o cupom não foi iniciado.
            /// </summary>
            NaoInicializado = 1,

            /// <summary>
            /// Cupom Não Fiscal Aberto.
            /// </summary>
            Aberto = 0x0002,

            /// <summary>
            /// Cupom Não Fiscal Cancelado.
            /// </summary>
            Cancelado = 0x0004,

            /// <summary>
            /// Cancelamento de novo item da venda permitido.
            /// </summary>
            PermitidoCancelar = 0x0010,

            /// <summary>
            /// Venda efetuada.
            /// </summary>
            RecebimentoEfetuado = 0x0008,

            /// <summary>
            /// Subtotal da venda imprimido no cupom.
            /// </summary>
            SubTotalizado = 0x0080,

            /// <summary>
            /// Acréscimo no Subtotal efetuado.
            /// </summary>
            AcrescimoSubTotal = 0x0020,

            /// <summary>
            /// Desconto no Subtotal efetuado.
            /// </summary>
            DescontoSubTotal = 0x0040,

            /// <summary>
            /// Total do cupom imprimido.
            /// </summary>
            Totalizado = 0x0200,

            /// <summary>
            /// Pagamento em processo.
            /// </summary>
            EmPagamento = 0x0100,

            /// <summary>
            /// Cupom atual fechado.
            /// </summary>
            Fechado = 0x0400
        }


        /// <summary>
        /// Link to the printer. Every ConvenioNovo branch reads it, and it is not serialized, so
        /// after deserialization it must be assigned through the Comunicacao property before any
        /// operation.
        /// </summary>
        private ComunicacaoFiscal comunicacao;
        /// <summary>
        /// Current flag set. Abrir, Cancelar, FecharGeral and Reset assign it outright, while the
        /// other steps OR bits in or mask them out.
        /// </summary>
        internal StatusCupom statusCupom;
        /// <summary>
        /// Printer object used to look up totalizer indices and to refresh its Informacao after
        /// cancelling or closing. It is not serialized either.
        /// </summary>
        private ImpressoraFiscal printer;
        /// <summary>
        /// Receipts registered in the open receipt, in order. Sequence numbers are derived from its
        /// Count, and the old-protocol close walks it to send each receipt.
        /// </summary>
        private Recebimentos recebeImpAntiga;
        /// <summary>
        /// Subtotal increase amount. ReceberImpressoraAntiga interprets it, and on the fixed-amount
        /// path reduces it to the share still to distribute.
        /// </summary>
        private decimal acrescimoSubTotal;
        private decimal descontoSubTotal;
        /// <summary>
        /// Single type shared by the subtotal increase and the subtotal discount, so whichever of
        /// them was set last decides how both amounts are applied at an old-protocol close.
        /// </summary>
        private TipoAcrescimoDesconto tipoAcrescimoSubTotal;
        /// <summary>
        /// Payment method last recorded by EfetuarPagamentoGeral, padded to 16 characters on the
        /// new protocol, and appended to each old-protocol receipt command.
        /// </summary>
        private string formaPagamento;
        private string descricao;
        /// <summary>
        /// Running total of payments. EfetuarPagamentoGeral adds to it, FecharGeral uses it to
        /// compute the remainder, and ReceberImpressoraAntiga subtracts each receipt value as it is
        /// sent.
        /// </summary>
        private decimal PagamentoEfetuado;
        /// <summary>
        /// Helper for range checks and for formatting amounts into command text. It is recreated
        /// rather than serialized.
        /// </summary>
        private Validacao valida;
        /// <summary>
        /// Exposed only through the internal Truncamento property. It starts true and is not saved,
        /// so it returns to true after deserialization.
        /// </summary>
        private bool truncamento;
        /// <summary>
        /// Lazily created by the Status getter. The custom serialization constructor does not set
        /// it, so it is rebuilt on first access after loading.
        /// </summary>
        [NonSerialized]
        private EstadoCupomNaoFiscal statusClass;

        #region "Construtor"

        /// <summary>
        /// Starts in NaoInicializado with an empty receipt list and empty payment text, ready for
        /// Abrir or for a Receber that opens implicitly.
        /// </summary>
        internal CupomNaoFiscal(ComunicacaoFiscal comunicacao, ImpressoraFiscal printer)
        {
            this.valida = new Validacao();
            // Defaults are set first even though the ISerializable constructor overwrites some of
            // them, so every field has a value if a later read fails.
            this.statusCupom = StatusCupom.NaoInicializado;
            this.recebeImpAntiga = new Recebimentos();
            this.formaPagamento = "";
            this.descricao = "";
            this.truncamento = true;
            this.comunicacao = comunicacao;
            this.printer = printer;
        }

        /// <summary>
        /// Construtor para serialização.
        /// </summary>
        /// <param name="info">Informações da serialização.</param>
        /// <param name="context">Conextoda serialização.</param>
        public CupomNaoFiscal(SerializationInfo info, StreamingContext context)
        {
            // Restores the fields written by GetObjectData under the same key names. The
            // communication link and printer stay null until assigned through the Comunicacao and
            // Printer properties.
            this.valida = new Validacao();
            this.statusCupom = StatusCupom.NaoInicializado;
            // This empty instance is needed because the GetValue call below asks
            // this.recebeImpAntiga.GetType() for the expected type, which would fail on a null
            // field.
            this.recebeImpAntiga = new Recebimentos();
            this.formaPagamento = "";
            this.descricao = "";
            this.truncamento = true;

            // Status was written as uint, so it is read back with GetUInt32 and cast to the enum.
            this.statusCupom = (StatusCupom)info.GetUInt32("status");
            this.acrescimoSubTotal = info.GetDecimal("acrescimoSubTotal");
            this.descontoSubTotal = info.GetDecimal("descontoSubTotal");
            // The enum's default value is enough to supply the type for GetValue.
            this.tipoAcrescimoSubTotal = (TipoAcrescimoDesconto)info.GetValue("tipoAcrescimoSubTotal",
                this.tipoAcrescimoSubTotal.GetType());
            this.formaPagamento = info.GetString("formaPagamento");
            this.descricao = info.GetString("descricao");
            this.PagamentoEfetuado = info.GetDecimal("PagamentoEfetuado");
            // Replaces the placeholder collection with the deserialized list of receipts.
            this.recebeImpAntiga = (Recebimentos)info.GetValue("recebeImpAntiga", this.recebeImpAntiga.GetType());
        }
        #endregion

        #region "Metodos"

        /// <summary>
        /// Abre o cupom não fiscal.
        /// </summary>
        public void Abrir()
        {
            // Logs under the name AbrirCupomNaoFiscal, as the other overloads do, before
            // delegating with an empty Cliente.
            ImpressoraFiscal.Logger.LogMethod(this, "AbrirCupomNaoFiscal");

            // The overload taking a Cliente does the work, so the client data sent on the new
            // protocol is whatever the empty Cliente formats to.
            this.Abrir(new Cliente());
        }

        /// <summary>
        /// Abre o cupom não fiscal.
        /// </summary>
        /// <param name="cliente">Identifica o cliente dono do cupom.</param>
        public void Abrir(Cliente cliente)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "AbrirCupomNaoFiscal", cliente);

            // Opening an already open receipt builds a StatusImpressora with code 33 and returns
            // before anything is sent or reset.
            if (this.Status.Aberto)
            {
                new StatusImpressora(0x06, 0x00, 0x01, 33, tipoErro);
                return;
            }

            // Only the new protocol has an explicit open command. On the old one, opening only
            // changes the local state.
            if (comunicacao.ConvenioNovo)
            {
                // Command 0x4D carries the client's formatted CPF/CNPJ, name and address
                // concatenated in that order.
                Comando comando = new Comando(0x4D,cliente.CpfCgcFormatado + cliente.NomeFormatado + cliente.EnderecoFormatado);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }

            // Assigning rather than OR-ing clears any Fechado, Cancelado or payment flags left by
            // the previous receipt.
            this.statusCupom = StatusCupom.Aberto;
            // Clears receipts, adjustments and payments from the previous receipt before saving,
            // so the saved file starts clean.
            this.ZerarRecebimento();
            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// Abre o cupom não fiscal.
        /// </summary>
        /// <param name="cpf">Cpf do cliente.</param>
        /// <param name="nome">Nome do cliente.</param>
        /// <param name="endereco">Endereco do cliente.</param>
        public void Abrir(string cpf, string nome, string endereco)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "AbrirCupomNaoFiscal", cpf, nome, endereco);

            // Wraps the three strings in a Cliente and uses the same open path.
            this.Abrir(new Cliente(cpf, nome, endereco));
        }

        /// <summary>
        /// Acresce um valor em um recebimento especificado.
        /// </summary>
        /// <param name="NumeroSequencial">Numero seqüêncial do recebimento a ser acrescido.</param>
        /// <param name="tipo">Tipo de acréscimo.</param>
        /// <param name="valor">Valor do acréscimo.</param>
        /// <returns>Retorna o item acrescido.</returns>
        public Recebimento AcrescerItem(short NumeroSequencial, TipoAcrescimoDesconto tipo, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "AcrescerItem", NumeroSequencial, tipo, valor);

            // Sequence numbers are accepted only in the range 1 to 999, matching the numbering
            // Receber assigns starting at 1.
            if (!valida.Indice(NumeroSequencial, 1,999))
            {
                throw new ParametroInvalidoException(tipoErro, PririroException.CodigoErro.ValorInvalido);
            }

            // Looks the receipt up in the locally kept list, so the number must have been assigned
            // by a Receber on this receipt.
            Recebimento item =  this.recebeImpAntiga.BuscarPorNumeroSequencial(NumeroSequencial);

            if (item == null)
            {
                throw new ParametroInvalidoException(tipoErro, PririroException.CodigoErro.ValorInvalido, "Numero sequencial não encontrado.");
            }

            // An increase needs a registered receipt without one already applied; otherwise a
            // FiscalException is thrown before any command is sent.
            if (!item.Status.Registrado || item.Status.Acrescimo)
            {
                throw new FiscalException(tipoErro, PririroException.CodigoErro.kErroAcrescimoItemIncorreto);
            }

            // Only the new protocol sends per-item increases now. On the old one, the amount is
            // just stored on the item.
            if (this.comunicacao.ConvenioNovo)
            {
                    // Pads the number to three digits, for example 7 becomes 007.
                    String dados = NumeroSequencial.ToString().PadLeft(3, '0');
                    if (tipo == TipoAcrescimoDesconto.Percentual)
                    {
                        // Payload is the letter A, the three-digit number and the amount formatted
                        // with argument 4 for percentages or 8 for fixed values, for example A007
                        // followed by the formatted value.
                        dados = "A" + dados + valida.FormataValor(valor, 4);
                    }
                    else
                    {
                        dados = "A" + dados + valida.FormataValor(valor, 8);
                    }
                    Comando comando = new Comando(0x75, dados);
                    comando.Origem = tipoErro;
                    comunicacao.Envia(comando);
            }

            // Local state is updated only after the command was sent, so a failing send leaves the
            // stored item unchanged.
            item.Acrescimo = valor;
            item.TipoAcrescimoDesconto = tipo;
            
                // Sets the Acrescimo bit that blocks a second increase and that
                // RecebimentosAcrescidos filters on.
                item.status |= Recebimento.RecebimentoStatus.Acrescimo;
            
            this.SalvarEstadoCupom();

            // Returns item.Clone() rather than the stored item, so callers do not hold the
            // instance kept in recebeImpAntiga.
            return (Recebimento)item.Clone();

        }

        /// <summary>
        /// Acresce um valor no subtotal do cupom não fiscal.
        /// </summary>
        /// <param name="tipo">Tipo de acréscimo.</param>
        /// <param name="valor">Valor do acréscimo.</param>
        public void AcrescerSubTotal(TipoAcrescimoDesconto tipo, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "AcrescerSubTotal");

            // Preconditions are an open, subtotalled receipt without an existing subtotal
            // increase. Codes 96, 171 and 172 are used for these cases.
            if (!(this.Status.Aberto))
                new StatusImpressora(0x06, 0x00, 0x01, 96, tipoErro);

            if (!(this.Status.SubTotalizado))
                new StatusImpressora(0x06, 0x00, 0x01, 171, tipoErro);

            if (this.Status.AcrescimoSubTotal)
                new StatusImpressora(0x06, 0x00, 0x01, 172, tipoErro);            

            // New protocol sends command 0x6C right away. The old protocol only stores amount and
            // type for ReceberImpressoraAntiga.
            if (this.comunicacao.ConvenioNovo)
            {
                string dados = "";
                if (tipo == TipoAcrescimoDesconto.Percentual)
                {
                    dados = "A" + valida.FormataValor(valor, 4);
                }
                else
                {
                    // Upper-case A marks a percentage formatted with argument 4. Lower-case a
                    // marks a fixed amount formatted with FormataValor's default. The subtotal
                    // discount uses D and d the same way.
                    dados = "a" + valida.FormataValor(valor);
                }

                Comando comando = new Comando(0x6C, dados);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }

            // The amount and type are kept even on the new protocol, and they are saved with the
            // rest of the state.
            this.statusCupom |= StatusCupom.AcrescimoSubTotal;
            this.acrescimoSubTotal = valor;
            this.tipoAcrescimoSubTotal = tipo;
            this.SalvarEstadoCupom();
            
        }

        /// <summary>
        /// Cancela o cupom não fiscal
        /// </summary>
        public void Cancelar()
        {
            // A null client selects the command form without customer data.
            this.Cancelar(null);
        }

        /// <summary>
        /// Cancela o cupom não fiscal.
        /// </summary>
        /// <param name="cliente">Identificação do cliente</param>
        public void Cancelar(Cliente cliente)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Cancelar");
            
            // Cancelling is checked only against NaoInicializado (code 26), so an open or already
            // closed receipt goes on to the cancel command.
            if (this.Status.NaoInicializado)
                new StatusImpressora(0x06, 0x00, 0x01, 26, tipoErro);

            if (comunicacao.ConvenioNovo)
            {
                // Command 0x51 is sent bare when no client is given, or with CPF/CNPJ, name and
                // address appended otherwise.
                if (cliente == null)
                {
                    Comando comando = new Comando(0x51);
                    comando.Origem = tipoErro;
                    comunicacao.Envia(comando);
                }
                else
                {
                    Comando comando = new Comando(0x51, cliente.CpfCgcFormatado + cliente.NomeFormatado + cliente.EnderecoFormatado);
                    comando.Origem = tipoErro;
                    comunicacao.Envia(comando);
                }
            }

            // Assigning Cancelado replaces every other flag, so Aberto is cleared and later
            // operations see a receipt that is not open.
            this.statusCupom = StatusCupom.Cancelado;
            this.SalvarEstadoCupom();

            // Refreshes the printer's information object after the receipt is cancelled.
            printer.Informacao.ToUpdate();
        }

        /// <summary>
        /// Cancela o cupom não fiscal.
        /// </summary>
        /// <param name="cpf">Cpf do cliente.</param>
        /// <param name="nome">Nome do cliente.</param>
        /// <param name="endereco">Endereco do cliente.</param>
        public void Cancelar(string cpf, string nome, string endereco)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Cancelar", cpf, nome, endereco);

            this.Cancelar(new Cliente(cpf, nome, endereco));
        }

        /// <summary>
        /// Cancela o acréscimo em um recebimento especificado.
        /// </summary>
        /// <param name="NumeroSequencial">Numero seqüêncial do recebimento em que será cancelado o acréscimo.</param>
        /// <returns>Retorna o item.</returns>
        public Recebimento CancelarAcrescimoItem(short NumeroSequencial)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarAcrescimoItem", NumeroSequencial);

            // Same 1 to 999 range as AcrescerItem. An empty list and an item without an increase
            // both build a StatusImpressora with code 184.
            if (!valida.Indice(NumeroSequencial, 1, 999))
            {
                throw new ParametroInvalidoException(tipoErro, PririroException.CodigoErro.ValorInvalido);
            }

            if (recebeImpAntiga.Count <= 0)
            {
                new StatusImpressora(6, 0, 1, 184, tipoErro);
            }

            Recebimento item = this.recebeImpAntiga.BuscarPorNumeroSequencial(NumeroSequencial);

            if (item == null)
            {
                throw new ParametroInvalidoException(tipoErro, PririroException.CodigoErro.ValorInvalido, "Numero sequencial não encontrado.");
            }

            // Requires a registered item that currently carries an increase. It mirrors the check
            // in AcrescerItem with the Acrescimo test inverted.
            if (!item.Status.Registrado || !item.Status.Acrescimo)
            {
                new StatusImpressora(6, 0, 1, 184, tipoErro);
            }

            if (this.comunicacao.ConvenioNovo)
            {
                String dados = NumeroSequencial.ToString().PadLeft(3, '0');
                // Command 0x76 with A plus the three-digit number cancels the item increase. D
                // plus the number cancels a discount in CancelarDescontoItem.
                Comando comando = new Comando(0x76, "A" + dados);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }

            // Clears the flag and zeroes the amount, so AcrescerItem can apply a new increase to
            // the same item afterwards.
            item.status &= ~Recebimento.RecebimentoStatus.Acrescimo;
            item.Acrescimo = 0;
            this.SalvarEstadoCupom();

            // Returns the item's Clone, as the other per-item methods do.
            return (Recebimento)item.Clone();
        }

        /// <summary>
        /// Cancela Acréscimo (Sub Total).
        /// </summary>
        public void CancelarAcrescimoSubTotal()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarAcrescimoSubTotal");

            // Needs an open, subtotalled receipt that has a subtotal increase. Code 176 covers the
            // case with no increase to cancel.
            if (!(this.Status.Aberto))
                new StatusImpressora(0x06, 0x00, 0x01, 96, tipoErro);

            if (!(this.Status.SubTotalizado))
                new StatusImpressora(0x06, 0x00, 0x01, 171, tipoErro);

                if (!this.Status.AcrescimoSubTotal)
                new StatusImpressora(0x06, 0x00, 0x01, 176, tipoErro);

            if (this.comunicacao.ConvenioNovo)
            {
                // Command 0x6D takes a single byte, A here and D in CancelarDescontoSubTotal, to
                // select which subtotal adjustment to undo.
                Comando comando = new Comando(0x6D, (byte)'A');
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }

            // Clearing only this bit keeps any subtotal discount and the shared type field.
            this.statusCupom &= ~StatusCupom.AcrescimoSubTotal;

            acrescimoSubTotal = 0;
    
            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// Cancela o desconto em um recebimento especificado.
        /// </summary>
        /// <param name="NumeroSequencial">Numero seqüêncial do recebimento em que será cancelado o desconto.</param>
        /// <returns>Retorna o item.</returns>
        public Recebimento CancelarDescontoItem(short NumeroSequencial)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarDescontoItem", NumeroSequencial);

            // Same flow as CancelarAcrescimoItem, applied to the Desconto bit and amount.
            if (!valida.Indice(NumeroSequencial, 1, 999))
            {
                throw new ParametroInvalidoException(tipoErro, PririroException.CodigoErro.ValorInvalido);
            }

            if (recebeImpAntiga.Count <= 0)
            {
                new StatusImpressora(6, 0, 1, 184, tipoErro);
            }

            Recebimento item = this.recebeImpAntiga.BuscarPorNumeroSequencial(NumeroSequencial);

            if (item == null)
            {
                throw new ParametroInvalidoException(tipoErro, PririroException.CodigoErro.ValorInvalido, "Numero sequencial não encontrado.");
            }

            // A discount can only be cancelled on a registered item whose Desconto bit is set.
            if (!item.Status.Registrado || !item.Status.Desconto)
            {
                new StatusImpressora(6, 0, 1, 184, tipoErro);
            }

            if (this.comunicacao.ConvenioNovo)
            {
                String dados = NumeroSequencial.ToString().PadLeft(3, '0');
                // D plus the three-digit number, for example D012 for the twelfth receipt.
                Comando comando = new Comando(0x76, "D" + dados);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }

            // Clears the Desconto flag and amount, so DescontarItem can be applied again to this
            // item.
            item.status &= ~Recebimento.RecebimentoStatus.Desconto;
            item.Desconto = 0;
            this.SalvarEstadoCupom();

            return (Recebimento)item.Clone();
        }

        /// <summary>
        /// Cancela Desconto (SubTotal).
        /// </summary>
        public void CancelarDescontoSubTotal()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "CancelarDescontoSubTotal");

            if (!(this.Status.Aberto))
                new StatusImpressora(0x06, 0x00, 0x01, 96, tipoErro);

            if (!(this.Status.SubTotalizado))
                new StatusImpressora(0x06, 0x00, 0x01, 171, tipoErro);

            if (!this.Status.DescontoSubTotal)
                new StatusImpressora(0x06, 0x00, 0x01, 176, tipoErro);

            if (this.comunicacao.ConvenioNovo)
            {
                Comando comando = new Comando(0x6D, (byte)'D');
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }

            this.statusCupom &= ~StatusCupom.DescontoSubTotal;

            this.descontoSubTotal = 0;

            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// Desconta um valor em um recebimento especificado.
        /// </summary>
        /// <param name="NumeroSequencial">Numero seqüêncial do recebimento a ser descontado.</param>
        /// <param name="tipo">Tipo do desconto.</param>
        /// <param name="valor">Valor do desconto.</param>
        /// <returns>Retorna o item descontado.</returns>
        public Recebimento DescontarItem(short NumeroSequencial, TipoAcrescimoDesconto tipo, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "DescontarItem", NumeroSequencial, tipo, valor);

            // Mirrors AcrescerItem, with the Desconto flag and kErroDescontoItemIncorreto in place
            // of the increase ones.
            if (!valida.Indice(NumeroSequencial, 1, 999))
            {
                throw new ParametroInvalidoException(tipoErro, PririroException.CodigoErro.ValorInvalido);
            }

            Recebimento item = this.recebeImpAntiga.BuscarPorNumeroSequencial(NumeroSequencial);

            if (item == null)
            {
                throw new ParametroInvalidoException(tipoErro, PririroException.CodigoErro.ValorInvalido, "Numero sequencial não encontrado.");
            }

            // An item that already has a discount is rejected. An item with an increase can still
            // receive a discount.
            if (!item.Status.Registrado || item.Status.Desconto)
            {
                throw new FiscalException(tipoErro, PririroException.CodigoErro.kErroDescontoItemIncorreto);
            }

            // New protocol uses the same 0x75 command as AcrescerItem, with D in place of A as the
            // first character.
            if (this.comunicacao.ConvenioNovo)
            {
                String dados = NumeroSequencial.ToString().PadLeft(3, '0');
                if (tipo == TipoAcrescimoDesconto.Percentual)
                {
                    dados = "D" + dados + valida.FormataValor(valor, 4);
                }
                else
                {
                    dados = "D" + dados + valida.FormataValor(valor, 8);
                }
                // A discount on item 3 produces D003 followed by the formatted value.
                Comando comando = new Comando(0x75, dados);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }

            item.Desconto = valor;
            item.TipoAcrescimoDesconto = tipo;
            
            // TipoAcrescimoDesconto on the item is shared with any increase, so the type given
            // here replaces the one set by AcrescerItem.
            item.status |= Recebimento.RecebimentoStatus.Desconto;

            this.SalvarEstadoCupom();

            return (Recebimento)item.Clone();
        }

        /// <summary>
        /// Desconta um valor no subtotal do cupom não fiscal.
        /// </summary>
        /// <param name="tipo">Tipo de desconto.</param>
        /// <param name="valor">Valor do desconto.</param>
        public void DescontarSubTotal(TipoAcrescimoDesconto tipo, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "DescontarSubTotal", tipo, valor);

            // Preconditions match AcrescerSubTotal, except that an existing subtotal discount
            // builds a StatusImpressora with code 173.
            if (!(this.Status.Aberto))
                new StatusImpressora(0x06, 0x00, 0x01, 96, tipoErro);

            if (!(this.Status.SubTotalizado))
                new StatusImpressora(0x06, 0x00, 0x01, 171, tipoErro);

            if (this.Status.DescontoSubTotal)
                new StatusImpressora(0x06, 0x00, 0x01, 173, tipoErro);

            if (this.comunicacao.ConvenioNovo)
            {
                string dados = "";
                if (tipo == TipoAcrescimoDesconto.Percentual)
                {
                    // D with argument-4 formatting for percentages, d with default formatting for
                    // fixed amounts.
                    dados = "D" + valida.FormataValor(valor, 4);
                }
                else
                {
                    dados = "d" + valida.FormataValor(valor);
                }

                Comando comando = new Comando(0x6C, dados);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }

            this.statusCupom |= StatusCupom.DescontoSubTotal;
            this.descontoSubTotal = valor;
            // Writes the shared type field, which also changes how an earlier subtotal increase is
            // applied on an old-protocol close.
            this.tipoAcrescimoSubTotal = tipo;
            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// Efetua pagamento do restante do cupom não fiscal, com uma ou mais formas de pagamento.
        /// <para>
        /// So é aceito Dinheiro como forma de pagamento, em impressoras que nao fazem parte do novo convenio.
        /// </para>
        /// </summary>
        /// <param name="forma">Forma de pagamento ou Dinheiro.</param>
        /// <param name="valor">Valor do pagamento</param>
        public void EfetuarPagamento(string forma, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "EfetuarPagamento", forma, valor);

            // A null description lets the shared routine send an empty description text on the new
            // protocol.
            EfetuarPagamentoGeral(forma, valor, null);
        }

        /// <summary>
        /// Efetua pagamento do restante do cupom não fiscal, com uma ou mais formas de pagamento.
        /// </summary>
        /// <param name="forma">Forma de pagamento do cupom.</param>
        /// <param name="valor">Valor do pagamento.</param>
        /// <param name="descricao">Descrição do pagamento.</param>
        public void EfetuarPagamento(string forma, decimal valor, string descricao)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "EfetuarPagamento", forma, valor, descricao);

            EfetuarPagamentoGeral(forma,valor,descricao);
        }

        /// <summary>
        /// Brings the receipt to the totalized state if needed, sends or checks the payment, then
        /// adds the amount to PagamentoEfetuado and sets EmPagamento.
        /// </summary>
        private void EfetuarPagamentoGeral(string forma, decimal valor, string descricao)
        {
            if (!(this.Status.Aberto))
                new StatusImpressora(0x06, 0x00, 0x01, 96, tipoErro);

            // A subtotalled receipt only needs Totalizar. One that was never subtotalled goes
            // through IniciarFechamento, which sets both SubTotalizado and Totalizado at once.
            if (this.Status.SubTotalizado)
            {
                if (!this.Status.Totalizado)
                    this.Totalizar();
            }
            else
            {
               
                this.IniciarFechamento();
            }

            if (comunicacao.ConvenioNovo)
            {
                // Descriptions longer than 80 characters are rejected before any lookup or
                // command. A null description passes this check.
                if (descricao != null && descricao.Length > 80)
                {
                    throw new ParametroInvalidoException(tipoErro, PririroException.CodigoErro.ValorInvalido);
                }
                
                String dados = valida.FormataValor(valor);
                // Index 01 is used when the method name is DINHEIRO in any letter case; forma must
                // therefore not be null here, because ToUpper is called on it.
                String indice = "01";
                if (forma.ToUpper().CompareTo("DINHEIRO") != 0)
                {
                    // The lookup talks to the printer, so SkipEvent is held true around it and set
                    // to false afterwards.
                    ImpressoraFiscal.SkipEvent = true;
                    indice = new Informacao(comunicacao, printer).BuscarIndiceFormaPagamento(forma);
                    ImpressoraFiscal.SkipEvent = false;
                    // The lookup returns XX when the payment method name is not programmed, which
                    // is raised as a parameter-out-of-range FiscalException.
                    if (indice == "XX")
                    {
                        throw new FiscalException(tipoErro, PririroException.CodigoErro.GERAIS_ParametroForaDoIntervalo);
                    }
                }
                // Padding happens after the lookup, so the stored formaPagamento is the
                // 16-character form while the command uses only the index.
                forma = forma.PadRight(16);
                if (descricao == null)
                {
                    descricao = "";
                }

                // Command 0x48 is the two-digit index, then the formatted value, then the
                // description, for example 01 plus the amount plus an empty string for cash.
                Comando comando = new Comando(0x48, indice + dados + descricao);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }
            else
            {
                // Old protocol allows a single payment. A second call while EmPagamento is set
                // builds a StatusImpressora with code 1.
                if (this.Status.EmPagamento)
                    new StatusImpressora(0x06, 0x00, 0x01, 1, tipoErro);

                // On the old protocol, a payment below the sum of the registered receipts is
                // refused, because it cannot be split across methods.
                if (valor < this.recebeImpAntiga.SubTotal)
                {
                    throw new FiscalException(tipoErro, PririroException.CodigoErro.kParcialNaoPermitida,
                        "Em impressoras que não fazem parte do convênio novo, somente é permitida uma forma de pagamento");
                }
            }

            
            // Stores the method and description for ReceberImpressoraAntiga, which appends the
            // method to each receipt command.
            this.formaPagamento = forma;
            this.descricao = descricao;
            // Accumulates, so two new-protocol payments of 30 and 20 leave PagamentoEfetuado at
            // 50.
            this.PagamentoEfetuado += valor;
            
            this.statusCupom |= StatusCupom.EmPagamento;
            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// Fecha o cupom não fiscal, recebendo o restante em dinheiro.
        /// </summary>
        public void Fechar()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar");
            // resumido set to true makes FecharGeral compute the remaining amount itself and pay
            // it as Dinheiro.
            this.FecharGeral(null, null, 0, true);
        }

        /// <summary>
        /// Fecha o cupom não fiscal, recebendo o restante em dinheiro e mostrando uma mensagem.
        /// </summary>
        /// <param name="mensagem">Mensagem a ser mostrada</param>
        public void Fechar(IMensagem mensagem)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar");
            this.FecharGeral(mensagem, null, 0, true);
        }

        /// <summary>
        /// Fecha o cupom não fiscal, recebendo o restante em uma forma de pagamento específica.
        /// </summary>
        /// <param name="formaPagamento">Forma de pagamento</param>
        /// <param name="valor">Valor do pagamento.</param>
        public void Fechar(string formaPagamento, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar");

            // Passing false keeps the given method and value. A value of 0 or less skips the
            // payment step.
            this.FecharGeral(null, formaPagamento, valor, false);
        }

        /// <summary>
        /// Fecha o cupom não fiscal, recebendo o restante em uma forma de pagamento específica e mostrando uma mensagem.
        /// </summary>
        /// <param name="mensagem">Mensagem a ser mostrada.</param>
        /// <param name="formaPagamento">Forma de pagamento</param>
        /// <param name="valor">Valor do pagamento.</param>
        public void Fechar(IMensagem mensagem, string formaPagamento, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", mensagem, formaPagamento, valor);

            this.FecharGeral(mensagem, formaPagamento, valor, false);
        }

        /// <summary>
        /// Checks state, completes totalization, pays any remainder through the public
        /// EfetuarPagamento, and then either sends the close command or replays the receipts on the
        /// old protocol.
        /// </summary>
        private void FecharGeral(IMensagem mensagem, string formaPagamento, decimal valor, bool resumido)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Fechar", mensagem);

            if (!(this.Status.Aberto))
                new StatusImpressora(0x06, 0x00, 0x01, 96, tipoErro);

            if (!(this.Status.RecebimentoEfetuado))
                new StatusImpressora(0x06, 0x00, 0x01, 35, tipoErro);

            if (this.Status.SubTotalizado)
            {
                if (!this.Status.Totalizado)
                    this.Totalizar();
            }
            else
            {
                
                this.IniciarFechamento();

            }

            // In resumido mode the remainder is SubTotal minus PagamentoEfetuado. With a subtotal
            // of 50 and 30 already paid, 20 is paid as Dinheiro. With the full amount already paid
            // it is 0 and no payment is made.
            if (resumido)
            {
                valor = this.recebeImpAntiga.SubTotal - this.PagamentoEfetuado;
                formaPagamento = "Dinheiro";
            }

            if (valor > 0)
            {
                // Goes through the public overload, so the payment is logged and passes the same
                // EmPagamento and minimum-value checks as a direct call.
                this.EfetuarPagamento(formaPagamento, valor);
            }

            if (comunicacao.ConvenioNovo)
            {
                // Command 0x22 closes the receipt, either bare or followed by the message bytes
                // prepared for the connected printer model.
                if (mensagem == null) // fecha sem mensagem
                {
                    Comando comando = new Comando(0x22);
                    comando.Origem = tipoErro;
                    comunicacao.Envia(comando);
                }
                else //fecha com mensagem
                {
                    byte[] msgPreparada = mensagem.Preparar(comunicacao.ModeloImpressora);

                    // Prepared messages over 492 bytes are rejected before sending, so the receipt
                    // stays open and totalized.
                    if(msgPreparada.Length>492)
                    {
                        throw new ParametroInvalidoException(tipoErro, PririroException.CodigoErro.ValorInvalido);
                    }
                    Comando comando = new Comando(0x22, msgPreparada);
                    comando.Origem = tipoErro;
                    comunicacao.Envia(comando);
                }
            }
            else
            {
                // Old protocol has no close command of its own. The receipts are sent one by one
                // only now, after payment.
                this.ReceberImpressoraAntiga();
            }

            // Assigning Fechado replaces every other flag, so Status.Aberto is false until the
            // next Abrir.
            this.statusCupom = StatusCupom.Fechado;
            this.SalvarEstadoCupom();

            // Refreshes the printer's information object after closing, as Cancelar does.
            printer.Informacao.ToUpdate();
        }

        /// <summary>
        /// Carrega os dados de serialização.
        /// </summary>
        /// <param name="info">Informacoes do objeto a ser serializado.</param>
        /// <param name="context">Contexto da serialização.</param>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {   
            // Keys written here must match those read in the serialization constructor. The
            // communication link, printer, helper and truncation flag are not written.
            info.AddValue("status", (uint)this.statusCupom);
            info.AddValue("acrescimoSubTotal", this.acrescimoSubTotal);
            info.AddValue("descontoSubTotal", this.descontoSubTotal);
            // The runtime type is passed so the constructor's GetValue can read the enum back with
            // the same type.
            info.AddValue("tipoAcrescimoSubTotal", this.tipoAcrescimoSubTotal, this.tipoAcrescimoSubTotal.GetType());
            info.AddValue("formaPagamento", this.formaPagamento);
            info.AddValue("descricao", this.descricao);
            info.AddValue("PagamentoEfetuado", this.PagamentoEfetuado);
            // The receipt collection is serialized as an object graph, so Recebimentos and
            // Recebimento must themselves be serializable by BinaryFormatter.
            info.AddValue("recebeImpAntiga", this.recebeImpAntiga, this.recebeImpAntiga.GetType());
        }


        /// <summary>
        /// Used when payment or closing starts on a receipt that was never subtotalled. It sets
        /// SubTotalizado and Totalizado together.
        /// </summary>
        private void IniciarFechamento()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "IniciarFechamento");

            if (!(this.Status.Aberto))
                new StatusImpressora(0x06, 0x00, 0x01, 96, tipoErro);

            if (!(this.Status.RecebimentoEfetuado))
                new StatusImpressora(0x06, 0x00, 0x01, 35, tipoErro);

            // New protocol sends command 0x4F with the fixed text A0000.
            if (comunicacao.ConvenioNovo)
            {
                Comando comando = new Comando(0x4F, "A0000");
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }

            // Both bits are set here even on the old protocol, where no command is sent.
            this.statusCupom |= StatusCupom.SubTotalizado;
            this.statusCupom |= StatusCupom.Totalizado;
            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// Variant that sends increase and discount together and returns the printer status instead
        /// of changing flags.
        /// </summary>
        private StatusImpressora IniciarFechamento(TipoAcrescimoDesconto tipo, decimal valorAcrescimo, decimal valorDesconto)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "IniciarFechamento", tipo, valorAcrescimo, valorDesconto);

            // New protocol sends 0x4F as T, then the increase, then the discount, formatted with
            // argument 4 when percentual and with the default formatting otherwise, and returns
            // whatever Envia reports.
            if (comunicacao.ConvenioNovo)
            {
                String dados = "T";
                if (tipo == TipoAcrescimoDesconto.Percentual)
                {
                    dados = dados + valida.FormataValor(valorAcrescimo, 4) + valida.FormataValor(valorDesconto, 4);
                }
                else
                {
                    dados = dados + valida.FormataValor(valorAcrescimo) + valida.FormataValor(valorDesconto);
                }
                Comando comando = new Comando(0x4F, dados);
                comando.Origem = tipoErro;
                // The result of Envia is returned to the caller unchanged after the state is
                // saved.
                StatusImpressora retorno = comunicacao.Envia(comando);

                this.SalvarEstadoCupom();
                return retorno;
            }
            else
            {

                // Old protocol checks the flags directly and returns a status with code 96 or 35
                // instead of building and discarding it. No flags change on any path of this
                // method.
                if ((this.statusCupom & StatusCupom.Aberto) == 0)
                {
                    return new StatusImpressora(0x06, 0x00, 0x01, 96, tipoErro);
                }
                if ((this.statusCupom & StatusCupom.RecebimentoEfetuado) == 0)
                {
                    return new StatusImpressora(0x06, 0x00, 0x01, 35, tipoErro);
                }
                this.SalvarEstadoCupom();
                // Success status on the old protocol, built without an error code argument.
                return new StatusImpressora(0x06, 0x00, 0x00, tipoErro);
            }
        }

        /// <summary>
        /// Sends or records a single subtotal adjustment chosen by operacao, using the same letter
        /// convention as AcrescerSubTotal and DescontarSubTotal.
        /// </summary>
        private void IniciarFechamentoAcrescimoDesconto(TipoOperacao operacao, TipoAcrescimoDesconto tipo, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "IniciarFechamentoAcrescimoDesconto", operacao, tipo, valor);

            if (comunicacao.ConvenioNovo)
            {   
                String dados = "";
                // Letter choice: A or D for percentages with argument-4 formatting, and a or d for
                // fixed amounts with default formatting.
                if (tipo == TipoAcrescimoDesconto.Percentual)
                {
                    if (operacao == TipoOperacao.Acrescimo)
                    {
                        dados = "A";
                    }
                    else
                    {
                        dados = "D";
                    }
                    dados += valida.FormataValor(valor, 4);
                }
                else
                {
                    if (operacao == TipoOperacao.Acrescimo)
                    {
                        dados = "a";
                    }
                    else
                    {
                        dados = "d";
                    }
                    dados += valida.FormataValor(valor);
                }
                // New protocol sends 0x4F and does not store the amount locally.
                Comando comando = new Comando(0x4F, dados);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
                
                this.SalvarEstadoCupom();
            }
            else
            {
                // Old protocol stores the amount and type into the subtotal fields that
                // ReceberImpressoraAntiga distributes at close.
                if ((this.statusCupom & StatusCupom.Aberto) == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 96, tipoErro);
                }
                if ((this.statusCupom & StatusCupom.RecebimentoEfetuado) == 0)
                {
                    new StatusImpressora(0x06, 0x00, 0x01, 35, tipoErro);
                }
                // Writes the shared type field before choosing which amount to set.
                this.tipoAcrescimoSubTotal = tipo;
                if (operacao == TipoOperacao.Acrescimo)
                {
                    this.acrescimoSubTotal = valor;
                }
                else
                {
                    this.descontoSubTotal = valor;
                }
                this.SalvarEstadoCupom();
            }
        }
        
        /// <summary>
        /// Efetua o recebimento de um determinado totalizador especifico.
        /// </summary>
        /// <param name="recebimento">Recebimento que deseja efetuar.</param>
        /// <returns>Retorna o recebimento que foi efetuado.</returns>
        public Recebimento Receber(Recebimento recebimento)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Receber", recebimento);

            // Validation runs first, so an unknown totalizer is rejected before the receipt is
            // opened or anything is sent.
            ValidaRecebimento(recebimento, -1);
            
            // A receipt that is not open is opened with an empty client, so the first Receber can
            // start a receipt.
            if (!this.Status.Aberto)
            {
                // Keeps the caller's SkipEvent value and restores it afterwards, so a batch
                // started by Receber(Recebimentos) keeps its own setting.
                bool skipEventAnterior = ImpressoraFiscal.SkipEvent;
                ImpressoraFiscal.SkipEvent = true;
                this.Abrir();
                ImpressoraFiscal.SkipEvent = skipEventAnterior;
            }

            if (comunicacao.ConvenioNovo)
            {
                // Command 0x4E is the totalizer index padded to two digits followed by the
                // formatted value, for example 05 plus the value for totalizer 5.
                String dados = recebimento.IndiceTotalizador.ToString().PadLeft(2, '0') + valida.FormataValor(recebimento.Valor);
                Comando comando = new Comando(0x4E, dados);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);                
            }
            
            // Marks that at least one receipt exists and clears SubTotalizado, so adding a receipt
            // after a subtotal requires SubTotalizar again before subtotal adjustments.
            this.statusCupom |= StatusCupom.RecebimentoEfetuado;
            if (this.Status.SubTotalizado)
            {
                this.statusCupom &= ~StatusCupom.SubTotalizado;
            }

            // Replaces any flags the caller set on the object with Registrado alone.
            recebimento.status = Recebimento.RecebimentoStatus.Registrado;
            // Numbers are Count + 1, so the first receipt is 1 and the tenth is 10; this is the
            // number used by the per-item methods.
            recebimento.numeroSeq = (short)(recebeImpAntiga.Count + 1);
            // The list stores a Clone, and the caller keeps the original object.
            this.recebeImpAntiga.Adicionar((Recebimento)recebimento.Clone());
            this.SalvarEstadoCupom();

            // On the new protocol, any increase or discount already set on the receipt is applied
            // now through AcrescerItem and DescontarItem, which update the stored clone. The
            // returned object gets the matching flags.
            if (comunicacao.ConvenioNovo)
            {
                // On the old protocol these amounts stay only on the stored clone, without the
                // Acrescimo or Desconto flags.
                if (recebimento.Acrescimo != 0)
                {
                    AcrescerItem(recebimento.NumeroSequencial, recebimento.TipoAcrescimoDesconto, recebimento.Acrescimo);
                    recebimento.status |= Recebimento.RecebimentoStatus.Acrescimo;
                }

                if (recebimento.Desconto != 0)
                {
                    DescontarItem(recebimento.NumeroSequencial, recebimento.TipoAcrescimoDesconto, recebimento.Desconto);
                    recebimento.status |= Recebimento.RecebimentoStatus.Desconto;
                }
            }

            return recebimento;

        }

        /// <summary>
        /// Efetua varios recebimentos do recebimento cada vez.
        /// </summary>
        /// <param name="recebe">Recebimentos que deseja efetuar.</param>
        public void Receber(Recebimentos recebe)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Receber", recebe);

            // Validates every receipt first, passing its zero-based position for the error
            // message, so nothing is sent if any one fails.
            int i=0;
            foreach (Recebimento recebimento in recebe)
            {
                ValidaRecebimento(recebimento, i);
                i++;
            }
            // SkipEvent stays true for all but the last receipt. With three receipts, it is
            // cleared just before the third Receber call.
            ImpressoraFiscal.SkipEvent = true;
            i = 1;
            foreach (Recebimento recebimento in recebe)
            {
                // i counts from 1, so it equals recebe.Count exactly on the last element.
                if(i == recebe.Count)
                    ImpressoraFiscal.SkipEvent = false;
                i++;
                Receber(recebimento);
            }
            // Cleared again in case the collection was empty and the loop never reached the last
            // element.
            ImpressoraFiscal.SkipEvent = false;
        }

        /// <summary>
        /// Efetua o recebimento de um determinado totalizador especifico.
        /// </summary>
        /// <param name="indice">Indice do recebimento</param>
        /// <param name="valor">Valor a ser registrado.</param>
        /// <returns>Retorna o recebimento que foi efetuado.</returns>
        public Recebimento Receber(short indice, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Receber", indice, valor);

            // Builds a Recebimento from the index and value and uses the single-receipt path.
            return this.Receber(new Recebimento(indice, valor));
        }

        /// <summary>
        /// Efetua o recebimento de um determinado totalizador especifico.
        /// </summary>
        /// <param name="nomeTot">Nome do totalizador a ser efetuado o recebimento.</param>
        /// <param name="valor">Valor do recebimento.</param>
        /// <returns>Retorna o recebimento efetuado.</returns>
        public Recebimento Receber(string nomeTot, decimal valor)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Receber", nomeTot, valor);

            // A receipt created by name has its totalizer index resolved in ValidaRecebimento.
            return this.Receber(new Recebimento(nomeTot, valor));
        }

        /// <summary>
        /// Old-protocol replay run at close. It sends one 0x19 command per registered receipt not
        /// yet sent, with the subtotal adjustment folded into each value and the payment method
        /// appended.
        /// </summary>
        private void ReceberImpressoraAntiga()
        {
            ImpressoraFiscal.SkipEvent = true;
            Recebimentos recebe = new Recebimentos();
            // Collects the registered receipts not yet marked itemVendido, so a repeated close
            // does not send the same receipt twice.
            foreach (Recebimento recebimento in this.recebeImpAntiga)
            {
                // Uses the non-short-circuit & on two bools; both sides are plain reads, so the
                // result is the same as with &&.
                if (recebimento.Status.Registrado & !(recebimento.itemVendido))
                {
                    recebe.Adicionar(recebimento);
                }
            }
            // i counts receipts already sent and drives both the even split below and the
            // SkipEvent release on the last one.
            int i = 0;
            foreach (Recebimento recebimento in recebe)
            {
                decimal valor = recebimento.ValorTotal;
                String dados = recebimento.IndiceTotalizador.ToString().PadLeft(2, '0');
                // Percentage path: with a value of 100, an increase of 10 and a discount of 5, the
                // amount sent is 100 + 10 - 5 = 105.
                if (tipoAcrescimoSubTotal == TipoAcrescimoDesconto.Percentual)
                {
                    valor += ((valor * acrescimoSubTotal) /100) - ((valor * descontoSubTotal) /100);
                }
                else
                {
                    // Fixed-amount path divides what remains by the receipts still to send. With
                    // 10.00 over three receipts, the first takes about 3.33 after
                    // FormataCasasDecimais, the remainder of about 6.67 is split over two, and the
                    // last takes what is left.
                    decimal acrescimoItem = acrescimoSubTotal / (recebe.Count - i);
                    decimal descontoItem = descontoSubTotal / (recebe.Count - i);
                    valor += Validacao.FormataCasasDecimais(acrescimoItem, true, false) - Validacao.FormataCasasDecimais(descontoItem, true, false);
                    // Reducing the fields as it goes makes the last receipt absorb any rounding
                    // difference. It also means the subtotal fields are consumed by this replay.
                    acrescimoSubTotal = Validacao.FormataCasasDecimais(acrescimoSubTotal - acrescimoItem, false, true);
                    descontoSubTotal = Validacao.FormataCasasDecimais(descontoSubTotal - descontoItem, false, true);
                }
                i++;
                dados = dados + valida.FormataValor(valor) + this.formaPagamento.PadRight(16, ' ');
                // SkipEvent is lowered only before the last command, matching the batch Receber.
                if (i == recebe.Count)
                {
                    ImpressoraFiscal.SkipEvent = false;
                }
                // Command 0x19 is the two-digit index, the formatted adjusted value, and the
                // payment method padded to 16 characters.
                Comando comando = new Comando(0x19, dados);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
                // Marked only after the send returns, so a receipt whose command fails keeps
                // itemVendido false.
                recebimento.itemVendido = true;
                // Subtracts the receipt's value without its share of the adjustment, and the state
                // is saved after each receipt.
                this.PagamentoEfetuado -= recebimento.ValorTotal;
                this.SalvarEstadoCupom();

            }
            ImpressoraFiscal.SkipEvent = false;
        }

        /// <summary>
        /// Reinicializa a classe do cupom não fiscal.
        /// </summary>
        public void Reset()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Reset");

            // Returns to the initial state and replaces the receipt list with a new empty
            // collection. Unlike Abrir, it also saves the state.
            this.statusCupom = StatusCupom.NaoInicializado;
            // A new collection is created here, while ZerarRecebimento clears the existing one in
            // place.
            this.recebeImpAntiga = new Recebimentos();
            this.acrescimoSubTotal = 0;
            this.descontoSubTotal = 0;
            this.tipoAcrescimoSubTotal = TipoAcrescimoDesconto.Percentual;
            this.formaPagamento = "";
            this.descricao = "";
            this.PagamentoEfetuado = 0;
            this.SalvarEstadoCupom();
        }

        /// <summary>
        /// Serializes this whole object with BinaryFormatter into the relative cupomNaoFiscal.bin
        /// file, truncating any previous content. GetObjectData decides which fields are written.
        /// </summary>
        private void SalvarEstadoCupom()
        {
            IFormatter formatter = new BinaryFormatter();
            // FileShare.None locks the file for the duration of the write.
            Stream stream = new FileStream(cupomNaoFiscalFile,
                                     FileMode.Create, FileAccess.Write, FileShare.None);
            formatter.Serialize(stream, this);
            stream.Close();
        }

        /// <summary>
        /// Subtotalizar o cupom não fiscal.
        /// </summary>
        public void SubTotalizar()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "SubTotalizar");

            // Needs an open receipt with at least one receipt registered, reported with codes 96
            // and 35.
            if (!this.Status.Aberto)
                new StatusImpressora(0x06, 0x00, 0x01, 96, tipoErro);
            if (!this.Status.RecebimentoEfetuado)
                new StatusImpressora(0x06, 0x00, 0x01, 35, tipoErro);

            if (comunicacao.ConvenioNovo)
            {
                // New protocol sends the bare command 0x6B.
                Comando comando = new Comando(0x6B);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }
            
            // Only this bit is added. A later Receber clears it again.
            this.statusCupom |= StatusCupom.SubTotalizado;
            this.SalvarEstadoCupom();
            
        }

        /// <summary>
        /// Totaliza o cupom não fiscal.
        /// </summary>
        public void Totalizar()
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Totalizar");

            if (!this.Status.Aberto)
                new StatusImpressora(0x06, 0x00, 0x01, 96, tipoErro);

            // Totalizing is checked against SubTotalizado (code 171). EfetuarPagamentoGeral and
            // FecharGeral call this only when that bit is set.
            if (!this.Status.SubTotalizado)
                new StatusImpressora(0x06, 0x00, 0x01, 171, tipoErro);

            if (comunicacao.ConvenioNovo)
            {
                // New protocol sends the bare command 0x6E.
                Comando comando = new Comando(0x6E);
                comando.Origem = tipoErro;
                comunicacao.Envia(comando);
            }

            this.statusCupom |= StatusCupom.Totalizado;
            this.SalvarEstadoCupom();

        }

        /// <summary>
        /// Resolves the totalizer index from its name when the index is -1, then range-checks it.
        /// IndiceRecebimento is the position in a batch, or -1 for a single receipt, and only
        /// changes the error text.
        /// </summary>
        private void ValidaRecebimento(Recebimento recebimento, int IndiceRecebimento)
        {
            // An index of -1 means the receipt was created by name, and the printer's non-ICMS
            // totalizer list is searched.
            if (recebimento.IndiceTotalizador == -1)
            {
                recebimento.IndiceTotalizador = Convert.ToInt16(printer.Informacao.BuscarIndiceTotalizadorNaoSujeitoICMS(recebimento.NomeTotalizador));

                // A lookup result of 0 means the name is not programmed, which is raised as
                // kErroTotNFNaoProgramado with ControlPort as origin.
                if (recebimento.IndiceTotalizador == 0)
                {
                    // Batch callers get the zero-based position in the message, for example
                    // "recebimento 2" for the third element.
                    if (IndiceRecebimento != -1)
                    {
                        throw new FiscalException(PririroException.OrigemException.ControlPort, PririroException.CodigoErro.kErroTotNFNaoProgramado,
                        "O Totalizador Não Fiscal do recebimento " + IndiceRecebimento + " não está programado.");
                    }
                    else
                    {
                        throw new FiscalException(PririroException.OrigemException.ControlPort, PririroException.CodigoErro.kErroTotNFNaoProgramado,
                        "O Totalizador Não Fiscal do recebimento não está programado.");
                    }
                }
            }

            // Accepted index range depends on the protocol: 1 to 28 on the new one, 1 to 50 on the
            // old one.
            if (comunicacao.ConvenioNovo)
            {
                // A totalizer index of 29 passes on the old protocol but is rejected here.
                if (!valida.Indice(recebimento.IndiceTotalizador, 1, 28))
                {
                    if (IndiceRecebimento != -1)
                    {
                        throw new ParametroInvalidoException(PririroException.OrigemException.ControlPort, PririroException.CodigoErro.ValorInvalido,
                            "O indice do Recebimento " + IndiceRecebimento + " não existente.");
                    }
                    else
                    {
                        throw new ParametroInvalidoException(PririroException.OrigemException.ControlPort, PririroException.CodigoErro.ValorInvalido,
                            "Recebimento com índice inexistente.");
                    }
                }
            }
            else
            {
                if (!valida.Indice(recebimento.IndiceTotalizador, 1, 50))
                {
                    if (IndiceRecebimento != -1)
                    {
                        throw new ParametroInvalidoException(PririroException.OrigemException.ControlPort, PririroException.CodigoErro.ValorInvalido,
                            "O indice do Recebimento " + IndiceRecebimento + " não existente.");
                    }
                    else
                    {
                        throw new ParametroInvalidoException(PririroException.OrigemException.ControlPort, PririroException.CodigoErro.ValorInvalido,
                            "Recebimento com índice inexistente.");
                    }
                }
            }

        }

        /// <summary>
        /// Clears receipts, adjustments and payments without touching the flags and without saving.
        /// Abrir sets Aberto before calling it and saves afterwards.
        /// </summary>
        private void ZerarRecebimento()
        {
            // Clears the existing collection in place, unlike Reset, which replaces it.
            this.recebeImpAntiga.Clear();
            this.acrescimoSubTotal = 0;
            this.descontoSubTotal = 0;
            this.tipoAcrescimoSubTotal = TipoAcrescimoDesconto.Percentual;
            this.formaPagamento = "";
            this.descricao = "";
            this.PagamentoEfetuado = 0;
        }

        #endregion

        #region "Propriedades"

        /// <summary>
        /// Sistema de comunicação  atual com a impressora fiscal.
        /// </summary>
        internal ComunicacaoFiscal Comunicacao
        {
            // Setter used to reattach the link after the object is loaded, since the field is not
            // serialized.
            get { return this.comunicacao; }
            set { this.comunicacao = value; }
        }

        /// <summary>
        /// Impressora fiscal atual
        /// </summary>
        internal ImpressoraFiscal Printer
        {
            // Same for the printer: needed by lookups, ToUpdate calls and ValidaRecebimento after
            // loading.
            get { return printer; }
            set { printer = value; }
        }

        /// <summary>
        /// Retorna os recebimentos acrescidos no cupom atual.
        /// </summary>
        public Recebimentos RecebimentosAcrescidos
        {
            get
            {
                // Builds a new collection of clones of each stored receipt whose Acrescimo bit is
                // set. An empty list gives an empty result.
                Recebimentos retorno = new Recebimentos();

                foreach (Recebimento recebimento in this.recebeImpAntiga)
                {
                    if ((recebimento.status & Recebimento.RecebimentoStatus.Acrescimo) != 0)
                    {
                        retorno.Adicionar((Recebimento)recebimento.Clone());
                    }
                }

                ImpressoraFiscal.Logger.LogProperty(this, "RecebimentosAcrescidos", retorno);

                return retorno;
            }
        }

        /// <summary>
        /// Retorna os recebimentos cancelados no cupom atual.
        /// </summary>
        public Recebimentos RecebimentosCancelados
        {
            get
            {
                // Filters on the Cancelado bit of each receipt, returning clones in stored order.
                Recebimentos retorno = new Recebimentos();

                foreach (Recebimento recebimento in this.recebeImpAntiga)
                {
                    if ((recebimento.status & Recebimento.RecebimentoStatus.Cancelado) != 0)
                    {
                        retorno.Adicionar((Recebimento)recebimento.Clone());
                    }
                }
                ImpressoraFiscal.Logger.LogProperty(this, "RecebimentosCancelados", retorno);

                return retorno;
            }
        }

        /// <summary>
        /// Retorna os recebimentos descontados no cupom atual.
        /// </summary>
        public Recebimentos RecebimentosDescontados
        {
            get
            {
                // Filters on the Desconto bit of each receipt. Receipts with both increase and
                // discount appear here and in RecebimentosAcrescidos.
                Recebimentos retorno = new Recebimentos();

                foreach (Recebimento recebimento in this.recebeImpAntiga)
                {
                    if ((recebimento.status & Recebimento.RecebimentoStatus.Desconto) != 0)
                    {
                        retorno.Adicionar((Recebimento)recebimento.Clone());
                    }
                }

                ImpressoraFiscal.Logger.LogProperty(this, "RecebimentosDescontados", retorno);
                
                return retorno;
            }
        }

        /// <summary>
        /// Retorna uma classe que representa o estado atual do cupom não fiscal.
        /// </summary>
        public EstadoCupomNaoFiscal Status
        {
            get
            {

                ImpressoraFiscal.Logger.LogProperty(this, "Status", this.statusCupom);

                // Created on first use and reused afterwards. Since the wrapper reads statusCupom
                // on every access, a caller holding it sees later changes.
                if (null == this.statusClass)
                    this.statusClass = new EstadoCupomNaoFiscal(this);

                return (this.statusClass);
            }
        }

        /// <summary>
        /// Retorna os recebimentos registrados no cupom atual.
        /// </summary>
        public Recebimentos TodosRecebimentos
        {
            get
            {
                // Returns clones of every stored receipt, whatever its flags, in stored order.
                Recebimentos retorno = new Recebimentos();

                foreach (Recebimento recebimento in this.recebeImpAntiga)
                {
                    retorno.Adicionar((Recebimento)recebimento.Clone());
                }
                ImpressoraFiscal.Logger.LogProperty(this, "RecebimentosCancelados", retorno);

                return retorno;
            }
        }

        /// <summary>
        /// Exposed only internally. Its value is not saved with the rest of the state.
        /// </summary>
        internal Boolean Truncamento
        {
            get { return truncamento; }
            set { truncamento = value; }
        }
        #endregion
    }
}
