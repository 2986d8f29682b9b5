/*
 * Builds a cheque request, created with the code "CHQ", from individually settable fields. Each
 * setter passes its field code, the old value and the new value to AtualizarBuffer from
 * Solicitacao, then stores the new value, so the buffer and the fields change together. The value
 * and linked-coupon codes, 003-000 and 002-000, are the same ones SolicitacaoCartao uses. The
 * constructor seeds the string fields with "" and then sets the two mandatory fields through their
 * validating setters. A request therefore cannot be constructed with a non-positive coupon number
 * or value.
 */
using System;

namespace Pririro.Fiscal.TEF
{
	public class SolicitacaoCheque : Solicitacao
	{
        #region Buffer
        /// <summary>
        /// These codes are the keys given to AtualizarBuffer; each property writes only under its
        /// own code.
        /// </summary>
        private const string CODIGO_CAMPO_CMC7				= "005-000";
        private const string CODIGO_CAMPO_TIPO_PESSOA		= "006-000";
        private const string CODIGO_CAMPO_CPF_CNPJ			= "007-000";
        private const string CODIGO_CAMPO_DATA				= "008-000";
        private const string CODIGO_CAMPO_BANCO				= "033-000";
        private const string CODIGO_CAMPO_AGENCIA			= "034-000";
        private const string CODIGO_CAMPO_DIGITO_AGENCIA	= "035-000";
        private const string CODIGO_CAMPO_CONTA_CORRENTE	= "036-000";
        private const string CODIGO_CAMPO_DIGITO_CONTA		= "037-000";
        private const string CODIGO_CAMPO_NUMERO_CHEQUE		= "038-000";
        private const string CODIGO_CAMPO_DIGITO_CHEQUE		= "039-000";
		private const string CODIGO_CAMPO_VALOR				= "003-000";
        private const string CODIGO_CAMPO_CUPOM_VINCULADO	= "002-000";
        #endregion

		#region Atributos
		string cmc7;
		string tipoPessoa;
		string cpf_cnpj;
		string banco;
		string agencia;
		string digitoAgencia;
		string contaCorrente;
		string digitoContaCorrente;
		string numeroCheque;
		string digitoCheque;
		/// <summary>
		/// Never initialised in the constructor, so it holds DateTime's default until Data is set.
		/// </summary>
		DateTime data;
		decimal valor;
		int cupomVinculado;
		#endregion

		/// <summary>
		/// Strings start as "" rather than null, so the first call to each setter gives
		/// AtualizarBuffer a non-null old value.
		/// </summary>
		internal SolicitacaoCheque(int cupomVinculado, decimal valor) : base("CHQ")
		{
			this.cmc7 = "";
			this.tipoPessoa = "";
			this.cpf_cnpj = "";
			this.banco = "";
			this.agencia = "";
			this.digitoAgencia = "";
			this.contaCorrente = "";
			this.digitoContaCorrente = "";
			this.numeroCheque = "";
			this.digitoCheque = "";

			// Goes through the property setters rather than the fields, so the positive-value
			// checks and the buffer updates both apply.
			MontarBuffer(cupomVinculado, valor);
		}

		/// <summary>
		/// Monta os campos obrigatórios do buffer e os inicializa
		/// </summary>
		/// <param name="cupomVinculado">Número do cupom vinculado</param>
		/// <param name="valor">Valor da compra</param>
        private void MontarBuffer(int cupomVinculado, decimal valor)
		{
            // The coupon is set first. If it is zero or negative, the constructor throws before
            // Valor is checked or written.
            CupomVinculado = cupomVinculado;
            Valor = valor;
		}

        #region Propriedades
        /// <summary>
		/// Nº da agência do cliente
        /// </summary>
		public string Agencia
        {
            get
            {
                return agencia;
            }
            set
            {
                // AtualizarBuffer runs before the assignment because it takes the current field as
                // the old value; swapping the two lines would pass the new value as both.
                AtualizarBuffer(CODIGO_CAMPO_AGENCIA, agencia, value);
                agencia = value;
            }
        }

		/// <summary>
		/// Código do banco do correntista
		/// </summary>
		public string Banco
        {
            get
            {
                return banco;
            }
            set
            {
                AtualizarBuffer(CODIGO_CAMPO_BANCO, banco, value);
                banco = value;
            }
        }

		/// <summary>
		/// CMC7 do cheque
		/// </summary>
		public string CMC7
        {
            get
            {
                return cmc7;
            }
            set
            {
                // The string is passed on as given; no length or format check happens in this
                // class.
                AtualizarBuffer(CODIGO_CAMPO_CMC7, cmc7, value);
                cmc7 = value;
            }
        }

		/// <summary>
		/// Número da conta corrente do cliente
		/// </summary>
		public string ContaCorrente
        {
            get
            {
                return contaCorrente;
            }
            set
            {
                AtualizarBuffer(CODIGO_CAMPO_CONTA_CORRENTE, contaCorrente, value);
                contaCorrente = value;
            }
        }

		/// <summary>
		/// CPF/CNPJ do cliente
		/// </summary>
		public string CPF_CNPJ
        {
            get
            {
                return cpf_cnpj;
            }
            set
            {
                // Not validated here; any string, including "", reaches AtualizarBuffer.
                AtualizarBuffer(CODIGO_CAMPO_CPF_CNPJ, cpf_cnpj, value);
                cpf_cnpj = value;
            }
        }

		/// <summary>
		/// Número do cupom fiscal da venda que o cheque será vinculado
		/// </summary>
		public int CupomVinculado
        {
            get
            {
                return cupomVinculado;
            }
            set
            {
                // Zero or a negative number throws ArgumentException naming the property. The
                // field and the buffer are left unchanged because the check comes before
                // AtualizarBuffer.
                if (value <= 0)
                    throw new System.ArgumentException("Valor inválido para a propriedade", "CupomVinculado");


                AtualizarBuffer(CODIGO_CAMPO_CUPOM_VINCULADO, cupomVinculado, value);
                cupomVinculado = value;
            }
        }

		/// <summary>
		/// Data de emissão do cheque
		/// (DD/MM/AAAA)
		/// </summary>
		public DateTime Data
        {
            get
            {
                return data;
            }
            set
            {
                // Passed to AtualizarBuffer as a DateTime; this class does no formatting or range
                // check on it.
                AtualizarBuffer(CODIGO_CAMPO_DATA, data, value);
                data = value;
            }
        }

		/// <summary>
		/// Dígito verificador da agência
		/// </summary>
		public string DigitoAgencia
        {
            get
            {
                return digitoAgencia;
            }
            set
            {
                AtualizarBuffer(CODIGO_CAMPO_DIGITO_AGENCIA, digitoAgencia, value);
                digitoAgencia = value;
            }
        }

		/// <summary>
		/// Dígito verificador do cheque
		/// </summary>
		public string DigitoCheque
        {
            get
            {
                return digitoCheque;
            }
            set
            {
                AtualizarBuffer(CODIGO_CAMPO_DIGITO_CHEQUE, digitoCheque, value);
                digitoCheque = value;
            }
        }

		/// <summary>
		/// Dígito verificador da conta corrente
		/// </summary>
		public string DigitoContaCorrente
        {
            get
            {
                return digitoContaCorrente;
            }
            set
            {
                AtualizarBuffer(CODIGO_CAMPO_DIGITO_CONTA, digitoContaCorrente, value);
                digitoContaCorrente = value;
            }
        }

		/// <summary>
		/// Número do cheque
		/// </summary>
		public string NumeroCheque
        {
            get
            {
                return numeroCheque;
            }
            set
            {
                AtualizarBuffer(CODIGO_CAMPO_NUMERO_CHEQUE, numeroCheque, value);
                numeroCheque = value;
            }
        }

		/// <summary>
		/// Tipo de pessoa (J/F)
		/// </summary>
		public string TipoPessoa
        {
            get
            {
                return tipoPessoa;
            }
            set
            {
                // Any string is accepted; the J/F letters in the summary are not enforced here.
                AtualizarBuffer(CODIGO_CAMPO_TIPO_PESSOA, tipoPessoa, value);
                tipoPessoa = value;
            }
        }
		
		/// <summary>
		/// Valor da solicitação (uso no cheque)
		/// </summary>
		public decimal Valor
        {
            get
            {
                return valor;
            }
            set
            {
                // For example, 0.00m throws while 0.01m is written to the buffer under code
                // 003-000.
                if (value <= 0)
                    throw new System.ArgumentException("Valor inválido para a propriedade", "Valor");


                AtualizarBuffer(CODIGO_CAMPO_VALOR, valor, value);
                valor = value;
            }
        }
		#endregion
		}
}
