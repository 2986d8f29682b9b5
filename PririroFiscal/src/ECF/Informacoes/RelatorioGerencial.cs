using System.Text;
using System.Globalization;

namespace Pririro.Fiscal.ECF.Informacoes
{
    /// <summary>
    /// Objetos que contém informações sobre Relatórios Gerenciais programados na impressora.
    /// </summary>
    public sealed class RelatorioGerencial
    {
        #region Atributos
        internal int contador;
        internal string descricao;
        internal int indice;
        #endregion

        #region Construtores
        internal RelatorioGerencial()
        { }
        #endregion

        #region Métodos Públicos
        /// <summary>
        /// Retorna uma cópia do objeto
        /// </summary>
        public object Clone()
        {
            RelatorioGerencial ret = new RelatorioGerencial();
            ret.indice = indice;
            ret.descricao = descricao;
            ret.contador = contador;
            return ret;
        }
        /// <summary>
        /// Retorna uma string no formato do Buffer do ECF
        /// </summary>
        public override string ToString()
        {
            Validacao val = new Validacao();
            StringBuilder aux = new StringBuilder(25);            
            // Buffer layout: two-digit index, four-digit counter, then the description
            // left-aligned in 19 characters; longer descriptions are not cut.
            aux.AppendFormat(CultureInfo.CurrentCulture, "{0:00}", indice);    
            aux.Append(val.FormataValor(contador, 4));    
            aux.AppendFormat(CultureInfo.CurrentCulture, "{0,-19:G}", descricao);    
            return aux.ToString();
        }
        #endregion

        #region Propriedades
        /// <summary>
        /// Obtém o contador de utilização do Relatório Gerencial.
        /// </summary>
        public int Contador
        {
            get 
            {
                ImpressoraFiscal.Logger.LogProperty(this, "Contador", contador, null);
                return contador; 
            }
        }

        /// <summary>
        /// Obtém a Descrição do Relatório Gerencial.
        /// </summary>
        public string Descricao
        {
            get 
            {
                ImpressoraFiscal.Logger.LogProperty(this, "Descricao", descricao, null);
                return descricao; 
            }
        }

        /// <summary>
        /// Obtém o Indice do Relatório Gerencial.
        /// </summary>
        public int Indice
        {
            get 
            {
                ImpressoraFiscal.Logger.LogProperty(this, "Indice", indice, null);
                return indice;
            }
        }
        #endregion
    }
}
