using System;
using System.Collections;
using System.Text;

namespace Pririro.Fiscal.ECF.Informacoes
{
    /// <summary>
    /// Lista de informações de <see cref="Departamento"/>. Nela contém todos os departamentos existentes na impressora.
    /// </summary>
    public sealed class Departamentos : IEnumerable
    {
        #region Atributos
        /// <summary>
        /// Each department occupies a 30-byte record, so 20 records fill the first 600 bytes of the
        /// response.
        /// </summary>
        private const int NUMERO_TOTAL_DEPARTAMENTOS = 20;
        /// <summary>
        /// The buffer is parsed only when its length equals exactly this value; any other length
        /// leaves the list empty.
        /// </summary>
        internal const int TAMANHO_RESPOSTA_IMPRESSORA = 600;
        private object[] arrayDepartamentos;
        internal Queue departamentos;
        #endregion

        #region Construtores
        internal Departamentos()
        {
            departamentos = new Queue(5);
        }
        internal Departamentos(byte[] dados)
        {
            departamentos = new Queue(5);
            Montar(dados);
        }
        #endregion

        #region Métodos Públicos

        /// <summary>
        /// Adiciona um objeto do tipo <see cref="Departamento"/> a coleção
        /// </summary>
        /// <param name="departamento">Informações do Departamento</param>
        internal void AdicionarDepartamento(Departamento departamento)
        {
            // A clone is queued, so later changes to the caller's object do not reach the list.
            departamentos.Enqueue(departamento.Clone());
            // Drops the cached array so the indexer rebuilds it with the new item.
            arrayDepartamentos = null;
        }

        /// <summary>
        /// Clona o objeto
        /// </summary>
        public object Clone()
        {
            // The new list clones each department again on insert, so the copy shares no
            // Departamento with this one.
            Departamentos ret = new Departamentos();
            foreach(Departamento dep in this)
            {
                ret.AdicionarDepartamento((Departamento)dep.Clone());
            }
            return ret;
        }
        /// <summary>
        /// Retorna um objeto IEnumerator para obter os Departamentos.
        /// </summary>
        /// <returns></returns>
        public IEnumerator GetEnumerator()
        {
            return departamentos.GetEnumerator();
        }

        /// <summary>
        /// Monta o objeto de acordo com o buffer retornado pela impressora
        /// </summary>
        /// <param name="dados">Buffer de resposta da impressora</param>
        private void Montar(byte[] dados)
        {
            // A null buffer or one of the wrong size is ignored without error, leaving an empty
            // list.
            if (dados != null && dados.Length == TAMANHO_RESPOSTA_IMPRESSORA)
            {
                // k advances for every record, including empty ones, so a department keeps its
                // printer position as its index even when earlier slots are blank.
                int k = 0; // Numero do Departamento (Indice - 1)
                for (int j = 0; j < NUMERO_TOTAL_DEPARTAMENTOS; j++)
                {
                    char[] bufferAux = new char[10];
                    // Record layout: bytes 0-9 BCD accumulated value, 10-19 BCD counter, 20-29
                    // description. For j = 2 the description starts at 2 * 30 + 20 = 80.
                    Array.Copy(dados, j * 30 + 20, bufferAux, 0, 10);
                    string desc = new string(bufferAux);
                    // A description whose first byte is zero marks an unprogrammed slot, which is
                    // skipped.
                    if (desc[0] != 0)
                    {
                        Departamento d = new Departamento();
                        byte[] buffer = new byte[10];
                        Array.Copy(dados, j * 30, buffer, 0, buffer.Length);
                        d.valorAcumulado = decimal.Parse(ParametroRetorno.BCDtoString(buffer));
                        // The BCD value carries four implied decimal places; 1234500 becomes
                        // 123.45.
                        d.valorAcumulado /= 10000;

                        d.indice = k + 1;
                        d.descricao = desc;
                        Array.Copy(dados, (j * 30) + 10, buffer, 0, buffer.Length);
                        d.contador = int.Parse(ParametroRetorno.BCDtoString(buffer));
                        // Integer division drops the four low digits, so a counter read as 70000
                        // becomes 7.
                        d.contador /= 10000;
                        AdicionarDepartamento(d);
                    }
                    k++;
                }
            }
        }
        /// <summary>
        /// Retorna uma string com os dados do objeto
        /// </summary>
        public override string ToString()
        {
            StringBuilder aux = new StringBuilder(600);
            foreach(Departamento dep in this)
            {
                aux.Append(dep.ToString());
            }
            return aux.ToString();
        }
        #endregion

        #region Propriedades

        /// <summary>
        /// Número de <see cref="Departamento"/> na lista.
        /// </summary>
        public int Count
        {
            get { return departamentos.Count; }
        }

        /// <summary>
        /// Obtém o Departamento na coleção que esteja no índice indicado.
        /// </summary>
        public Departamento this[int indice]
        {
            get
            {
                Departamento ret = null;
                try
                {
                    // The array snapshot is built lazily and reused until AdicionarDepartamento
                    // clears it.
                    if(this.arrayDepartamentos == null)
                    {
                        this.arrayDepartamentos = this.departamentos.ToArray();
                    }
                    // An out-of-range index is swallowed and yields null instead of throwing.
                    ret = (Departamento)this.arrayDepartamentos[indice];
                }
                catch(IndexOutOfRangeException)
                {}

                ImpressoraFiscal.Logger.LogProperty(this, "Departamento", ret, null);
                return ret;
            }
        }
        #endregion
    }
}
