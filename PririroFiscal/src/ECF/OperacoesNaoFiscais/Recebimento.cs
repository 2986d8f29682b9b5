using System;

using Pririro.Fiscal.ECF;

namespace Pririro.Fiscal.ECF.OperacoesNaoFiscais
{
	[Serializable]
    public sealed class Recebimento : ICloneable
	{
        #region Buffer
        internal bool itemVendido;
        internal short numeroSeq;
        private decimal acrescimo;
        private decimal desconto;
        private short indiceTot;
        private string nomeTot;
        [NonSerialized]
        private EstadoRecebimento statusClass;
        internal RecebimentoStatus status;
        private TipoAcrescimoDesconto tipoAcrescimoDesconto;
        private decimal valor;
        #endregion

        #region Construtores
        /// <summary>
        /// Construtor default da classe Recebimento
        /// </summary>
		internal Recebimento()
		{
			indiceTot = -1;
			nomeTot = "";
            tipoAcrescimoDesconto = TipoAcrescimoDesconto.Valor;
		}

        /// <summary>
        /// Construtor do recebimento indicando o índice referente ao totalizador no banco de dados
        /// </summary>
        /// <param name="indice">Índice do totalizador no banco de dados</param>
        /// <param name="valor">Valor recebido</param>
        public Recebimento(short indice, decimal valor)
        {
            indiceTot = -1;
            nomeTot = "";
            tipoAcrescimoDesconto = TipoAcrescimoDesconto.Valor;

            IndiceTotalizador = indice;
            Valor = valor;
        }

        /// <summary>
        /// Construtor do recebimento indicando o nome do totalizador
        /// </summary>
        /// <param name="nomeTot">Nome do totalizador</param>
        /// <param name="valor">Valor do recebimento</param>
        public Recebimento(string nomeTot, decimal valor)
        {
            this.nomeTot = "";
            indiceTot = -1;
            tipoAcrescimoDesconto = TipoAcrescimoDesconto.Valor;

            NomeTotalizador = nomeTot;
            Valor = valor;
        }
        #endregion

        #region ICloneable Members
        /// <summary>
        /// Passa os valores de um recebimento para outro
        /// </summary>
        /// <returns>Retorna um objeto recebimento com os valores de outro</returns>
		public object Clone()
		{
			Recebimento r = new Recebimento(this.IndiceTotalizador, this.Valor);
			r.indiceTot = this.indiceTot;
			r.numeroSeq = this.numeroSeq;
			r.nomeTot = this.nomeTot;
			r.valor = this.valor;
			r.desconto = this.desconto;
			r.acrescimo = this.acrescimo;
            r.tipoAcrescimoDesconto = this.tipoAcrescimoDesconto;
			r.status = this.status;
			r.itemVendido = this.itemVendido;
            return r;
		}
		#endregion

		#region Propriedades
        /// <summary>
        /// Propriedade de acréscimo do recebimento
        /// </summary>
		public decimal Acrescimo
		{
			get
			{
				return acrescimo;
			}

			set
			{
				acrescimo = value;
			}
        }

        /// <summary>
        /// Propriedade de desconto do recebimento
        /// </summary>
        public decimal Desconto
        {
            get
            {
                return desconto;
            }

            set
            {
                desconto = value;
            }

        }

        /// <summary>
        /// Retorna o índice do totalizador no banco de dados
        /// </summary>
        public short IndiceTotalizador
        {
            get
            {
                return indiceTot;
            }

            set
            {
                indiceTot = value;
            }

        }

        /// <summary>
        /// Retorna o nome do totalizador do recebimento
        /// </summary>
        public string NomeTotalizador
        {
            get
            {
                return nomeTot;
            }

            set
            {
                nomeTot = value;
            }

        }

        /// <summary>
        /// Propriedade com o valor do número sequencial do recebimento
        /// </summary>
		public short NumeroSequencial
		{
			get
			{
				return numeroSeq;
			}

		}

        /// <summary>
        /// Retorna o estado de impressão do recebimento
        /// </summary>
        public EstadoRecebimento Status
        {
            get
            {
                if (statusClass == null)
                    statusClass = new EstadoRecebimento(this);
                return statusClass;
            }

        }

		public TipoAcrescimoDesconto TipoAcrescimoDesconto
		{
			get
			{
				return tipoAcrescimoDesconto;
			}

			set
			{
				tipoAcrescimoDesconto = value;
			}

		}

        /// <summary>
        /// Propriedade com o valor do recebimento
        /// </summary>
		public decimal Valor
		{
			get
			{
				return valor;
			}

			set
			{
				valor = value;
			}

		}

        /// <summary>
        /// Retorna o valor do recebimento com o acréscimo
        /// </summary>
		public decimal ValorComAcrescimo
		{
			get
			{
				if(tipoAcrescimoDesconto == TipoAcrescimoDesconto.Porcentagem)
					return valor + valor * acrescimo / 100;
				else
					return valor + acrescimo;
			}

		}

        /// <summary>
        /// Retorna o valor do recebimento com o desconto
        /// </summary>
		public decimal ValorComDesconto
		{
			get
			{
				if(tipoAcrescimoDesconto == TipoAcrescimoDesconto.Porcentagem)
					return valor - valor * desconto / 100;
				else
					return valor - desconto;
			}

		}


        /// <summary>
        /// Retorna o valor total do recebimento
        /// </summary>
        public decimal ValorTotal
        {
            get
            {
                if (tipoAcrescimoDesconto == TipoAcrescimoDesconto.Porcentagem)
                    return valor + valor * acrescimo / 100 - valor * desconto / 100;
                else
                    return valor + acrescimo - desconto;
            }

        }
        #endregion

        #region Enums
        /// <summary>
        /// Classe para retornar o estado da propriedade Status da classe Recebimento
        /// </summary>
        public class EstadoRecebimento
        {
            private Recebimento recebimento;

            #region Construtores
            internal EstadoRecebimento()
            {
            }

            internal EstadoRecebimento(Recebimento recebimento)
            {
                this.recebimento = recebimento;
            }
            #endregion
            #region Propriedades
            /// <summary>
            /// Retorna se o recebimento foi registrado
            /// </summary>
            public bool Registrado
            {
                get
                {
                    return (recebimento.status & RecebimentoStatus.Registrado) != 0;
                }

            }

            /// <summary>
            /// Retorna se o recebimento foi cancelado
            /// </summary>
            public bool Cancelado
            {
                get
                {
                    return (recebimento.status & RecebimentoStatus.Cancelado) != 0;
                }

            }


            /// <summary>
            /// Retorna se o recebimento foi descontado
            /// </summary>
            public bool Desconto
            {
                get
                {
                    return (recebimento.status & RecebimentoStatus.Desconto) != 0;
                }

            }

            /// <summary>
            /// Retorna se o recebimento foi acrescido
            /// </summary>
            public bool Acrescimo
            {
                get
                {
                    return (recebimento.status & RecebimentoStatus.Acrescimo) != 0;
                }

            }
            
            /// <summary>
            /// Retorna se o recebimento não foi iniciado
            /// </summary>
            public bool NaoIniciado
            {
                get
                {
                    return recebimento.status == RecebimentoStatus.NaoIniciado;
                }

            }

            /// <summary>
            /// Retorna o estado do recebimento
            /// </summary>
            public RecebimentoStatus Estado
            {
                get
                {
                    return recebimento.status;
                }

            }
            #endregion
        }

        /// <summary>
        /// Definições do enum com o estado do recebimento
        /// </summary>
        [Flags]
        public enum RecebimentoStatus
        {
            Registrado = 0x01,
            Cancelado = 0x02,
            Desconto = 0x04,
            Acrescimo = 0x08,
            NaoIniciado = 0x00
        };
        #endregion
	}
}
