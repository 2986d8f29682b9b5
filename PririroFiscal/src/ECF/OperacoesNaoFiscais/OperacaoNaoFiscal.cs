/*
 * Runs the non-fiscal operations of a fiscal printer: managerial and linked reports, cash
 * withdrawals and supplies, authentication, and payment or linked-receipt reversals. Each
 * operation checks its inputs, builds a Comando from a command code and fixed-width, space- or
 * zero-padded text fields, and sends it through the shared ComunicacaoFiscal. Many branches depend
 * on comunicacao.ConvenioNovo and on the printer model. Whether a report is open comes either from
 * the printer's extended status or, on models and firmware chosen by ControleStatusManual, from
 * timestamps saved in the printer's XML store under "Informacoes" and checked for expiry. The
 * non-fiscal receipt is loaded on first use from a binary file, and a binder limits which types
 * that file may contain.
 */
using System;
using System.IO;
using System.Reflection;
using System.Runtime.Serialization;
using Pririro.Fiscal.ECF.CupomFiscal;
using Pririro.Fiscal.ECF.OperacoesNaoFiscais;

using System.Runtime.Serialization.Formatters.Binary;

namespace Pririro.Fiscal.ECF.OperacoesNaoFiscais
{
    /// <summary>
    /// Controla as operações não fiscais como Sangria, Suprimento e Gerenciais
    /// </summary>
    public sealed class OperacaoNaoFiscal
    {
        /// <summary>
        /// Key under "Informacoes" in the printer's XML store for the managerial-report timestamp.
        /// The constructor reads it back, SaveTimeStamp writes it, and FecharStatusRelatorio and
        /// VerificarTimeStamp reset it to "0".
        /// </summary>
        private const string TIMESTAMP_LABEL_GERENCIAL = "GerencialTimeStamp";
        /// <summary>
        /// Key for the linked-report timestamp, handled the same way as the managerial key.
        /// </summary>
        private const string TIMESTAMP_LABEL_VINCULADO = "VinculadoTimeStamp";
        /// <summary>
        /// Default error origin for commands sent here. Some methods pass a different origin
        /// explicitly.
        /// </summary>
        private const PririroException.OrigemException tipoErro = PririroException.OrigemException.ImpressoraFiscal_Operacoes_nao_fiscais_BT3000;

        /// <summary>
        /// Used as Comando.TimeOut only by AbrirGerencial() when ConvenioNovo is false. The public
        /// TimeOutGerencial property changes it without any range check.
        /// </summary>
        private int timeOutGerencial = 20;
        private ComunicacaoFiscal comunicacao;
        /// <summary>
        /// Static, so it is shared by every instance. After one instance loads or creates it, later
        /// instances reuse the same object, still bound to the comunicacao and printer it was given
        /// first.
        /// </summary>
        private static CupomNaoFiscal cupom;
        /// <summary>
        /// Printer time in whole seconds, minus two, taken when a managerial report was opened
        /// under manual status control. Zero means no managerial report is being tracked.
        /// </summary>
        private long gerencialStamp;
        private ImpressoraFiscal printer;
        private Relatorio relatorio;
        /// <summary>
        /// Flag set describing the open report. Open methods set it, FecharStatusRelatorio clears
        /// it, and the Status getter or VerificarTimeStamp recomputes it.
        /// </summary>
        internal StatusNaoFiscal status;
        /// <summary>
        /// Becomes true once ControleStatusManual has decided the mode, so the printer is queried
        /// only until a decision is cached.
        /// </summary>
        private bool statusCheck;
        /// <summary>
        /// Created lazily by Status. It holds no copy of the flags and reads the owner's status
        /// field on every access.
        /// </summary>
        private EstadoNaoFiscal statusClass;
        /// <summary>
        /// Cached result of ControleStatusManual. True means open reports are tracked by timestamps
        /// instead of the printer's extended status.
        /// </summary>
        private bool statusManual;
        private Validacao valida;
        private long vinculadoStamp;

        /// <summary>
        /// Enumera os estados do cupom não fiscal.
        /// </summary>
        [Flags]
        public enum StatusNaoFiscal
        {
            /// <summary>
            /// Nenhum relatório aberto.
            /// </summary>
            Nenhum = 0,
            /// <summary>
            /// Os relatórios foram encerrados (nenhum aberto).
            /// </summary>
            Encerrado = Nenhum,
            /// <summary>
            /// O relatório gerencial está aberto.
            /// </summary>
            GerencialAberto = 2,
            /// <summary>
            /// O relatório vinculado está aberto.
            /// </summary>
            VinculadoAberto = 1
        }

        /// <summary>
        /// Classe que encapsula o status das informações não fiscais.
        /// </summary>
        public class EstadoNaoFiscal
        {
            /// <summary>
            /// The private constructor prevents creating a status object without an owning
            /// OperacaoNaoFiscal.
            /// </summary>
            private EstadoNaoFiscal()
            {
            }

            /// <summary>
            /// Binds to the owner so that later changes to its status field show through the
            /// properties.
            /// </summary>
            internal EstadoNaoFiscal( OperacaoNaoFiscal opNaoFiscal )
            {
                this.opNaoFiscal = opNaoFiscal;
            }
            
            /// <summary>
            /// Indica se o relatório gerencial está aberto.
            /// </summary>
            public bool GerencialAberto
            {
                get
                {
                    // A non-zero bitwise AND means the flag is set, even when VinculadoAberto is
                    // also set.
                    return ( ( opNaoFiscal.status & StatusNaoFiscal.GerencialAberto ) == 0 ) ? false : true;
                }
            }

            /// <summary>
            /// Indica se o relatório vinculado está aberto.
            /// </summary>
            public bool VinculadoAberto
            {
                get
                {
                    // Tests bit 1 independently of the managerial bit.
                    return ( ( opNaoFiscal.status & StatusNaoFiscal.VinculadoAberto ) == 0 ) ? false : true;
                }
            }

            /// <summary>
            /// Back-reference read by both properties. It is never null when built through the
            /// internal constructor.
            /// </summary>
            private OperacaoNaoFiscal opNaoFiscal;
        }

        /// <summary>
        /// Limits which types BinaryFormatter may create while reading the saved non-fiscal receipt
        /// in the Cupom getter.
        /// </summary>
        private sealed class CupomSerializationBinder : SerializationBinder
        {
            /// <summary>
            /// Matches the assembly by simple name only, so version and culture are ignored. Only
            /// the assembly holding CupomNaoFiscal and the core library defining object are
            /// accepted. Any other name throws SerializationException before a type is loaded.
            /// </summary>
            public override Type BindToType( string assemblyName, string typeName )
            {
                string nome = new AssemblyName( assemblyName ).Name;
                Assembly assembly = null;

                if ( nome == typeof( CupomNaoFiscal ).Assembly.GetName().Name )
                    assembly = typeof( CupomNaoFiscal ).Assembly;
                else if ( nome == typeof( object ).Assembly.GetName().Name )
                    assembly = typeof( object ).Assembly;

                if ( assembly == null )
                    throw new SerializationException( "Tipo não permitido: " + typeName );

                // The second argument makes GetType throw if the name is absent from the chosen
                // assembly, instead of returning null.
                Type tipo = assembly.GetType( typeName, true );

                // A type from an accepted assembly must still pass TipoPermitido. For example, a
                // delegate type from the core library is rejected here.
                if ( !TipoPermitido( tipo ) )
                    throw new SerializationException( "Tipo não permitido: " + typeName );

                return tipo;
            }

            /// <summary>
            /// Checks recursively. Arrays are judged by their element type, delegates are refused,
            /// and every generic argument must pass. Example: List&lt;int&gt; passes its argument
            /// int, comes from the core library, is neither primitive nor Nullable, and is accepted
            /// because its namespace is System.Collections.Generic.
            /// </summary>
            private static bool TipoPermitido( Type tipo )
            {
                if ( tipo.IsArray )
                    return TipoPermitido( tipo.GetElementType() );

                if ( typeof( Delegate ).IsAssignableFrom( tipo ) )
                    return false;

                if ( tipo.IsGenericType )
                {
                    foreach ( Type argumento in tipo.GetGenericArguments() )
                    {
                        if ( !TipoPermitido( argumento ) )
                            return false;
                    }
                }

                // Every type from this library's own assembly is accepted, whatever its namespace,
                // once its generic arguments have passed.
                if ( tipo.Assembly == typeof( CupomNaoFiscal ).Assembly )
                    return true;

                // Types outside the two accepted assemblies are refused even when reached through
                // an array or generic argument.
                if ( tipo.Assembly != typeof( object ).Assembly )
                    return false;

                if ( tipo.IsPrimitive || tipo.IsEnum || tipo == typeof( string ) || tipo == typeof( decimal ) ||
                    tipo == typeof( DateTime ) || tipo == typeof( TimeSpan ) || tipo == typeof( Guid ) )
                    return true;

                // Nullable<T> is accepted here because T has already passed the generic-argument
                // loop above.
                if ( tipo.IsGenericType && tipo.GetGenericTypeDefinition() == typeof( Nullable<> ) )
                    return true;

                // Any remaining core-library type is accepted only when its namespace is exactly
                // one of the two collection namespaces. Sub-namespaces do not match.
                return tipo.Namespace == "System.Collections" || tipo.Namespace == "System.Collections.Generic";
            }
        }

        /// <summary>
        /// Restores the timestamps saved before a restart. A missing field, an unconvertible value
        /// or any other read failure leaves the stamp at 0, meaning no report is tracked.
        /// </summary>
        internal OperacaoNaoFiscal( ComunicacaoFiscal comunicacao, ImpressoraFiscal printer )
        {
            this.comunicacao = comunicacao;
            this.printer = printer;
            try
            {
                this.gerencialStamp = System.Convert.ToInt64( printer.ReadXmlField( "Informacoes", TIMESTAMP_LABEL_GERENCIAL ) );
            }
            catch
            {
                this.gerencialStamp = 0;
            }
            try
            {
                this.vinculadoStamp = System.Convert.ToInt64( printer.ReadXmlField( "Informacoes", TIMESTAMP_LABEL_VINCULADO ) );
            }
            catch
            {
                this.vinculadoStamp = 0;
            }

            valida = new Validacao();
        }

        /// <summary>
        /// Prints an X reading first. The supply follows only for a positive value, so zero or a
        /// negative amount just prints the reading instead of reaching ExecutarSuprimento's
        /// rejection.
        /// </summary>
        internal void IniciarMovimentoDia( decimal valor )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "IniciarMovimentoDia", valor );

            printer.RelatoriosFiscais.ImprimirLeituraX();
            if ( valor > 0 )
            {
                // Goes through printer.OperacaoNaoFiscal rather than this instance. The call
                // reaches the same method only when that property returns this object.
                printer.OperacaoNaoFiscal.ExecutarSuprimento( valor );
            }
        }

        /// <summary>
        /// Same sequence as the overload above, passing the payment form on to the supply command.
        /// </summary>
        internal void IniciarMovimentoDia( decimal valor, string formaPagamento )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "IniciarMovimentoDia", valor, formaPagamento );

            printer.RelatoriosFiscais.ImprimirLeituraX();
            if ( valor > 0 )
            {
                printer.OperacaoNaoFiscal.ExecutarSuprimento( valor, formaPagamento );
            }
        }

        /// <summary>
        /// Obtém o cupom não fiscal.
        /// </summary>
        public CupomNaoFiscal Cupom
        {
            // Loads the receipt only once, from "cupomNaoFiscal.bin" relative to the current
            // directory, with the restricting binder. If anything fails (file missing, type
            // refused, wrong cast, or an error while reattaching), the stream is closed and a new
            // empty CupomNaoFiscal is created instead.
            get
            {
                if ( cupom == null )
                {
                    Stream streamCupom = null;
                    try
                    {
                        IFormatter formatter = new BinaryFormatter();
                        formatter.Binder = new CupomSerializationBinder();
                        streamCupom = new FileStream( "cupomNaoFiscal.bin", FileMode.Open, FileAccess.Read, FileShare.Read );
                        cupom = (CupomNaoFiscal)formatter.Deserialize( streamCupom );
                        streamCupom.Close();

                        // The deserialized object is reattached to the live communication and
                        // printer objects of this instance.
                        cupom.Comunicacao = comunicacao;
                        cupom.Printer = printer;
                    }
                    catch
                    {
                        if ( streamCupom != null )
                        {
                            try
                            {
                                // Closing again after a successful Close is harmless, and any
                                // error from it is swallowed so that the fallback below still
                                // runs.
                                streamCupom.Close();
                            }
                            catch
                            {
                            }
                        }

                        // Replaces even an object that was deserialized but failed during
                        // reattachment.
                        cupom = new CupomNaoFiscal( comunicacao, printer );
                    }
                }

                ImpressoraFiscal.Logger.LogProperty( this, "Cupom", cupom, null );

                return cupom;
            }
        }

        /// <summary>
        /// Objeto que controla o relatório vinculado da impressora.
        /// </summary>
        public Relatorio Relatorio
        {
            get
            {
                // Defaults to a linked report when none has been opened yet. The AbrirGerencial
                // and AbrirVinculado methods replace this field with a new report.
                if ( relatorio == null )
                {
                    relatorio = new Relatorio( comunicacao, Relatorio.TipoRelatorio.vinculado, this );
                }

                ImpressoraFiscal.Logger.LogProperty( this, "Relatorio", relatorio, null );

                return relatorio;
            }
        }

        /// <summary>
        /// Status do cupom não fiscal.
        /// </summary>
        public EstadoNaoFiscal Status
        {
            // In manual mode, status comes only from the saved timestamps, with no printer query.
            // Otherwise the extended status word is read and bit 0x0004 maps to GerencialAberto,
            // bit 0x0002 to VinculadoAberto. Example: a word of 0x0006 sets both flags.
            get
            {
                ImpressoraFiscal.Logger.LogProperty( this, "Status", status, null );

                ImpressoraFiscal.Logger.SkipClosing = true;

                if ( statusClass == null )
                {
                    statusClass = new EstadoNaoFiscal( this );
                }

                if ( ControleStatusManual() == true )
                {
                    VerificarTimeStamp();

                    return statusClass;
                }

                short st = printer.Informacao.StatusExtendido;
                // Clearing first ensures flags from an earlier read do not survive when the
                // printer no longer reports them.
                status = 0;
                if ( ( st & 0x0004 ) != 0 )
                {
                    status |= StatusNaoFiscal.GerencialAberto;
                }
                if ( ( st & 0x0002 ) != 0 )
                {
                    status |= StatusNaoFiscal.VinculadoAberto;
                }

                // When the printer reports bit 0x0001 but the local receipt is not open, the local
                // receipt is reset and marked open to match the printer. Reading Cupom here can
                // trigger the file load.
                if ( ( st & 0x0001 ) != 0 && !Cupom.Status.Aberto )
                {
                    Cupom.Reset();
                    Cupom.statusCupom = CupomNaoFiscal.StatusCupom.Aberto;
                }

                return statusClass;
            }
        }

        /// <summary>
        /// Define a quantidade máxima de tentativas de envio de relatório gerencial.
        /// </summary>
        public int TimeOutGerencial
        {
            get
            {
                return timeOutGerencial;
            }
            set
            {
                timeOutGerencial = value;
            }
        }

        /// <summary>
        /// Força a equipamento de automação a emitir um Relatório Gerencial de verificação em uma impressora fiscal.
        /// </summary>
        /// <returns>Objeto que controla o relatório gerencial aberto.</returns>
        public Relatorio AbrirGerencial()
        {
            ImpressoraFiscal.Logger.LogMethod( this, "AbrirGerencial" );

            // If Envia throws, the timer, report and status below are left unchanged, because none
            // of those lines run.
            Comando comando = new Comando( 0x14 );
            comando.Origem = tipoErro;

            // The timeout is applied only under the old convention. Under ConvenioNovo the command
            // keeps its own default.
            if ( !comunicacao.ConvenioNovo )
            {
                comando.TimeOut = TimeOutGerencial;
            }

            comunicacao.Envia( comando );
            // Saves a timestamp only in manual mode, and only after the printer has accepted the
            // command.
            StartRelatorioTimer( true );

            relatorio = new Relatorio( comunicacao, Relatorio.TipoRelatorio.gerencial, this );
            // Assignment, not OR, so any linked-report flag is dropped.
            status = StatusNaoFiscal.GerencialAberto;

            return relatorio;
        }

        /// <summary>
        /// Força a equipamento de automação a emitir um Relatório Gerencial identificado em uma impressora fiscal.
        /// </summary>
        /// <param name="codigoRelatorio">Código do relatório.</param>
        /// <returns>Objeto que controla o relatório gerencial aberto.</returns>
        public Relatorio AbrirGerencial( int codigoRelatorio )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "AbrirGerencial" );

            // Codes must lie within 1 to 30 according to valida.Indice. Failing that raises
            // ImpressoraSemRecursoFiscal rather than parametroInvalido.
            if ( !valida.Indice( codigoRelatorio, 1, 30 ) )
                throw new FiscalException( tipoErro, PririroException.CodigoErro.ImpressoraSemRecursoFiscal );

            // Without ConvenioNovo the code is checked but then ignored, and a plain managerial
            // report is opened.
            if ( !comunicacao.ConvenioNovo )
                return AbrirGerencial();

            // The code is sent as two zero-padded digits, for example 7 becomes "07".
            Comando comando = new Comando( 0x53, codigoRelatorio.ToString().PadLeft( 2, '0' ) );
            comando.Origem = tipoErro;
            comunicacao.Envia( comando );
            StartRelatorioTimer( true );

            relatorio = new Relatorio( comunicacao, Relatorio.TipoRelatorio.gerencial, this );
            status = StatusNaoFiscal.GerencialAberto;

            return relatorio;
        }

        /// <summary>
        /// Força a equipamento de automação a emitir um Relatório Gerencial em uma impressora fiscal já com o texto.
        /// </summary>
        /// <param name="texto">Texto do Relatório Gerencial.</param>
        /// <returns>Objeto que controla o relatório gerencial aberto.</returns>
        public Relatorio AbrirGerencial( string texto )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "AbrirGerencial", texto );

            // Opens the report before printing. If Imprimir throws, the report stays open, with
            // status already set to GerencialAberto.
            relatorio = AbrirGerencial();

            relatorio.Imprimir( texto );

            return relatorio;
        }

        /// <summary>
        /// Abre um comprovante vinculado em uma impressora fiscal.
        /// </summary>
        /// <returns>Objeto que controla o relatório vinculado aberto.</returns>
        public Relatorio AbrirVinculado()
        {
            ImpressoraFiscal.Logger.LogMethod( this, "AbrirVinculado" );

            // A null form makes AbrirVinculadoGeral hand off to printer.Cupom.AbrirVinculado,
            // skipping the timer, payment and status handling in this class.
            return AbrirVinculadoGeral( null, -1, null, null );
        }

        /// <summary>
        /// Abre um comprovante vinculado à forma de pagamento informada.
        /// </summary>
        /// <param name="forma">Descrição da forma de pagamento utilizada.</param>
        /// <returns>Objeto que controla o relatório vinculado aberto.</returns>
        public Relatorio AbrirVinculado( string forma )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "AbrirVinculado", forma );

            return AbrirVinculadoGeral( forma, -1, null, null );
        }

        /// <summary>
        /// Versão do método com vínculo com especificação.
        /// </summary>
        /// <param name="forma">Descrição da forma de pagamento utilizada.</param>
        /// <param name="valor">Valor a ser estornado.</param>
        /// <param name="numeroCupom">Número do cupom no qual foi utilizado o vínculo.</param>
        /// <returns>Objeto que controla o relatório vinculado aberto.</returns>
        public Relatorio AbrirVinculado( string forma, decimal valor, int numeroCupom )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "AbrirVinculado", forma, valor, numeroCupom );

            // A negative number keeps its minus sign here and is later refused by the non-digit
            // check, but only under ConvenioNovo.
            return AbrirVinculadoGeral( forma, valor, numeroCupom.ToString(), null );
        }

        /// <summary>
        /// Versão do método para complementar o estorno posterior com cliente.
        /// </summary>
        /// <param name="forma">Descrição da forma de pagamento utilizada.</param>
        /// <param name="valor">Valor a ser estornado.</param>
        /// <param name="numeroCupom">Número do cupom no qual foi utilizado o vínculo.</param>
        /// <param name="cliente">Objeto cliente.</param>
        /// <returns>Objeto que controla o relatório vinculado aberto.</returns>
        public Relatorio AbrirVinculado( string forma, decimal valor, string numeroCupom, Cliente cliente )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "AbrirVinculado", forma, valor, numeroCupom, cliente );

            return AbrirVinculadoGeral( forma, valor, numeroCupom, cliente );
        }

        /// <summary>
        /// Shared by the AbrirVinculado overloads. A valor of -1 means no value or receipt number
        /// was given, so a real -1 is treated the same way. The form must be 1 to 16 characters and
        /// not exactly "Dinheiro" (ordinal, case-sensitive), then it is padded to 16.
        /// </summary>
        private Relatorio AbrirVinculadoGeral( string forma, decimal valor, string numeroCupom, Cliente cliente )
        {
            if ( forma == null )
                return printer.Cupom.AbrirVinculado();

            if ( forma.Length == 0 || forma.Length > 16 || forma == "Dinheiro" )
                throw new ParametroInvalidoException( PririroException.OrigemException.ImpressoraFiscal_Operacoes_nao_fiscais, PririroException.CodigoErro.parametroInvalido );

            Comando comando;
            // The unpadded form is kept so the payment lookup below compares against the caller's
            // text, not the padded one.
            string formaAux = forma;

            forma = forma.PadRight( 16, ' ' );

            if ( !comunicacao.ConvenioNovo )
            {
                // The old convention sends only the padded form, ignoring valor, numeroCupom and
                // cliente.
                comando = new Comando( 0x42, forma );
            }
            else
            {
                string parametros = forma;

                if ( valor != -1 )
                {
                    // numeroCupom must be non-null once valor is given, and at most 6 digits long.
                    if ( numeroCupom.Length > 6 )
                        throw new ParametroInvalidoException( PririroException.OrigemException.ImpressoraFiscal_Operacoes_nao_fiscais, PririroException.CodigoErro.parametroInvalido );

                    if ( Validacao.IsMatch( numeroCupom, "[^0-9]" ) )
                        throw new ParametroInvalidoException( PririroException.OrigemException.ImpressoraFiscal_Operacoes_nao_fiscais, PririroException.CodigoErro.parametroInvalido );

                    // Example: form "Cartao", numero "123" gives "Cartao" plus 10 spaces, then
                    // FormataValor(valor), then "000123".
                    parametros += valida.FormataValor( valor ) + numeroCupom.PadLeft( 6, '0' );

                    if ( cliente != null )
                    {
                        // Client fields are padded to 29, 30 and 80 characters but not cut, so
                        // longer values make the command longer. They are sent only when valor is
                        // given.
                        parametros += cliente.CpfCgc.PadRight( 29 ) + cliente.Nome.PadRight( 30 ) + cliente.Endereco.PadRight( 80 );
                    }
                }

                comando = new Comando( 0x42, parametros );
            }

            comando.Origem = PririroException.OrigemException.ImpressoraFiscal_Operacoes_nao_fiscais;

            comunicacao.Envia( comando );
            StartRelatorioTimer( false );

            relatorio = new Relatorio( comunicacao, Relatorio.TipoRelatorio.vinculado, this );

            // Uses one allowance from the first payment whose description equals the form and
            // still has allowances left. Later matches are untouched, and if nothing matches,
            // nothing changes.
            foreach ( PagamentoEfetuado pg in printer.Cupom.pagamentos )
            {
                if ( pg.Descricao.CompareTo( formaAux ) == 0 )
                {
                    if ( pg.vinculadosPermitidos > 0 )
                    {
                        pg.vinculadosPermitidos -= 1;
                        break;
                    }
                }
            }

            // Replaces any managerial flag that was set.
            status = StatusNaoFiscal.VinculadoAberto;

            return relatorio;
        }

        /// <summary>
        /// Autentica um documento em uma impressora fiscal.
        /// </summary>
        public void Autenticar()
        {
            ImpressoraFiscal.Logger.LogMethod( this, "Autenticar" );
            // The BP650 model is refused before any command is sent.
            if ( comunicacao.ModeloImpressora == ModeloImpressora.BP650 )
                throw new FiscalException( PririroException.OrigemException.ImpressoraFiscal_Operacoes_nao_fiscais_BT3000, PririroException.CodigoErro.ImpressoraSemRecursoFiscal );

            Comando comando = new Comando( 0x10 );
            comando.Origem = PririroException.OrigemException.ImpressoraFiscal_Operacoes_nao_fiscais_BT3000;
            comunicacao.Envia( comando );
        }

        /// <summary>
        /// Autentica um documento em uma impressora fiscal.
        /// </summary>
        /// <param name="linhas">Definição do número de linhas de assinatura + ação.</param>
        /// <param name="mensagem">Mensagem de ação.</param>
        public void Autenticar( int linhas, string mensagem )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "Autenticar", linhas, mensagem );

            // Models other than SP300S, MP3000S and BP35 ignore linhas and mensagem and use the
            // plain Autenticar, which still refuses BP650.
            if ( comunicacao.ModeloImpressora != ModeloImpressora.SP300S &&
                comunicacao.ModeloImpressora != ModeloImpressora.MP3000S &&
                comunicacao.ModeloImpressora != ModeloImpressora.BP35 )
            {
                Autenticar();
                return;
            }

            // Accepts 1 to 99 lines and a message of 1 to 48 characters. A null message throws
            // from reading Length.
            if ( linhas < 1 || linhas > 99 || mensagem.Length == 0 || mensagem.Length > 48 )
            {
                throw new ParametroInvalidoException( tipoErro, PririroException.CodigoErro.parametroInvalido );
            }

            // Example: 3 lines with "OK" gives "03" followed by "OK" and 46 spaces, 50 characters
            // in total.
            string parametros = linhas.ToString().PadLeft( 2, '0' ) + mensagem.PadRight( 48, ' ' );

            Comando comando = new Comando( 0x10, parametros );
            comando.Origem = tipoErro;
            comunicacao.Envia( comando );
        }

        /// <summary>
        /// Decides once per instance whether report status must be tracked by timestamps, then
        /// returns the cached result. A FiscalException with code 218 while reading the model
        /// counts as manual mode. Any other code is rethrown without caching, so the next call asks
        /// again.
        /// </summary>
        internal bool ControleStatusManual()
        {
            if ( statusCheck == false )
            {
                ModeloImpressora modImp;

                try
                {
                    modImp = printer.Informacao.ModeloImpressora;
                }
                catch ( FiscalException fEx )
                {
                    if ( (int)fEx.Codigo != 218 )
                    {
                        throw;
                    }

                    statusCheck = true;
                    statusManual = true;

                    return statusManual;
                }

                // SP300 and MP3000 are always manual. The S models and the BP models depend on
                // firmware. Any other model uses the printer's extended status.
                switch ( modImp )
                {
                    case ModeloImpressora.SP300:
                    case ModeloImpressora.MP3000:
                        statusCheck = true;
                        statusManual = true;
                        break;
                    case ModeloImpressora.SP300S:
                    case ModeloImpressora.MP3000S:
                        // A firmware value of 10101 or below means manual mode, 10102 or above
                        // means automatic. A value Convert.ToInt32 cannot parse throws before
                        // statusCheck is set, so the decision is retried later.
                        if ( System.Convert.ToInt32( printer.Informacao.VersaoFirmware ) <= 10101 )
                        {
                            statusCheck = true;
                            statusManual = true;
                        }
                        else
                        {
                            statusCheck = true;
                            statusManual = false;
                        }
                        break;
                    case ModeloImpressora.BP650:
                    case ModeloImpressora.BP35:
                        // The BP models use a lower threshold: 10001 or below is manual.
                        if ( System.Convert.ToInt32( printer.Informacao.VersaoFirmware ) <= 10001 )
                        {
                            statusCheck = true;
                            statusManual = true;
                        }
                        else
                        {
                            statusCheck = true;
                            statusManual = false;
                        }
                        break;
                    default:
                        statusCheck = true;
                        statusManual = false;
                        break;
                }
            }

            return statusManual;
        }

        /// <summary>
        /// Clears the status and both stamps. The XML store is written only for a stamp that was
        /// non-zero, which avoids writes when nothing is tracked.
        /// </summary>
        internal void FecharStatusRelatorio()
        {
            status = 0;
            if ( gerencialStamp != 0L )
            {
                printer.WriteXmlField( "Informacoes", TIMESTAMP_LABEL_GERENCIAL, "0" );
                gerencialStamp = 0L;
            }

            if ( vinculadoStamp != 0L )
            {
                printer.WriteXmlField( "Informacoes", TIMESTAMP_LABEL_VINCULADO, "0" );
                vinculadoStamp = 0L;
            }
        }

        private long GetPrinterTimeAsStamp()
        {
            // ToFileTime gives 100-nanosecond ticks, and dividing by 10,000,000 turns them into
            // whole seconds. Only differences between such values matter here.
            return printer.Informacao.DataHoraAtual.ToFileTime() / 10000000L;
        }

        private void SaveTimeStamp( bool gerencial )
        {
            // Uses the printer's clock, not the host's, so VerificarTimeStamp compares times from
            // the same source.
            long printerTimeStamp = GetPrinterTimeAsStamp();

            // Subtrair 2 segundos
            printerTimeStamp -= 2L;

            string identificador = null;

            // Only the stamp for the report type being opened changes. The other one keeps its
            // value.
            if ( gerencial )
            {
                identificador = TIMESTAMP_LABEL_GERENCIAL;
                this.gerencialStamp = printerTimeStamp;
            }
            else
            {
                identificador = TIMESTAMP_LABEL_VINCULADO;
                this.vinculadoStamp = printerTimeStamp;
            }

            // Also saved to the XML store so the constructor can restore it after a restart.
            printer.WriteXmlField( "Informacoes", identificador, printerTimeStamp.ToString() );
        }

        private void StartRelatorioTimer( bool gerencial )
        {
            // Outside manual mode the printer reports open reports itself, so no stamp is
            // recorded.
            if ( this.ControleStatusManual() )
            {
                SaveTimeStamp( gerencial );
            }
        }

        /// <summary>
        /// Works only when a stamp is set. The managerial stamp takes priority, so a linked stamp
        /// is checked only when no managerial one exists. When the time runs out, both stamps are
        /// zeroed in memory, but only the checked label is written as "0" to the XML store.
        /// </summary>
        private void VerificarTimeStamp()
        {
            if ( gerencialStamp != 0L || vinculadoStamp != 0L )
            {
                long printerTimeStamp = GetPrinterTimeAsStamp();
                // Default limit of 120 seconds. Only the managerial branch raises it to 600
                // seconds, and only under the old convention.
                long TIME_OUT = 2L * 60L;
                if ( gerencialStamp != 0L )
                {
                    if ( !comunicacao.ConvenioNovo )
                    {
                        TIME_OUT = 10L * 60L;
                    }

                    // Example under ConvenioNovo: a stamp of 1000 is still open at 1119 and
                    // expires at 1120.
                    if ( printerTimeStamp >= gerencialStamp + TIME_OUT )
                    {
                        gerencialStamp = 0L;
                        vinculadoStamp = 0L;
                        printer.WriteXmlField( "Informacoes", TIMESTAMP_LABEL_GERENCIAL, "0" );
                        status = 0;
                    }
                    else
                    {
                        status = StatusNaoFiscal.GerencialAberto;
                    }
                }
                else if ( printerTimeStamp >= vinculadoStamp + TIME_OUT )
                {
                    gerencialStamp = 0L;
                    vinculadoStamp = 0L;
                    printer.WriteXmlField( "Informacoes", TIMESTAMP_LABEL_VINCULADO, "0" );
                    status = 0;

                }
                else
                {
                    status = StatusNaoFiscal.VinculadoAberto;
                }
            }
        }

        /// <summary>
        /// Estorno genérico de formas de pagamento de um equipamento de automação para uma impressora fiscal.
        /// </summary>
        /// <param name="formaOrigem">Descrição da forma de pagamento utilizada para o estorno.</param>
        /// <param name="formaDestino">Descrição da forma de pagamento que foi utilizada para o vínculo.</param>
        /// <param name="valor">Valor estornado.</param>
        public void EstornarPagamento( string formaOrigem, string formaDestino, decimal valor )
        {
            // Needs ConvenioNovo. Both forms must be 1 to 16 characters. The value is not
            // range-checked here and goes to FormataValor unchanged.
            ImpressoraFiscal.Logger.LogMethod( this, "EstornarPagamento", formaOrigem, formaDestino, valor );

            if ( !comunicacao.ConvenioNovo )
            {
                throw new FiscalException( tipoErro, PririroException.CodigoErro.ImpressoraSemRecursoFiscal );
            }

            if ( formaOrigem.Length == 0 || formaDestino.Length == 0 ||
                    formaOrigem.Length > 16 || formaDestino.Length > 16 )
                throw new ParametroInvalidoException( tipoErro, PririroException.CodigoErro.parametroInvalido );

            // The layout is the origin form padded to 16, then the destination form padded to 16,
            // then the formatted value.
            string parametros = formaOrigem.PadRight( 16, ' ' ) +
                formaDestino.PadRight( 16, ' ' ) +
                valida.FormataValor( valor );

            Comando comando = new Comando( 0x4a, parametros );
            comando.Origem = tipoErro;
            comunicacao.Envia( comando );
        }

        /// <summary>
        /// Estorna o comprovante vinculado.
        /// </summary>
        public void EstornarVinculado()
        {
            ImpressoraFiscal.Logger.LogMethod( this, "EstornarVinculado" );

            // A null client makes the other overload send an empty parameter string.
            EstornarVinculado( null );
        }

        /// <summary>
        /// Versão do método para estornar vinculado passando o cliente como parâmetro.
        /// </summary>
        /// <param name="cliente">Objeto cliente.</param>
        public void EstornarVinculado( Cliente cliente )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "EstornarVinculado", cliente );

            if ( !comunicacao.ConvenioNovo )
            {
                throw new FiscalException( tipoErro, PririroException.CodigoErro.ImpressoraSemRecursoFiscal );
            }

            string parametros = "";

            if ( cliente != null )
            {
                // Uses the client's formatted properties, unlike AbrirVinculadoGeral, which pads
                // the raw fields itself.
                parametros = 
                    cliente.CpfCgcFormatado +
                    cliente.NomeFormatado +
                    cliente.EnderecoFormatado;
            }

            Comando comando = new Comando( 0x66, parametros );
            comando.Origem = tipoErro;
            comunicacao.Envia( comando );
        }

        /// <summary>
        /// Versão do método para desvincular passando o cliente como parâmetro.
        /// </summary>
        /// <param name="nome">Nome do cliente que será associado ao vínculo que será estornado.</param>
        /// <param name="CPF">CPF ou CNPJ do cliente que será associado ao vínculo que será estornado.</param>
        /// <param name="endereco">Endereço do cliente que será associado ao vínculo que será estornado.</param>
        public void EstornarVinculado( string nome, string CPF, string endereco )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "EstornarVinculado", nome, CPF, endereco );

            // The Cliente constructor takes CPF, name and address in that order, not in this
            // method's parameter order.
            EstornarVinculado( new Cliente( CPF, nome, endereco ) );
        }

        /// <summary>
        /// Estorna o comprovante vinculado emitido anteriormente.
        /// </summary>
        /// <param name="FormaPagamento">Descrição da forma de pagamento que foi utilizada para o vínculo.</param>
        /// <param name="Valor">Valor estornado.</param>
        /// <param name="COOCupom">COO do cupom onde o vínculo foi efetuado.</param>
        /// <param name="COOCDC">COO do comprovante onde o vínculo foi efetuado.</param>
        public void EstornarVinculadoPosterior( string FormaPagamento, decimal Valor, int COOCupom, int COOCDC )
        {
            // This overload writes no log entry of its own. The five-argument overload logs the
            // call.
            EstornarVinculadoPosterior( FormaPagamento, Valor, COOCupom, COOCDC, null );
        }

        /// <summary>
        /// Versão do estorno vinculado posterior para incluir um cliente associado.
        /// </summary>
        /// <param name="cliente">Objeto cliente.</param>
        public void EstornarVinculadoPosterior( string FormaPagamento, decimal Valor, int COOCupom, int COOCDC, Cliente cliente )
        {
            // Builds a raw byte buffer: form 16, value 14, receipt COO 6 and CDC COO 6, 42 bytes
            // in all, or 181 bytes with the 29+30+80 client fields. Each field is copied at the
            // running offset contador, so each value is expected to fill exactly its slot.
            ImpressoraFiscal.Logger.LogMethod( this, "EstornarVinculadoPosterior" );

            byte[] paramAux;
            int contador = 0;

            if ( cliente != null )
                paramAux = new byte[16 + 14 + 6 + 6 + 29 + 30 + 80];
            else
                paramAux = new byte[16 + 14 + 6 + 6];

            // An empty form is accepted and sent as 16 spaces. Only longer forms are refused.
            if ( FormaPagamento.Length > 16 )
                throw new FiscalException( PririroException.OrigemException.ImpressoraFiscal_cupom_nao_fiscal_BT3000, PririroException.CodigoErro.parametroInvalido );

            if ( COOCupom < 0 )
                throw new FiscalException( PririroException.OrigemException.ImpressoraFiscal_cupom_nao_fiscal_BT3000, PririroException.CodigoErro.parametroInvalido );

            if ( COOCDC < 0 )
                throw new FiscalException( PririroException.OrigemException.ImpressoraFiscal_cupom_nao_fiscal_BT3000, PririroException.CodigoErro.parametroInvalido );

            if ( Valor <= 0 )
                throw new FiscalException( PririroException.OrigemException.ImpressoraFiscal_cupom_nao_fiscal_BT3000, PririroException.CodigoErro.parametroInvalido );

            // Parameter errors are reported before the ConvenioNovo check, so bad input fails the
            // same way under either convention.
            if ( !comunicacao.ConvenioNovo )
            {
                throw new FiscalException( PririroException.OrigemException.ImpressoraFiscal_cupom_nao_fiscal_BT3000, PririroException.CodigoErro.ImpressoraSemRecursoFiscal );
            }

            // Example: COOCDC 42 becomes "000042".
            string cooCDC = COOCDC.ToString().PadLeft( 6, '0' );
            string cooCupom = COOCupom.ToString().PadLeft( 6, '0' );

            Util.Conversoes.StringToArray( FormaPagamento.PadRight( 16, ' ' ) ).CopyTo( paramAux, contador );
            contador += 16;

            Util.Conversoes.StringToArray( valida.FormataValor( Valor ) ).CopyTo( paramAux, contador );
            contador += 14;

            Util.Conversoes.StringToArray( cooCupom ).CopyTo( paramAux, contador );
            contador += 6;

            Util.Conversoes.StringToArray( cooCDC ).CopyTo( paramAux, contador );
            contador += 6;

            if ( cliente != null )
            {
                // Client fields are padded but not cut. A longer value does not fit its slot in
                // the buffer, and CopyTo then throws an ArgumentException.
                Util.Conversoes.StringToArray( cliente.CpfCgc.PadRight( 29, ' ' ) ).CopyTo( paramAux, contador );
                contador += 29;

                Util.Conversoes.StringToArray( cliente.Nome.PadRight( 30, ' ' ) ).CopyTo( paramAux, contador );
                contador += 30;

                Util.Conversoes.StringToArray( cliente.Endereco.PadRight( 80, ' ' ) ).CopyTo( paramAux, contador );
                contador += 80;
            }

            byte comando = 0x4B;

            Comando com = new Comando( comando, paramAux );
            com.Origem = tipoErro;
            comunicacao.Envia( com );
        }

        /// <summary>
        /// Inicia uma sangria feita em uma impressora fiscal.
        /// </summary>
        /// <param name="valor">Valor da sangria.</param>
        public void ExecutarSangria( decimal valor )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "ExecutarSangria", valor );

            // Zero and negative amounts are refused before anything is sent.
            if ( valor <= 0 )
                throw new ParametroInvalidoException( tipoErro, PririroException.CodigoErro.parametroInvalido );

            string parametros = valida.FormataValor( valor );

            // The withdrawal uses the same command code as a supply. Only the "SA" prefix tells
            // them apart.
            Comando comando = new Comando( 0x19, "SA" + parametros.ToString() );
            comando.Origem = tipoErro;
            comunicacao.Envia( comando );

            // ToUpdate is reached only after Envia returns without an exception.
            printer.Informacao.ToUpdate();
        }

        /// <summary>
        /// Inicia um suprimento feito em uma impressora fiscal.
        /// </summary>
        /// <param name="valor">Valor do suprimento.</param>
        public void ExecutarSuprimento( decimal valor )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "ExecutarSuprimento", valor );

            if ( valor <= 0 )
                throw new ParametroInvalidoException( tipoErro, PririroException.CodigoErro.parametroInvalido );

            string parametros = valida.FormataValor( valor );

            // Same command and layout as the withdrawal, with the prefix "SU".
            Comando comando = new Comando( 0x19, "SU" + parametros.ToString() );
            comando.Origem = tipoErro;
            comunicacao.Envia( comando );

            printer.Informacao.ToUpdate();
        }

        /// <summary>
        /// Inicia um suprimento feito em uma impressora fiscal.
        /// </summary>
        /// <param name="valor">Valor do suprimento.</param>
        /// <param name="formaPagamento">Forma de pagamento.</param>
        public void ExecutarSuprimento( decimal valor, string formaPagamento )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "ExecutarSuprimento", valor, formaPagamento );

            // A null form throws from reading Length before the other checks run.
            if ( formaPagamento.Length == 0 || formaPagamento.Length > 16 ||
                valor <= 0 )
                throw new ParametroInvalidoException( tipoErro, PririroException.CodigoErro.parametroInvalido );

            string parametros = valida.FormataValor( valor );

            formaPagamento = formaPagamento.PadRight( 16, ' ' );

            // Layout: "SU", then the formatted value, then the form padded to 16.
            Comando comando = new Comando( 0x19, "SU" + parametros.ToString() + formaPagamento );
            comando.Origem = tipoErro;
            comunicacao.Envia( comando );

            printer.Informacao.ToUpdate();
        }

        /// <summary>
        /// Programa o caracter a ser utilizado para autenticar os documentos.
        /// </summary>
        /// <param name="caracterAutenticacao">Caracter a ser utilizado.</param>
        public void ProgramarCaracterAutenticacao( CaracterAutenticacao caracterAutenticacao )
        {
            ImpressoraFiscal.Logger.LogMethod( this, "ProgramarCaracterAutenticacao", caracterAutenticacao );

            // Only SP300 and MP3000 accept this setting. Every other model raises
            // ImpressoraSemRecursoFiscal.
            if ( comunicacao.ModeloImpressora != ModeloImpressora.SP300 &&
                comunicacao.ModeloImpressora != ModeloImpressora.MP3000 )
                throw new FiscalException( tipoErro, PririroException.CodigoErro.ImpressoraSemRecursoFiscal );

            Comando comando = new Comando( 0x40, caracterAutenticacao.GetComando() );
            comando.Origem = tipoErro;
            comunicacao.Envia( comando );
        }

        /// <summary>
        /// Imprime em uma impressora fiscal o último comprovante vinculado.
        /// </summary>
        public void ImprimirSegundaViaVinculado()
        {
            ImpressoraFiscal.Logger.LogMethod( this, "ImprimirSegundaViaVinculado" );

            // Available only under ConvenioNovo, like the two reprint commands that follow.
            if ( !comunicacao.ConvenioNovo )
            {
                throw new FiscalException( PririroException.OrigemException.ImpressoraFiscal_cupom_nao_fiscal_BT3000, PririroException.CodigoErro.ImpressoraSemRecursoFiscal );
            }

            Comando comando = new Comando( 0x5b );
            comando.Origem = tipoErro;
            comunicacao.Envia( comando );
        }
        
        /// <summary>
        /// Força a impressora fiscal emitir o último vínculo.
        /// </summary>
        public void ReimprimirVinculado()
        {
            ImpressoraFiscal.Logger.LogMethod( this, "ReimprimirVinculado" );

            if ( !comunicacao.ConvenioNovo )
            {
                throw new FiscalException( PririroException.OrigemException.ImpressoraFiscal_cupom_nao_fiscal_BT3000, PririroException.CodigoErro.ImpressoraSemRecursoFiscal );
            }

            Comando comando = new Comando( 0x5c );
            comando.Origem = tipoErro;
            comunicacao.Envia( comando );
        }

        /// <summary>
        /// Envia à impressora fiscal o comando de segunda via do comprovante vinculado.
        /// </summary>
        public void AbrirSegundaViaVinculado()
        {
            ImpressoraFiscal.Logger.LogMethod( this, "AbrirSegundaViaVinculado" );

            if ( !comunicacao.ConvenioNovo )
            {
                throw new FiscalException( FiscalException.OrigemException.ImpressoraFiscal_cupom_nao_fiscal_BT3000, PririroException.CodigoErro.ImpressoraSemRecursoFiscal );
            }

            // These two ASCII bytes form the whole command and go through the byte-array
            // constructor, with no separate command code.
            byte[] paramAux = { (byte)'>', (byte)'S' };

            Comando com = new Comando( paramAux );
            com.Origem = PririroException.OrigemException.ImpressoraFiscal_Operacoes_nao_fiscais_BT3000;
            comunicacao.Envia( com );
        }
    }
}
