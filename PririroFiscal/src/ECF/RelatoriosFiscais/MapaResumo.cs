namespace Pririro.Fiscal.ECF.RelatoriosFiscais
{
	/// <summary>
	/// Class <c>MapaResumo</c>.
	///	Contém uma coleção de todos os Mapas Resumos da impressora, disponíveis na ECF.
	/// </summary>
	internal class MapaResumo
	{
		#region Constructors and Destructors

		/// <summary>
		/// Construtor da lista de coleções de mapas resumo da ECF.
		/// </summary>   
		internal MapaResumo()
		{
			
		}

		#endregion

		#region Public Properties

		/// <summary>
		/// Retorna o valor total de acréscimos da ECF.
		/// </summary>
		public decimal Acrescimos
		{
			// Every property in this class returns a constant zero and reads nothing from the
			// printer.
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Retorna o valor de alíquota de 12% no mapa resumo.
		/// </summary>
		public decimal Aliquota12
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Retorna o valor de alíquota de 17% no mapa resumo.
		/// </summary>
		public decimal Aliquota17
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Retorna o valor de total de cancelamento da ECF.
		/// </summary>
		public decimal Cancelamentos
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Retorna o contador de redução Z do mapa resumo.
		/// </summary>
		public int ContadorZ
		{
			// The counters also return zero, so callers cannot tell a fresh printer from a value
			// that was never read.
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Retorna o contador de do cupom fiscal no mapa resumo.
		/// </summary>
		public int COO
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Retorna o valor total de descontos do mapa resumo.
		/// </summary>
		public decimal Descontos
		{
			get
			{
				return 0;
			}
		}


		/// <summary>
		/// Retorna o valor total de vendas com isenção do mapa resumo.
		/// </summary>
		public decimal Isencao
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Retorna o valor total de venda de ISS da ECF.
		/// </summary>
		public decimal ISS
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Retorna o valor total de vendas sem incidência de impostos do mapa resumo.
		/// </summary>
		public decimal NaoIncidencia
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Retorna o valor total de vendas com substituição de impostos do mapa resumo.
		/// </summary>
		public decimal Substituicao
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Retorna o valor total de vendas brutas da ECF.
		/// </summary>
		public decimal VendaBruta
		{
			get
			{
				return 0;
			}
		}

		/// <summary>
		/// Retorna o valor total de vendas líquidas da ECF.
		/// </summary>
		public decimal VendaLiquida
		{
			get
			{
				return 0;
			}
		}
		#endregion
	}
}
