/*
 * Extends the serial port base class for fiscal printer use by adding reads bounded by a timeout.
 * Each read calls HabilitaTimer to arm a System.Threading.Timer and set timerEnable. When the
 * timer fires, OnTimeOutEvent clears timerEnable, and the read loops poll that flag. A read
 * therefore ends either when its data is complete or when the flag drops. Bytes are only pulled
 * while CTS is on; otherwise the loop sleeps and retries.
 */
using System;
using System.IO.Ports;
using System.Threading;
using System.Collections;

using Pririro.Comunicacao;
using Pririro.Utilidade;

namespace Pririro.Fiscal.ECF
{
	internal class PortaFiscalSerial : PortaSerial, IPortaFiscal
	{

		Timer timer;
		bool timerEnable;
		Mutex mutex = new Mutex(true);

		public PortaFiscalSerial()
		{
			TimerCallback timerDelegate = new TimerCallback(OnTimeOutEvent);
			// Created disarmed (due time Infinite). It only starts counting when a read calls
			// HabilitaTimer.
			timer = new Timer(timerDelegate, timer, Timeout.Infinite, 10000);
		}

		bool IPortaFiscal.Close()
		{
            return base.Close();
		}

		void DesabilitaTimer()
		{
			timer.Change(Timeout.Infinite, 5000);
			timerEnable = false;
		}

		/// <summary>
		/// timeOut is in milliseconds. The flag is set before the timer is started, so a very short
		/// timeout that fires at once still ends with timerEnable false rather than being
		/// overwritten to true.
		/// </summary>
		void HabilitaTimer(long timeOut)
		{
			timerEnable = true;
			timer.Change(timeOut, 5000);
		}

		void OnTimeOutEvent(Object source)
		{
			DesabilitaTimer();
		}


		public bool Open(string nome)
		{
			if(base.Open(nome) != ErroPorta.SemErro)
				return false;
			return true;
		}

		public void Purge()
		{
			base.Purge();
		}

		/// <summary>
		/// Fills every slot of buffer, one byte per base read. It returns true only if the last
		/// slot was filled before the timer fired. A base read failure returns false at once.
		/// </summary>
		public bool Read(byte[] buffer, int timeOut)
		{
			int bytesLidos = 0;
			byte bufferLocal = 0;
			int bufferOffSet = 0;

			HabilitaTimer(timeOut);
			while(bufferOffSet < buffer.Length && timerEnable)
			{
				if(IsCTSOn)
				{					
                    if(base.Read(out bufferLocal, out bytesLidos) != true)
						return false;
					
					if(bytesLidos != 0)
					{
						buffer[bufferOffSet] = bufferLocal;
						bytesLidos = 0;
						bufferOffSet ++;
					}
					else
						Thread.Sleep(3);
				}
				else
    				Thread.Sleep(0);
			}
			if(timerEnable)
			{
				DesabilitaTimer();
				return true;
			}
			else
				return false;
		}

		/// <summary>
		/// A zero count from the base read means no byte was available, so the loop sleeps 10 ms
		/// and polls again.
		/// </summary>
		public bool ReadByte(ref byte bytelido, int timeOut)
		{
			int numbytelido=0;
			
			HabilitaTimer(timeOut);
			while(numbytelido==0 && timerEnable)
			{
				if(IsCTSOn)
				{
					//Leio um byte da serial
					if(!base.Read(out bytelido, out numbytelido))
						return false;
					if(numbytelido >= 1)
						break;
				}

				Thread.Sleep(10);
			}
			if(timerEnable)
			{
				DesabilitaTimer();
				return true;
			}
			else
				return false;						
		}

		/// <summary>
		/// Collects bytes up to and including the first 0x03. The loop tests bytelido only after it
		/// has been enqueued, so for a stream 0x02 0x41 0x03 retorno is those three bytes. retorno
		/// stays null on timeout or read failure.
		/// </summary>
		public bool ReadUntilEtx(ref byte[] retorno, int timeOut)
		{			
			int numbytelido = 0;
			byte bytelido = 0x00;
			int bufferOffSet = 0;
			retorno = null;

			// 1200 is only the initial capacity; the Queue grows if more bytes arrive.
			Queue bytes = new Queue(1200);

			HabilitaTimer(timeOut);
			while(timerEnable && bytelido != 0x03)
			{
				if(IsCTSOn)
				{
					if(base.Read(out bytelido,out numbytelido) != true)
					{
						return false;
					}					
					if(numbytelido != 0)
					{
    					bytes.Enqueue(bytelido);
						numbytelido = 0;
						bufferOffSet ++;
					}
					else
						Thread.Sleep(3);
				}
				else
					Thread.Sleep(1);
			}
			if(timerEnable == false)
				return false;

			DesabilitaTimer();
			retorno = new byte[bytes.Count];
			bytes.CopyTo(retorno,0);
			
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
	}
}
