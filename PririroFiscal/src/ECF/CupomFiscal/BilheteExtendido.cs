namespace Pririro.Fiscal.ECF.CupomFiscal
{
	using System;
	using System.Text; 
	using System.Globalization; 

	/// <summary>
	/// Classe que contém os dados do bilhete de passagem emitido em cupons fiscais de Transportadora Ônibus de Passageiros 
	/// para os ECFs que suportam a versão 2.0.0 do protocolo.
	/// </summary>
	[Serializable]
	public	class	BilheteExtendido : Bilhete
	{		
		/// <summary>
		/// Extra limits for protocol 2.0.0 fields; as in the base class, lengths are not checked
		/// here.
		/// </summary>
		internal const short ENDERECO_MAX_SIZE = 80;
		internal const short NOME_MAX_SIZE = 30;
		internal const short RG_MAX_SIZE = 29;
		/// <summary>
		/// The destination state takes exactly 2 characters.
		/// </summary>
		internal const short UF_MAX_SIZE = 2;

		#region Propriedades privadas

		private	string	enderecoPassageiro;
		private	string	nomePassageiro;
		private	string	rgPassageiro;		
		private TipoBilhete tipoBihete;
		private	string	ufDestino;

		#endregion

		/// <summary>
		/// Construtor do objeto Bilhete que inicializa as propriedades obrigatórias.
		/// </summary>
		/// <param name="origem">Origem da viagem do passageiro.</param>
		/// <param name="destino">Destino da viagem do passageiro.</param>
		/// <param name="embarque">Data de embarque do passageiro.</param>
		/// <param name="poltrona">Número da poltrona que o passageiro ocupará na viagem.</param>
		/// <param name="plataforma">Plataforma de embarque do passageiro.</param>
		public	BilheteExtendido(	string origem, 
									string destino, 
									DateTime embarque, 
									string poltrona, 
									string plataforma	)
							: base( origem, destino, embarque, poltrona, plataforma )
		{
		}


		/// <summary>
		/// Starts from the base text, so the extended fields always come after the common ones.
		/// </summary>
		public override string ToString()
		{
			StringBuilder	desc = new StringBuilder( 700 );
			desc.Append(base.ToString());
			// The enum value prints as its member name, not its number.
			desc.AppendFormat(CultureInfo.CurrentCulture, "Tipo=\"{0}\", ", tipoBihete);
			desc.AppendFormat(CultureInfo.CurrentCulture, "UFDestino=\"{0}\", ", ufDestino);
			desc.AppendFormat( CultureInfo.CurrentCulture, "RGPassageiro=\"{0}\", ", this.rgPassageiro );
			desc.AppendFormat( CultureInfo.CurrentCulture, "NomePassageiro=\"{0}\", ", this.nomePassageiro );
			desc.AppendFormat( CultureInfo.CurrentCulture, "EnderecoPassageiro=\"{0}\", ", this.enderecoPassageiro );

			return( desc.ToString() );
		}


		#region Propriedades públicas

		/// <summary>
		/// Passenger data are optional and stay null until set; the ECF must support protocol 2.0.0
		/// for them to be used.
		/// </summary>
		public		string			EnderecoPassageiro	
		{
			get { return ( this.enderecoPassageiro );		}
			set { this.enderecoPassageiro = value;			}
		}

		public		string			NomePassageiro
		{
			get { return ( this.nomePassageiro );	}
			set { this.nomePassageiro = value;		}
		}
		
		public		string			RGPassageiro
		{
			get { return ( this.rgPassageiro );	}
			set { this.rgPassageiro = value;		}
		}

		public		TipoBilhete		Tipo
		{
			get { return ( this.tipoBihete );		}
			set { this.tipoBihete = value;			}
		}

		public		string			UFDestino
		{
			get { return ( this.ufDestino );		}
			set { this.ufDestino = value;			}
		}

		#endregion
	}
}
