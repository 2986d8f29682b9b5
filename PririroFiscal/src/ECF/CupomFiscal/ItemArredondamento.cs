/*
 * Receipt item with a rounding flag and tighter size limits, which it applies through overrides of
 * the base item's validation and formatting hooks. Changing the unit of measure resets the item's
 * status to NaoValidado.
 */
namespace Pririro.Fiscal.ECF.CupomFiscal {
    using System;

    [Serializable]
    public class ItemArredondamento : ItemExtendido {
        #region Constantes
        public const short TAMANHO_DESCONTO_VALOR_ARREDONDAMENTO = 10;
        public const short TAMANHO_MAXIMO_CODIGO_ARREDONDAMENTO = 14;
        public const short TAMANHO_MAXIMO_DESCRICAO_ARREDONDAMENTO = 200;
        public const short TAMANHO_UNIDADE_MEDIDA = 2;
        public const short TAMANHO_VALOR_UNITARIO_ARREDONDAMENTO = 9;
        #endregion
        #region Atributos
        private bool m_Arredondamento;
        #endregion

        #region Override
        /// <summary>
        /// The inherited Clone(item) fills the shared fields first, then the flag and the unit of
        /// measure are copied explicitly.
        /// </summary>
        public override Object Clone() {
            ItemArredondamento item = new ItemArredondamento();

            this.Clone(item);
            item.m_Arredondamento = this.m_Arredondamento;
            item.unidadeMedida = this.unidadeMedida;
            return item;
        }
        #endregion
        #region Validações
        /// <summary>
        /// Only the length is checked: a 14-character code passes and a 15-character one fails.
        /// </summary>
        protected override bool CodigoValido() {
            if (m_codigo.Length > TAMANHO_MAXIMO_CODIGO_ARREDONDAMENTO) {
                return false;
            } else {
                return true;
            }
        }
        #endregion

        #region Propriedades
        public bool Arredondamento {
            get {
                return m_Arredondamento;
            }
            set {
                m_Arredondamento = value;
            }
        }
        /// <summary>
        /// Derived limit: 10 - 2 = 8.
        /// </summary>
        protected override short TamanhoMaximoDescontoValor {
            get { return (TAMANHO_DESCONTO_VALOR_ARREDONDAMENTO - 2); }
        }
        /// <summary>
        /// 9 - 1 = 8, so the discount and unit-value limits end up equal.
        /// </summary>
        protected override short TamanhoMaximoValorUnitario {
            get { return (TAMANHO_VALOR_UNITARIO_ARREDONDAMENTO - 1); }
        }
        public string UnidadeMedida {
            get { return unidadeMedida; }
            set {
                // Assigning the current value again keeps the item's existing status.
                if (this.unidadeMedida != value) {
                    this.unidadeMedida = value;
                    this.m_status = StatusItem.NaoValidado;
                }
            }
        }
        #endregion

        override internal void FormatarValores() {
            base.FormatarValores();
        }

    }
}
