/*
 * Holds an ordered list of PagamentoEfetuado objects that only this assembly can add to or clear,
 * and gives other callers read-only access through enumeration, a count, lookup by position and
 * lookup by description. Clone builds a new collection holding the result of each payment's own
 * Clone, in the original order.
 */
using System;
using System.Collections;


namespace Pririro.Fiscal.ECF.CupomFiscal
{
    /// <include file='..\IncludeDocumentation.xml' path='PririroFiscalDoc/*[@name="PagamentosEfetuados"]'/>
    [Serializable]
    public class PagamentosEfetuados : IEnumerable, ICloneable
    {
        /// <summary>
        /// Starts with room for two payments and grows as payments are added.
        /// </summary>
        private ArrayList list = new ArrayList(2);


        internal PagamentosEfetuados()
        {
        }

        internal void Adicionar(PagamentoEfetuado pagamento)
        {
            list.Add(pagamento);
        }

        internal void Clear()
        {
            this.list.Clear();
        }


        #region ICloneable Members

        /// <include file='..\IncludeDocumentation.xml' path='PririroFiscalDoc/*[@name="PagamentosEfetuados_Clone"]'/>
        public object Clone()
        {
            PagamentosEfetuados pagamentos = new PagamentosEfetuados();
            foreach (PagamentoEfetuado pagamento in this)
            {
                pagamentos.Adicionar((PagamentoEfetuado)pagamento.Clone());
            }
            return pagamentos;
        }

        #endregion

        #region IEnumerable Members

        /// <include file='..\IncludeDocumentation.xml' path='PririroFiscalDoc/*[@name="PagamentosEfetuados_GetEnumerator"]'/>
        public IEnumerator GetEnumerator()
        {
            return this.list.GetEnumerator();
        }

        #endregion

        /// <include file='..\IncludeDocumentation.xml' path='PririroFiscalDoc/*[@name="PagamentosEfetuados_Count"]'/>
        public int Count
        {
            get { return this.list.Count; }
        }

        /// <include file='..\IncludeDocumentation.xml' path='PririroFiscalDoc/*[@name="PagamentosEfetuados_this_string"]'/>
        public PagamentoEfetuado[] this[string descricao]
        {
            get
            {
                // Matches are queued in enumeration order, so the returned array keeps the order
                // in which the payments were added.
                Queue fifo = new Queue(2);

                foreach (PagamentoEfetuado pagamento in this)
                {
                    // Ordinary string equality, so the match is exact and case-sensitive.
                    if (pagamento.Descricao == descricao)
                    {
                        fifo.Enqueue(pagamento);
                    }
                }

                if (fifo.Count > 0)
                {
                    PagamentoEfetuado[] ret = new PagamentoEfetuado[fifo.Count];
                    fifo.CopyTo(ret, 0);
                    return ret;
                }
                else
                {
                    // When nothing matches, callers get an empty array, never null.
                    return new PagamentoEfetuado[0];
                }
            }
        }

        /// <include file='..\IncludeDocumentation.xml' path='PririroFiscalDoc/*[@name="PagamentosEfetuados_this_int"]'/>
        public PagamentoEfetuado this[int index]
        {
            get
            {
                // A negative index or one at or past Count makes ArrayList throw
                // ArgumentOutOfRangeException, which is swallowed so the indexer returns null
                // instead.
                try
                {
                    return (PagamentoEfetuado)this.list[index];
                }
                catch (ArgumentOutOfRangeException)
                {
                }

                return null;
            }
        }
    }
}
