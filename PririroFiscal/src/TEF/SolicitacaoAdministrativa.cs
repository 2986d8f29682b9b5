using Pririro.Fiscal.ECF;

namespace Pririro.Fiscal.TEF
{
	/// <summary>
	/// Classe que representa uma solicitacao administrativa TEF.
	/// </summary>
	public class SolicitacaoAdministrativa : Solicitacao
	{

		/// <summary>
		/// Every administrative request is built with the fixed operation code "ADM".
		/// </summary>
		internal SolicitacaoAdministrativa() : base("ADM")
		{
		}
	}
}
