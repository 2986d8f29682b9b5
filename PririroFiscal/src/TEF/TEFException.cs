/*
 * Exception for TEF errors, carrying a message and an optional inner exception; its constructors
 * are internal to this assembly.
 */
using System;

namespace Pririro.Fiscal.TEF
{
	public class TEFException : System.ApplicationException
	{
		internal TEFException(string mensagem) : base(mensagem)
		{
		}

		internal TEFException(string mensagem, Exception inner) : base(mensagem, inner)
		{
		}
    }
}
