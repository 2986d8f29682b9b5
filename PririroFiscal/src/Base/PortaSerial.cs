using System;
using System.IO.Ports;
using System.Runtime.InteropServices;
using System.Threading;

using Pririro.Utilidade;

namespace Pririro.Utilidade
{
    /// <summary>
    /// Result of opening a port.
    /// </summary>
    public enum ErroPorta
    {
        SemErro = 0,
        PortaInexistente,
        PortaEmUso,
        ErroConfiguracao
    }
}

namespace Pririro.Comunicacao
{
    /// <summary>
    /// A serial port (System.IO.Ports), 9600 bauds, 8 data bits, no parity, one stop bit. Reads
    /// never block: a read reports how many bytes it got, possibly none.
    /// </summary>
    public class PortaSerial
    {
        private SerialPort porta;
        private TerminalUnix terminal;

        public bool IsOpen
        {
            get { return terminal != null || (porta != null && porta.IsOpen); }
        }

        /// <summary>
        /// Clear to send: without hardware flow control the other end never holds the line.
        /// </summary>
        public bool IsCTSOn
        {
            get
            {
                if (!IsOpen)
                    return false;
                if (terminal != null)
                    return true;
                if (porta.Handshake != Handshake.RequestToSend && porta.Handshake != Handshake.RequestToSendXOnXOff)
                    return true;
                return porta.CtsHolding;
            }
        }

        /// <summary>
        /// Opens the port by name ("COM1", "COM1:" or a device path such as /dev/ttyS0). A
        /// pseudo-terminal has no modem lines, which System.IO.Ports under Mono refuses: such a
        /// port is opened as a raw terminal device (TerminalUnix).
        /// </summary>
        public ErroPorta Open(string nome)
        {
            if (IsOpen)
                Close();
            nome = nome.TrimEnd(':');
            try
            {
                porta = new SerialPort(nome, 9600, Parity.None, 8, StopBits.One);
                porta.Handshake = Handshake.None;
                porta.ReadTimeout = 500;
                porta.WriteTimeout = 5000;
                porta.Open();
            }
            catch (UnauthorizedAccessException)
            {
                porta = null;
                return ErroPorta.PortaEmUso;
            }
            catch (System.IO.IOException)
            {
                porta = null;
                terminal = TerminalUnix.Abrir(nome);
                if (terminal == null)
                    return ErroPorta.PortaInexistente;
            }
            catch (ArgumentException)
            {
                porta = null;
                return ErroPorta.ErroConfiguracao;
            }
            return ErroPorta.SemErro;
        }

        public bool Close()
        {
            if (terminal != null)
            {
                terminal.Fechar();
                terminal = null;
                return true;
            }
            if (porta == null)
                return false;
            try
            {
                porta.Close();
            }
            finally
            {
                porta = null;
            }
            return true;
        }

        /// <summary>Drops whatever is waiting in both directions.</summary>
        public void Purge()
        {
            if (!IsOpen)
                return;
            if (terminal != null)
            {
                terminal.Descartar();
                return;
            }
            porta.DiscardInBuffer();
            porta.DiscardOutBuffer();
        }

        /// <summary>Reads one byte if one is waiting; bytesLidos is 0 when none was.</summary>
        public bool Read(out byte dado, out int bytesLidos)
        {
            dado = 0;
            bytesLidos = 0;
            if (!IsOpen)
                return false;
            if (terminal != null)
                return terminal.Ler(out dado, out bytesLidos);
            try
            {
                if (porta.BytesToRead > 0)
                {
                    dado = (byte)porta.ReadByte();
                    bytesLidos = 1;
                }
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }

        /// <summary>
        /// Reads up to tamanho bytes into buffer within timeOut milliseconds.
        /// </summary>
        public bool Read(byte[] buffer, int tamanho, out int bytesLidos, int timeOut)
        {
            bytesLidos = 0;
            DateTime limite = DateTime.Now.AddMilliseconds(timeOut);
            while (bytesLidos < tamanho)
            {
                byte dado;
                int lidos;
                if (!Read(out dado, out lidos))
                    return false;
                if (lidos == 0)
                {
                    if (DateTime.Now > limite)
                        return false;
                    Thread.Sleep(1);
                    continue;
                }
                buffer[bytesLidos++] = dado;
            }
            return true;
        }

        public bool Write(byte[] buffer)
        {
            if (!IsOpen || buffer == null)
                return false;
            if (terminal != null)
                return terminal.Escrever(buffer);
            try
            {
                porta.Write(buffer, 0, buffer.Length);
            }
            catch (Exception)
            {
                return false;
            }
            return true;
        }
    }

    /// <summary>
    /// A terminal device without modem lines (a pseudo-terminal) used as a serial port on Unix,
    /// through the C library: non-blocking reads, raw mode as the other end set it.
    /// </summary>
    internal sealed class TerminalUnix
    {
        private const int O_RDWR = 2, O_NOCTTY = 0x100, O_NONBLOCK = 0x800, TCIOFLUSH = 2;

        [DllImport("libc", SetLastError = true)]
        private static extern int open(string caminho, int flags);
        [DllImport("libc", SetLastError = true)]
        private static extern int close(int fd);
        [DllImport("libc", SetLastError = true)]
        private static extern IntPtr read(int fd, byte[] buffer, IntPtr tamanho);
        [DllImport("libc", SetLastError = true)]
        private static extern IntPtr write(int fd, byte[] buffer, IntPtr tamanho);
        [DllImport("libc", SetLastError = true)]
        private static extern int tcflush(int fd, int fila);
        [DllImport("libc")]
        private static extern int isatty(int fd);

        private int fd;
        private readonly byte[] umByte = new byte[1];

        /// <summary>Opens the device, or gives null when it is not a terminal here.</summary>
        internal static TerminalUnix Abrir(string caminho)
        {
            if (Environment.OSVersion.Platform != PlatformID.Unix)
                return null;
            int fd = open(caminho, O_RDWR | O_NOCTTY | O_NONBLOCK);
            if (fd < 0)
                return null;
            if (isatty(fd) == 0)
            {
                close(fd);
                return null;
            }
            TerminalUnix terminal = new TerminalUnix();
            terminal.fd = fd;
            return terminal;
        }

        internal bool Ler(out byte dado, out int bytesLidos)
        {
            long lidos = (long)read(fd, umByte, (IntPtr)1);
            dado = umByte[0];
            bytesLidos = lidos > 0 ? 1 : 0;
            // Nothing waiting (EAGAIN) is not an error.
            return lidos >= 0 || Marshal.GetLastWin32Error() == 11;
        }

        internal bool Escrever(byte[] buffer)
        {
            int enviados = 0;
            while (enviados < buffer.Length)
            {
                byte[] resto = new byte[buffer.Length - enviados];
                Array.Copy(buffer, enviados, resto, 0, resto.Length);
                long n = (long)write(fd, resto, (IntPtr)resto.Length);
                if (n < 0)
                {
                    if (Marshal.GetLastWin32Error() != 11)
                        return false;
                    Thread.Sleep(1);
                    continue;
                }
                enviados += (int)n;
            }
            return true;
        }

        internal void Descartar()
        {
            tcflush(fd, TCIOFLUSH);
        }

        internal void Fechar()
        {
            close(fd);
        }
    }

    /// <summary>
    /// A printer on USB: it shows as a USB serial (CDC-ACM) device, by default /dev/ttyACM0 on
    /// Linux and COM3 on Windows.
    /// </summary>
    public class PortaUSB : PortaSerial
    {
        private static string dispositivo = Environment.OSVersion.Platform == PlatformID.Unix ? "/dev/ttyACM0" : "COM3";

        public static string Dispositivo
        {
            get { return dispositivo; }
            set { dispositivo = value; }
        }

        public bool Open()
        {
            return Open(dispositivo) == ErroPorta.SemErro;
        }
    }
}
