namespace Pririro.Fiscal.ECF.OperacoesNaoFiscais
{
	/// <summary>
	/// Objeto representando um caracter de autenticação.
	/// </summary>
	public sealed class CaracterAutenticacao
	{
        #region Atributos
        /// <summary>
        /// 8 rows by 18 columns; each column becomes one byte of the command.
        /// </summary>
        private bool[,] matriz = new bool[8, 18];
        #endregion

        #region Métodos Internos
        /// <summary>
        /// Builds 18 bytes, one per column; row i sets bit i. A column with rows 0 and 3 set gives
        /// 1 + 8 = 9.
        /// </summary>
        internal byte[] GetComando()
		{
			byte[] ret = new byte[18];

			for(int j = 0; j < 18; j++)
			{
				byte aux = 0;
				for(int i = 0; i < 8; i++)
				{
					if(matriz[i,j])
					{
						// Each bit is added at most once per column, so the sum stays at or below
						// 255.
						aux += (byte)(1 << i);
					}
				}
				ret[j] = aux;
			}
			return ret;
		}
        #endregion

        #region Métodos Públicos

        /// <summary>
        /// Muda o valor de uma coluna.
        /// </summary>
        /// <param name="coluna">Coluna que deseja modificar [0 a 17]</param>
        /// <param name="valorColuna">Novos valores para a coluna</param>
        /// <returns>Se conseguiu alterar</returns>
		public bool SetarColuna(int coluna, bool[] valorColuna)
		{
            ImpressoraFiscal.Logger.LogMethod(this, "SetarColuna", coluna, valorColuna);
			// Shorter arrays change only the first rows, leaving the others as they were. A null
			// array throws here rather than returning false.
			if((coluna >= 0 && coluna <= 17) && (valorColuna.Length <= 8))
			{
				for(int i = 0; i < valorColuna.Length; i++)
				{
					matriz[i, coluna] =  valorColuna[i];
				}
				return true;
			}
			else
			{
				return false;
			}

		}

        /// <summary>
        /// Muda o valor de uma linha.
        /// </summary>
        /// <param name="linha">Linha que deseja modificar [0 a 7]</param>
        /// <param name="valorLinha">Novos valores para a linha</param>
        /// <returns>Se conseguiu alterar</returns>
		public bool SetarLinha(int linha, bool[] valorLinha)
		{
            ImpressoraFiscal.Logger.LogMethod(this, "SetarLinha", linha, valorLinha);
			// Shorter arrays change only the first columns of the row.
			if((linha >= 0 && linha <= 7) && (valorLinha.Length <= 18))
			{
				for(int i = 0; i < valorLinha.Length; i++)
				{
					matriz[linha, i] =  valorLinha[i];
				}
				return true;
			}
			else
			{
				return false;
			}
		}
		
        /// <summary>
        /// Seta o valor da matriz do caracter
        /// </summary>
        /// <param name="matriz">Matriz nova [8x18]</param>
        /// <returns>Se alterou com sucesso</returns>
		public bool SetarMatriz(bool[,] matriz)
		{
            ImpressoraFiscal.Logger.LogMethod(this, "SetarMatriz", matriz);
			// The array is kept by reference, not copied, so later changes to it by the caller
			// change this character.
			if(matriz.GetLength(0) != 8 || matriz.GetLength(1) != 18)
			{
				return false;
			}
			else
			{
				this.matriz = matriz;
				return true;
			}
        }
        #endregion
    }
}
