using System;
using Pririro;
using Pririro.Util;
using Pririro.Texto;
using Pririro.Fiscal;

namespace Pririro.Fiscal.ECF.OperacoesNaoFiscais
{
	/// <summary>
	/// Summary description for Relatorio.
	/// </summary>
	public class Relatorio
	{
        #region Enums


        /// <summary>
		/// tipo de corte guilhotina (total ou parcial)
		/// </summary>
		public enum CorteGuilhotina
		{
			/// <summary>
			/// corte total
			/// </summary>
			total,
			/// <summary>
			/// corte parcial
			/// </summary>
			parcial
		}
		
		/// <summary>
		/// tipos de relatórios
		/// </summary>
		public enum TipoRelatorio
		{
			/// <summary>
			/// relatório vinculado
			/// </summary>
			vinculado,
			/// <summary>
			/// relatório gerencial
			/// </summary>
			gerencial
		};               
        #endregion

		#region Construtores
	
		internal Relatorio(ComunicacaoFiscal comunicacao, TipoRelatorio tipoRelatorio, OperacaoNaoFiscal opNaoFiscal)
		{
		    this.comunicacao = comunicacao;
			this.tipoRelatorio = tipoRelatorio;
			this.opNaoFiscal = opNaoFiscal;
		}
		#endregion
		
		#region private

		private ComunicacaoFiscal comunicacao;
		private OperacaoNaoFiscal opNaoFiscal;
		private TipoRelatorio tipoRelatorio;
        #endregion

        #region Metodos				
		/// <summary>
		/// Aciona a guilhotina, possibilitando o corte do papel
		/// </summary>
		/// <exception cref="Pririro.Fiscal.FiscalException">Exceção de impressora fiscal</exception>
		public void AcionarGuilhotina(CorteGuilhotina tipoCorte)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "AcionarGuilhotina");

			if ((comunicacao.ModeloImpressora != ModeloImpressora.HDM) &&
				(comunicacao.ModeloImpressora != ModeloImpressora.Fiscal) &&
				(comunicacao.ModeloImpressora != ModeloImpressora.Sweda) &&
				(comunicacao.ModeloImpressora != ModeloImpressora.ECF) &&
                (comunicacao.ModeloImpressora != ModeloImpressora.MP20FI2))
			{
				throw new FiscalException (PririroException.OrigemException.exceptionRelatorio,
					PririroException.CodigoErro.NaoSuportado);
			}
			
			// Cutting requires an open management or linked report.
			if (!opNaoFiscal.Status.GerencialAberto && !opNaoFiscal.Status.VinculadoAberto)
			{
				throw new FiscalException (PririroException.OrigemException.exceptionRelatorio,
					PririroException.CodigoErro.EndDocNaoImpresso);
			}

			Comando comando;
			if (tipoCorte == CorteGuilhotina.parcial)
			{
				// O comando é o C e os dados são os valores 27 e 105 ou 27 e 109
				comando = new Comando(0x43, new byte[] {0x1B, 0x6D});    
			}
			else                                          
			{
				comando = new Comando(0x43, new byte[] {0x1B, 0x69});
			}

			// The origin is always the linked-report one, even for a management report.
			comando.Origem = PririroException.OrigemException.exceptionRelatorioVinculado;
			comunicacao.Envia (comando);
		}

		/// <summary>        
		/// Avanca o papel N linhas e aciona a guilhotina
		/// </summary>
		/// <param name="linhas">número de linhas para avançar o papel</param>
		/// <param name="tipoCorte">indica se o comando é de corte total ou parcial</param>
		public void AvancarPapelAcionarGuilhotina (int linhas, CorteGuilhotina tipoCorte)
		{  
			ImpressoraFiscal.Logger.LogMethod (this, "AvancarPapelAcionarGuilhotina");

			// Counts above 255 are not rejected and keep only their low byte in the cast, e.g. 300
			// is sent as 44.
			if (linhas <0)
			{
				throw new FiscalException (PririroException.OrigemException.exceptionRelatorio, 
					PririroException.CodigoErro.ParametroInvalido);
			}
			
			byte[] buffer;

			if (tipoCorte == CorteGuilhotina.parcial)
			{
				buffer = new byte[]{0x3E, 0x4B, (byte)linhas, 0x01};            
			}
			else
			{
				buffer = new byte[]{0x3E, 0x4B, (byte) linhas, 0x00};
			}

			Comando comando = new Comando (buffer);
			comando.Origem = PririroException.OrigemException.exceptionRelatorioVinculado;
			comunicacao.Envia (comando);
		}

		/// <summary>
		/// Encerra a impressão de um relatório
		/// </summary>
		/// <exception cref="Pririro.Fiscal.FiscalException">Exceção de impressora fiscal</exception>
		public void Fechar()
		{
			ImpressoraFiscal.Logger.LogMethod(this, "Fechar");

			Comando comando = new Comando(0x15);

			if (this.tipoRelatorio == TipoRelatorio.gerencial)
			{
				comando.Origem = PririroException.OrigemException.exceptionRelatorioGerencial;
			}
			else
			{
				comando.Origem = PririroException.OrigemException.exceptionRelatorioVinculado;
			}

			comunicacao.Envia (comando);
			
			this.opNaoFiscal.FecharStatusRelatorio();
		}

		/// <summary>
		/// Imprime o buffer no relatório.
		/// MAX 620 Bytes.
		/// </summary>
		public void Imprimir (byte[] buffer)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "Imprimir", buffer);
            
			bool skipAnterior = ImpressoraFiscal.SkipEvent;
			ImpressoraFiscal.SkipEvent = true;
			
			byte[] buffer2;
			// Text above 620 bytes is split; the leading part is sent first by recursion and the
			// last 620 bytes after it, e.g. 1500 bytes go out as 260, 620 and 620.
			if (buffer.Length > 620)
			{
				buffer2 = new byte[buffer.Length - 620];
	
				Array.Copy (buffer, 0, buffer2, 0, buffer.Length - 620);

				byte[] buffer3 = new byte[620];
				Array.Copy (buffer, buffer.Length - 620, buffer3, 0, 620);

				buffer = buffer3;
				try
				{
					this.Imprimir (buffer2);
				}
				catch
				{
					ImpressoraFiscal.SkipEvent = skipAnterior;
					throw;
				}
			}

            Comando comando;

            if (tipoRelatorio == TipoRelatorio.gerencial)
            {
                comando = new Comando(0x14, buffer);
                comando.Origem = PririroException.OrigemException.exceptionRelatorioGerencial;
            }
            else
            {
                comando = new Comando(0x43, buffer);
                comando.Origem = PririroException.OrigemException.exceptionRelatorioVinculado;
            }

			// SkipEvent is cleared before the last block is sent, so events are held back only for
			// the earlier blocks.
			ImpressoraFiscal.SkipEvent = skipAnterior;
			comunicacao.Envia (comando);
		}
			
		/// <summary>
		/// Imprime a mensagem passada por parâmetro.
		/// </summary>
		public void Imprimir (IMensagem msg)
		{	
			ImpressoraFiscal.Logger.LogMethod(this, "Imprimir", msg);
			
			byte[] buffer = msg.Preparar (comunicacao.ModeloImpressora);
			
			this.Imprimir (buffer);
		}
		
		/// <summary>
		/// Imprime todas as mensagens passadas por parâmetro.
		/// </summary>
		public void Imprimir (Mensagens msgs)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "Imprimir", msgs);
			
			byte[] buffer = msgs.PreparaMsgs (comunicacao.ModeloImpressora);
			
			this.Imprimir (buffer);
		}

		/// <summary>
		/// Imprime o texto passado por parâmetro.
		/// </summary>
		public void Imprimir (string texto)
		{
			ImpressoraFiscal.Logger.LogMethod(this, "Imprimir", texto);
			
			this.Imprimir (Conversoes.StringToArray (texto));
		}
        #endregion

	}
}
