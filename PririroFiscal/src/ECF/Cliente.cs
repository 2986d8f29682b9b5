using System;
using System.Runtime.CompilerServices;

namespace Pririro.Fiscal.ECF
{
	/// <summary>Representa um cliente para ser impresso em um cupom fiscal.</summary>
	[Serializable]
	public class Cliente
	{
		/// <summary>CPF_MAX_SIZE armazena o numero máximo de caracteres aceitos no campo CPF</summary>
		public const short CPF_MAX_SIZE = 29;

		/// <summary>ENDERECO_MAX_SIZE armazena o numero máximo de caracteres aceitos no campo Endereco</summary>
		public const short ENDERECO_MAX_SIZE = 80;

		/// <summary>NOME_MAX_SIZE armazena o numero máximo de caracteres aceitos no campo nome</summary>
		public const short NOME_MAX_SIZE = 30;

		/// <summary>Cpf do cliente</summary>
		protected string m_cpfcgc;

		/// <summary>Endereco do Cliente</summary>
		protected string m_endereco;

		/// <summary>Nome do cliente</summary>
		protected string m_nome;

		/// <summary>Inicializa os dados da classe.</summary>
		public Cliente()
		{
			m_cpfcgc = "";
			m_nome = "";
			m_endereco = "";
		}

		/// <summary>Inicializa os dados da classe atualizando-os de acordo com os parametros passados.</summary>
		/// <param name="cpfcgc"> cpf do Cliente.</param>
		public Cliente(string cpfcgc)
		{
			// The fields are set to empty first, so any field that is not passed is never null.
			m_cpfcgc = "";
			m_nome = "";
			m_endereco = "";
			m_cpfcgc = (null == cpfcgc) ? "" : cpfcgc.Substring(0, Math.Min(cpfcgc.Length, CPF_MAX_SIZE));
		}

		/// <summary>Inicializa os dados da classe atualizando-os de acordo com os parametros passados.</summary>
		/// <param name="cpfcgc"> cpf do Cliente.</param>
		/// <param name="nome"> Nome do Cliente.</param>
		public Cliente(string cpfcgc, string nome)
		{
			m_cpfcgc = "";
			m_nome = "";
			m_endereco = "";
			m_cpfcgc = (null == cpfcgc) ? "" : cpfcgc.Substring(0, Math.Min(cpfcgc.Length, CPF_MAX_SIZE));
			m_nome = (null == nome) ? "" : nome.Substring(0, Math.Min(nome.Length, NOME_MAX_SIZE));
		}

		/// <summary>Inicializa os dados da classe atualizando-os de acordo com os parametros passados.</summary>
		/// <param name="cpfcgc"> cpf do Cliente.</param>
		/// <param name="nome"> Nome do Cliente.</param>
		/// <param name="endereco">Endereco do cliente.</param>
		public Cliente(string cpfcgc, string nome, string endereco)
		{
			m_cpfcgc = "";
			m_nome = "";
			m_endereco = "";
			m_cpfcgc = (null == cpfcgc) ? "" : cpfcgc.Substring(0, Math.Min(cpfcgc.Length, CPF_MAX_SIZE));
			m_nome = (null == nome) ? "" : nome.Substring(0, Math.Min(nome.Length, NOME_MAX_SIZE));
			m_endereco = (null == endereco) ? "" : endereco.Substring(0, Math.Min(endereco.Length, ENDERECO_MAX_SIZE));
		}

		/// <summary>Implementacao do metodo to string.</summary>
		/// <returns>Informações do cliente.</returns>
		public override string ToString()
		{
			return string.Format("cpfcgc=\"{0}\", nome=\"{1}\", endereco=\"{2}\"", m_cpfcgc, m_nome, m_endereco);
		}

		/// <summary>Representa o CPF do cliente. Deve ser atualizado antes da chamada do método que realizará a impressão do Cupom.</summary>
		/// <returns>CpfCgc do cliente.</returns>
		public virtual string CpfCgc
		{
			get
			{
				return m_cpfcgc;
			}
			set
			{
				if (null != value)
				{
					// A value longer than 29 characters is cut to 29, and null leaves the current
					// value as it was.
					m_cpfcgc = value.Substring(0, value.Length > 29 ? 29 : value.Length);
				}
			}
		}

		/// <summary>Returns the CpfCgcFormatado.</summary>
		internal string CpfCgcFormatado
		{
			get
			{
				string result;
				if (m_cpfcgc.Length > 0)
				{
					// A non-empty CPF is padded to exactly 29 columns. An empty one stays empty,
					// so that field can be left out of the printed output.
					result = m_cpfcgc.PadRight(29, ' ');
				}
				else
				{
					result = "";
				}
				return result;
			}
		}

		/// <summary>
		///Representa o endereço do cliente. Deve ser atualizado antes da chamada do método que realizará a impressão do Cupom.
		///   <br /></summary>
		/// <returns>Endereco do cliente.</returns>
		public virtual string Endereco
		{
			get
			{
				return m_endereco;
			}
			set
			{
				if (null != value)
				{
					// A value longer than 80 characters is cut to 80, and null is ignored.
					m_endereco = value.Substring(0, value.Length > 80 ? 80 : value.Length);
				}
			}
		}

		/// <summary>Returns the EnderecoFormatado.</summary>
		internal string EnderecoFormatado
		{
			get
			{
				string result;
				if (m_endereco.Length > 0)
				{
					// A non-empty address is padded to 80 columns, and an empty one stays empty.
					result = m_endereco.PadRight(80, ' ');
				}
				else
				{
					result = "";
				}
				return result;
			}
		}

		/// <summary>
		///Representa o nome do cliente. Deve ser atualizado antes da chamada do método que realizará a impressão do Cupom.
		///   <br /></summary>
		/// <returns>Nome do cliente.</returns>
		public virtual string Nome
		{
			get
			{
				return m_nome;
			}
			set
			{
				if (null != value)
				{
					// A value longer than 30 characters is cut to 30, and null is ignored.
					m_nome = value.Substring(0, value.Length > 30 ? 30 : value.Length);
				}
			}
		}

		/// <summary>Returns the NomeFormatado.</summary>
		internal string NomeFormatado
		{
			get
			{
				string result;
				if (m_nome.Length > 0)
				{
					// A non-empty name is padded to 30 columns, and an empty one stays empty.
					result = m_nome.PadRight(30, ' ');
				}
				else
				{
					result = "";
				}
				return result;
			}
		}
	}
}
