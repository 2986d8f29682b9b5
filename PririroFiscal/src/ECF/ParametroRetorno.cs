/*
 * Describes one field inside a device response buffer by its start offset, byte length and format,
 * and extracts that field as raw bytes or as text. BuscaValor slices the field through
 * BuscaValorBinario, then renders it either as BCD digits or through Conversoes.ArrayToString.
 */
namespace Pririro.Fiscal.ECF
{
	using System;
	using Pririro.Util;

	internal	struct	ParametroRetorno
	{
		private int				inicio;
		private int				tamanho;
		private TipoFormato		tipo;
		
		#region Tipos internos

		internal	enum	TipoFormato: byte
		{
			BCD = 0x00,
			ASC = 0x01
		}

		#endregion

		#region Propriedades públicas
		
		public	int				Inicio			
		{
			get { return ( this.inicio );		}
		}
		public	int				Tamanho			
		{
			get { return ( this.tamanho );		}
		}
		public	TipoFormato		Tipo			
		{
			get { return ( this.tipo );			}
		}

		#endregion


		internal	ParametroRetorno(	int				inicio, 
										int				tamanho, 
										TipoFormato		tipo	)
		{
			this.inicio		= inicio;
			this.tamanho	= tamanho;
			this.tipo		= tipo;
		}



		#region Metodos internos estaticos

		internal	static	string	BCDtoString(	byte[]	buffer	)
		{
			string	despejado = "";
			foreach( byte be in buffer )
			{
				// Each packed byte yields two digit characters, high nibble first: 0x25 gives
				// "25", so an n-byte field produces 2n characters.
				despejado += (char)(( be / 16 ) + '0');		//byte alto
				despejado += (char)(( be % 16 ) + '0');		//byte baixo
			}
			return despejado;
		}

		#endregion




		#region Metodos internos

		
		internal	byte[]	BuscaValorBinario( byte[] buffer )
		{
			if ( buffer == null )
			{
				return null;
			}

			// A length of -1 takes everything from inicio to the end of the buffer; the result is
			// stored in this value, so later calls reuse that length.
			if ( this.tamanho == -1)
			{
				this.tamanho = buffer.Length - this.inicio;
			}

			// A buffer too short for the whole field yields null rather than a partial slice.
			if( ( this.inicio + this.tamanho ) > buffer.Length )
			{
				return null;
			}

			byte[]	bytes = new byte[this.tamanho];
			Array.Copy( buffer, this.inicio, bytes, 0, this.tamanho );
			return bytes;
		}

		internal	string	BuscaValor( byte[] buffer )
		{
			// A null result from here means the field is missing and gives null.
			byte[] dados = this.BuscaValorBinario( buffer );
			if ( dados == null )
			{
				return null;
			}

			if( this.tipo == TipoFormato.BCD )
			{
				return BCDtoString( dados );
			}
			else
			{
				byte[]	trim = new byte[ dados.Length ];
				Array.Copy( dados, 0, trim, 0, trim.Length );

				return Conversoes.ArrayToString( trim );
			}
		}

		#endregion
	}
}
