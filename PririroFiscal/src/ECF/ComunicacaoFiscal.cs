/*
 * Sends one command to the fiscal printer over a serial or USB port and keeps its reply for later
 * reading. Envia builds a frame with MontaBufferEnvio, opens the port if needed, waits for ACK,
 * reads either a fixed-length reply or one ended by ETX, and turns the status bytes into a
 * StatusImpressora. The last command and its reply buffer stay in fields, so the Recebe and
 * RecebeBinario methods read the reply of the latest Envia and must be called before the next one.
 * ConvenioNovo, derived from the model, decides the frame's convention byte, the reply length and
 * where the status sits.
 */
using System;
using System.Collections;
using System.IO.Ports;


namespace Pririro.Fiscal.ECF
{
	internal class ComunicacaoFiscal
	{
		/// <summary>
		/// Named control bytes; Envia compares reply bytes against ACK and NAK, and the frame
		/// builder starts each frame with STX.
		/// </summary>
		public enum TabelaASC : byte
		{
			NULL = 0x00,

			SOH = 0x01,
									
			STX = 0x02,

			ETX = 0x03,

			EOT = 0x04,

			ENQ = 0x05,

			ACK = 0x06,

			BELL = 0x07,

			BS = 0x08,					// Backspace

			HT = 0x09,					// Horizontal Tabulation

			LF = 0x0A,					// Line Feed

			VT = 0x0B,					// Vertical Tabulation

			FF = 0x0C,					// Form Feed

			CR = 0x0D,					// Carriage Return

			SO = 0x0E,

			SI = 0x0F,

			DLE = 0x10,

			DC1 = 0x11,

			DC2 = 0x12,

			DC3 = 0x13,

			DC4 = 0x14,

			NAK = 0x15,

			SYN = 0x16,

			ETB = 0x17,

			CAN = 0x18,

			EM = 0x19,

			SUB = 0x1A,

			ESC = 0x1B,

			FS = 0x1C,

			GS = 0x1D,

			RS = 0x1E,
						
			US = 0x1F,

			SP = 0x20,					// Space
					
			DEL = 0x7F					// Delete
		}

		private ModeloImpressora modelo;
		private IPortaFiscal porta;

		/// <summary>
		/// nomePorta is set before CreatePort, so the port type follows the given name rather than
		/// the "COM1" default.
		/// </summary>
		internal ComunicacaoFiscal(string nomePorta, ModeloImpressora modelo, ImpressoraFiscal printer)
		{
            this.nomePorta = nomePorta;
			porta = CreatePort(nomePorta);
			this.modelo = modelo;
			this.printer = printer;
		}

		public ModeloImpressora ModeloImpressora
		{
			get {return modelo;}
			set {modelo = value;}
		}
    	
		private String nomePorta = "COM1";
		/// <summary>
		/// Assigning a different name creates a new port object; the old one is closed first if open.
		/// </summary>
		public String NomePorta
		{
			get{return nomePorta;}
			set
			{
				if (value != nomePorta)
				{
					if (porta != null && porta.IsOpen)
						porta.Close();
					porta = CreatePort(value);
				}

				nomePorta = value;
			}
		}
		
		/// <summary>
		/// Framing bytes around code and parameters: STX, two length bytes, the convention byte and
		/// two checksum bytes.
		/// </summary>
		private const int TAMANHO_PROTOCOLO = 6;

		/// <summary>
		/// Wait given to each single-byte read while looking for ACK, in the same unit as
		/// comando.TimeOut * 1000.
		/// </summary>
		private const int timeOutACK = 15000;

		/// <summary>
		/// Reply of the latest Envia; it is replaced on every call and read by
		/// MontaStatusImpressora and the Recebe methods.
		/// </summary>
		private byte[] bufferLeitura;
		private Comando comando;
		private ImpressoraFiscal printer;

		internal void AbrePorta()
		{
			// The name is passed with a trailing colon, so "COM1" is opened as "COM1:".
			if(!porta.Open(nomePorta + ":"))
				throw new ComunicacaoException(PririroException.OrigemException.FISCAL, PririroException.CodigoErro.COMUNICACAO);
		}

		private IPortaFiscal CreatePort(String nomePorta)
		{
			// Only "USB", in any letter case, selects the USB port; every other name gives a
			// serial port.
			if (String.Compare(nomePorta, "USB", true) == 0)
				return new PortaFiscalUSB(); 

			return new PortaFiscalSerial();
		}

		internal StatusImpressora Envia(Comando comando)
		{
			if(comando == null)
				return null;

			this.comando = comando;
			byte[] comandoEnviar = MontaBufferEnvio();
			// True only when this call opened the port, so the finally block closes just what it
			// opened and a port opened earlier by AbrePorta stays open.
			bool abriu = false;
			
            //Verifico se é necessário abrir a porta necessárias para a Comunicação
			if(!porta.IsOpen)
			{
				AbrePorta();
				abriu = true;
			}

			// Limpa logo toda a porta
			porta.Purge();
			
			// Starts at zero so the ACK loop reads at least once; bytes other than ACK and NAK are
			// skipped.
			byte ack = 0x00;
			
			// Logging is switched off for the exchange of commands that carry a Log; the catch
			// block turns it on again to record the field and the exception.
			if(comando.Log != null)
				ImpressoraFiscal.Logger.Loga = false;

			try
			{
				if(!porta.Write(comandoEnviar))
					throw new ComunicacaoException(comando.Origem, PririroException.CodigoErro.COMUNICACAO);

				// Espera até receber o ACK (0x06) 
				while (ack != 0x06)
				{
					// Verifica se chega 0x15 (NAK) que são os casos de erro
					if(!porta.ReadByte(ref ack, timeOutACK) || ack == (byte) TabelaASC.NAK)
						throw new ComunicacaoException(comando.Origem, PririroException.CodigoErro.COMUNICACAO);
				}

				// Após receber o ACK faz a leitura;

				// Caso o retorno seja complexo
				if(comando.NumeroBytesRetornoSerial == -1)
				{
					// Vai receber os bytes até que ache o ETX e faça a leitura do CRC
					if(!porta.ReadUntilEtx(ref bufferLeitura, comando.TimeOut * 1000))
					{
						throw new ComunicacaoException(comando.Origem, PririroException.CodigoErro.COMUNICACAO);
					}
					// The closing ETX ends the frame and is no part of the reply's text.
					Array.Resize(ref bufferLeitura, bufferLeitura.Length - 1);
				}
				// Caso o retorno seja previamente definido
				else
				{
					// Two trailing status bytes, plus a 16-bit value in the newer convention.
					int bytesaRecever = 2;

					if(this.ConvenioNovo)
					{
						bytesaRecever += 2;
					}

					// For example, NumeroBytesRetornoSerial 5 under ConvenioNovo gives a 9-byte
					// buffer, and Read must fill all of it before the timeout.
					bufferLeitura = new byte[comando.NumeroBytesRetornoSerial + bytesaRecever];
					
					if(!porta.Read(bufferLeitura, comando.TimeOut * 1000))
					{
						throw new ComunicacaoException(comando.Origem, PririroException.CodigoErro.COMUNICACAO);
					}
				}
			}
			catch(FiscalException e)
			{
				if(comando.Log != null)
				{
					ImpressoraFiscal.Logger.Loga = true;
					ImpressoraFiscal.Logger.LogaField(comando.Log);
					ImpressoraFiscal.Logger.LogException(e);
				}
				throw;
			}
			finally
			{
				if(abriu)
					FechaPorta();
			}

			// Built only after a successful read; failures leave through the exceptions above.
			StatusImpressora status = MontaStatusImpressora(ack);

            FireLowPaper(status);
			
			return status;
		}

        internal void FechaPorta()
        {
            porta.Close();
        }

        private void FireLowPaper(StatusImpressora statusImp)
        {
            // Bit 0x40 of ST1 signals low paper; when SkipClosing is set the event is not raised
            // here but recorded in FireEventOnClosing.
            if(!ImpressoraFiscal.Logger.SkipClosing)
            {
                if(printer != null)
                    if((statusImp.ST1 & 0x40) != 0)
                        printer.OnPoucoPapel(new EventArgs());
            }else
            {
                if((statusImp.ST1 & 0x40) != 0)
                    ImpressoraFiscal.Logger.FireEventOnClosing = true;
            }
        }

		/// <summary>
		/// Example: one code byte 0x13, no parameters, new convention gives 7 bytes: STX, 0x04,
		/// 0x00, 0x1C, 0x13, 0x2F, 0x00, where 0x2F = 0x1C + 0x13.
		/// </summary>
		private byte[] MontaBufferEnvio()
		{
			if(comando.Codigo == null)
				return null;
				
			int tamanhoBuffer = 0;
			tamanhoBuffer += comando.Codigo.Length;

			if(comando.ParametrosEntrada != null)
				tamanhoBuffer += comando.ParametrosEntrada.Length;

			tamanhoBuffer += TAMANHO_PROTOCOLO;
			byte[] comandoEnviar = new byte[tamanhoBuffer];

			// Length counts everything after STX and the two length bytes, checksum included.
			ushort tamanho = (ushort)(comandoEnviar.Length - 3); // Não levando em conta TAMANHO_PROTOCOLO 

			comandoEnviar[0] = (byte)TabelaASC.STX;
			comandoEnviar[1] = (byte)(tamanho & 0x00FF);			// LSB
			comandoEnviar[2] = (byte)((tamanho >> 8) & 0x00FF);		// MSB

			
			if (this.ConvenioNovo)
				comandoEnviar[3] = 0x1C; //Convênio ICMS-156/04
			else
				comandoEnviar[3] = 0x1B;  //Convênio ICMS-85/01
				

			// calcula o CRC
			tamanho = (ushort) comandoEnviar[3]; 

			// The checksum is a 16-bit sum from the convention byte through the last parameter,
			// wrapping modulo 65536 in the default unchecked context.
			int indice = 4;
			foreach (byte cod in comando.Codigo)
			{
				comandoEnviar[indice++] = cod;
				tamanho += cod;
			}
			
			// Caso tenhamos bytes de parâmetro
			if(comando.ParametrosEntrada != null)
			{
				// Insere os Bytes de parâmetro
				foreach (byte parametro in comando.ParametrosEntrada)
				{
					comandoEnviar[indice++] = parametro;
					tamanho += parametro;
				}
			}

			// Insere o CRC LSB
			comandoEnviar[indice++] = (byte)(tamanho & 0x00FF);

			// Insere o CRC MSB
			comandoEnviar[indice] = (byte)((tamanho >> 8) & 0x00FF);

			return comandoEnviar;
		}

		private StatusImpressora MontaStatusImpressora(byte ack)
		{
			// Position 0 means the status leads the reply; anything else reads it from the end,
			// e.g. in a 9-byte new-convention reply ST1 and ST2 are bytes 5 and 6 and the value is
			// b[7] + 256 * b[8].
			if((byte)comando.PosicaoStatus == 0) 
			{
				if(ConvenioNovo)
				{
					return new StatusImpressora(ack, bufferLeitura[0], bufferLeitura[1], (short)(bufferLeitura[2]+256*bufferLeitura[3]), comando.Origem);
				}
				else
				{					
					return new StatusImpressora(ack, bufferLeitura[0], bufferLeitura[1], comando.Origem);
				}
			}
			else 
			{
				if(ConvenioNovo)
				{
					return new StatusImpressora(ack, bufferLeitura[bufferLeitura.Length - 4], bufferLeitura[bufferLeitura.Length - 3], (short)(bufferLeitura[bufferLeitura.Length - 2]+256*bufferLeitura[bufferLeitura.Length - 1]), comando.Origem);
				}
				else
				{					
					return new StatusImpressora(ack, bufferLeitura[bufferLeitura.Length - 2], bufferLeitura[bufferLeitura.Length - 1], comando.Origem);
				}
			}
		}
        
		internal String Recebe()
		{
			// Concatenates the output parameters in order, and stops at the first one whose value
			// is null, returning what was gathered so far.
			if(comando == null) 
				return null;
			
			if(comando.ParametrosSaida == null)
				return null;

			String retorno = "";
			foreach(ParametroRetorno param in comando.ParametrosSaida)
			{
				String valor = param.BuscaValor(bufferLeitura);

				if(valor == null)
					return retorno;
				
				retorno = retorno + valor;
			}
			return retorno;
		}

		internal String Recebe(int indice)
		{
			if(comando == null) 
				return null;

			if(comando.ParametrosSaida == null) 
				return null;
			
			if(indice >= comando.ParametrosSaida.Length)
				return null;

			return comando.ParametrosSaida[indice].BuscaValor(bufferLeitura);
		}

		internal byte[] RecebeBinario()
		{
			if(comando == null) 
				return null;

			if(comando.ParametrosSaida == null)
				return null;

			// Unlike Recebe, null values are skipped rather than ending the loop; null is returned
			// when no bytes were gathered at all.
			Queue stackByte = new Queue(20);
			int qtdBytes = 0;
			foreach(ParametroRetorno param in comando.ParametrosSaida)
			{
				byte[] valor = param.BuscaValorBinario(bufferLeitura);

				if(valor == null)
					continue;
				
				foreach (byte b in valor)
					stackByte.Enqueue(b);

				qtdBytes += valor.Length;
			}

			byte[] retorno = null;
			if (qtdBytes > 0)
			{
				retorno = new byte[qtdBytes];
				stackByte.CopyTo(retorno, 0);
			}
			return retorno;
		}

		internal byte[] RecebeBinario(int indice)
		{
			if(comando == null) 
				return null;

			if(comando.ParametrosSaida == null) 
				return null;
			
			if(indice >= comando.ParametrosSaida.Length) 
				return null;

			return comando.ParametrosSaida[indice].BuscaValorBinario(bufferLeitura);
		}

		internal bool ConvenioNovo
		{
			get 
			{
                // Every model except ECF_IF and FS345 uses the newer convention.
                return ((ModeloImpressora != ModeloImpressora.ECF_IF)
                    && (ModeloImpressora != ModeloImpressora.FS345));
			}
		}
    }
}
