using System.Text;

using Pririro.Fiscal.ECF.Informacoes;
namespace Pririro.Fiscal.ECF.Informacoes
{
    /// <summary>
    /// Possui as informações sobre o totalizador não sujeito ao imposto.
    /// </summary>
    public sealed class TotalizadorNaoSujeitoICMS
    {
        internal int contador;
        internal string descricao;
        internal int indice;
        internal decimal valorAcumulado;

        internal TotalizadorNaoSujeitoICMS()
        {
        }

        /// <summary>
        /// Método para clonagem dos objetos da classe TotalizadorNaoSujeitoICMS.
        /// </summary>
        public object Clone()
        {
            // A field-by-field copy; the description string is shared, which is harmless because
            // strings are immutable.
            TotalizadorNaoSujeitoICMS o = new TotalizadorNaoSujeitoICMS();

            o.indice = this.indice;
            o.contador = this.contador;
            o.descricao = this.descricao;
            o.valorAcumulado = this.valorAcumulado;

            return o;
        }

        /// <summary>
        /// Representação formatada do totalizador não sujeito ao imposto.
        /// </summary>
        public override string ToString()
        {
            Validacao valida = new Validacao();

            // 39 = 2 (index) + 4 (counter) + 19 (description) + 14 (value), assuming FormataValor
            // returns exactly the requested width.
            StringBuilder stringRetorno = new StringBuilder( 39 );

            stringRetorno.AppendFormat( System.Globalization.CultureInfo.CurrentCulture, "{0:00}", this.indice );
            stringRetorno.Append( valida.FormataValor( this.contador, 4 ) );
            // Left-aligned and padded to 19, but a longer description is not cut, which would make
            // the result longer than 39.
            stringRetorno.AppendFormat( System.Globalization.CultureInfo.CurrentCulture, "{0,-19:G}", this.descricao );
            stringRetorno.Append( valida.FormataValor( this.valorAcumulado, 14 ) );

            return stringRetorno.ToString();
        }

        /// <summary>
        /// Obtém a quantidade de vezes que se desejou lançar o totalizador não sujeito ao ICMS.
        /// </summary>
        public int Contador
        {
            get
            {
                Pririro.Fiscal.ECF.ImpressoraFiscal.Logger.LogProperty( this, "Contador", contador, null );

                return contador;
            }
        }

        /// <summary>
        /// Obtém a descrição do totalizador não sujeito ao imposto.
        /// </summary>
        public string Descricao
        {
            get
            {
                Pririro.Fiscal.ECF.ImpressoraFiscal.Logger.LogProperty( this, "Descricao", descricao, null );

                return descricao;
            }
        }

        /// <summary>
        /// Obtém o índice do totalizador não sujeito ao imposto.
        /// </summary>
        public int Indice
        {
            get
            {
                Pririro.Fiscal.ECF.ImpressoraFiscal.Logger.LogProperty( this, "Indice", indice, null );

                return indice;
            }
        }

        /// <summary>
        /// Obtém o valor acumulado dos totalizadores não sujeitos ao ICMS.
        /// </summary>
        public decimal ValorAcumulado
        {
            get
            {
                Pririro.Fiscal.ECF.ImpressoraFiscal.Logger.LogProperty( this, "ValorAcumulado", valorAcumulado, null );

                return valorAcumulado;
            }
        }
    }
}
