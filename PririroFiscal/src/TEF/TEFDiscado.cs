/*
 * Talks to an external TEF manager purely through files. A request is written to a temporary file
 * and renamed into the request folder, and the manager's status file is awaited as proof that it
 * is running. The response file whose identification matches the last created request is then
 * parsed into a Transacao. Callers first create a request with one of the Criar methods, which
 * records its identification (for card or cheque also the payment form, value and coupon number).
 * They then send it, print the receipt, and finally confirm or decline the last stored
 * transaction. Stored, unconfirmed transactions live in memory. After adding, confirming or
 * declining one, the whole object is written with BinaryFormatter to two files so that the
 * serialization constructor can restore it. An optional XML log records the fields of stored
 * responses.
 */
namespace Pririro.Fiscal.TEF
{
    using Pririro.Fiscal.ECF;
    using Pririro.Fiscal.ECF.OperacoesNaoFiscais;
    using Pririro.Util;
    using System;
    using System.Collections;
    using System.IO;
    using System.Runtime.InteropServices;
    using System.Runtime.Serialization;
    using System.Runtime.Serialization.Formatters.Binary;
    using System.Text;
    using System.Threading;
    using System.Xml;

    /// <summary>
    /// Goes through ISerializable, so the keys written by GetObjectData and read by the
    /// serialization constructor must match. Fields absent from both, timeoutGerencial and printer,
    /// come back as 30 and null after a restore.
    /// </summary>
    [Serializable]
    public sealed class TEFDiscado : ISerializable
    {
        private string arquivoResposta;
        private string arquivoSolicitacao;
        private string arquivoStatus;
        private bool corteParcialEntreComprovantes = true;
        private Encoding encoding;
        private string formaPagamento;
        private bool geraLogTransacoes = true;
        /// <summary>
        /// Identification of the most recently created request; AguardarResposta accepts only a
        /// response whose 001 line carries this value.
        /// </summary>
        private long identificacao;
        internal const string TRANSACOES_TEF_FILE = "tefdisctmp.bin";
        private int linhasEntreComprovantes;
        private int linhasPorImpressao;
        private int numeroCupom;
        private string pathResposta;
        private string pathSolicitacao;
        private ImpressoraFiscal printer;
        private int timeoutEntreComprovantes;
        private int timeoutGerencial;
        private int timeoutResposta;
        /// <summary>
        /// Set when a response with receipt lines is stored and cleared by ConfirmarTransacao or
        /// NaoConfirmarTransacao; it is persisted, so a restored instance still reports the pending
        /// transaction.
        /// </summary>
        private bool transacaoNaoConfirmada;
        /// <summary>
        /// Stored transactions in arrival order; confirmation, non-confirmation and cancel matching
        /// all start from the last entry.
        /// </summary>
        private Transacoes transacoesAprovadas = new Transacoes();
        private const string TRANSACAO_APROVADA = "0";
        private const string TRANSACAO_CARTAO = "CRT";
        private const string TRANSACAO_CHEQUE = "CHQ";
        private const string XML_TEF_FILE = "TransacoesTEF.xml";
        private decimal valorFormaPagamento;
        private int vias;

        /// <summary>
        /// Win32 call that blocks keyboard and mouse input when passed true and releases it when
        /// passed false.
        /// </summary>
        [DllImport("user32.dll")]
        private static extern bool BlockInput(bool fBlockIt);
        /// <summary>
        /// Request and response are both named intpos.001 but live in different folders (req and
        /// resp), and the status file intpos.sts is looked for in the response folder; the manager
        /// gets 7 seconds to acknowledge a request.
        /// </summary>
        internal TEFDiscado(ImpressoraFiscal printer)
        {
            this.pathSolicitacao = "";
            this.pathResposta = "";
            this.arquivoStatus = "";
            this.arquivoSolicitacao = "";
            this.arquivoResposta = "";
            this.formaPagamento = "";
            this.corteParcialEntreComprovantes = true;
            this.geraLogTransacoes = true;
            this.timeoutEntreComprovantes = 3;
            this.linhasPorImpressao = 2;
            this.linhasEntreComprovantes = 5;
            this.vias = 2;
            this.timeoutGerencial = 30;
            this.encoding = Encoding.UTF7;
            this.transacoesAprovadas = new Transacoes();
            this.printer = printer;
            this.arquivoSolicitacao = "intpos.001";
            this.arquivoResposta = "intpos.001";
            this.arquivoStatus = "intpos.sts";
            this.pathSolicitacao = @"C:\tef_dial\req";
            this.pathResposta = @"C:\tef_dial\resp";
            this.timeoutResposta = 7;
            this.linhasPorImpressao = 2;
            this.vias = 2;
            this.encoding = Encoding.UTF7;
            this.geraLogTransacoes = true;
        }

        /// <summary>
        /// Each field first gets its default and then the stored value; timeoutGerencial and
        /// printer are not read, so they stay at 30 and null, and Printer must be set before
        /// Imprimir is used.
        /// </summary>
        internal TEFDiscado(SerializationInfo info, StreamingContext context)
        {
            this.pathSolicitacao = "";
            this.pathResposta = "";
            this.arquivoStatus = "";
            this.arquivoSolicitacao = "";
            this.arquivoResposta = "";
            this.formaPagamento = "";
            this.corteParcialEntreComprovantes = true;
            this.geraLogTransacoes = true;
            this.timeoutEntreComprovantes = 3;
            this.linhasPorImpressao = 2;
            this.linhasEntreComprovantes = 5;
            this.vias = 2;
            this.timeoutGerencial = 30;
            this.encoding = Encoding.UTF7;
            this.transacoesAprovadas = new Transacoes();
            this.pathSolicitacao = info.GetString("pathSolicitacao");
            this.pathResposta = info.GetString("pathResposta");
            this.arquivoStatus = info.GetString("arquivoStatus");
            this.arquivoSolicitacao = info.GetString("arquivoSolicitacao");
            this.arquivoResposta = info.GetString("arquivoResposta");
            this.timeoutResposta = info.GetInt32("timeoutResposta");
            this.identificacao = info.GetInt64("identificacao");
            this.linhasPorImpressao = info.GetInt32("linhasPorImpressao");
            this.vias = info.GetInt32("vias");
            this.corteParcialEntreComprovantes = info.GetBoolean("corteParcialEntreComprovantes");
            this.timeoutEntreComprovantes = info.GetInt32("timeoutEntreComprovantes");
            this.linhasEntreComprovantes = info.GetInt32("linhasEntreComprovantes");
            this.transacaoNaoConfirmada = info.GetBoolean("transacaoNaoConfirmada");
            // Encoding and the collection are read back as objects, using the runtime types of the
            // defaults assigned just above.
            this.encoding = (Encoding)info.GetValue("encoding", this.encoding.GetType());
            this.transacoesAprovadas = (Transacoes)info.GetValue("transacoesAprovadas", this.transacoesAprovadas.GetType());
            this.formaPagamento = info.GetString("formaPagamento");
            this.numeroCupom = info.GetInt32("numeroCupom");
            this.valorFormaPagamento = info.GetDecimal("valorFormaPagamento");
            this.geraLogTransacoes = info.GetBoolean("geraLogTransacoes");
        }

        /// <summary>
        /// Stores a clone, so the Transacao returned to the caller is a separate object from the
        /// one kept in the collection.
        /// </summary>
        private void AdicionarTransacaoColecao(Transacao transacao)
        {
            this.transacoesAprovadas.Adicionar((Transacao)transacao.Clone());
        }

        /// <summary>
        /// Waits for the manager's answer to the current request and builds a Transacao from the
        /// request, response and status files. When the response has receipt lines, it attaches the
        /// pending payment data, marks the transaction unconfirmed, stores it, persists the object
        /// and optionally logs it as XML. Failures come back as a TEFException wrapping the
        /// original.
        /// </summary>
        private Transacao AguardarResposta(string arquivoSolicitacao, string arquivoResposta, string arquivoStatus)
        {
            try
            {
                bool aguardando = true;
                while (aguardando)
                {
                    // Polls for the response file with no time limit, yielding the thread on each
                    // pass.
                    while (!File.Exists(arquivoResposta))
                    {
                        Thread.Sleep(0);
                    }
                    // A short pause so the manager can finish writing the file that just appeared.
                    Thread.Sleep(100);
                    StreamReader reader = null;
                    // Retries the open once a second for as long as opening raises an IOException,
                    // such as while the file is still locked.
                    while (true)
                    {
                        try
                        {
                            reader = new StreamReader(arquivoResposta);
                            break;
                        }
                        catch (IOException)
                        {
                            Thread.Sleep(1000);
                        }
                    }
                    string linha = "";
                    using (reader)
                    while (linha != null)
                    {
                        linha = reader.ReadLine();
                        // Only the 001 line identifies the request; for a line such as "001-000 =
                        // 12345" the text from index 10 on is "12345", which is compared with
                        // identificacao.
                        if ((linha != null) && (linha.Substring(0, 3) == "001"))
                        {
                            if (linha.Substring(10) != this.identificacao.ToString())
                            {
                                // A different identification means the file answers some other
                                // request, so the loop stops with aguardando still true.
                                break;
                            }
                            aguardando = false;
                            break;
                        }
                    }
                    // An unmatched response is deleted and the outer loop waits for the next one;
                    // the reader was disposed when the using block ended, so the file can be
                    // removed.
                    if (aguardando)
                    {
                        this.ApagarArquivo(arquivoResposta);
                    }
                }
                // The request file is removed only after a matching response has been read.
                this.ApagarArquivo(arquivoSolicitacao);
                Transacao transacao = new Transacao(this.encoding, arquivoSolicitacao, arquivoResposta, arquivoStatus);
                // Responses without receipt lines are returned to the caller but are not stored,
                // persisted or logged.
                if (int.Parse(transacao.QuantidadeLinhas) > 0)
                {
                    transacao.SetarFormaPagamento(this.formaPagamento);
                    transacao.ValorFormaPagamento = this.valorFormaPagamento;
                    transacao.NumeroCupom = this.numeroCupom;
                    // The flag is set before SerializarTransacao, so the persisted state already
                    // marks the transaction as pending.
                    this.transacaoNaoConfirmada = true;
                    this.AdicionarTransacaoColecao(transacao);
                    this.SerializarTransacao();
                    if (this.geraLogTransacoes)
                    {
                        this.SalvarTransacaoXml(arquivoResposta);
                    }
                }
                return transacao;
            }
            catch (Exception exception)
            {
                // Wraps any failure, a TEFException included, keeping the original as inner
                // exception.
                throw new TEFException(exception.Message, exception);
            }
        }

        // A file of the manager's folders, on its full path: a drive path (C:\tef_dial\req) is
        // relative under Mono, whose MONO_IOMAP maps the backslashes of a full path in every file
        // operation but those of a relative one only when it writes.
        private static string Arquivo(string pasta, string arquivo)
        {
            // The separator is inserted here, which is why the path setters trim trailing
            // backslashes; "C:\tef_dial\req" and "intpos.001" give "C:\tef_dial\req\intpos.001".
            return Path.GetFullPath(pasta + @"\" + arquivo);
        }

        private void ApagarArquivo(string arquivo)
        {
            try
            {
                if (File.Exists(arquivo))
                {
                    File.Delete(arquivo);
                }
            }
            catch
            {
                throw;
            }
        }

        /// <summary>
        /// Removes both persisted copies: tefdisctmp.bin in the current directory and the copy that
        /// SerializarTransacao writes to the system directory.
        /// </summary>
        internal void ApagarSerializacaoTEF()
        {
            if (File.Exists("tefdisctmp.bin"))
            {
                File.Delete("tefdisctmp.bin");
            }
            if (File.Exists(Environment.SystemDirectory + @"\nmivoriotef.bin"))
            {
                File.Delete(Environment.SystemDirectory + @"\nmivoriotef.bin");
            }
        }

        /// <summary>
        /// Deletes the XML log of responses kept in the current directory.
        /// </summary>
        private void ApagarXmlTEF()
        {
            if (File.Exists("TransacoesTEF.xml"))
            {
                File.Delete("TransacoesTEF.xml");
            }
        }

        /// <summary>
        /// Sends a cancel request using the file names carried by the request object instead of
        /// this instance's folders, then waits for the answer like any payment. If that answer has
        /// receipt lines, it becomes the last stored entry, which ConfirmarTransacao later pairs
        /// with the transaction it cancels.
        /// </summary>
        public Transacao CancelarTransacao(SolicitacaoCancelamento solicitacaoCancelamento)
        {
            try
            {
                this.EnviarArquivoSolicitacao(solicitacaoCancelamento.Buffer, solicitacaoCancelamento.ArquivoSolicitacao, solicitacaoCancelamento.ArquivoResposta, solicitacaoCancelamento.ArquivoStatus);
                return this.AguardarResposta(solicitacaoCancelamento.ArquivoSolicitacao, solicitacaoCancelamento.ArquivoResposta, solicitacaoCancelamento.ArquivoStatus);
            }
            catch (GerenciadorInativoException)
            {
                throw;
            }
            catch (TEFException)
            {
                throw;
            }
            catch (Exception exception)
            {
                throw new TEFException(exception.Message, exception.InnerException);
            }
        }

        /// <summary>
        /// Empties the in-memory list and deletes the XML log and both serialized copies, so a
        /// restart finds nothing pending.
        /// </summary>
        public void ClearTransacoes()
        {
            this.transacoesAprovadas.Clear();
            this.ApagarXmlTEF();
            this.ApagarSerializacaoTEF();
        }

        /// <summary>
        /// Confirms the last stored transaction. When that entry is a cancellation (header CNC), it
        /// and the transaction it refers to are both removed from the collection.
        /// </summary>
        public void ConfirmarTransacao(SolicitacaoConfirmacao solicitacaoConfirmacao)
        {
            try
            {
                this.EnviarArquivoSolicitacao(solicitacaoConfirmacao.Buffer, solicitacaoConfirmacao.ArquivoSolicitacao, solicitacaoConfirmacao.ArquivoResposta, solicitacaoConfirmacao.ArquivoStatus);
                if (this.transacoesAprovadas[this.transacoesAprovadas.Count - 1].Header == "CNC")
                {
                    // Looks up the cancelled transaction by network and by the NSU that the
                    // cancellation refers to.
                    int index = this.IndiceTransacao(this.transacoesAprovadas[this.transacoesAprovadas.Count - 1].Rede, this.transacoesAprovadas[this.transacoesAprovadas.Count - 1].NSUTransacaoCancelada);
                    if (index < 0)
                    {
                        throw new TEFException("Transação não encontrada na coleção de transações aprovadas.\nRede: " + solicitacaoConfirmacao.Rede + "\n NSU: " + solicitacaoConfirmacao.NSU);
                    }
                    // The last entry goes first: removing from the end leaves lower positions
                    // unchanged, so index still points at the cancelled transaction.
                    this.transacoesAprovadas.Remover(this.transacoesAprovadas.Count - 1);
                    this.transacoesAprovadas.Remover(index);
                }
                this.transacaoNaoConfirmada = false;
                this.SerializarTransacao();
                this.ApagarArquivo(solicitacaoConfirmacao.ArquivoResposta);
                // With nothing left in the collection, the XML log and both persisted copies are
                // deleted.
                if (this.transacoesAprovadas.Count == 0)
                {
                    this.ApagarXmlTEF();
                    this.ApagarSerializacaoTEF();
                }
            }
            catch (TEFException exception)
            {
                throw exception;
            }
            catch (Exception exception)
            {
                throw new TEFException(exception.Message, exception.InnerException);
            }
        }

        /// <summary>
        /// Like the other Criar methods, stores the new request's Identificacao in identificacao,
        /// which AguardarResposta later matches, so creating and sending a request must stay
        /// paired.
        /// </summary>
        public SolicitacaoAdministrativa CriarSolicitacaoAdministrativa()
        {
            try
            {
                SolicitacaoAdministrativa administrativa = new SolicitacaoAdministrativa();
                this.identificacao = administrativa.Identificacao;
                return administrativa;
            }
            catch (Exception exception)
            {
                throw new TEFException(exception.Message, exception.InnerException);
            }
        }

        public SolicitacaoAtivo CriarSolicitacaoAtivo()
        {
            try
            {
                SolicitacaoAtivo ativo = new SolicitacaoAtivo();
                this.identificacao = ativo.Identificacao;
                return ativo;
            }
            catch (Exception exception)
            {
                throw new TEFException(exception.Message, exception.InnerException);
            }
        }

        public SolicitacaoCancelamento CriarSolicitacaoCancelamento(Transacao transacao)
        {
            try
            {
                SolicitacaoCancelamento cancelamento = new SolicitacaoCancelamento(transacao);
                this.identificacao = cancelamento.Identificacao;
                return cancelamento;
            }
            catch (Exception exception)
            {
                throw new TEFException(exception.Message, exception.InnerException);
            }
        }

        /// <summary>
        /// Besides the identification, keeps the payment form, value and coupon number for
        /// AguardarResposta to attach to the stored transaction; both checks run before any field
        /// changes.
        /// </summary>
        public SolicitacaoCartao CriarSolicitacaoCartao(string formaPagamento, decimal valor, int nr_Cupom)
        {
            if ((formaPagamento == null) || (formaPagamento.Length == 0))
            {
                throw new ArgumentException("A forma de pagamento deve ser informada.", "formaPagamento");
            }
            if (valor <= 0M)
            {
                throw new ArgumentException("O valor têm que ser maior que zero.", "valor");
            }
            try
            {
                SolicitacaoCartao cartao = new SolicitacaoCartao(nr_Cupom, valor);
                this.identificacao = cartao.Identificacao;
                this.formaPagamento = formaPagamento;
                this.numeroCupom = nr_Cupom;
                this.valorFormaPagamento = valor;
                return cartao;
            }
            catch (Exception exception)
            {
                throw new TEFException(exception.Message, exception.InnerException);
            }
        }

        /// <summary>
        /// Same bookkeeping as CriarSolicitacaoCartao, but builds a cheque request.
        /// </summary>
        public SolicitacaoCheque CriarSolicitacaoCheque(string formaPagamento, decimal valor, int nr_cupom)
        {
            if ((formaPagamento == null) || (formaPagamento.Length == 0))
            {
                throw new ArgumentException("A forma de pagamento deve ser informada.", "formaPagamento");
            }
            if (valor <= 0M)
            {
                throw new ArgumentException("O valor têm que ser maior que zero.", "valor");
            }
            try
            {
                SolicitacaoCheque cheque = new SolicitacaoCheque(nr_cupom, valor);
                this.identificacao = cheque.Identificacao;
                this.formaPagamento = formaPagamento;
                this.numeroCupom = nr_cupom;
                this.valorFormaPagamento = valor;
                return cheque;
            }
            catch (Exception exception)
            {
                throw new TEFException(exception.Message, exception.InnerException);
            }
        }

        /// <summary>
        /// Built from the last stored transaction, the one AguardarResposta added most recently.
        /// </summary>
        public SolicitacaoConfirmacao CriarSolicitacaoConfirmacao()
        {
            try
            {
                SolicitacaoConfirmacao confirmacao = new SolicitacaoConfirmacao(this.transacoesAprovadas[this.transacoesAprovadas.Count - 1]);
                this.identificacao = confirmacao.Identificacao;
                return confirmacao;
            }
            catch (Exception exception)
            {
                throw new TEFException(exception.Message, exception.InnerException);
            }
        }

        /// <summary>
        /// Like CriarSolicitacaoConfirmacao, targets the last stored transaction.
        /// </summary>
        public SolicitacaoNaoConfirmacao CriarSolicitacaoNaoConfirmacao()
        {
            try
            {
                SolicitacaoNaoConfirmacao confirmacao = new SolicitacaoNaoConfirmacao(this.transacoesAprovadas[this.transacoesAprovadas.Count - 1]);
                this.identificacao = confirmacao.Identificacao;
                return confirmacao;
            }
            catch (Exception exception)
            {
                throw new TEFException(exception.Message, exception.InnerException);
            }
        }

        /// <summary>
        /// Joins the request lines into one string with Conversoes.ArrayListToString before
        /// writing.
        /// </summary>
        private void EnviarArquivoSolicitacao(ArrayList buffer, string arquivoSolicitacao, string arquivoResposta, string arquivoStatus)
        {
            this.EnviarArquivoSolicitacao(Conversoes.ArrayListToString(buffer), arquivoSolicitacao, arquivoResposta, arquivoStatus);
        }

        /// <summary>
        /// Clears old request, status and response files and publishes the request. It then waits
        /// for the manager's status file as acknowledgement, deleting that file and returning as
        /// soon as it appears.
        /// </summary>
        private void EnviarArquivoSolicitacao(string buffer, string arquivoSolicitacao, string arquivoResposta, string arquivoStatus)
        {
            try
            {
                TimeSpan span;
                this.ApagarArquivo(arquivoSolicitacao);
                this.ApagarArquivo(arquivoStatus);
                this.ApagarArquivo(arquivoResposta);
                // Keeps the folder part including its trailing backslash, e.g. "C:\tef_dial\req\"
                // from "C:\tef_dial\req\intpos.001".
                string path = arquivoSolicitacao.Substring(0, arquivoSolicitacao.LastIndexOf(@"\") + 1);
                // Writing to intpos.tmp and renaming it afterwards makes the request file appear
                // with its full content at once.
                StreamWriter writer = new StreamWriter(path + "intpos.tmp");
                writer.Write(buffer);
                writer.Flush();
                writer.Close();
                File.Move(path + "intpos.tmp", arquivoSolicitacao);
                Thread.Sleep(0);
                DateTime now = DateTime.Now;
                do
                {
                    Thread.Sleep(0);
                    if (File.Exists(arquivoStatus))
                    {
                        File.Delete(arquivoStatus);
                        return;
                    }
                    span = DateTime.Now - now;
                }
                while (((int)span.TotalSeconds) <= this.timeoutResposta);
                // No status file within the limit is reported as an inactive manager.
                throw new GerenciadorInativoException("O Gerenciador Padrão não está ativo");
            }
            catch (TEFException exception)
            {
                throw exception;
            }
            catch (Exception exception)
            {
                throw new TEFException(exception.Message, exception);
            }
        }

        public Transacao EnviarSolicitacao(SolicitacaoAdministrativa solicitacao)
        {
            return this.EnviarSolicitacao(solicitacao.Buffer);
        }

        public Transacao EnviarSolicitacao(SolicitacaoCartao solicitacao)
        {
            return this.EnviarSolicitacao(solicitacao.Buffer);
        }

        public Transacao EnviarSolicitacao(SolicitacaoCheque solicitacao)
        {
            return this.EnviarSolicitacao(solicitacao.Buffer);
        }

        /// <summary>
        /// All three file names come from the configured folders; the status file sits in the
        /// response folder.
        /// </summary>
        private Transacao EnviarSolicitacao(ArrayList bufferSolicitacao)
        {
            string arquivoSolicitacao = Arquivo(this.pathSolicitacao, this.arquivoSolicitacao);
            string arquivoResposta = Arquivo(this.pathResposta, this.arquivoResposta);
            string arquivoStatus = Arquivo(this.pathResposta, this.arquivoStatus);
            this.EnviarArquivoSolicitacao(bufferSolicitacao, arquivoSolicitacao, arquivoResposta, arquivoStatus);
            return this.AguardarResposta(arquivoSolicitacao, arquivoResposta, arquivoStatus);
        }

        /// <summary>
        /// Sends a fresh SolicitacaoAtivo and leaves identificacao untouched, since only the status
        /// file is awaited.
        /// </summary>
        public bool GerenciadorAtivo()
        {
            return this.GerenciadorAtivo(new SolicitacaoAtivo());
        }

        /// <summary>
        /// True when the manager answers with a status file in time, false on
        /// GerenciadorInativoException; any other failure is rethrown.
        /// </summary>
        public bool GerenciadorAtivo(SolicitacaoAtivo solicitacao)
        {
            string arquivoSolicitacao = Arquivo(this.pathSolicitacao, this.arquivoSolicitacao);
            string arquivoResposta = Arquivo(this.pathResposta, this.arquivoResposta);
            string arquivoStatus = Arquivo(this.pathResposta, this.arquivoStatus);
            try
            {
                this.EnviarArquivoSolicitacao(solicitacao.Buffer, arquivoSolicitacao, arquivoResposta, arquivoStatus);
            }
            catch (GerenciadorInativoException)
            {
                return false;
            }
            catch (Exception exception)
            {
                throw exception;
            }
            return true;
        }

        /// <summary>
        /// Keys here must match those read by the serialization constructor; timeoutGerencial and
        /// printer are not written.
        /// </summary>
        public void GetObjectData(SerializationInfo info, StreamingContext context)
        {
            info.AddValue("pathSolicitacao", this.pathSolicitacao, this.pathSolicitacao.GetType());
            info.AddValue("pathResposta", this.pathResposta, this.pathResposta.GetType());
            info.AddValue("arquivoStatus", this.arquivoStatus, this.arquivoStatus.GetType());
            info.AddValue("arquivoSolicitacao", this.arquivoSolicitacao, this.arquivoSolicitacao.GetType());
            info.AddValue("arquivoResposta", this.arquivoResposta, this.arquivoResposta.GetType());
            info.AddValue("timeoutResposta", this.timeoutResposta);
            info.AddValue("identificacao", this.identificacao);
            info.AddValue("linhasPorImpressao", this.linhasPorImpressao);
            info.AddValue("vias", this.vias);
            info.AddValue("corteParcialEntreComprovantes", this.corteParcialEntreComprovantes);
            info.AddValue("timeoutEntreComprovantes", this.timeoutEntreComprovantes);
            info.AddValue("linhasEntreComprovantes", this.linhasEntreComprovantes);
            info.AddValue("transacoesAprovadas", this.transacoesAprovadas, this.transacoesAprovadas.GetType());
            info.AddValue("encoding", this.encoding, this.encoding.GetType());
            info.AddValue("transacaoNaoConfirmada", this.transacaoNaoConfirmada);
            info.AddValue("formaPagamento", this.formaPagamento, this.formaPagamento.GetType());
            info.AddValue("numeroCupom", this.numeroCupom);
            info.AddValue("valorFormaPagamento", this.valorFormaPagamento);
            info.AddValue("geraLogTransacoes", this.geraLogTransacoes);
        }

        /// <summary>
        /// Prints a transaction's receipt in a management report or, when gerencial is false, in a
        /// linked report opened with the transaction's payment form, value and coupon number. It
        /// prints the configured number of copies, and any failure becomes a TEFException.
        /// </summary>
        public void Imprimir(Transacao transacao, bool gerencial)
        {
            Relatorio fechamento = null;
            try
            {
                // A report that is already open is closed first, because a new one is opened
                // below.
                if (this.printer.OperacaoNaoFiscal.Status.GerencialAberto || this.printer.OperacaoNaoFiscal.Status.VinculadoAberto)
                {
                    this.printer.OperacaoNaoFiscal.Relatorio.Fechar();
                }
                if (gerencial)
                {
                    this.printer.OperacaoNaoFiscal.TimeOutGerencial = this.timeoutGerencial;
                    fechamento = this.printer.OperacaoNaoFiscal.AbrirGerencial();
                }
                else
                {
                    fechamento = this.printer.OperacaoNaoFiscal.AbrirVinculado(transacao.FormaPagamento, transacao.ValorFormaPagamento, transacao.NumeroCupom);
                }
                // Two blank lines go out before the first copy.
                fechamento.Imprimir("\n\n");
                for (int i = 0; i < this.vias; i++)
                {
                    if (i >= 1)
                    {
                        // From the second copy on, linhasEntreComprovantes newlines are fed first;
                        // PadLeft pads "\n" to that length, so 5 gives five newlines and 1 a
                        // single one.
                        fechamento.Imprimir("\n".PadLeft(this.linhasEntreComprovantes, '\n'));
                        // The partial cut happens only on the listed models; otherwise, or when
                        // cutting is off, the thread pauses timeoutEntreComprovantes seconds (3
                        // gives 3000 ms).
                        if (this.corteParcialEntreComprovantes && ((this.printer.Modelo == ModeloImpressora.MP2000FI) || (this.printer.Modelo == ModeloImpressora.MP4200TH) || (this.printer.Modelo == ModeloImpressora.MP2100TH) || (this.printer.Modelo == ModeloImpressora.NCR7167) || (this.printer.Modelo == ModeloImpressora.NCR7196)))
                        {
                            fechamento.AcionarGuilhotina(Relatorio.CorteGuilhotina.parcial);
                        }
                        else
                        {
                            Thread.Sleep(this.timeoutEntreComprovantes * 1000);
                        }
                    }
                    for (int j = 0; j < transacao.LinhasComprovante.Count; j += this.linhasPorImpressao)
                    {
                        string trecho;
                        if ((j + this.linhasPorImpressao) > transacao.LinhasComprovante.Count)
                        {
                            int count = transacao.LinhasComprovante.Count - j;
                            trecho = Conversoes.ArrayListToString(transacao.LinhasComprovante.GetRange(j, count));
                        }
                        else
                        {
                            trecho = Conversoes.ArrayListToString(transacao.LinhasComprovante.GetRange(j, this.linhasPorImpressao));
                        }
                        fechamento.Imprimir(trecho);
                    }
                }
                fechamento.Fechar();
            }
            catch (Exception exception)
            {
                throw new TEFException("Erro na impressão do comprovante TEF", exception);
            }
        }

        /// <summary>
        /// Returns the first position whose network equals rede and whose NSU starts with nsu, e.g.
        /// a stored NSU "000123456" matches nsu "000123"; returns -1 when none matches.
        /// </summary>
        private int IndiceTransacao(string rede, string nsu)
        {
            for (int i = 0; i < this.transacoesAprovadas.Count; i++)
            {
                if ((this.transacoesAprovadas[i].Rede == rede) && (this.transacoesAprovadas[i].NSU.Substring(0, nsu.Length) == nsu))
                {
                    return i;
                }
            }
            return -1;
        }

        /// <summary>
        /// Builds the text reported after a decline. Network and NSU are added only when not empty,
        /// and the value, parsed by Conversoes.StringNumericToDecimal, only when above zero.
        /// </summary>
        private string MontarMensagemNaoConfirmacao(Transacao transacao)
        {
            StringBuilder builder = new StringBuilder(200);
            builder.Append("Cancelada a Transação:\n");
            if (transacao.Rede != "")
            {
                builder.Append("\nRede: ");
                builder.Append(transacao.Rede);
            }
            if (transacao.NSU != "")
            {
                builder.Append("\nNSU:  ");
                builder.Append(transacao.NSU);
            }
            decimal valor = Conversoes.StringNumericToDecimal(transacao.Valor);
            if (valor > 0M)
            {
                builder.Append("\nValor: ");
                builder.Append(valor);
            }
            return builder.ToString();
        }

        /// <summary>
        /// Declines the last stored transaction. The message is built before that entry is removed,
        /// because it reads it; then the flag is cleared and the state persisted. The files are
        /// kept even if the list ends up empty, unlike in ConfirmarTransacao.
        /// </summary>
        public string NaoConfirmarTransacao(SolicitacaoNaoConfirmacao solicitacaoNaoConfirmacao)
        {
            try
            {
                this.EnviarArquivoSolicitacao(solicitacaoNaoConfirmacao.Buffer, solicitacaoNaoConfirmacao.ArquivoSolicitacao, solicitacaoNaoConfirmacao.ArquivoResposta, solicitacaoNaoConfirmacao.ArquivoStatus);
                string mensagem = this.MontarMensagemNaoConfirmacao(this.transacoesAprovadas[this.transacoesAprovadas.Count - 1]);
                this.transacoesAprovadas.Remover(this.transacoesAprovadas.Count - 1);
                this.transacaoNaoConfirmada = false;
                this.SerializarTransacao();
                this.ApagarArquivo(solicitacaoNaoConfirmacao.ArquivoResposta);
                return mensagem;
            }
            catch (TEFException exception)
            {
                throw exception;
            }
            catch (Exception exception)
            {
                throw new TEFException(exception.Message, exception.InnerException);
            }
        }

        private void RemoverTransacaoColecao(int indice)
        {
            this.transacoesAprovadas.Remover(this.transacoesAprovadas.Count - 1);
        }

        /// <summary>
        /// Appends one Transacao element per response to TransacoesTEF.xml in the current
        /// directory, creating the TEF root element on first use.
        /// </summary>
        private void SalvarTransacaoXml(string arquivoResposta)
        {
            XmlDocument document = new XmlDocument();
            // With no resolver set, loading does not fetch external DTDs or entities.
            document.XmlResolver = null;
            if (!File.Exists("TransacoesTEF.xml"))
            {
                document.LoadXml("<TEF></TEF>");
            }
            else
            {
                document.Load("TransacoesTEF.xml");
            }
            XmlElement newChild = document.CreateElement("Transacao");
            document.DocumentElement.AppendChild(newChild);
            // LastChild is the element just appended, so the fields below go under this response.
            XmlNode parentNode = document.DocumentElement.LastChild;
            StreamReader reader = new StreamReader(arquivoResposta, this.encoding);
            string linha = "";
            using (reader)
            for (linha = reader.ReadLine(); linha != null; linha = reader.ReadLine())
            {
                int startIndex = linha.IndexOf("=") + 1;
                // Each response line becomes a child element: "001-000 = 12345" gives the name
                // "c001-000" and the text "12345"; the "c" prefix is needed because XML names
                // cannot start with a digit.
                string nomeCampo = "c" + linha.Substring(0, 7);
                string innerText = linha.Substring(startIndex).Trim();
                XmlElement element = document.CreateElement(nomeCampo);
                element.InnerText = innerText;
                parentNode.AppendChild(element);
            }
            // A null encoding makes XmlTextWriter write UTF-8, and the whole document is rewritten
            // each time.
            XmlTextWriter w = new XmlTextWriter("TransacoesTEF.xml", null);
            w.Formatting = Formatting.Indented;
            document.Save(w);
            w.Flush();
            w.Close();
        }

        /// <summary>
        /// Writes the whole object through GetObjectData to two files, replacing any earlier copy;
        /// the finally block closes both streams even when serialization fails.
        /// </summary>
        internal void SerializarTransacao()
        {
            Stream serializationStream = null;
            Stream streamSistema = null;
            try
            {
                IFormatter formatter = new BinaryFormatter();
                IFormatter formatterSistema = new BinaryFormatter();
                // FileMode.Create truncates an existing file, and FileShare.None keeps other
                // handles out while writing.
                serializationStream = new FileStream("tefdisctmp.bin", FileMode.Create, FileAccess.Write, FileShare.None);
                streamSistema = new FileStream(Environment.SystemDirectory + @"\nmivoriotef.bin", FileMode.Create, FileAccess.Write, FileShare.None);
                formatter.Serialize(serializationStream, this);
                formatterSistema.Serialize(streamSistema, this);
            }
            finally
            {
                if (serializationStream != null)
                {
                    serializationStream.Close();
                }
                if (streamSistema != null)
                {
                    streamSistema.Close();
                }
            }
        }

        /// <summary>
        /// Passes flag straight to BlockInput and does not look at its result.
        /// </summary>
        public void TravarTeclado(bool flag)
        {
            BlockInput(flag);
        }

        /// <summary>
        /// Only the file name; Arquivo joins it to PathResposta, and an empty value is refused.
        /// </summary>
        public string ArquivoResposta
        {
            get
            {
                return this.arquivoResposta;
            }
            set
            {
                if ((value == null) || (value.Length == 0))
                {
                    throw new ArgumentException("Valor inválido para a propriedade", "ArquivoResposta");
                }
                this.arquivoResposta = value;
            }
        }

        public string ArquivoSolicitacao
        {
            get
            {
                return this.arquivoSolicitacao;
            }
            set
            {
                if ((value == null) || (value.Length == 0))
                {
                    throw new ArgumentException("Valor inválido para a propriedade", "ArquivoSolicitacao");
                }
                this.arquivoSolicitacao = value;
            }
        }

        public string ArquivoStatus
        {
            get
            {
                return this.arquivoStatus;
            }
            set
            {
                if ((value == null) || (value.Length == 0))
                {
                    throw new ArgumentException("Valor inválido para a propriedade", "ArquivoStatus");
                }
                this.arquivoStatus = value;
            }
        }

        /// <summary>
        /// Takes effect only on the printer models listed in Imprimir; the others always wait
        /// between copies.
        /// </summary>
        public bool CorteParcialEntreComprovantes
        {
            get
            {
                return this.corteParcialEntreComprovantes;
            }
            set
            {
                this.corteParcialEntreComprovantes = value;
            }
        }

        /// <summary>
        /// Used by Transacao to parse responses and by the reader in SalvarTransacaoXml; it
        /// defaults to UTF-7.
        /// </summary>
        public Encoding Encoding
        {
            get
            {
                return this.encoding;
            }
            set
            {
                this.encoding = value;
            }
        }

        /// <summary>
        /// When false, AguardarResposta skips the XML log.
        /// </summary>
        public bool GeraLogTransacoes
        {
            get
            {
                return this.geraLogTransacoes;
            }
            set
            {
                this.geraLogTransacoes = value;
            }
        }

        /// <summary>
        /// Newlines fed between copies; the setter keeps it at 1 or more.
        /// </summary>
        public int LinhasEntreComprovantes
        {
            get
            {
                return this.linhasEntreComprovantes;
            }
            set
            {
                if (value <= 0)
                {
                    throw new ArgumentException("Valor inválido para a propriedade", "LinhasEntreComprovantes");
                }
                this.linhasEntreComprovantes = value;
            }
        }

        /// <summary>
        /// Lines sent per print call; the setter keeps it at 1 or more.
        /// </summary>
        public int LinhasPorImpressao
        {
            get
            {
                return this.linhasPorImpressao;
            }
            set
            {
                if (value <= 0)
                {
                    throw new ArgumentException("Valor inválido para a propriedade", "LinhasPorImpressao");
                }
                this.linhasPorImpressao = value;
            }
        }

        /// <summary>
        /// Trailing backslashes are trimmed because Arquivo adds its own separator, so
        /// "C:\tef_dial\resp\" is stored as "C:\tef_dial\resp".
        /// </summary>
        public string PathResposta
        {
            get
            {
                return this.pathResposta;
            }
            set
            {
                if ((value == null) || (value.Length == 0))
                {
                    throw new ArgumentException("Valor inválido para a propriedade", "PathResposta");
                }
                this.pathResposta = value.TrimEnd(new char[] { '\\' });
            }
        }

        /// <summary>
        /// Trimmed the same way as PathResposta before Arquivo adds a separator.
        /// </summary>
        public string PathSolicitacao
        {
            get
            {
                return this.pathSolicitacao;
            }
            set
            {
                if ((value == null) || (value.Length == 0))
                {
                    throw new ArgumentException("Valor inválido para a propriedade", "PathSolicitacao");
                }
                this.pathSolicitacao = value.TrimEnd(new char[] { '\\' });
            }
        }

        /// <summary>
        /// Not persisted, so a restored instance needs it set before Imprimir is called.
        /// </summary>
        internal ImpressoraFiscal Printer
        {
            get
            {
                return this.printer;
            }
            set
            {
                this.printer = value;
            }
        }

        /// <summary>
        /// Seconds paused between copies when no partial cut is made.
        /// </summary>
        public int TimeoutEntreComprovantes
        {
            get
            {
                return this.timeoutEntreComprovantes;
            }
            set
            {
                if (value <= 0)
                {
                    throw new ArgumentException("Valor inválido para a propriedade", "TimeoutEntreComprovantes");
                }
                this.timeoutEntreComprovantes = value;
            }
        }

        /// <summary>
        /// Copied to OperacaoNaoFiscal.TimeOutGerencial before each management report; zero is
        /// allowed here, unlike for the spacing and copy settings.
        /// </summary>
        public int TimeoutGerencial
        {
            get
            {
                return this.timeoutGerencial;
            }
            set
            {
                if (value < 0)
                {
                    throw new ArgumentException("Valor inválido para a propriedade", "TimeoutGerencial");
                }
                this.timeoutGerencial = value;
            }
        }

        /// <summary>
        /// Whole seconds that EnviarArquivoSolicitacao waits for the status file; zero still lets
        /// polling run until a full second has passed.
        /// </summary>
        public int TimeoutResposta
        {
            get
            {
                return this.timeoutResposta;
            }
            set
            {
                if (value < 0)
                {
                    throw new ArgumentException("Valor inválido para a propriedade", "TimeoutResposta");
                }
                this.timeoutResposta = value;
            }
        }

        /// <summary>
        /// Read-only: AguardarResposta sets it, and ConfirmarTransacao and NaoConfirmarTransacao
        /// clear it.
        /// </summary>
        public bool TransacaoNaoConfirmada
        {
            get
            {
                return this.transacaoNaoConfirmada;
            }
        }

        /// <summary>
        /// Hands out a clone instead of the internal collection.
        /// </summary>
        public Transacoes Transacoes
        {
            get
            {
                return (Transacoes)this.transacoesAprovadas.Clone();
            }
        }

        /// <summary>
        /// Number of receipt copies that Imprimir prints per transaction.
        /// </summary>
        public int Vias
        {
            get
            {
                return this.vias;
            }
            set
            {
                if (value <= 0)
                {
                    throw new ArgumentException("Valor inválido para a propriedade", "Vias");
                }
                this.vias = value;
            }
        }
    }
}
