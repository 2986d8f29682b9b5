using Pririro;

namespace Pririro.Fiscal.ECF
{
	/// <summary>
	/// Interface da porta fiscal.
	/// </summary>
	internal interface IPortaFiscal
	{
		//Propriedades
		bool IsOpen { get; }

		//Métodos
		bool Open(string name);
		/// <summary>
		/// Cada operação devolve bool indicando sucesso. O timeOut das leituras limita quanto tempo
		/// a porta espera pelo dado.
		/// </summary>
		bool Close();
		void Purge();
		bool Read(byte[] dado, int timeOut);
		bool ReadByte(ref byte dado, int timeOut);
		/// <summary>
		/// O buffer é passado por ref e pode ser substituído pelo que foi lido até o ETX.
		/// </summary>
		bool ReadUntilEtx(ref byte[] dado, int timeOut);
		bool Write(byte[] buffer);
	}
}
