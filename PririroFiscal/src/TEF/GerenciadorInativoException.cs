namespace Pririro.Fiscal.TEF
{
	/// <summary>
	/// Esta exceção é lançada quando há a tentativa de realizar operações com o componente com o gerenciador inativo.
	/// </summary>
	public class GerenciadorInativoException : TEFException
	{
		/// <summary>
		/// Construtor da exceção que encapsula a mensagem de erro genérica.
		/// </summary>
		internal GerenciadorInativoException() : this("")
		{
		}

		/// <summary>
		/// Construtor que inicializa a exceção com uma mensagem específica de erro.
		/// </summary>
		/// <param name="mensagem">Mensagem a ser encapsulada pela exceção.</param>
		internal GerenciadorInativoException(string mensagem) : base(mensagem)
		{
		}
	}
}
