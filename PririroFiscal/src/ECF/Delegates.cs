using System;

namespace Pririro.Fiscal.ECF
{
	/// <summary>
	/// Eventos do Pouco Papel.
	/// </summary>
	public delegate void PoucoPapelHandler(object sender, EventArgs e);
}
