/*
 * Drives cheque handling on a fiscal printer through the shared ComunicacaoFiscal. Each public
 * operation first checks the printer model that object reports, then builds a Comando tagged with
 * the cheque origin and sends it; unsupported models get a NaoSuportado FiscalException. The
 * cheque data lives in properties that must be set before Imprimir. Imprimir validates them,
 * reloads the bank's field positions from bancos.xml into posicoes, and packs value, payee, city,
 * date, positions and message into one fixed-layout frame. LerCMC7 and Status send queries and
 * decode the reply read back through Recebe.
 */
#region Using Directives

using System;
using System.Xml;
using System.IO;
using Pririro.Util;
using Pririro.Fiscal;

#endregion


namespace Pririro.Fiscal.ECF
{
	public class Cheque
	{
        #region Constructor


        /// <summary>
        /// Built only inside the assembly around the shared communication object. The model it
        /// reports decides which operations below are allowed. valida tags its errors with the
        /// cheque origin.
        /// </summary>
        internal Cheque(ComunicacaoFiscal comunicacao)
        {
            this.comunicacao = comunicacao;
            this.valida = new Validacao(PririroException.OrigemException.exceptionCheque);
        }
        #endregion
 
		#region Methods


            #region Public

		/// <summary>
		/// Cancela a impressão do cheque atual.
		/// </summary>
		public void CancelarImpressao()
		{
			ImpressoraFiscal.Logger.LogMethod(this,"CancelarImpressao");
			// Cancel is accepted on MP20FI, Fiscal and MP6000 only. MP20FI2, which Imprimir
			// accepts, is not in this list and gets NaoSuportado here.
			if ((comunicacao.ModeloImpressora == ModeloImpressora.MP20FI) || (comunicacao.ModeloImpressora == ModeloImpressora.Fiscal) ||
				(comunicacao.ModeloImpressora == ModeloImpressora.MP6000))
			{
				Comando comando;

				comando = new Comando (new byte [] { 62, 49 });
				comando.Origem = PririroException.OrigemException.exceptionCheque;
				comunicacao.Envia (comando);
			}
			else
			{
				throw new FiscalException (PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.NaoSuportado);
			}
		}

		/// <summary>
		/// Imprime o cheque atual.
		/// </summary>
		public void Imprimir()
		{
			ImpressoraFiscal.Logger.LogMethod(this,"Imprimir");
			if ((comunicacao.ModeloImpressora == ModeloImpressora.MP20FI) || (comunicacao.ModeloImpressora == ModeloImpressora.Fiscal) ||
                (comunicacao.ModeloImpressora == ModeloImpressora.MP6000) || (comunicacao.ModeloImpressora == ModeloImpressora.MP20FI2))
			{
				// Value, city and bank number are the only required fields; payee and message may
				// stay empty. When this throws, nothing is sent and posicoes is left as it was.
				if ((this.Valor == 0) || (this.Cidade == "") || (this.NumeroBanco == 0))
				{
					throw new ParametroInvalidoException (PririroException.OrigemException.exceptionCheque , 
						PririroException.CodigoErro.ParametroInvalido, "Algumas propriedades do objeto não foram setadas corretamente.");
				}

				// Positions are read from the file on every print, so edits to bancos.xml apply on
				// the next call. A missing file or bank stops the print with ErroDeArquivo before
				// any byte goes out.
				LerArquivoConfiguracoes(this.NumeroBanco);

				byte[] dados;
				byte comando = 0x39;
				int indice = 0;
				bool MensagemVazia = false;

				// On MP6000 an empty message is sent as one space. The flag restores the property
				// after packing, so the caller still reads an empty string.
				if (comunicacao.ModeloImpressora == ModeloImpressora.MP6000)
				{
					if (this.Mensagem == "")
					{
						this.Mensagem = " ";
						MensagemVazia = true;
					}
				}

				// The buffer is sized only after the MP6000 substitution, because its length
				// depends on Mensagem.Length. The two extra bytes leave room for the back-side
				// prefix.
				if (this.ImpressaoVerso && comunicacao.ModeloImpressora == ModeloImpressora.Fiscal)
				{
					dados = new byte [108 + this.Mensagem.Length + 2];
				}
				else
				{
					dados = new byte [108 + this.Mensagem.Length];
				}

				// Back-side printing on Fiscal with a message switches the command to 0x5E and
				// writes 0x01 plus the LinhasOffset byte first, shifting every later field by two.
				// LinhasOffset is 0 until set, since its setter only takes 1 to 34.
				if (this.ImpressaoVerso && comunicacao.ModeloImpressora == ModeloImpressora.Fiscal && this.Mensagem != "")
				{
					dados [0] = 0x01;
					dados [1] = Convert.ToByte (this.LinhasOffset);

					indice = 2;
					comando = 0x5E;
				}

				// Front-side layout traced from offset 0: value in bytes 0-13, payee 14-58, city
				// 59-85, date 86-93, eight column bytes 94-101, five line bytes 102-106, message
				// from 107.
				Conversoes.StringToArray (this.valida.FormataValor (this.Valor)).CopyTo(dados, indice);
				indice += 14;

				// The payee is left-aligned and the city right-aligned, both padded with spaces to
				// their slot width.
				Conversoes.StringToArray (this.favorecido.PadRight (45, ' ')).CopyTo(dados, indice);
				indice += 45;

				Conversoes.StringToArray(this.cidade.PadLeft(27, ' ')).CopyTo(dados, indice);
				indice += 27;

				// Day, month and year digits; for a four-digit year "yyy" prints all four digits,
				// filling the 8 bytes reserved.
				Conversoes.StringToArray(this.data.ToString("ddMMyyy")).CopyTo(dados, indice);
				indice += 8;

				// Column bytes, then line bytes, go out in the same order LerArquivoConfiguracoes
				// read them from the file's attributes.
				dados [indice++] = this.posicoes.colunaValorNumerico;
				dados [indice++] = this.posicoes.colunaExtenso1;
				dados [indice++] = this.posicoes.colunaExtenso2;
				dados [indice++] = this.posicoes.colunaFavorecido;
				dados [indice++] = this.posicoes.colunaCidade;
				dados [indice++] = this.posicoes.colunaDia;
				dados [indice++] = this.posicoes.colunaMes;
				dados [indice++] = this.posicoes.colunaAno;
				
				dados [indice++] = this.posicoes.LinhaValorNumerico;
				dados [indice++] = this.posicoes.LinhaExtenso1;
				dados [indice++] = this.posicoes.LinhaExtenso2;
				dados [indice++] = this.posicoes.LinhaFavorecido;
				dados [indice++] = this.posicoes.LinhaCidadeData;

				Conversoes.StringToArray (this.Mensagem).CopyTo (dados, indice);

				if (MensagemVazia)
				{
					this.Mensagem = "";
				}

				// The chosen command byte, 0x39 or 0x5E, heads the frame with dados as its data.
				Comando cmd = new Comando (comando, dados);
				cmd.Origem = PririroException.OrigemException.exceptionCheque;
				comunicacao.Envia (cmd);
			}
			else
			{
				throw new FiscalException (PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.NaoSuportado);
			}
		}

        /// <summary>
        /// Imprime o cheque atual.
        /// </summary>
        public void Imprimir(int fonte)
        {
            ImpressoraFiscal.Logger.LogMethod(this, "Imprimir");

            // This overload is accepted only on MP20FI2. It sends command 0x3E with data that
            // starts with byte 0x4C, widens the payee slot to 80 and adds a font byte after the
            // positions.
            if (comunicacao.ModeloImpressora == ModeloImpressora.MP20FI2)
            {
                if ((this.Valor == 0) || (this.Cidade == "") || (this.NumeroBanco == 0))
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.exceptionCheque,
                        PririroException.CodigoErro.ParametroInvalido, "Algumas propriedades do objeto não foram setadas corretamente.");
                }
                LerArquivoConfiguracoes(this.NumeroBanco);

                byte[] dados;
                byte comando = 0x3E;
                int indice = 0;
                bool MensagemVazia = false;

                if (comunicacao.ModeloImpressora == ModeloImpressora.MP6000)
                {
                    if (this.Mensagem == "")
                    {
                        this.Mensagem = " ";
                        MensagemVazia = true;
                    }
                }

                if (this.ImpressaoVerso && comunicacao.ModeloImpressora == ModeloImpressora.Fiscal)
                {
                    dados = new byte[108 + this.Mensagem.Length + 2];
                }
                else
                {
                    dados = new byte[210 + this.Mensagem.Length];
                }

                if (this.ImpressaoVerso && comunicacao.ModeloImpressora == ModeloImpressora.Fiscal && this.Mensagem != "")
                {
                    dados[0] = 0x4C;
                    dados[1] = Convert.ToByte(this.LinhasOffset);

                    indice = 2;
                }

                dados[indice++] = 0x4C;

                Conversoes.StringToArray(this.valida.FormataValor(this.Valor)).CopyTo(dados, indice);
                indice += 14;

                Conversoes.StringToArray(this.favorecido.PadRight(80, ' ')).CopyTo(dados, indice);
                indice += 80;

                Conversoes.StringToArray(this.cidade.PadLeft(27, ' ')).CopyTo(dados, indice);
                indice += 27;

                Conversoes.StringToArray(this.data.ToString("ddMMyyy")).CopyTo(dados, indice);
                indice += 8;

                dados[indice++] = this.posicoes.colunaValorNumerico;
                dados[indice++] = this.posicoes.colunaExtenso1;
                dados[indice++] = this.posicoes.colunaExtenso2;
                dados[indice++] = this.posicoes.colunaFavorecido;
                dados[indice++] = this.posicoes.colunaCidade;
                dados[indice++] = this.posicoes.colunaDia;
                dados[indice++] = this.posicoes.colunaMes;
                dados[indice++] = this.posicoes.colunaAno;

                dados[indice++] = this.posicoes.LinhaValorNumerico;
                dados[indice++] = this.posicoes.LinhaExtenso1;
                dados[indice++] = this.posicoes.LinhaExtenso2;
                dados[indice++] = this.posicoes.LinhaFavorecido;
                dados[indice++] = this.posicoes.LinhaCidadeData;

                // The caller's font number is sent as a single byte right before the message.
                dados[indice++] = (byte)fonte;

                Conversoes.StringToArray(this.Mensagem).CopyTo(dados, indice);

                if (MensagemVazia)
                {
                    this.Mensagem = "";
                }

                Comando cmd = new Comando(comando, dados);
                cmd.Origem = PririroException.OrigemException.exceptionCheque;
                comunicacao.Envia(cmd);
            }
            else
            {
                throw new FiscalException(PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.NaoSuportado);
            }
        }

		/// <summary>
		/// Imprme o cheque passado nos parametros.
		/// </summary>
		public void Imprimir (int numeroBanco, decimal valorCheque, string favorecido, string cidade, DateTime data, string Mensagem)
		{
			ImpressoraFiscal.Logger.LogMethod(this,"Imprimir", valorCheque, favorecido, cidade, data, Mensagem);
            // Values go through the property setters, so each one is logged and stays on the
            // object after the call. ImpressaoVerso and LinhasOffset are not touched and keep
            // their earlier values.
            this.NumeroBanco = numeroBanco;
            this.Valor = valorCheque;
            this.Favorecido = favorecido;
            this.Cidade = cidade;
            this.Data = data;
            this.Mensagem = Mensagem;

            // The model check, validation and position lookup all happen in the parameterless
            // Imprimir.
            this.Imprimir();
		}

		/// <summary>
		/// Imprimi as informações passadas nos parametros.
		/// </summary>
		public void ImprimirInfoAdicional (bool verso, int linhas, string mensagem)
		{
			ImpressoraFiscal.Logger.LogMethod(this,"ImprimirInfoAdicional", verso, linhas, mensagem);
			if (comunicacao.ModeloImpressora == ModeloImpressora.Fiscal)
			{
				// Only Fiscal gets here. The message must have 1 to 240 characters, and linhas
				// must pass valida.Indice with bounds 0 and 10.
				if ((mensagem.Length == 0) || (mensagem.Length > 240)||(!this.valida.Indice(linhas, 0, 10)))
				{
					throw new ParametroInvalidoException (PririroException.OrigemException.exceptionCheque, 
						PririroException.CodigoErro.ParametroInvalido);
				}
				else
				{
					string dados;
			
					if (verso)
					{
						dados = "1";
					}
					else
					{
						dados = "0";
					}
					
					// Data is the side flag, the line count as decimal text, then the message. For
					// example, verso true, linhas 3 and "OK" give "13OK", sent with command 120.
					dados += linhas.ToString () + mensagem;

					Comando comando = new Comando ((byte) 120, dados);
					comando.Origem = PririroException.OrigemException.exceptionCheque;
					comunicacao.Envia (comando);
				}
			}
			else
			{
				throw new FiscalException (PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.NaoSuportado);
			}
		}

		/// <summary>
		/// Lê o CMC7 do cheque atual retirando os dois primeiros caracteres.
		/// </summary>
		/// <returns></returns>
		public string LerCMC7()
		{
			ImpressoraFiscal.Logger.LogMethod(this,"LerCMC7");
			if ((comunicacao.ModeloImpressora != ModeloImpressora.Fiscal)&&(comunicacao.ModeloImpressora != ModeloImpressora.MP6000))
			{
				throw new FiscalException (PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.NaoSuportado);
			}

			// The reply is split into two ASC fields: two characters at offset 0 and 36 at offset
			// 2. Only the second field is returned, which is how the first two characters are
			// dropped.
			ParametroRetorno[] parametrosRetorno = 
				{
					new ParametroRetorno (0, 2, ParametroRetorno.TipoFormato.ASC),
					new ParametroRetorno (2, 36, ParametroRetorno.TipoFormato.ASC)
				};
			
			Comando comando;
			
			comando = new Comando (0x4C, null, parametrosRetorno, Comando.PosicaoST1.posicao1, 850);
			comando.Origem = PririroException.OrigemException.exceptionCheque;
			comunicacao.Envia (comando);

			// The character code of the second status character is tested for bit 0x20. For
			// example, a code of 0x30 has it set and throws; 0x10 does not.
			if ((Convert.ToByte (comunicacao.Recebe (0)[1]) & 0x20) != 0)
			{
				throw new FiscalException(PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.CMC7NaoLido, "Não foi possível ler o CMC7 corretamente.");
			}

			string cmc7 = comunicacao.Recebe(1);
			// A '?' anywhere but the last character rejects the read; one in the final position
			// passes.
			if (cmc7.IndexOf ("?", 0, cmc7.Length - 1) != -1)
			{
                throw new FiscalException(PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.CMC7NaoLido, "Não foi possível ler o CMC7 corretamente.");
			}

			return cmc7;
		}

		/// <summary>
		/// Programa a descrição plural das moedas como datado, dolar, peso, real, euros, etc...
		/// Parametro de até 19 caracteres.
		/// </summary>
        /// <param name="nome">19 caracteres</param>
		public void ProgramarMoedaPlural (string nome)
		{
			ImpressoraFiscal.Logger.LogMethod(this,"ProgramarMoedaPlural", nome);
			if ((comunicacao.ModeloImpressora != ModeloImpressora.MP20FI) && (comunicacao.ModeloImpressora != ModeloImpressora.Fiscal) &&
				(comunicacao.ModeloImpressora != ModeloImpressora.MP6000))
			{
				throw new FiscalException (PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.NaoSuportado);
			}
			else
			{
                // Longer names are rejected before anything is sent; shorter ones are padded with
                // spaces.
                if (nome.Length > 19)
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.ParametroInvalido);
                }
				// Uses command 0x3B with the name padded to 19 characters, e.g. "REAIS" plus 14
				// spaces.
				Comando comando = new Comando (0x3B, nome.PadRight (19, ' '));
				comando.Origem = PririroException.OrigemException.exceptionCheque;
				comunicacao.Envia (comando);
			}
		}

		/// <summary>
		/// Programa a descrição singular das moedas como datado, dolar, peso, real, euros, etc...
		/// Parametro de até 19 caracteres.
		/// </summary>
        /// <param name="nome">19 caracteres</param>
		public void ProgramarMoedaSingular (string nome)
		{
			ImpressoraFiscal.Logger.LogMethod(this,"ProgramarMoedaSingular", nome);
            if ((comunicacao.ModeloImpressora != ModeloImpressora.MP20FI) && (comunicacao.ModeloImpressora != ModeloImpressora.Fiscal) &&
                (comunicacao.ModeloImpressora != ModeloImpressora.MP6000))
			{
				throw new FiscalException (PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.NaoSuportado);
			}
            else
            {
                if (nome.Length > 19)
                {
                    throw new ParametroInvalidoException(PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.ParametroInvalido);
                }
                // Sends command 0x3A; ProgramarMoedaPlural sends 0x3B.
                Comando comando = new Comando(0x3A, nome.PadRight(19, ' '));
                comando.Origem = PririroException.OrigemException.exceptionCheque;
                comunicacao.Envia(comando);
			}
		}

		/// <summary>
		/// Vira o cheque atual.
		/// </summary>
		public void VirarCheque()
		{
			ImpressoraFiscal.Logger.LogMethod(this,"VirarCheque");
			// Flipping uses the two-byte command 0x3E 0x4D and is accepted on all four models that
			// can print.
			if ((comunicacao.ModeloImpressora == ModeloImpressora.MP20FI) ||
				(comunicacao.ModeloImpressora == ModeloImpressora.Fiscal) ||
                (comunicacao.ModeloImpressora == ModeloImpressora.MP6000) ||
                (comunicacao.ModeloImpressora == ModeloImpressora.MP20FI2))
			{
				Comando comando;

                comando = new Comando(new byte[] { 0x3E, 0x4D });
				comando.Origem = PririroException.OrigemException.exceptionCheque;
				comunicacao.Envia (comando);
			}
			else
			{
				throw new FiscalException (PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.NaoSuportado);
			}
		}

            #endregion

            #region Private


		/// <summary>
		/// Lê o arquivo de configurações passado o nro do banco, que contêm os valores das posições do cheque.
		/// </summary>
		/// <param name="CodigoBanco"></param>
		private void LerArquivoConfiguracoes (int CodigoBanco)
		{
			XmlTextReader xml;
			
			try
			{
				// configFile is a relative name, so it is resolved against the process's current
				// directory. A null XmlResolver keeps the reader from fetching external resources.
				FileStream arq = new FileStream (configFile, FileMode.Open);
				xml = new XmlTextReader (arq);
				xml.XmlResolver = null;
			}
			catch (Exception ex)
			{
				throw new FiscalException (PririroException.OrigemException.exceptionCheque , 
					PririroException.CodigoErro.ErroDeArquivo, "Erro ao abrir o arquivo de configuracao dos bancos", ex);
			}

			string modeloImpressora;
			
			// MP6000 is matched by the fixed text "MP6000", other models by their enum name, so
			// the model attribute in the file must spell it exactly that way.
			if (comunicacao.ModeloImpressora == ModeloImpressora.MP6000)
			{
				modeloImpressora = "MP6000";
			}
			else
			{
				modeloImpressora = comunicacao.ModeloImpressora.ToString();
			}

			bool achou = false;

			try
			{
				while (xml.Read())
				{		
					// Only the first attribute of each element is compared, by position and not by
					// name.
					if ((xml.MoveToContent() == XmlNodeType.Element) && (xml.Name == "ModeloImpressora") && (xml.GetAttribute(0) == modeloImpressora))
					{						
						while (xml.Read())
						{
							// Reaching the end of the matched model element ends the search with
							// achou still false.
							if ((xml.MoveToContent() == XmlNodeType.EndElement) && (xml.Name == "ModeloImpressora"))
								break;
							// The bank code is compared after zero-padding to three digits: 1
							// gives "001", 237 stays "237". Longer codes are not cut.
							if ((xml.MoveToContent() == XmlNodeType.Element) && (xml.Name == "Cheque") && (xml.GetAttribute (0) == CodigoBanco.ToString().PadLeft (3,'0')))
							{
								// The two reads step over exactly two nodes. XmlTextReader returns
								// whitespace nodes by default, so the file's layout must put the
								// column element right there.
								xml.Read ();
								xml.Read ();

								// Eight column attributes are read by position. Convert.ToByte
								// throws on non-numeric text or values outside 0-255; that is
								// reported below as ErroDeArquivo, and posicoes may already be
								// partly overwritten.
								this.posicoes.colunaValorNumerico = Convert.ToByte (xml.GetAttribute(0));
								this.posicoes.colunaExtenso1 = Convert.ToByte (xml.GetAttribute(1));
								this.posicoes.colunaExtenso2 = Convert.ToByte (xml.GetAttribute(2));
								this.posicoes.colunaFavorecido = Convert.ToByte (xml.GetAttribute(3));
								this.posicoes.colunaCidade = Convert.ToByte (xml.GetAttribute(4));
								this.posicoes.colunaDia = Convert.ToByte (xml.GetAttribute(5));
								this.posicoes.colunaMes = Convert.ToByte (xml.GetAttribute(6));
								this.posicoes.colunaAno = Convert.ToByte (xml.GetAttribute(7));
								
								// Three more reads must land on the line element, whose first five
								// attributes become the line bytes.
								xml.Read ();
								xml.Read ();
								xml.Read ();

								this.posicoes.LinhaValorNumerico = Convert.ToByte (xml.GetAttribute(0));
								this.posicoes.LinhaExtenso1 = Convert.ToByte (xml.GetAttribute(1));
								this.posicoes.LinhaExtenso2 = Convert.ToByte (xml.GetAttribute(2));
								this.posicoes.LinhaFavorecido = Convert.ToByte (xml.GetAttribute(3));
								this.posicoes.LinhaCidadeData = Convert.ToByte (xml.GetAttribute(4));

								achou = true;
								break;
							}
						}

						// Stops after the first matching model element; a bank missing from it
						// raises the error below.
						break;
					}
				}
			}
			catch (Exception ex)
			{
				throw new FiscalException (PririroException.OrigemException.exceptionCheque , 
					PririroException.CodigoErro.ErroDeArquivo, "Erro ao ler o arquivo de configuracao dos bancos", ex);
			}
			finally
			{
				// The reader is closed on success and on failure alike.
				xml.Close ();
			}

			if (!achou)
				throw new FiscalException (PririroException.OrigemException.exceptionCheque , 
					PririroException.CodigoErro.ErroDeArquivo, "Banco nao encontrado no arquivo de configuracao dos bancos");
		}
            #endregion

		#endregion


		#region Properties
		
		
            #region Public
		/// <summary>
		/// Per-bank print positions, filled by LerArquivoConfiguracoes. Field order matches both
		/// the attribute order in the file and the byte order in the print frame.
		/// </summary>
		private struct Posicoes
		{
			public byte colunaValorNumerico;
			public byte colunaExtenso1;
			public byte colunaExtenso2;
			public byte colunaFavorecido;
			public byte colunaCidade;
			public byte colunaDia;
			public byte colunaMes;
			public byte colunaAno;

			public byte LinhaValorNumerico;
			public byte LinhaExtenso1;
			public byte LinhaExtenso2;
			public byte LinhaFavorecido;
			public byte LinhaCidadeData;
		};

		/// <summary>
		/// Status do cheque.
		/// </summary>
		public enum StatusCheque : byte
		{
			/// <summary>
			/// These are the values the Status getter returns; the numbers belong to this enum and
			/// are not read from the printer.
			/// </summary>
			ImpressoraOK = 0,
			ChequeEmImpressao = 1,
			ChequePosicionado = 2,
			AguardandoCheque = 3,
			ChequeNaoOk = 4
		}

		/// <summary>
		/// Cidade do cheque atual.
		/// </summary>
		public string Cidade
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"Cidade", this.cidade);
				return this.cidade;
			}
			set 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"Cidade", null, value);
				this.cidade = value;
			}
		}

		/// <summary>
		/// Data do cheque atual.
		/// </summary>
		public DateTime Data
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"Data", this.data);
				return this.data;			
			}
			set 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"Data", null, value);
				this.data = value;
			}
		}

		/// <summary>
		/// Retorna ou programa o favorecido do cheque atual.
		/// </summary>
		public string Favorecido
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"Favorecido", this.favorecido);
				return this.favorecido;
			}
			set 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"Favorecido", null, value);
				this.favorecido = value;
			}
		}

		/// <summary>
		/// Retorna ou programa se vai ser impresso no verso do cheque.
		/// As mensagens adicionais são impressas entre o verso e a folha.
		/// </summary>
		public bool ImpressaoVerso
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"ImpressaoVerso", this.impressaoVerso);
				return this.impressaoVerso;
			}
			set 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"ImpressaoVerso", null, value);
				this.impressaoVerso = value;
			}
		}

		/// <summary>
		/// Retorna ou programa o offset de linhas da parte verso do cheque.
		/// </summary>
		public int LinhasOffset
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"LinhasOffset", this.linhasOffset);
				return this.linhasOffset;
			}
			set 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"LinhasOffset", null, value);
				// Accepts 1 through 34; 0 or 35 throws and keeps the old value. The attempt is
				// logged before the check, so rejected values also reach the log.
				if ((value <= 0) || (value >= 35))
				{
					throw new ParametroInvalidoException (PririroException.OrigemException.exceptionCheque, 
						PririroException.CodigoErro.ParametroInvalido, "O valor deve ser maior que 0 e menor que 35!"); 
				}
				else
				{
					this.linhasOffset = value;
				}
			}
		}

		/// <summary>
		/// Retorna ou programa a mensagem do cheque atual.
		/// </summary>
		public string Mensagem
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"Mensagem", this.mensagem, null);
				return this.mensagem;
			}
			set 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"Mensagem", null, value);
				this.mensagem = value;
			}
		}

		/// <summary>
		/// Retorna ou programa o número do banco do cheque atual.
		/// </summary>
		public int NumeroBanco
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"NumeroBanco", this.numeroBanco);
				return this.numeroBanco;
			}
			set 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"NumeroBanco", null, value);			
				this.numeroBanco = value;
			}
		}

		/// <summary>
		/// Retorna o status do cheque atual.
		/// </summary>
		public StatusCheque Status
		{
			get 
			{
				if ((comunicacao.ModeloImpressora == ModeloImpressora.MP20FI) || 
					(comunicacao.ModeloImpressora == ModeloImpressora.Fiscal) || (comunicacao.ModeloImpressora == ModeloImpressora.MP6000) ||
                    (comunicacao.ModeloImpressora == ModeloImpressora.MP20FI2))
				{                    
                    // The reply is a single ASC character at offset 0.
                    ParametroRetorno[] parametrosRetorno = 
					    {
						    new ParametroRetorno (0, 1, ParametroRetorno.TipoFormato.ASC)
					    };

					Comando comando;

                    // Two-byte status query 0x3E 0x30, sent with no data.
                    comando = new Comando(new byte[] { 0x3E, 0x30 }, null, parametrosRetorno, Comando.PosicaoST1.posicao1, 15);
					comando.Origem = PririroException.OrigemException.exceptionCheque;
					// SkipEvent is set around the query so the status read does not raise the
					// usual event; it is cleared even when Envia throws.
					ImpressoraFiscal.SkipEvent = true;
					try
					{
						comunicacao.Envia (comando);
					}
					finally
					{
						ImpressoraFiscal.SkipEvent = false;
					}

					byte bytePosicionado;

					// The status byte is the character code of the first reply character.
					bytePosicionado = Convert.ToByte (comunicacao.Recebe()[0]);

					// Bits 4 and 8 both clear means the cheque is being printed; bit 4 clear with
					// bit 8 set means waiting.
					if (((bytePosicionado & 4) == 0) && ((bytePosicionado & 8) == 0))
					{
						ImpressoraFiscal.Logger.LogProperty(this,"Status", StatusCheque.ChequeEmImpressao);
						return StatusCheque.ChequeEmImpressao;
					}
					else if (((bytePosicionado & 4) == 0) && ((bytePosicionado & 8) != 0))
					{
						ImpressoraFiscal.Logger.LogProperty(this,"Status", StatusCheque.AguardandoCheque);
						return StatusCheque.AguardandoCheque;
					}
					else if (((bytePosicionado & 4) != 0) && ((bytePosicionado & 8) == 0) && ((bytePosicionado & 32) == 0) && ((bytePosicionado & 72) == 0))
					{
						ImpressoraFiscal.Logger.LogProperty(this,"Status", StatusCheque.ChequePosicionado);
						return StatusCheque.ChequePosicionado;
					}
					else if (((bytePosicionado & 4) != 0) && ((bytePosicionado & 8) == 0) && ((bytePosicionado & 32) != 0) && ((bytePosicionado & 72) != 0))
					{
						ImpressoraFiscal.Logger.LogProperty(this,"Status", StatusCheque.ImpressoraOK);
						return StatusCheque.ImpressoraOK;
					}
					else
					{
						ImpressoraFiscal.Logger.LogProperty(this,"Status", StatusCheque.ChequeNaoOk);
						return StatusCheque.ChequeNaoOk;
					}
				}
				else
				{
					throw new FiscalException (PririroException.OrigemException.exceptionCheque, PririroException.CodigoErro.NaoSuportado);
				}
			}
		}
		
		/// <summary>
		/// Retorna ou programa o valor (monetário) do cheque atual.
		/// </summary>
		public decimal Valor
		{
			get 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"Valor", this.valor);
				return this.valor;
			}
			set 
			{
				ImpressoraFiscal.Logger.LogProperty(this,"Valor", null, value);
				this.valor = value;
			}
		}
            #endregion
 
		#endregion


		#region Private Atributes
		/// <summary>
		/// Relative file name read by LerArquivoConfiguracoes on each print.
		/// </summary>
		private const string configFile = "bancos.xml";
		private string cidade = "";
		/// <summary>
		/// Data defaults to the moment the object was built, not the moment of printing.
		/// </summary>
		private DateTime data = DateTime.Now;
		private string favorecido = "";
		private bool impressaoVerso;
		private int linhasOffset;
		private string mensagem = "";
		private int numeroBanco;
		/// <summary>
		/// Overwritten from the configuration file on every Imprimir call before it is packed.
		/// </summary>
		private Posicoes posicoes;
        private ComunicacaoFiscal comunicacao;
        private decimal valor;
        private Validacao valida;
		#endregion

	}
}
