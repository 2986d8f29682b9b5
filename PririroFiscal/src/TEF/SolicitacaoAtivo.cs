using Pririro.Fiscal.TEF;

namespace Pririro.Fiscal.TEF
{
	/// <summary>
	/// Classe que especializa a solicitação para montar a string cujo propósito é de ativar o florecobre e/ou coletor
	/// via protocolo serial. È derivada da classe Solicitacao.
	/// </summary>
	public class SolicitacaoAtivo : Solicitacao
	{
		/// <summary>
		/// Construtor da classe e inicializa a classe base
		/// </summary>    
		internal SolicitacaoAtivo():base("ATV")
		{	
		}
	}
}
