using System;

namespace Pririro.Fiscal.ECF.CupomFiscal
{
	//
	// Summary:
	//     Representa o motivo pelo qual o P7 não foi adicionado a varíavel "pedidosEmEspera".
	public sealed class ParametroInvalido
	{
		//
		// Summary:
		//     Motivos pelos qual o P7 não foi adicionado a varíavel "pedidosEmEspera".
		public enum MotivoErro
		{
			//
			// Summary:
			//     A Alíquota não foi inicializada.
			AliquotaNaoInicializada,
			//
			// Summary:
			//     A Alíquota foi inicializada com um formato não definido na implementação do
			//     protocolo P7
			AliquotaFormatoIncorreto,
			//
			// Summary:
			//     O Indice da Alíquota foi inicializado com um formato não definido na implementação
			//     do protocolo P7
			AliquotaIndiceIncorreto,
			//
			// Summary:
			//     A descrição não foi inicializada.
			DescricaoNaoInicializada,
			//
			// Summary:
			//     A descrição foi inicializada com um formato não definido na implementação do
			//     protocolo P7
			DescricaoIncorreta,
			//
			// Summary:
			//     A quantidade não foi inicializada.
			QuantidadeNaoInicializada,
			//
			// Summary:
			//     A quantidade foi inicializada com um formato não definido na implementação do
			//     protocolo P7
			QuantidadeIncorreta,
			//
			// Summary:
			//     O Valor unitário não foi inicializada.
			ValorUnitarioNaoInicializado,
			//
			// Summary:
			//     O Valor unitário foi inicializada com um formato não definido na implementação
			//     do protocolo P7
			ValorUnitarioIncorreto,
			//
			// Summary:
			//     O Código não foi inicializado.
			CodigoNaoInicializado,
			//
			// Summary:
			//     O Código foi inicializado com um formato não definido na implementação do protocolo
			//     P7
			CodigoIncorreto,
			//
			// Summary:
			//     O Desconto foi inicializado com um formato não definido na implementação do protocolo
			//     P7
			DescontoIncorreto,
			//
			// Summary:
			//     O Acréscimo foi inicializado com um formato não definido na implementação do
			//     protocolo P7
			AcrescimoIncorreto,
			//
			// Summary:
			//     A Unidade de Medida foi inicializado com um formato não definido na implementação
			//     do protocolo P7
			UnidadeMedidaIncorreta
		}

		private MotivoErro motivo;

		/// <summary>
		/// Instances are created only inside the library, one per rejected item field.
		/// </summary>
		internal ParametroInvalido(MotivoErro motivo)
		{
			this.motivo = motivo;
		}

		//
		// Summary:
		//     Descrição do motivo pelo qual o P7 não foi adicionado a varíavel "pedidosEmEspera".
		public string Descricao
		{
			get
			{
				string descricao = "";
				// Marks the first capital, which is kept as it is and gets no space before it.
				bool primeiraMaiuscula = true;
				// Splits the enum name at each capital after the first and lowercases it, so
				// AliquotaNaoInicializada becomes "Aliquota nao inicializada".
				char[] letras = motivo.ToString().ToCharArray();
				foreach (char c in letras)
				{
					if (char.IsUpper(c))
					{
						if (!primeiraMaiuscula)
						{
							descricao = string.Concat(descricao, ' ', char.ToLower(c));
						}
						else
						{
							primeiraMaiuscula = false;
							descricao = string.Concat(descricao, c);
						}
					}
					else
					{
						descricao = string.Concat(descricao, c);
					}
				}
				return descricao;
			}
		}

		//
		// Summary:
		//     Motivo pelo qual o P7 não foi adicionado a varíavel "pedidosEmEspera".
		public MotivoErro Motivo
		{
			get
			{
				return motivo;
			}
		}
	}
}
