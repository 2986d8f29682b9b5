/*
 * Internal type whose Save writes nothing to the given stream and whose ToString returns the
 * default object text.
 */
#region Using Directives

using System.IO;
using Pririro.Util;

#endregion
namespace Pririro.Fiscal.ECF.RelatoriosFiscais
{
	internal class RegistrosTipo60
	{
		#region Constructor

		internal RegistrosTipo60()
		{
		}
		#endregion

		#region Methods

		public void Save (FileStream stream)
		{

		}

		public override string ToString()
		{

			return base.ToString ();
		}

		#endregion

	}
}
