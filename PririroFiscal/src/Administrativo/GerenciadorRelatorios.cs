										   
/*
 * Declares an internal class whose only member is an empty constructor.
 */
namespace Pririro.Fiscal.Administrativo
{
	internal class GerenciadorRelatorios
	{
		public GerenciadorRelatorios()
		{
		}
	}
}
