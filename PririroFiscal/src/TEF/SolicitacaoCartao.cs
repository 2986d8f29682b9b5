using System;

namespace Pririro.Fiscal.TEF
{
	public class SolicitacaoCartao : Solicitacao
	{
        #region Buffer
        private const string CODIGO_CAMPO_CUPOMVINCULADO			= "002-000";
		private const string CODIGO_CAMPO_VALOR 					= "003-000";
		private const string CODIGO_CAMPO_MOEDA 					= "004-000";
        #endregion

        #region Atributos
        private int cupomVinculado;
        private decimal valor;
        private string moeda;
        #endregion

		internal SolicitacaoCartao(int cupomVinculado, decimal valor): base("CRT")
        {
            this.moeda = "";

            MontarBuffer(cupomVinculado, valor);
        }

		/// <summary>
		/// Monta os campos obrigatórios do buffer e os inicializa
		/// </summary>
		/// <param name="cupomVinculado">Número do cupom vinculado</param>
		/// <param name="valor">Valor da compra</param>
        private void MontarBuffer(int cupomVinculado, decimal valor)
        {
            CupomVinculado = cupomVinculado;
            Valor = valor;
        }        

        #region Propriedades
        /// <summary>
		/// Número do cupom fiscal da venda que a cartao será vinculado
		/// </summary>
		public int CupomVinculado
        {
            get
            {
                return cupomVinculado;
            }
            set
            {
                if (value <= 0)
                    throw new System.ArgumentException("Valor inválido para a propriedade", "CupomVinculado");

                
                AtualizarBuffer(CODIGO_CAMPO_CUPOMVINCULADO, cupomVinculado, value);
                cupomVinculado = value;
            }
        }

        /// <summary>
		/// Moeda da solicitação
		/// </summary>
		public string Moeda
        {
            get
            {
                return moeda;
            }
            set
            {
                AtualizarBuffer(CODIGO_CAMPO_MOEDA, moeda, value);
                moeda = value;
            }
        }

		/// <summary>
		/// Valor da solicitação (uso no cartao)
		/// </summary>
		public decimal Valor
        {
            get
            {
                return valor;
            }
            set
            {
                if (value <= 0)
                    throw new System.ArgumentException("Valor inválido para a propriedade", "Valor");


                AtualizarBuffer(CODIGO_CAMPO_VALOR, valor, value);
                valor = value;
            }
        }
        #endregion
    }
}
