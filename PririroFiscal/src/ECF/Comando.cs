using Pririro.Util;

namespace Pririro.Fiscal.ECF
{
    /// <summary>
    /// Classe responsável por agregar os dados sobre um comando<br>
    /// E obter o número de bytes total de retorno de um comando
    /// </summary>
    internal class Comando
    {
        #region Enums
        /// <summary>
        /// Every constructor chain starts the status position at Fim. Only the overloads that take
        /// a PosicaoST1 replace it.
        /// </summary>
        public enum PosicaoST1 : byte
        {
            Inicio = 0x00,
            Fim = 0x01,
            PrimeiraPosicao = Inicio,
            // The cheque's replies lead with their data (Cheque.Status reads its character at 0):
            // the status bytes follow.
            posicao1 = Fim,
        }
        #endregion

        #region Constantes
        /// <summary>
        /// Applied by every constructor unless one of the timeout overloads replaces it.
        /// </summary>
        public const int TIMEOUT_DEFAULT = 15;
        #endregion

        #region Atributos Disponiveis
        /// <summary>
        /// Código do comando
        /// </summary>
        private byte[] codigo;

        private LogField logField;

        /// <summary>
        /// Atributo calculado <see cref="CalculaNumeroBytesRetornoSerial"/>
        /// </summary>
        private int numeroBytesRetornoSerial;

        private PririroException.OrigemException origem;

        /// <summary>
        /// Parâmetros de entrada, no formato de bytes, para o comando
        /// </summary>
        private byte[] parametrosEntrada;

        /// <summary>
        /// Parâmetros de retorno do comando
        /// </summary>
        private ParametroRetorno[] parametrosSaida;

        private PosicaoST1 posicaoStatus;

        private bool refreshCounterRetorno;

        /// <summary>
        /// TimeOut da porta ao enviar e aguardar retorno para o comando na camada de protocolo
        /// </summary>
        private int timeOut;

        private bool waitTillFree;
        #endregion

        #region Construtores
        /// <summary>
        /// This and the single-byte constructor are the roots of every chain. Both set the same
        /// defaults (status at Fim, default timeout, byte count pending, origem 0x30) and must be
        /// kept in step.
        /// </summary>
        internal Comando(byte[] codigo)
        {
            this.posicaoStatus = PosicaoST1.Fim;
            this.timeOut = TIMEOUT_DEFAULT;
            // Starting as true makes the first read of NumeroBytesRetornoSerial compute the count.
            this.refreshCounterRetorno = true;
            this.origem = (PririroException.OrigemException) 0x30;
            this.codigo = codigo;
        }

        internal Comando(byte codigo)
        {
            this.posicaoStatus = PosicaoST1.Fim;
            this.timeOut = TIMEOUT_DEFAULT;
            this.refreshCounterRetorno = true;
            this.origem = (PririroException.OrigemException) 0x30;
            this.codigo = new byte[] {codigo};
        }

        internal Comando(byte codigo, byte parametroEntrada) : this(codigo)
        {
            this.ParametrosEntrada = new byte[] {parametroEntrada};
        }

        internal Comando(byte codigo, byte[] parametrosEntrada) : this(codigo)
        {
            this.parametrosEntrada = parametrosEntrada;
        }

        internal Comando(byte codigo, string parametrosEntrada) : this(codigo)
        {
            this.parametrosEntrada = this.ToByteArray(parametrosEntrada);
        }

        internal Comando(byte[] codigo, string parametrosEntrada) : this(codigo)
        {
            this.ParametrosEntrada = this.ToByteArray(parametrosEntrada);
        }

        /// <summary>
        /// Chains through the string constructor, so the input string is converted before the
        /// output parameters and status are set.
        /// </summary>
        internal Comando(byte codigo, string parametrosEntrada, ParametroRetorno[] parametrosSaida,
                         PosicaoST1 posicaoStatus) : this(codigo, parametrosEntrada)
        {
            this.parametrosSaida = parametrosSaida;
            this.posicaoStatus = posicaoStatus;
        }

        /// <summary>
        /// Writes the field directly instead of using the ParametrosSaida setter. The recount flag
        /// is still true from the base constructor, so the first read still recomputes.
        /// </summary>
        internal Comando(byte[] codigo, byte[] parametrosEntrada, ParametroRetorno[] parametrosSaida,
                         PosicaoST1 posicaoStatus, int timeOut) : this(codigo)
        {
            this.parametrosEntrada = parametrosEntrada;
            this.parametrosSaida = parametrosSaida;
            this.posicaoStatus = posicaoStatus;
            this.timeOut = timeOut;
        }

        internal Comando(byte codigo, string parametrosEntrada, ParametroRetorno[] parametrosSaida,
                         PosicaoST1 posicaoStatus, int timeOut) : this(codigo, parametrosEntrada, parametrosSaida, posicaoStatus)
        {
            this.timeOut = timeOut;
        }

        public byte[] Codigo
        {
            get { return this.codigo; }
            set { this.codigo = value; }
        }

        /// <summary>
        /// Retorna o número total de bytes de retorno na serial para o comando atual
        /// </summary>
        /// <returns>Número <b>total</b> de bytes de retorno com referencia na execução do comando</returns>
        /// <seealso cref="ParametrosSaida"/>
        public int NumeroBytesRetornoSerial
        {
            // The count is computed once and cached until ParametrosSaida is assigned again.
            // Changing Tamanho on an element of the same array does not refresh it.
            get
            {
                if(this.refreshCounterRetorno)
                {
                    this.CalculaNumeroBytesRetornoSerial();
                    this.refreshCounterRetorno = false;
                }
                return this.numeroBytesRetornoSerial;
            }
        }
        #endregion

        #region Propriedades
        internal LogField Log
        {
            get { return this.logField; }
            set { this.logField = value; }
        }

        public PririroException.OrigemException Origem
        {
            get { return this.origem; }
            set { this.origem = value; }
        }
        #endregion

        #region Propriedades
        /// <summary>
        /// Parâmetros de entrada para o comando, na string, nos mesmos parâmetros que são utilizados dentro do DLL da impressora, excluindo o parâmetro "Porta"
        /// </summary>
        public byte[] ParametrosEntrada
        {
            get { return this.parametrosEntrada; }
            set { this.parametrosEntrada = value; }
        }

        /// <summary>
        /// Parâmetros de retorno do comando
        /// </summary>
        public ParametroRetorno[] ParametrosSaida
        {
            get { return this.parametrosSaida; }
            set
            {
                // Marks the cached byte count as stale.
                this.refreshCounterRetorno = true;
                this.parametrosSaida = value;
            }
        }

        public PosicaoST1 PosicaoStatus
        {
            get { return this.posicaoStatus; }
            set { this.posicaoStatus = value; }
        }

        /// <summary>
        /// TimeOut da porta ao enviar e aguardar retorno para o comando na camada de protocolo
        /// </summary>
        public int TimeOut
        {
            get { return this.timeOut; }
            set { this.timeOut = value; }
        }

        internal bool WaitTillFree
        {
            get { return this.waitTillFree; }
            set { this.waitTillFree = value; }
        }
        #endregion

        #region Métodos privados
        /// <summary>
        /// Sums Tamanho over the output parameters, and a null array gives 0. Any element with -1
        /// makes the whole total -1 and stops the sum. For example, sizes 2, 4, 8 give 14, while 2,
        /// -1, 8 give -1.
        /// </summary>
        private void CalculaNumeroBytesRetornoSerial()
        {
            this.numeroBytesRetornoSerial = 0;
            if(this.parametrosSaida != null)
                foreach(ParametroRetorno parametroRetorno in this.parametrosSaida)
                {
                    if(parametroRetorno.Tamanho == -1)
                    {
                        this.numeroBytesRetornoSerial = -1;
                        break;
                    }

                    this.numeroBytesRetornoSerial += parametroRetorno.Tamanho;
                }
        }

        private byte[] ToByteArray(string str)
        {
            return Conversoes.StringToArray(str);
        }
        #endregion
    }
}
