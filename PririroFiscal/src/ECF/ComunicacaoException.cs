using System;

namespace Pririro.Fiscal.ECF
{
	/// <summary>
	/// Representa as exceções geradas por conta de erros de comunicação entre o computador e a impressora.
	/// </summary>
	public class ComunicacaoException : FiscalException
	{
        #region Construtores
        /// <summary>
        /// Only internal code can build this exception; every overload forwards origin and code to
        /// FiscalException unchanged.
        /// </summary>
        internal ComunicacaoException(PririroException.OrigemException origem, PririroException.CodigoErro codigo) : 
            base(origem, codigo)
        {
        }
        internal ComunicacaoException(PririroException.OrigemException origem, PririroException.CodigoErro codigo, string mensagem) : 
            base(origem, codigo, mensagem)
        {
        }
        internal ComunicacaoException(PririroException.OrigemException origem, PririroException.CodigoErro codigo, string mensagem, Exception inner) : 
            base(origem, codigo, mensagem, inner)
        {
        }
        #endregion
	}
}
