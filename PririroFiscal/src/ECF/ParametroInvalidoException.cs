/*
 * Exception for invalid parameters that keeps an origin and an error code, and writes itself to
 * ImpressoraFiscal.Logger inside every constructor, so each instance is logged when created, even
 * if never thrown. The constructors differ only in the message: origin's ToString, an explicit
 * text, or a text plus an inner exception.
 */
using System;


namespace Pririro.Fiscal.ECF
{
    /// <include file='IncludeDocumentation.xml' path='PririroFiscalDoc/*[@name="ParametroInvalidoException"]'/>
    public class ParametroInvalidoException : PririroException
    {
        internal ParametroInvalidoException(OrigemException origem, CodigoErro codigo) : base(origem.ToString())
        {
            m_origem = origem;
            m_codigo = codigo;

            ImpressoraFiscal.Logger.LogException(this);
        }

        internal ParametroInvalidoException(OrigemException origem, CodigoErro codigo, string mensagem) : base(mensagem)
        {
            m_origem = origem;
            m_codigo = codigo;

            ImpressoraFiscal.Logger.LogException(this);
        }

        internal ParametroInvalidoException(OrigemException origem, CodigoErro codigo, string mensagem, Exception inner)
            : base(mensagem, inner)
        {
            m_origem = origem;
            m_codigo = codigo;

            ImpressoraFiscal.Logger.LogException(this);
        }


    }
}
