namespace Pririro.Fiscal.ECF
{

	/// <summary>
	/// Exceção na comunicação com a Ecf, onde ocorre a falta de papel.
	/// </summary>
	public class FimPapelException : FiscalException
	{
		/// <summary>Construtor interno da classe FimPapelException.</summary>
		/// <param name="origem">origem da exceção.</param>
		/// <param name="codigo">Código da exceção.</param>
		internal FimPapelException(PririroException.OrigemException origem, PririroException.CodigoErro codigo) : base(origem, codigo)
		{
		}
		/// <summary>Construtor da classe FimPapelException.</summary>
		/// <param name="origem">origem da exceção.</param>
		/// <param name="codigo">Código da exceção.</param>
		/// <param name="mensagem">Mensagem de exceção.</param>
		internal FimPapelException(PririroException.OrigemException origem, PririroException.CodigoErro codigo, string mensagem) : base(origem, codigo, mensagem)
		{
		}
		/// <summary>Construtor da classe FimPapelException.</summary>
		/// <param name="origem">origem da exceção.</param>
		/// <param name="codigo">Código da exceção.</param>
		/// <param name="mensagem">Mensagem de exceção.</param>
		/// <param name="inner">Exceção interna.</param>
		internal FimPapelException(PririroException.OrigemException origem, PririroException.CodigoErro codigo, string mensagem, System.Exception inner) : base(origem, codigo, mensagem, inner)
		{
		}
	}

}
