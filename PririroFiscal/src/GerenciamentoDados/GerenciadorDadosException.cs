/*
 * Carries data-management errors with an origin and an error code, which each constructor stores
 * in the base fields m_origem and m_codigo. Each of the four constructors passes the new instance
 * to ImpressoraFiscal.Logger.LogException, so the error is logged when it is created, whether or
 * not it is ever thrown. An optional extended code is kept apart from these and is set by just one
 * constructor.
 */
namespace Pririro.Fiscal.GerenciamentoDados
{
    using Pririro.Fiscal.ECF;
    using System;

    public class GerenciadorDadosException : PririroException
    {
        /// <summary>
        /// Stays 0 unless the five-argument constructor supplies a value, and is read through
        /// CodigoEstendido.
        /// </summary>
        internal int codigoEstendido;

        /// <summary>
        /// Hands the base class an empty message, so no text of its own comes from this overload.
        /// </summary>
        internal GerenciadorDadosException(PririroException.OrigemException origem, PririroException.CodigoErro codigo) : base("")
        {
            this.m_origem = origem;
            this.m_codigo = codigo;
            ImpressoraFiscal.Logger.LogException(this);
        }

        internal GerenciadorDadosException(PririroException.OrigemException origem, PririroException.CodigoErro codigo, string mensagem) : base(mensagem)
        {
            this.m_origem = origem;
            this.m_codigo = codigo;
            ImpressoraFiscal.Logger.LogException(this);
        }

        internal GerenciadorDadosException(PririroException.OrigemException origem, PririroException.CodigoErro codigo, string mensagem, Exception inner) : base(mensagem, inner)
        {
            this.m_origem = origem;
            this.m_codigo = codigo;
            ImpressoraFiscal.Logger.LogException(this);
        }

        /// <summary>
        /// The only overload that fills codigoEstendido; it does so before logging, so the log call
        /// already sees the extended code.
        /// </summary>
        internal GerenciadorDadosException(PririroException.OrigemException origem, PririroException.CodigoErro codigo, string mensagem, Exception inner, int codigoEstendido) : base(mensagem, inner)
        {
            this.m_origem = origem;
            this.m_codigo = codigo;
            this.codigoEstendido = codigoEstendido;
            ImpressoraFiscal.Logger.LogException(this);
        }

        public int CodigoEstendido
        {
            get
            {
                return this.codigoEstendido;
            }
        }
    }
}
