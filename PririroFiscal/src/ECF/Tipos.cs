namespace Pririro.Fiscal.ECF
{
	/// <summary>
	/// Tipo da quantidade do item (Inteira ou Fracionária).
	/// </summary>
	public enum TipoQuantidade : int
	{
		/// <summary>
		/// Quantidade do tipo inteira.
		/// </summary>
		Inteira = 0,

		/// <summary>
		/// Quantidade do tipo fracionária.
		/// </summary>
		Fracionaria,

		/// <summary>
		/// Quantidade ainda não definida: o item a torna fracionária ao validar.
		/// </summary>
		Indefinido,
	}

	/// <summary>
	/// Tipo do acréscimo e do desconto (Percentual ou Valor).
	/// </summary>
	public enum TipoAcrescimoDesconto : byte
	{
		/// <summary>
		/// Percentual do acréscimo ou desconto.
		/// </summary>
		Percentual = 0,

		/// <summary>
		/// Valor do acréscimo ou desconto.
		/// </summary>
		Valor,

		/// <summary>
		/// Tipo ainda não definido: o item o toma como percentual e o converte em valor.
		/// </summary>
		Indefinido,

		/// <summary>
		/// O mesmo que Percentual.
		/// </summary>
		Porcentagem = Percentual,

		/// <summary>
		/// O mesmo que Valor.
		/// </summary>
		ValorMonetario = Valor,
	}

	/// <summary>
	/// Operação referente ao acréscimo e ao desconto aplicado no produto.
	/// </summary>
	public enum TipoOperacao : byte
	{
		/// <summary>
		/// Operação de acréscimo no produto.
		/// </summary>
		Acrescimo = 0,

		/// <summary>
		/// Operação de desconto no produto.
		/// </summary>
		Desconto,
	}

	/// <summary>
	/// Tipo de quociente de bilhetes de passagem (Ferroviário, Rodoviário e Aquaviário).
	/// </summary>
	public enum TipoBilhete : byte
	{
		/// <summary>
		/// Ferroviário Intermunicipal.
		/// </summary>
		FerroviarioIntermunicipal = 1,

		/// <summary>
		/// Rodoviário Intermunicipal.
		/// </summary>
		RodoviarioIntermunicipal = 0,

		/// <summary>
		/// Rodoviário Internacional.
		/// </summary>
		RodoviarioInternacional = 6,

		/// <summary>
		/// Rodoviário Interestadual.
		/// </summary>
		RodoviarioInterestadual = 3,

		/// <summary>
		/// Ferroviário Internacional.
		/// </summary>
		FerroviarioInternacional = 7,

		/// <summary>
		/// Ferroviário Interestadual.
		/// </summary>
		FerroviarioInterestadual = 4,
		
		/// <summary>
		/// Aquaviário Interestadual.
		/// </summary>
		AquaviarioInterestadual = 5,
		/// <summary>
		/// Aquaviário Intermunicipal.
		/// </summary>
		AquaviarioIntermunicipal = 2,
		/// <summary>
		/// Aquaviário Internacional.
		/// </summary>
		AquaviarioInternacional = 8

		
	}
}

namespace Pririro.Fiscal.ECF
{
	/// <summary>
	/// Estados da impressora, com os valores de <see cref="StatusImpressora.InfoStatus"/>.
	/// </summary>
	public enum PossiveisEstados
	{
		/// <summary>
		/// Fim de Papel
		/// </summary>
		FimDePapel = StatusImpressora.InfoStatus.FimDePapel,
	}
}
