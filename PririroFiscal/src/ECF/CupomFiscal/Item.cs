using System;
using System.Globalization;
using System.Text;

using Pririro.Fiscal.ECF.Informacoes;

namespace Pririro.Fiscal.ECF.CupomFiscal
{
	/// <summary>
	/// A sale item on a fiscal receipt. Every setter that changes a value sets the status back to
	/// NaoValidado, so Validar checks the item again. Setting the same value keeps the current
	/// status.
	/// </summary>
	[Serializable]
	public class Item : ICloneable
	{
		//-----------------------------------------
		#region Constantes & Atributos

		public const Int32 QUANTIDADE_INTEIRA_MAXIMA = 9999;

		public const short
			TAMANHO_DESCONTO_PERCENTUAL = 4,
			TAMANHO_DESCONTO_VALOR = 8,
			TAMANHO_MAXIMO_CODIGO = 13,
			TAMANHO_MAXIMO_DESCRICAO = 29,
			TAMANHO_QUANTIDADE_FRACIONARIA = 7,
			TAMANHO_QUANTIDADE_INTEIRA = 4,
			TAMANHO_VALOR_UNITARIO = 8;

		/// <summary>
		/// Worked limits: QUANTIDADE_FRACIONARIA_MAXIMA = 9999.999, VALOR_MAXIMO_DESCONTO =
		/// 99999.99, VALOR_UNITARIO_MAXIMO_2CASAS = 999999.99 and VALOR_UNITARIO_MAXIMO_3CASAS =
		/// 99999.999. Each is the largest value whose digits fit the field width with the implied
		/// decimal places.
		/// </summary>
		public const decimal
			QUANTIDADE_FRACIONARIA_MAXIMA = 9999999M / 1000,//Quantidade menos a casa decimal
			VALOR_MAXIMO_DESCONTO = 9999999 / 100M,			//Valor máximo do desconto
			VALOR_UNITARIO_MAXIMO_2CASAS = 99999999 / 100M, //Aplica a formatação da string. Exemplo: 999999990 / 100 = 9999999.9
			VALOR_UNITARIO_MAXIMO_3CASAS = 99999999 / 1000M;//Aplica a formatação da string. Exemplo: 999999990 / 1000 = 99999.999                


		//Valores Modificados para melhoria de Performace
		protected int				m_casasDecimais = 2;
        /// <summary>
        /// Decimal places for surcharge and discount. Acrescer, Descontar and FormatarValores use 3
        /// places only when this is 3. No setter is shown, so it stays 2 unless a derived class
        /// changes it.
        /// </summary>
        protected int               m_casasDecimaisDescontoAcrescimo = 2;
		protected int				m_casasDecimaisQuantidade = 3;
		protected string			m_codigo;
		protected string			m_descricao;
		protected int				m_numeroSequencial;
		protected decimal			m_percentualAliquota;
        private decimal				totalRateio;
		protected decimal			m_quantidade;
        protected string            m_quantidadeFormatada = "";
		protected TipoQuantidade	m_tipoQtde;
        protected TipoAcrescimoDesconto m_tipoAcrescimo = TipoAcrescimoDesconto.Valor;
        protected string            m_tipoAliquota = "ICMS";
        protected TipoAcrescimoDesconto m_tipoDesconto = TipoAcrescimoDesconto.Valor;
		protected bool				m_truncamento = true;
        protected decimal			m_valorAcrescimo;
        protected string            m_valorAcrescimoFormatado = "";
        protected decimal           m_valorDesconto;
        protected string            m_valorDescontoFormatado = "";
		protected decimal			m_valorTotal = 0.0M;
		protected decimal			m_valorTotalAcrescido = 0.0M;
		protected decimal			m_valorTotalDescontado = 0.0M;
		protected decimal			m_valorUnitario;
        protected string            m_valorUnitarioFormatado = "";


		protected int               m_tamanhoFormatadoAcrescimo;
        protected string            m_aliquota;
		protected int				m_tamanhoFormatadoDesconto;

		internal StatusItem m_status;

		/// <summary>
		/// Instancia do objeto da classe que representa o Status do Item
		/// </summary>
		[NonSerialized] protected EstadoItem statusClass;
		
		//-----------------------------------------
		#endregion Constantes & Atributos

		

		#region Construtores

		public Item()
		{
		}

		#endregion

		//-----------------------------------------
		#region Métodos públicos

		public string Aliquota
		{
            get { return m_aliquota; }
			set
			{
				// The null check comes first because the field starts as null and CompareTo cannot
				// be called on it. A null field accepts any value and resets the status.
				if (m_aliquota == null || m_aliquota.CompareTo(value) != 0)
                {
                    m_aliquota = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}

		public int CasasDecimais
		{
            get { return m_casasDecimais; }
			set
			{
				// Only 2 or 3 is accepted. Any other value is ignored without notice, and the
				// status is left unchanged.
				if ((value == 2 || value == 3) && m_casasDecimais != value)
				{
					m_casasDecimais = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}

		public string Codigo
		{
            get { return m_codigo; }
			set
			{
				if (m_codigo == null || m_codigo.CompareTo(value) != 0)
				{
                    m_codigo = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}

		public string Descricao
		{
            get { return m_descricao; }
			set
			{
				if (m_descricao == null || m_descricao.CompareTo(value) != 0)
                {
					m_descricao = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}

		public int NumeroSequencial
		{
            get { return m_numeroSequencial; }
		}

		/// <summary>
		/// O item lido como número: seu número sequencial no cupom, 0 quando não há item.
		/// </summary>
		public static implicit operator int(Item item)
		{
			return item == null ? 0 : item.m_numeroSequencial;
		}

		public decimal PercentualAliquota
		{
            get { return m_percentualAliquota; }
		}

		public decimal Quantidade
		{
            get { return m_quantidade; }
			set
			{
				if (m_quantidade != value)
				{
                    m_quantidade = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}

		/// <summary>
		/// Retorna o estado do item.
		/// </summary>
		public EstadoItem Status
		{
			get
			{
				// statusClass is NonSerialized, so it is null after deserialization. It is created
				// again here on first access and reads the live m_status of this item.
				if (statusClass == null || !statusClass.Initialized)
					statusClass = new EstadoItem(this);
				return statusClass;
			}
		}

		public virtual TipoAcrescimoDesconto TipoAcrescimo
		{
			get {return m_tipoAcrescimo;}
			set
			{
				if (m_tipoAcrescimo != value)
				{
                    m_tipoAcrescimo = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}

        public string TipoAliquota
        {
            get { return m_tipoAliquota; }
            set
            {
                if (m_tipoAliquota != value)
                {
                    m_tipoAliquota = value;
                    m_status = StatusItem.NaoValidado;
                }
            }
        }

		public TipoAcrescimoDesconto TipoDesconto
		{
            get { return m_tipoDesconto; }
			set
			{
				if (m_tipoDesconto != value)
				{
                    m_tipoDesconto = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}

		public TipoQuantidade TipoQuantidade
		{
            get { return m_tipoQtde; }
			set 
			{
				if (m_tipoQtde != value)
				{
                    m_tipoQtde = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}


		public decimal TotalAcrescido
		{
            get { return m_valorTotalAcrescido; }
		}


		public decimal TotalDescontado
		{
            get { return m_valorTotalDescontado; }
		}

		internal bool Truncamento
		{
			get {return m_truncamento;}
			set
			{
				if (m_truncamento != value)
				{
                    m_truncamento = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}

		public virtual decimal ValorAcrescimo
		{
            get { return m_valorAcrescimo; }
			set
			{
				if (m_valorAcrescimo != value)
				{
                    m_valorAcrescimo = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}

		internal void AjustaPercentualAliquota(decimal percentualAliquota)
		{
			m_percentualAliquota = percentualAliquota;
		}

        
        internal void AjustaTipoAliquota(string tipoAliquota)
        {
            m_tipoAliquota = tipoAliquota;
        }
		
		/// <summary>
		/// Cálculo de valor de acréscimo idêntico ao realizado no registrador fiscal.
		/// </summary>
		///
		internal void Acrescer(TipoAcrescimoDesconto tipo, decimal valor)
		{
			// The surcharge applies only to a registered item and only once. While a surcharge
			// total exists, further calls do nothing until CancelarAcrescimo clears it. Example:
			// total 10.00 at 5 percent gives 0.50.
			if ((this.m_valorTotalAcrescido == 0) && (m_status == StatusItem.Registrado))
			{
				if (tipo == TipoAcrescimoDesconto.Percentual)
					m_valorTotalAcrescido = m_valorTotal * valor / 100;
				else
					m_valorTotalAcrescido = m_valorTotalAcrescido + valor;

                // The rounding item is always truncated, whatever m_truncamento says. The check
                // compares the full type name, so renaming or moving that class changes this
                // behaviour.
                if (this.GetType().FullName.ToString() == "Pririro.Fiscal.ECF.CupomFiscal.ItemArredondamento")
                    m_valorTotalAcrescido = Validacao.FormataCasasDecimais(m_valorTotalAcrescido,true, m_casasDecimaisDescontoAcrescimo == 3);
                else
				    m_valorTotalAcrescido = Validacao.FormataCasasDecimais(m_valorTotalAcrescido, this.m_truncamento, m_casasDecimaisDescontoAcrescimo == 3);

				// ValorTotal now includes the surcharge. CancelarAcrescimo subtracts the same
				// amount.
				m_valorTotal += m_valorTotalAcrescido;
			}
		}

		internal void CancelarAcrescimo()
		{
			// This reverses Acrescer exactly. It assumes the stored surcharge is still part of
			// m_valorTotal. Calling it twice subtracts nothing more, because the field is then
			// zero.
			m_valorTotal-=m_valorTotalAcrescido;
			this.m_valorTotalAcrescido = 0;
		}

		internal void CancelarDesconto()
		{
			m_valorTotal+=m_valorTotalDescontado;
			this.m_valorTotalDescontado = 0;
		}



		/// <summary>
		/// Retorna uma cópia desse item.
		/// </summary>
		/// <returns>Cópia desse item.</returns>
		public virtual Object Clone()
		{
			Item item = new Item();
			return Clone(item);
		}

		protected virtual bool AcrescimoValido()
		{
			if (this.m_valorAcrescimo != 0)
			{
				if (this.m_valorAcrescimo < 0)
				{
						return false;
				}
				else
				{
					if (this.m_tipoAcrescimo == TipoAcrescimoDesconto.Valor)
					{
						// A value surcharge may not exceed the gross amount, unit price times
						// quantity. A percentage must stay below 100.
						if (this.m_valorAcrescimo > (this.m_valorUnitario * this.m_quantidade))
						{
							return false;
						}
					}
					else
					{
						if (this.m_valorAcrescimo >= 100)
						{
							return false;
						}
					}
				}
			}
			return true;
		}

		protected virtual bool CodigoValido()
		{
			// This throws if the code is null. Validar checks for null before calling it.
			if (m_codigo.Length > TAMANHO_MAXIMO_CODIGO)
			{
				return false;
			}

			return true;
		}

		/// <summary>
		/// Cálculo de valor de desconto idêntico ao realizado no registrador fiscal.
		/// </summary>
		internal void Descontar(TipoAcrescimoDesconto tipo, decimal valor)
		{
			// This follows the same rules as Acrescer: the item must be registered and hold no
			// discount yet. A value discount replaces the total rather than adding to it.
			if ((m_valorTotalDescontado == 0) && (m_status == StatusItem.Registrado))
			{
                if (tipo == TipoAcrescimoDesconto.Percentual)
					m_valorTotalDescontado = this.m_valorTotal * valor / 100;
				else
                    m_valorTotalDescontado = valor;

                m_valorTotalDescontado = Validacao.FormataCasasDecimais(m_valorTotalDescontado, this.m_truncamento, m_casasDecimaisDescontoAcrescimo == 3);

				m_valorTotal-= m_valorTotalDescontado;
			}
		}

		protected virtual bool DescontoValido()
		{
			if(m_valorDesconto != 0)
			{
				if (m_valorDesconto < 0)
				{
					return false;
				}
				else
				{
					if (m_tipoDesconto == TipoAcrescimoDesconto.Valor)
					{

						// The ValorDesconto property returns m_valorDesconto, so a value discount
						// is limited to 99999.99 and also to the gross amount.
						if(this.ValorDesconto > VALOR_MAXIMO_DESCONTO)
						{
							return false;
						}

						if (m_valorDesconto > (m_valorUnitario * m_quantidade))
						{
							return false;
						}
					}
					else
					{
						if (m_valorDesconto >= 100)
						{
							return false;
						}
					}
				}
			}
			return true;
		}

		protected virtual bool DescricaoValida()
		{
			if (m_descricao.Length > TAMANHO_MAXIMO_DESCRICAO)
			{
				return false;
			}

			return true;
		}

		internal virtual void FormatarValores()
		{
			//Formatando valor unitario
			Validacao validacao = new Validacao(m_truncamento, m_casasDecimais == 3);
			m_valorUnitarioFormatado = validacao.FormataValor(m_valorUnitario, TamanhoMaximoValorUnitario);

			//Formatando quantidade
			if (m_tipoQtde == TipoQuantidade.Inteira)
			{
				// The cast drops any fraction. Validar rejects a non-integer quantity for the
				// integer type. Example: 12 becomes "0012".
				int quantidadeInt = (int)m_quantidade;
				m_quantidadeFormatada = quantidadeInt.ToString().PadLeft(TAMANHO_QUANTIDADE_INTEIRA, '0');
			}
			else
			{    
                Validacao val = new Validacao(m_truncamento, m_casasDecimaisQuantidade == 3);
				m_quantidadeFormatada = val.FormataValor(m_quantidade, TAMANHO_QUANTIDADE_FRACIONARIA);
			}

			//Formatando valor de desconto
			m_tamanhoFormatadoDesconto = TAMANHO_DESCONTO_PERCENTUAL;
			if (m_tipoDesconto == TipoAcrescimoDesconto.Valor)
				m_tamanhoFormatadoDesconto = TamanhoMaximoDescontoValor;
            // This formatter uses the surcharge and discount decimal places and is reused below
            // for the surcharge.
            validacao = new Validacao(m_truncamento, m_casasDecimaisDescontoAcrescimo==3);
            m_valorDescontoFormatado = validacao.FormataValor(m_valorDesconto, m_tamanhoFormatadoDesconto);

			//Formatando valor de acréscimo
			m_tamanhoFormatadoAcrescimo = TAMANHO_DESCONTO_PERCENTUAL;
			if (m_tipoAcrescimo == TipoAcrescimoDesconto.Valor)
				m_tamanhoFormatadoAcrescimo = TamanhoMaximoDescontoValor;
            m_valorAcrescimoFormatado = validacao.FormataValor(m_valorAcrescimo, m_tamanhoFormatadoAcrescimo);
		}

		protected virtual bool QuantidadeValida()
		{
			if (m_quantidade < 0)
			{
				return false;
			}

			if (m_tipoQtde == TipoQuantidade.Inteira)
			{
				if (!Validacao.IsInteger(m_quantidade))
				{
					return false;
				}

				if (m_quantidade > QUANTIDADE_INTEIRA_MAXIMA)
				{
					return false;
				}
			}
			else
			{
				if (m_quantidade > QUANTIDADE_FRACIONARIA_MAXIMA)
				{
					return false;
				}
			}

			return true;
		}

		/// <summary>
		/// The number is stored only when positive; zero or a negative number is ignored. The
		/// result is always false.
		/// </summary>
		internal bool SetarNumeroSequencial(int numeroSequencial)
		{
			if (numeroSequencial > 0)
				m_numeroSequencial = numeroSequencial;

			return false;
		}

		/// <summary>
		/// Setting Registrado computes the totals the printer prints. Gross = unit × quantity, cut
		/// to 2 places. A percentage rate is first cut to 2 places and then applied to the gross.
		/// Example: 3 × 1.99 = 5.97; a 10 percent discount gives 0.597, which becomes 0.59 when
		/// truncating. Other statuses only store the value and keep earlier totals.
		/// </summary>
		internal void SetarStatus(StatusItem status)
		{
			m_status = status;

            if (status == StatusItem.Registrado)
			{
                decimal quantidade = m_quantidade;

                this.m_valorTotal = this.m_valorUnitario;
                this.m_valorTotal *= quantidade;
                this.m_valorTotal = Validacao.FormataCasasDecimais(this.m_valorTotal,this.m_truncamento,false);

				this.m_valorTotalAcrescido = 0.0M;
                //Caso seja o mesmo a calcular em percentual
                if (m_valorAcrescimo != 0)
                {
                    if (m_tipoAcrescimo == TipoAcrescimoDesconto.Percentual)
                        m_valorTotalAcrescido = m_valorTotal * Validacao.FormataCasasDecimais(m_valorAcrescimo,this.m_truncamento,false) / 100;
                    else
                        m_valorTotalAcrescido = m_valorAcrescimo;

				}

				m_valorTotalDescontado = 0.0M;
                //Caso seja o mesmo a calcular em percentual
                if (m_valorDesconto != 0)
                {
                    if (m_tipoDesconto == TipoAcrescimoDesconto.Percentual)
                        m_valorTotalDescontado = m_valorTotal * Validacao.FormataCasasDecimais(m_valorDesconto,m_truncamento,false) / 100;
                    else
                        m_valorTotalDescontado = m_valorDesconto;
                }

				m_valorTotalAcrescido = Validacao.FormataCasasDecimais(m_valorTotalAcrescido,this.m_truncamento, false);
				m_valorTotalDescontado = Validacao.FormataCasasDecimais(m_valorTotalDescontado,this.m_truncamento,false);
				
                // Final total = gross + surcharge − discount. Acrescer and Descontar then refuse
                // to apply again while either amount is non-zero.
                this.m_valorTotal = this.m_valorTotal + m_valorTotalAcrescido - this.m_valorTotalDescontado;
			}
		}

		/// <summary>
		/// Retorna uma descrição textual dos dados do item.
		/// </summary>
		public override string ToString()
		{
			StringBuilder texto = new StringBuilder(500);
			texto.AppendFormat(CultureInfo.CurrentCulture, "Codigo=\"{0}\", ", m_codigo);
			texto.AppendFormat(CultureInfo.CurrentCulture, "Descricao=\"{0}\", ", m_descricao);
			texto.AppendFormat(CultureInfo.CurrentCulture, "Aliquota=\"{0}\", ", m_aliquota);
			texto.AppendFormat(CultureInfo.CurrentCulture, "TipoQuantidade=\"{0}\", ", this.TipoQuantidade);
			texto.AppendFormat(CultureInfo.CurrentCulture, "Quantidade=\"{0}\", ", m_quantidade);
			texto.AppendFormat(CultureInfo.CurrentCulture, "CasasDecimais=\"{0}\", ", m_casasDecimais);
			texto.AppendFormat(CultureInfo.CurrentCulture, "ValorUnitario=\"{0}\", ", m_valorUnitario);
			texto.AppendFormat(CultureInfo.CurrentCulture, "TipoDesconto=\"{0}\", ", m_tipoDesconto);
			texto.AppendFormat(CultureInfo.CurrentCulture, "ValorDesconto=\"{0}\", ", m_valorDesconto);
			return texto.ToString();
		}

		#endregion
		//-----------------------------------------

		#region Métodos protegidos

		/// <summary>
		/// Clona o item desejado atribuindo todos os dados para o item passado.
		/// </summary>
		/// <param name="item">Item que receberá os dados do item a ser clonado</param>
		/// <returns>Item com todos os dados.</returns>
		protected object Clone(Item item)
		{
			// The formatted strings and the status object are not copied. Call FormatarValores on
			// the copy before it is sent to the printer.
			item.m_aliquota = m_aliquota;
            item.m_casasDecimais = m_casasDecimais;
			item.m_codigo = m_codigo;
			item.m_descricao = m_descricao;
			item.m_quantidade = m_quantidade;
            item.m_tipoDesconto = m_tipoDesconto;
			item.m_numeroSequencial = m_numeroSequencial;
			item.m_status = m_status;
			item.m_tipoQtde = m_tipoQtde;
			item.m_valorDesconto = m_valorDesconto;
			item.m_valorUnitario = m_valorUnitario;
			item.m_valorTotal = m_valorTotal;
			item.m_truncamento = m_truncamento;
			item.m_valorAcrescimo = m_valorAcrescimo;
			item.m_valorTotalAcrescido = m_valorTotalAcrescido;
			item.m_valorTotalDescontado = m_valorTotalDescontado;
			item.m_tipoAcrescimo = m_tipoAcrescimo;
            item.m_tipoAliquota = m_tipoAliquota;
			item.m_percentualAliquota = m_percentualAliquota;
			item.TotalRateio = this.totalRateio;
			return item;
		}

		protected virtual bool UnidadeMedidaValida()
		{
            return true;
		}

		protected virtual bool ValorUnitarioValido()
		{
			// Zero is reported separately by Validar as not initialized. This check also rejects
			// negative prices.
			if ( m_valorUnitario <= 0)
			{
				return false;
			}

            // Any value other than 2 uses the 3-place limit. The CasasDecimais setter admits only
            // 2 or 3.
            if (m_casasDecimais == 2)
            {
                if (m_valorUnitario > VALOR_UNITARIO_MAXIMO_2CASAS)
                    return false;
            }
            else if (m_valorUnitario > VALOR_UNITARIO_MAXIMO_3CASAS)
                return false;

			return true;
		}

		#endregion
		//-----------------------------------------

		//-----------------------------------------
		#region Properties Protegidas

        internal string QuantidadeFormatada
		{
            get { return m_quantidadeFormatada; }
		}

        protected virtual short TamanhoMaximoDescontoValor
		{
            get {return TAMANHO_DESCONTO_VALOR;}
		}

		protected virtual short TamanhoMaximoValorUnitario
		{
            get {return TAMANHO_VALOR_UNITARIO;}
		}

        internal string ValorAcrescimoFormatado
        {
            get { return m_valorAcrescimoFormatado; }
        }

        internal string ValorDescontoFormatado
        {
            get { return m_valorDescontoFormatado; }
        }

        internal string ValorUnitarioFormatado
		{
            get { return m_valorUnitarioFormatado; }
		}

        public decimal ValorDesconto
        {
            get
            {
                return m_valorDesconto;
            }
            set
            {
                if (m_valorDesconto != value)
                {
                    m_valorDesconto = value;
                    m_status = StatusItem.NaoValidado;
                }
            }
        }

		public decimal ValorTotal
		{
            get { return m_valorTotal; }
		}

		public decimal ValorUnitario
		{
            get { return m_valorUnitario; }
			set
			{
				if (m_valorUnitario != value)
				{
                    m_valorUnitario = value;
					m_status = StatusItem.NaoValidado;
				}
			}
		}

		internal decimal TotalRateio
		{
            get { return totalRateio; }
			set
			{
                totalRateio = value;
			}
		}

		/// <summary>
		/// Faz a validação do item.
		/// PARÂMETROS:
		/// ============
		/// Aliquota: Testa se o campo não existe, se está inicializado, se pertence ao contexto do ECF e o seu formato.
		/// Código: Testa se o campo não existe e o tamanho.
		/// Descrição: Testa se o campo não existe e o tamanho.
		/// Quantidade: Testa se o campo não existe, o seu formato e o seu valor máximo.
		/// ValorUnitario: Testa se o campo não existe e o seu valor máximo.
		/// </summary>
		public virtual ParametrosInvalidos Validar()
		{
			ParametrosInvalidos parametros = new ParametrosInvalidos();
			// Checks run only while NaoValidado. An item already validated or registered returns
			// an empty list. On failure the status stays NaoValidado, so the next call checks
			// everything again.
			if (m_status == StatusItem.NaoValidado)
			{
                //Configura a validação de decimais
                Validacao val = new Validacao(m_truncamento, m_casasDecimais == 3);

				if (m_aliquota == null)
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.AliquotaNaoInicializada)); // Campo Obrigatorio
				else if (!Pririro.Fiscal.ECF.Informacoes.Aliquota.ValidarAliquota(ref m_aliquota,true))
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.AliquotaFormatoIncorreto));


				if (m_valorUnitario == 0)
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.ValorUnitarioNaoInicializado)); // Campo Obrigatorio
				else if (!ValorUnitarioValido())
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.ValorUnitarioIncorreto));


				if (m_descricao == null)
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.DescricaoNaoInicializada)); // Campo Obrigatorio
				else if (!DescricaoValida())
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.DescricaoIncorreta));


				if (m_codigo == null)
                    parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.CodigoNaoInicializado)); // Campo Obrigatorio
				else if (!CodigoValido())
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.CodigoIncorreto));


				if (m_quantidade == 0)
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.QuantidadeNaoInicializada)); // Campo Obrigatorio
				else if (!QuantidadeValida())
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.QuantidadeIncorreta));

				if(!DescontoValido())
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.DescontoIncorreto));

				if(!AcrescimoValido())
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.AcrescimoIncorreto));

				if (!UnidadeMedidaValida())
					parametros.Adiciona(new ParametroInvalido(ParametroInvalido.MotivoErro.UnidadeMedidaIncorreta));

				// Caso contrário deixar como estava antes
				if (parametros.Count == 0)
					m_status = StatusItem.Validado; 
			}
			return parametros;
		}
		#endregion
		//-----------------------------------------

		#region Classes

		/// <summary>
		/// Classe que representa os possíveis estados de um item e retorna uma combinação de allStatus.
		/// </summary>
		public class EstadoItem
		{
			/// <summary>
			/// referencia ao item ao qual pertence este estado
			/// </summary>
			private Item item;

			/// <summary>
			/// Prevents creating a state object without an owning item, which Initialized depends
			/// on.
			/// </summary>
			private EstadoItem() { }

			#region Construtores

			/// <summary>
			/// inicializa o estado do item
			/// </summary>
			/// <param name="item">referencia ao item ao qual pertence este estado</param>
			internal EstadoItem(Item item)
			{
				this.item = item;
			}

			#endregion

			//-----------------------------------------
			#region Métodos

			public override string ToString()
			{
				return this.item.m_status.ToString();
			}

			#endregion
			//-----------------------------------------
			#region Propriedades

			public bool Cancelado
			{
				get { return this.item.m_status == StatusItem.Cancelado; }
			}

			internal bool Initialized
			{
				get { return this.item != null; }
			}

			/// <summary>
			/// Determina se este item foi invalidade por algum parametro incorreto
			/// </summary>
			public bool ParametroIncorreto
			{
				get { return this.item.m_status == StatusItem.ParametrosIncorreto; }
			}

			public bool Registrado
			{
				get { return this.item.m_status == StatusItem.Registrado; }
			}

			public bool Validado
			{
				get { return this.item.m_status == StatusItem.Validado; }
			}

			#endregion
			//-----------------------------------------
		}

		/// <summary>
		/// Representa os possiveis estados de um item (verificar documentacao)
		/// </summary>
		public enum StatusItem
		{
			/// <summary>
			/// Enumeração interna que representa o item logo após a sua criação (verificar documentação)
			/// </summary>
			NaoValidado			= 0,
			/// <summary>
			/// Enumeração interna que representa a situação em que o item foi validado com parâmetros incorretos (verificar documentação)
			/// </summary>
			ParametrosIncorreto = 1,
			/// <summary>
			/// Enumeração interna que representa a situação em que o item foi validado com parâmetros corretos (verificar documentação)
			/// </summary>
			Validado			= 2,
			/// <summary>
			/// Enumeração interna que representa a situação em que o item foi registrado na Impressora Fiscal (verificar documentação)
			/// </summary>
			Registrado			= 3,
			/// <summary>
			/// Enumeração interna que representa a situação em que o item foi cancelado, se ele estivesse NaoValidado ele não é colocado. (verificar documentação)
			/// </summary>
			Cancelado			= 4
		}

		#endregion
	}
}
