/*
 * Adapts PortaUSB to IPortaFiscal, mostly by passing calls straight to the base class. Read
 * reports success only when the whole buffer was filled, and ReadByte builds on it using a reused
 * one-byte buffer. ReadUntilEtx polls one byte at a time until ETX arrives.
 */
using System;
using System.Collections.Generic;
using Pririro.Comunicacao;
using System.Collections;


namespace Pririro.Fiscal.ECF
{
    class PortaFiscalUSB : PortaUSB, IPortaFiscal
    {
        byte[] singleByteBuffer = new byte[1];

        #region IPortaFiscal Members

        bool IPortaFiscal.Close()
        {
            return base.Close();
        }

        /// <summary>
        /// The nome argument is ignored, since the base Open takes no name.
        /// </summary>
        public bool Open(string nome)
        {
            return base.Open();
        }

        public void Purge()
        {
            base.Purge();
        }

        public bool Read(byte[] buffer, int timeOut)
        {
            int bytesLidos;
            bool ret = base.Read(buffer, buffer.Length, out bytesLidos, timeOut);
            // The base read may return true with fewer bytes than asked; a partial read is turned
            // into failure here.
            if (bytesLidos < buffer.Length)
            {
                ret = false;
            }
            return ret;
        }

        public bool ReadByte(ref byte bytelido, int timeOut)
        {
            if (Read(this.singleByteBuffer, timeOut))
            {
                bytelido = this.singleByteBuffer[0];
                return true;
            }
            // On failure the output byte is reset to 0 rather than left unchanged.
            bytelido = 0;
            return false;
        }

        /// <summary>
        /// Collects bytes until ETX (3) arrives, failing if no byte arrives within timeOut; the ETX
        /// byte is kept as the last element of the result.
        /// </summary>
        public bool ReadUntilEtx(ref byte[] retorno, int timeOut)
        {
            int bytesLidos = 0;
            byte buffer = 0;

            const byte ETX = 3;

            int index = 0;
            int inicio = Environment.TickCount;
            retorno = null;

            Queue fifo = new Queue(1200);

            while (buffer != ETX)
            {
                // A failing base read ends the loop at once, leaving retorno null.
                if (!base.Read(out buffer, out bytesLidos))
                {
                    return false;
                }
                if (bytesLidos != 0)
                {
                    fifo.Enqueue(buffer);
                    bytesLidos = 0;
                    index++;
                    // The timer restarts at every received byte, so the timeout measures silence,
                    // not total time: with timeOut 500, bytes arriving every 400 ms never time
                    // out.
                    inicio = Environment.TickCount;
                }
                else
                {
                    // timeOut of zero or less waits forever; the unchecked subtraction keeps the
                    // elapsed time correct when TickCount wraps.
                    if (timeOut > 0 && unchecked(Environment.TickCount - inicio) >= timeOut)
                    {
                        return false;
                    }
                    // Gives up the rest of the time slice so polling does not starve other
                    // threads.
                    System.Threading.Thread.Sleep(0);
                }
            }

            retorno = new byte[fifo.Count];
            fifo.CopyTo(retorno, 0);

            return true;
        }

        public bool Write(byte[] buffer)
        {
            return base.Write(buffer);
        }

        bool IPortaFiscal.IsOpen
        {
            get
            {
                return base.IsOpen;
            }
        }
        #endregion
    }
}
