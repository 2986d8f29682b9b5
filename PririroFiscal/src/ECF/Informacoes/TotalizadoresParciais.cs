using Pririro.Fiscal.ECF;
using System;
using System.Text;

namespace Pririro.Fiscal.ECF.Informacoes
{
	//
	// Summary:
	//     Representa os totalizadores parciais (não fiscalizados na SRF) da impressora
	//     fiscal.
	public sealed class TotalizadoresParciais
	{
		/// <summary>
		/// A data block of this length selects the layout that carries separate ICMS and ISSQN
		/// amounts and the non-fiscal totals.
		/// </summary>
		private const int TAMANHO_TOTALIZADORES_PARCIAIS_CONVENIO_85 = 436;

		private decimal acrescimoICMS;

		private decimal acrescimoISSQN;

		private decimal acrescimosNaoFiscais;

		private decimal acrescimoTotal;

		private byte[] aliquotas;

		private decimal cancelamentoICMS;

		private decimal cancelamentoISSQN;

		private decimal cancelamentosNaoFiscais;

		private decimal cancelamentoTotal;

		private decimal descontoICMS;

		private decimal descontoISSQN;

		private decimal descontosNaoFiscais;

		private decimal descontoTotal;

		private decimal grandeTotal;

		private Informacao informacao;

		private decimal isencaoICMS;

		private decimal isencaoISSQN;

		private decimal isencaoTotal;

		private decimal naoIncidenciaICMS;

		private decimal naoIncidenciaISSQN;

		private decimal naoIncidenciaTotal;

		private decimal sangria;

		private decimal substituicaoICMS;

		private decimal substituicaoISSQN;

		private decimal substituicaoTotal;

		private decimal suprimento;

		private TotalizadoresNaoSujeitosICMS totalizadoresNaoSujeitosICMS;

		private Aliquotas totalizadoresTributados;

		private decimal[] valorTotalizadoresTributados = new decimal[1];

		internal TotalizadoresParciais(Informacao informacao, byte[] dadosTotalizadores, int tamanhoDados)
		{
			this.informacao = informacao;
			aliquotas = informacao.BuscarAliquotas();
			Montar(dadosTotalizadores, tamanhoDados);
		}

		//
		// Summary:
		//     Construtor
		//
		// Parameters:
		//   informacao:
		//     Informacacao adquirida.
		//
		//   totalizadoresDadosReducao:
		//     Faixa de informações na impressora relativo ao tamanho e o formato da consulta
		//     de totalizadores.
		//
		//   aliquotasDadosReducao:
		//     Faixa de informações da aliquota retornadas pela impressora
		//
		//   tamanhoDados:
		//     Tamanho utilizado como referência dos dados dos totalizadores.
		internal TotalizadoresParciais(Informacao informacao, byte[] totalizadoresDadosReducao, byte[] aliquotasDadosReducao, int tamanhoDados)
		{
			this.informacao = informacao;
			aliquotas = aliquotasDadosReducao;
			Montar(totalizadoresDadosReducao, tamanhoDados);
		}

		//
		// Summary:
		//     Retorna o valor de cada aliquota em um array decimal.
		//
		// Returns:
		//     Array decimal com o valor das aliquotas
		internal decimal[] BuscarValorTotalizadoresTributados()
		{
			Logger.LogMethod(this, "BuscarValorTotalizadoresTributados");
			Logger.LogReturn(valorTotalizadoresTributados);
			return valorTotalizadoresTributados;
		}

		/// <summary>
		/// Decodes packed BCD fields into reais. For example, 7 bytes give 14 digits, and
		/// 00000000012345 / 100 gives 123.45.
		/// </summary>
		private void Montar(byte[] dados, int tamanhoDados)
		{
			// When the length is wrong, every total stays zero and totalizadoresTributados stays
			// null, which ToString leaves out.
			if (dados == null || dados.Length != tamanhoDados)
			{
				return;
			}
			valorTotalizadoresTributados = informacao.BuscarValorTotalizadoresTributados();
			totalizadoresTributados = new Aliquotas(aliquotas, valorTotalizadoresTributados, informacao.BuscarFlagAliquotasISS());
			byte[] dado = new byte[7];
			// The two layouts differ in their offsets and in the description width of the non-ICMS
			// totalizers, which is 28 here and 50 in the other layout.
			if (tamanhoDados == TAMANHO_TOTALIZADORES_PARCIAIS_CONVENIO_85)
			{
				totalizadoresNaoSujeitosICMS = new TotalizadoresNaoSujeitosICMS(informacao.BuscarDescricaoTotalizadoresNaoSujeitosICMS(), informacao.BuscarValorTotalizadoresNaoSujeitosICMS(), informacao.BuscarContadoresTotalizadoresNaoSujeitosICMS(), 28);
				Array.Copy(dados, 112, dado, 0, 7);
				isencaoICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 119, dado, 0, 7);
				naoIncidenciaICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 126, dado, 0, 7);
				substituicaoICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 133, dado, 0, 7);
				isencaoISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 140, dado, 0, 7);
				naoIncidenciaISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 147, dado, 0, 7);
				substituicaoISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				// The total amounts are not read from the printer in this layout. Each is the sum
				// of its ICMS and ISSQN parts.
				isencaoTotal = isencaoICMS + isencaoISSQN;
				naoIncidenciaTotal = naoIncidenciaICMS + naoIncidenciaISSQN;
				substituicaoTotal = substituicaoICMS + substituicaoISSQN;
				Array.Copy(dados, 154, dado, 0, 7);
				descontoICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 161, dado, 0, 7);
				acrescimoICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 168, dado, 0, 7);
				cancelamentoICMS = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 175, dado, 0, 7);
				descontoISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 182, dado, 0, 7);
				acrescimoISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 189, dado, 0, 7);
				cancelamentoISSQN = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				descontoTotal = descontoICMS + descontoISSQN;
				acrescimoTotal = acrescimoICMS + acrescimoISSQN;
				cancelamentoTotal = cancelamentoICMS + cancelamentoISSQN;
				Array.Copy(dados, 392, dado, 0, 7);
				sangria = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 399, dado, 0, 7);
				suprimento = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 406, dado, 0, 7);
				descontosNaoFiscais = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 413, dado, 0, 7);
				acrescimosNaoFiscais = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 420, dado, 0, 7);
				cancelamentosNaoFiscais = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				// The grand total is 9 bytes, or 18 digits, at offset 427, and ends the 436-byte
				// block exactly.
				dado = new byte[9];
				Array.Copy(dados, 427, dado, 0, 9);
				grandeTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
			}
			else
			{
				totalizadoresNaoSujeitosICMS = new TotalizadoresNaoSujeitosICMS(informacao.BuscarDescricaoTotalizadoresNaoSujeitosICMS(), informacao.BuscarValorTotalizadoresNaoSujeitosICMS(), informacao.BuscarContadoresTotalizadoresNaoSujeitosICMS(), 50);
				Array.Copy(dados, 112, dado, 0, 7);
				isencaoTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 119, dado, 0, 7);
				naoIncidenciaTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 126, dado, 0, 7);
				substituicaoTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				// This layout has no discount, surcharge or cancellation fields, so these totals
				// come from informacao, and the ICMS and ISSQN parts stay zero.
				descontoTotal = informacao.Descontos;
				acrescimoTotal = informacao.Acrescimos;
				cancelamentoTotal = informacao.Cancelamentos;
				Array.Copy(dados, 196, dado, 0, 7);
				sangria = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				Array.Copy(dados, 203, dado, 0, 7);
				suprimento = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
				// A 9-byte grand total at offset 210 needs a block of at least 219 bytes.
				dado = new byte[9];
				Array.Copy(dados, 210, dado, 0, 9);
				grandeTotal = decimal.Parse(ParametroRetorno.BCDtoString(dado)) / 100m;
			}
		}

		//
		// Summary:
		//     Retorna uma representação deste objeto para impressão.
		//
		// Returns:
		//     Representação deste objeto para impressão.
		public override string ToString()
		{
			Validacao validacao = new Validacao();
			StringBuilder stringBuilder = new StringBuilder(2670);
			// The order of these fields fixes the printed layout. Each value takes 14 columns.
			stringBuilder.Append(validacao.FormataValor(isencaoTotal, 14));
			stringBuilder.Append(validacao.FormataValor(isencaoICMS, 14));
			stringBuilder.Append(validacao.FormataValor(isencaoISSQN, 14));
			stringBuilder.Append(validacao.FormataValor(naoIncidenciaTotal, 14));
			stringBuilder.Append(validacao.FormataValor(naoIncidenciaICMS, 14));
			stringBuilder.Append(validacao.FormataValor(naoIncidenciaISSQN, 14));
			stringBuilder.Append(validacao.FormataValor(substituicaoTotal, 14));
			stringBuilder.Append(validacao.FormataValor(substituicaoICMS, 14));
			stringBuilder.Append(validacao.FormataValor(substituicaoISSQN, 14));
			stringBuilder.Append(validacao.FormataValor(descontoTotal, 14));
			stringBuilder.Append(validacao.FormataValor(descontoICMS, 14));
			stringBuilder.Append(validacao.FormataValor(descontoISSQN, 14));
			stringBuilder.Append(validacao.FormataValor(acrescimoTotal, 14));
			stringBuilder.Append(validacao.FormataValor(acrescimoICMS, 14));
			stringBuilder.Append(validacao.FormataValor(acrescimoISSQN, 14));
			stringBuilder.Append(validacao.FormataValor(cancelamentoTotal, 14));
			stringBuilder.Append(validacao.FormataValor(cancelamentoICMS, 14));
			stringBuilder.Append(validacao.FormataValor(cancelamentoISSQN, 14));
			stringBuilder.Append(validacao.FormataValor(descontosNaoFiscais, 14));
			stringBuilder.Append(validacao.FormataValor(acrescimosNaoFiscais, 14));
			stringBuilder.Append(validacao.FormataValor(cancelamentosNaoFiscais, 14));
			stringBuilder.Append(validacao.FormataValor(sangria, 14));
			stringBuilder.Append(validacao.FormataValor(suprimento, 14));
			stringBuilder.Append(validacao.FormataValor(grandeTotal, 14));
			if (totalizadoresTributados != null)
				stringBuilder.Append(totalizadoresTributados.ToString());
			// Fills every unregistered rate slot with 24 blanks, so the rate section always spans
			// 16 slots.
			for (int i = 0; i < 16 - (totalizadoresTributados == null ? 0 : totalizadoresTributados.Count); i++)
			{
				stringBuilder.AppendFormat(System.Globalization.CultureInfo.CurrentCulture, "{0,-24:G}", " ");
			}
			if (totalizadoresNaoSujeitosICMS != null)
				stringBuilder.Append(totalizadoresNaoSujeitosICMS.ToString());
			return stringBuilder.ToString();
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ICMS do tipo acréscimo em reais.
		public decimal AcrescimoICMS
		{
			get
			{
				Logger.LogProperty(this, "AcrescimoICMS", acrescimoICMS);
				return acrescimoICMS;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ISSQN do tipo acréscimo em reais.
		public decimal AcrescimoISSQN
		{
			get
			{
				Logger.LogProperty(this, "AcrescimoISSQN", acrescimoISSQN);
				return acrescimoISSQN;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações de acréscimo não fiscais em reais.
		public decimal AcrescimosNaoFiscais
		{
			get
			{
				Logger.LogProperty(this, "AcrescimosNaoFiscais", acrescimosNaoFiscais);
				return acrescimosNaoFiscais;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações do tipo acréscimo em reais.
		public decimal AcrescimoTotal
		{
			get
			{
				Logger.LogProperty(this, "AcrescimoTotal", acrescimoTotal);
				return acrescimoTotal;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ICMS do tipo item cancelado em
		//     reais.
		public decimal CancelamentoICMS
		{
			get
			{
				Logger.LogProperty(this, "CancelamentoICMS", cancelamentoICMS);
				return cancelamentoICMS;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ISSQN do tipo item cancelado em
		//     reais.
		public decimal CancelamentoISSQN
		{
			get
			{
				Logger.LogProperty(this, "CancelamentoISSQN", cancelamentoISSQN);
				return cancelamentoISSQN;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações de cancelamento não fiscais em reais.
		public decimal CancelamentosNaoFiscais
		{
			get
			{
				Logger.LogProperty(this, "CancelamentosNaoFiscais", cancelamentosNaoFiscais);
				return cancelamentosNaoFiscais;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações cancelados em reais.
		public decimal CancelamentoTotal
		{
			get
			{
				Logger.LogProperty(this, "CancelamentoTotal", cancelamentoTotal);
				return cancelamentoTotal;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ICMS do tipo desconto em reais.
		public decimal DescontoICMS
		{
			get
			{
				Logger.LogProperty(this, "DescontoICMS", descontoICMS);
				return descontoICMS;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ISSQN do tipo desconto em reais.
		public decimal DescontoISSQN
		{
			get
			{
				Logger.LogProperty(this, "DescontoISSQN", descontoISSQN);
				return descontoISSQN;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações de descontos não fiscais em reais.
		public decimal DescontosNaoFiscais
		{
			get
			{
				Logger.LogProperty(this, "DescontosNaoFiscais", descontosNaoFiscais);
				return descontosNaoFiscais;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações do tipo desconto em reais.
		public decimal DescontoTotal
		{
			get
			{
				Logger.LogProperty(this, "DescontoTotal", descontoTotal);
				return descontoTotal;
			}
		}

		//
		// Summary:
		//     Valor acumulado no totalizador geral em reais.
		public decimal GrandeTotal
		{
			get
			{
				Logger.LogProperty(this, "GrandeTotal", grandeTotal);
				return grandeTotal;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ICMS do tipo isenção em reais.
		public decimal IsencaoICMS
		{
			get
			{
				Logger.LogProperty(this, "IsencaoICMS", isencaoICMS);
				return isencaoICMS;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ISSQN do tipo isenção em reais.
		public decimal IsencaoISSQN
		{
			get
			{
				Logger.LogProperty(this, "IsencaoISSQN", isencaoISSQN);
				return isencaoISSQN;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações do tipo isenção em reais.
		public decimal IsencaoTotal
		{
			get
			{
				Logger.LogProperty(this, "IsencaoTotal", isencaoTotal);
				return isencaoTotal;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ICMS do tipo não-incidência em
		//     reais.
		public decimal NaoIncidenciaICMS
		{
			get
			{
				Logger.LogProperty(this, "NaoIncidenciaICMS", naoIncidenciaICMS);
				return naoIncidenciaICMS;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ISSQN do tipo não-incidência em
		//     reais.
		public decimal NaoIncidenciaISSQN
		{
			get
			{
				Logger.LogProperty(this, "NaoIncidenciaISSQN", naoIncidenciaISSQN);
				return naoIncidenciaISSQN;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações do tipo não-incidência em reais.
		public decimal NaoIncidenciaTotal
		{
			get
			{
				Logger.LogProperty(this, "NaoIncidenciaTotal", naoIncidenciaTotal);
				return naoIncidenciaTotal;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações de sangria em reais.
		public decimal Sangria
		{
			get
			{
				Logger.LogProperty(this, "Sangria", sangria);
				return sangria;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ICMS do tipo Substituição Tributária
		//     em reais.
		public decimal SubstituicaoICMS
		{
			get
			{
				Logger.LogProperty(this, "SubstituicaoICMS", substituicaoICMS);
				return substituicaoICMS;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações tributadas por ISSQN do tipo Substituição Tributária
		//     em reais.
		public decimal SubstituicaoISSQN
		{
			get
			{
				Logger.LogProperty(this, "SubstituicaoISSQN", substituicaoISSQN);
				return substituicaoISSQN;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações do tipo Substituição Tributária em reais.
		public decimal SubstituicaoTotal
		{
			get
			{
				Logger.LogProperty(this, "SubstituicaoTotal", substituicaoTotal);
				return substituicaoTotal;
			}
		}

		//
		// Summary:
		//     Valor acumulado nas operações de suprimento em reais.
		public decimal Suprimento
		{
			get
			{
				Logger.LogProperty(this, "Suprimento", suprimento);
				return suprimento;
			}
		}

		//
		// Summary:
		//     Totalizadores não sujeitos ao ICMS.
		public TotalizadoresNaoSujeitosICMS TotalizadoresNaoSujeitosICMS
		{
			get
			{
				Logger.LogProperty(this, "TotalizadoresNaoSujeitosICMS", totalizadoresNaoSujeitosICMS);
				return totalizadoresNaoSujeitosICMS;
			}
		}

		//
		// Summary:
		//     Totalizadores das alíquotas.
		public Aliquotas TotalizadoresTributados
		{
			get
			{
				Logger.LogProperty(this, "Aliquotas", totalizadoresTributados);
				return totalizadoresTributados;
			}
		}
	}
}
