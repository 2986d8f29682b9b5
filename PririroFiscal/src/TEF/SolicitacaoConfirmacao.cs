using System;
using System.Runtime.CompilerServices;

namespace Pririro.Fiscal.TEF
{
	/// <summary>
	///Representa uma solicitação de confirmação de uma transação efetuada.
	///   Deve ser usada para realizar a confirmação de uma transação de débito ou crédito
	///   efetuada através da classe <see cref="M:Pririro.Fiscal.TEF.TEFFiscal.CNFDebito(Pririro.Fiscal.TEF.SolicitacaoConfirmacao)" /> ou <see cref="M:Pririro.Fiscal.TEF.TEFFiscal.RealizarTransacao(Pririro.Fiscal.TEF.SolicitacaoConfirmacao,System.String)" />
	///   respectivamente.
	/// </summary>
	public class SolicitacaoConfirmacao : Solicitacao
	{
		private const string CODIGO_CAMPO_CUPOMVINCULADO = "002-000";

		private const string CODIGO_CAMPO_FINALIZACAO = "027-000";

		private const string CODIGO_CAMPO_NSU = "012-000";

		private const string CODIGO_CAMPO_REDE = "010-000";

		private string arquivoResposta;

		private string arquivoSolicitacao;

		private string arquivoStatus;

		private int cupomVinculado;

		private string finalizacao;

		private string nsu;

		private string rede;

		private Transacao transacao;

		internal SolicitacaoConfirmacao(Transacao transacao)
			: base("CNF")
		{
			arquivoSolicitacao = "";
			arquivoResposta = "";
			arquivoStatus = "";
			rede = "";
			nsu = "";
			finalizacao = "";
			this.transacao = transacao;
			arquivoResposta = transacao.ArquivoResposta;
			arquivoSolicitacao = transacao.ArquivoSolicitacao;
			arquivoStatus = transacao.ArquivoStatus;
			// Must run after transacao and the file names are set, because it reads transacao
			// through the property setters.
			MontarBuffer();
		}

		internal SolicitacaoConfirmacao(Transacao transacao, string header)
			: base(header)
		{
			arquivoSolicitacao = "";
			arquivoResposta = "";
			arquivoStatus = "";
			rede = "";
			nsu = "";
			finalizacao = "";
			this.transacao = transacao;
			arquivoResposta = transacao.ArquivoResposta;
			arquivoSolicitacao = transacao.ArquivoSolicitacao;
			arquivoStatus = transacao.ArquivoStatus;
			MontarBuffer();
		}

		/// <summary>
		/// Each field is copied through its setter so the base buffer receives it. Empty values are
		/// skipped because the setters reject them.
		/// </summary>
		private void MontarBuffer()
		{
			Rede = transacao.Rede;
			if (transacao.Finalizacao != "")
			{
				Finalizacao = transacao.Finalizacao;
			}
			if (transacao.NSU != "")
			{
				NSU = transacao.NSU;
			}
			if (transacao.CupomVinculado != "")
			{
				// int.Parse throws on non-numeric text, and the setter throws when the result is
				// zero or less.
				CupomVinculado = int.Parse(transacao.CupomVinculado);
			}
		}

		internal string ArquivoResposta
		{
			get
			{
				return arquivoResposta;
			}
		}

		internal string ArquivoSolicitacao
		{
			get
			{
				return arquivoSolicitacao;
			}
		}

		internal string ArquivoStatus
		{
			get
			{
				return arquivoStatus;
			}
		}

		/// <summary>
		///The code of <see cref="T:Pririro.Fiscal.ECF.CupomFiscal.CupomFiscal" /> issued for this transaction.
		///   <br />
		/// </summary>
		/// <returns>The ID of <see cref="T:Pririro.Fiscal.ECF.CupomFiscal.CupomFiscal" /> issued for this transaction.</returns>
		public int CupomVinculado
		{
			get
			{
				return cupomVinculado;
			}
			set
			{
				if (value <= 0)
				{
					throw new ArgumentException("Valor inválido para a propriedade", "CupomVinculado");
				}
				// The old value is passed before the field is overwritten, so the base can replace
				// the previous entry under this code.
				AtualizarBuffer(CODIGO_CAMPO_CUPOMVINCULADO, (long)cupomVinculado, (long)value);
				cupomVinculado = value;
			}
		}

		/// <summary>
		///Reference code of a transaction's confirmation.
		///   <br /></summary>
		/// <returns>Reference code of a transaction's confirmation.</returns>
		public string Finalizacao
		{
			get
			{
				return finalizacao;
			}
			set
			{
				// Null and empty are both rejected, and the buffer is left unchanged.
				if (value == null || value.Length == 0)
				{
					throw new ArgumentException("Valor inválido para a propriedade", "Finalizacao");
				}
				AtualizarBuffer("027-000", finalizacao, value);
				finalizacao = value;
			}
		}

		/// <summary>
		///The NSU code of a transaction.
		///   <br />
		/// </summary>
		/// <returns>The NSU code of a transaction.</returns>
		public string NSU
		{
			get
			{
				return nsu;
			}
			set
			{
				if (value == null || value.Length == 0)
				{
					throw new ArgumentException("Valor inválido para a propriedade", "NSU");
				}
				AtualizarBuffer("012-000", nsu, value);
				nsu = value;
			}
		}

		/// <summary><see cref="T:Pririro.Fiscal.TEF.Rede" /> of a transaction. Must be one of the values that came from <see cref="M:Pririro.Fiscal.TEF.TEFFiscal.RetornarListaRedesDisponiveis" />.
		///   <br />
		/// </summary>
		/// <returns><see cref="T:Pririro.Fiscal.TEF.Rede" /> code of a transaction.</returns>
		public string Rede
		{
			get
			{
				return rede;
			}
			set
			{
				if (value == null || value.Length == 0)
				{
					throw new ArgumentException("Valor inválido para a propriedade", "Rede");
				}
				AtualizarBuffer("010-000", rede, value);
				rede = value;
			}
		}
	}
}
