namespace Pririro.Fiscal.ECF.CupomFiscal
{
	using System; 
	using System.Text; 
	using System.Globalization; 

	/// <summary>
	/// Classe que contém os dados do bilhete de passagem emitido em cupons fiscais de Transportadora Ônibus de Passageiros
	/// </summary>
	[Serializable]
	public	class	Bilhete
	{
		/// <summary>
		/// Maximum field lengths for the printer; nothing in this class enforces them, so the code
		/// that sends the ticket must cut or check.
		/// </summary>
		internal const	short	AGENCIA_MAX_SIZE		= 40;
		internal const	short	AGENTE_MAX_SIZE			= 40;
		internal const	short	DESTINO_MAX_SIZE		= 40;
		internal const	short	LINHA_MAX_SIZE			= 40;
		internal const	short	ORIGEM_MAX_SIZE			= 40;
		/// <summary>
		/// Platform is limited to 3 characters and seat to 2, far shorter than the 40 of the text
		/// fields.
		/// </summary>
		internal const	short	PLATAFORMA_MAX_SIZE		= 3;
		internal const	short	POLTRONA_MAX_SIZE		= 2;
		internal const	short	PREFIXO_MAX_SIZE		= 40;
	    
		#region Propriedades privadas

		private	string		agencia;
		private	string		agente;
		private	string		destino;
		private	DateTime	embarque;
		private	bool		enfatizado;
		private	string		linha;
		private	string		origem;
		private	string		plataforma;
		private	string		poltrona;
		private	string		prefixo;
		private	bool		valorPagoFinalCupom;

		#endregion

		/// <summary>
		/// Construtor do objeto Bilhete que inicializa as propriedades obrigatórias.
		/// </summary>
		/// <param name="origem">Origem da viagem do passageiro.</param>
		/// <param name="destino">Destino da viagem do passageiro.</param>
		/// <param name="embarque">Data de embarque do passageiro.</param>
		/// <param name="poltrona">Número da poltrona que o passageiro ocupará na viagem.</param>
		/// <param name="plataforma">Plataforma de embarque do passageiro.</param>
		public	Bilhete(	string		origem,
							string		destino,
							DateTime	embarque,
							string		poltrona,
							string		plataforma	)
		{
			// Line, prefix, agent, agency and the two flags are optional here and stay null or
			// false until set.
			this.embarque	 = embarque;
			this.destino	 = destino;
			this.origem		 = origem;
			this.plataforma	 = plataforma;
			this.poltrona	 = poltrona;
		}


		/// <summary>
		/// Builds a key="value" list for logs; it always ends in ", " and the derived class appends
		/// to it.
		/// </summary>
		public override string ToString()
		{
			StringBuilder	desc = new StringBuilder( 500 );
			// CurrentCulture makes the boarding date and the booleans print in the machine's
			// locale, so the text differs between machines.
			desc.AppendFormat( CultureInfo.CurrentCulture, "ValorPagoFinalCupom=\"{0}\", ", this.valorPagoFinalCupom );
			desc.AppendFormat( CultureInfo.CurrentCulture, "Enfatizado=\"{0}\", ", this.enfatizado );
			desc.AppendFormat( CultureInfo.CurrentCulture, "Origem=\"{0}\", ", this.origem );
			desc.AppendFormat( CultureInfo.CurrentCulture, "Destino=\"{0}\", ", this.destino );
			desc.AppendFormat( CultureInfo.CurrentCulture, "Linha=\"{0}\", ", this.linha );
			desc.AppendFormat( CultureInfo.CurrentCulture, "Prefixo=\"{0}\", ", this.prefixo );
			desc.AppendFormat( CultureInfo.CurrentCulture, "Agente=\"{0}\", ", this.agente );
			desc.AppendFormat( CultureInfo.CurrentCulture, "Agencia=\"{0}\", ", this.agencia );
			// Embarque holds date and time, but which parts reach the printer is decided by the
			// code that sends it.
			desc.AppendFormat( CultureInfo.CurrentCulture, "Embarque=\"{0}\", ", this.embarque );
			desc.AppendFormat( CultureInfo.CurrentCulture, "Poltrona=\"{0}\", ", this.poltrona );
			desc.AppendFormat( CultureInfo.CurrentCulture, "Plataforma=\"{0}\", ", this.plataforma );

			return( desc.ToString() );
		}


		#region Propriedades públicas

		/// <summary>
		/// Local de embarque do passageiro.
		/// </summary>
		public	string		Agencia		
		{
			get { return ( this.agencia );	}
			set { this.agencia = value;		}
		}
		/// <summary>
		/// Nome do agente de viagem que atendeu o passageiro.
		/// </summary>
		public	string		Agente
		{
			get { return ( this.agente );		}
			set { this.agente = value;		}
		}
		/// <summary>
		/// Destino da viagem do passageiro.
		/// </summary>
		public	string		Destino
		{
			get { return ( this.destino );	}
			set { this.destino = value;		}
		}
		/// <summary>
		/// Data de embarque do passageiro.
		/// </summary>
		public	DateTime	Embarque
		{
			get { return ( this.embarque );	}
			set { this.embarque = value;		}
		}
		/// <summary>
		/// A Propriedade Enfatizado informa ao ECF se o bilhete deve ser enfatizado em relação ao cupom já impresso, 
		/// movendo o equipamento para cima, imprimindo os dados do bilhete e movendo o equipamento para baixo.
		/// </summary>
		public	bool		Enfatizado
		{
			get { return ( this.enfatizado );	}
			set { this.enfatizado = value;		}
		}
		/// <summary>
		/// Linha de viagem do passageiro.
		/// </summary>
		public	string		Linha
		{
			get { return ( this.linha );		}
			set { this.linha = value;		}
		}
		/// <summary>
		/// Origem da viagem do passageiro.
		/// </summary>
		public	string		Origem	
		{
			get { return ( this.origem );	}
			set { this.origem = value;		}
		}
		/// <summary>
		/// Plataforma de embarque do passageiro.
		/// </summary>
		public	string		Plataforma
		{
			get { return ( this.plataforma );	}
			set { this.plataforma = value;		}
		}
		/// <summary>
		/// Número da poltrona que o passageiro ocupará na viagem.
		/// </summary>
		public	string		Poltrona
		{
			get { return ( this.poltrona );	}
			set { this.poltrona = value;		}
		}
		/// <summary>
		/// Prefixo da linha de viagem do passageiro.
		/// </summary>
		public	string		Prefixo
		{
			get { return ( this.prefixo );	}
			set { this.prefixo = value;		}
		}
		/// <summary>
		/// Propriedade que informa se o bilhete deverá ser vinculado na ordem correta da impressão do cupom
		/// (ordem operação do pagamento) ou se deverá ser impresso após todas as formas de pagamento (ao final do cupom).
		/// </summary>
		public	bool		ValorPagoFinalCupom
		{
			get { return ( this.valorPagoFinalCupom );}
			set { this.valorPagoFinalCupom = value;	}
		}

		#endregion
	}
}
