using System;
using System.Collections;
using System.Collections.Generic;

namespace Pririro.Fiscal.TEF
{
    /// <summary>
    /// Coleção de Transacoes. Esta coleção encapsula em uma interface genérica um Array de tamanho fixo que representa as transações futuras, armazenadas na JanelaAuxiliar do objeto ImpressoraFiscal.
    /// </summary>
    [Serializable]
    public class Transacoes : IEnumerable, ICloneable
    {
        #region Coleção de Transações

        /// <summary>
        /// A fila guarda as transações em ordem de chegada, e Remover() sempre tira a mais antiga.
        /// A capacidade 10 é só a inicial, porque a Queue cresce quando precisa.
        /// </summary>
        Queue transacoes = new Queue(10);

        #endregion
        #region Construtores
        ///<summary>
        ///Construtor da classe.
        ///</summary>
        internal Transacoes(){}
        #endregion
        #region Métodos
        /// <summary>
        /// Método utilizado para adicionar uma nova Transacao na coleção.
        /// </summary>
        /// <param name="transacao"></param>
        internal void Adicionar(Transacao transacao)
        {
            transacoes.Enqueue(transacao);
            // Toda alteração da fila anula o cache de índice, para que o indexador não leia um
            // array antigo.
            transacoesArray = null;
        }

        /// <summary>
        /// Método para percorrer todas as transações.
        /// </summary>
        public IEnumerator GetEnumerator()
        {
            return transacoes.GetEnumerator();
        }

        /// <summary>
        /// Pega transação sem remove-la da coleção
        /// </summary>
        /// <returns></returns>
        internal Transacao Peek()
        {
            return this[transacoes.Count - 1];
        }

        /// <summary>
        /// Método para remover a primeira transação da coleção.
        /// </summary>
        internal void Remover()
        {
            // Com a fila vazia, Dequeue lança InvalidOperationException.
            transacoes.Dequeue();
            transacoesArray = null;
        }

        /// <summary>
        /// Cópia da fila em array, feita sob demanda para o acesso por índice. Só vale enquanto a
        /// fila não muda.
        /// </summary>
        object[] transacoesArray = null;


        /// <summary>
        /// Método para remover uma transação da coleção.
        /// </summary>
        internal void Remover(int indice)
        {
            if (transacoesArray == null)
            {
                // A fila é reconstruída sem o elemento do índice pedido. Um índice fora da faixa
                // não remove nada, mas a ordem das demais se mantém.
                transacoesArray = transacoes.ToArray();
            }
            transacoes.Clear();
            for (int i = 0; i < transacoesArray.Length; i++)
            {
                if (i != indice)
                {
                    transacoes.Enqueue(transacoesArray[i]);
                }
            }
            if (transacoes.Count == 0)
            {
                transacoes.Clear();
            }
            transacoesArray = null;
        }

        /// <summary>
        /// Método para limpar a coleção do momento.
        /// </summary>
        internal void Clear()
        {
            transacoes.Clear();
            transacoesArray = null;
        }

        #endregion
        #region Membros Acessadores

        /// <summary>
        /// Obtém a quantidade de transações contidas na coleção.
        /// </summary>
        public int Count
        {
            get { return this.transacoes.Count; }
        }

        /// <summary>
        /// Método de acesso da coleção de transações.
        /// </summary>
        /// <param name="indice">Índice da transação na coleção</param>
        /// <returns>Retorna uma transação existente na posição indicada pelo parametro</returns>
        public Transacao this[int indice]
        {
            get
            {
                try
                {
                    if (transacoesArray == null)
                    {
                        // Com um índice fora da faixa, a leitura do array lança
                        // IndexOutOfRangeException.
                        transacoesArray = transacoes.ToArray();
                    }
                    return (Transacao)transacoesArray[indice];
                }
                catch
                {
                    throw;
                }
            }
        }

        public object Clone()
        {
            Transacoes clonado = new Transacoes();
            foreach (Transacao transacao in this)
            {
                // Cada transação é clonada, então o clone não compartilha objetos Transacao com a
                // coleção original.
                clonado.Adicionar((Transacao)transacao.Clone());
            }
            return clonado;
        }

        #endregion
    }
}
