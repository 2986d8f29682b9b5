' Loads the settings of one payment method and checks sale discounts against that method's limits.
' Assigning a new Cd_Forma_Pagamento runs OnPropertyChange, which raises PropertyChanged and then
' calls ObterFormaDePagamento. That method resets every other public property through
' LimparPropriedades and then copies one row of SEL_FINANCEIRO_FORMAS_PAGAMENTO into them through
' an ADODB recordset. ValidarDesconto reads the loaded Pr_Maximo_Desconto and Vl_Maximo_Desconto
' and combines ValorMaximoDescontoPeloPercentual and PercentualDoDesconto to decide. Errors in the
' load and in the discount methods are caught, passed to Trata_Erros and not rethrown, so callers
' get defaults, 0 or False instead of an exception.
Imports System.ComponentModel
Imports System.Diagnostics
Imports jalneMex.Erros

''' <summary>
''' Settings of one payment method, read from SEL_FINANCEIRO_FORMAS_PAGAMENTO. Setting
''' Cd_Forma_Pagamento to a new value fills every other property from the database; all other
''' setters only store the value. Only Cd_Forma_Pagamento raises PropertyChanged.
''' </summary>
Public Class FormaDePagamento
    Implements INotifyPropertyChanged
    ''' <summary>
    ''' Replaced by the exception's own trace in each catch before it is passed to TratarErro.
    ''' </summary>
    Private _st As New StackTrace(True)

    ''' <summary>
    ''' Backing field for the payment method code. LimparPropriedades does not reset it, so after a
    ''' load that finds no row it still holds the requested code. A nonzero value therefore does not
    ''' prove that a matching row exists.
    ''' </summary>
    Private _Cd_Forma_Pagamento As Integer
    ''' <summary>
    ''' Reading is cheap. Writing a different value runs a database query on the calling thread, and
    ''' the query finishes before the setter returns.
    ''' </summary>
    Public Property Cd_Forma_Pagamento As Integer
        Get
            Return _Cd_Forma_Pagamento
        End Get
        Set(value As Integer)
            ' The load runs only when the code actually changes. Assigning the same code again
            ' does not refresh from the database, and assigning 0 to a new object, which is
            ' already 0, loads nothing.
            If _Cd_Forma_Pagamento <> value Then
                ' The field is written before OnPropertyChange runs, so PropertyChanged handlers
                ' already read the new code. LimparPropriedades skips this property, so the clear
                ' step can't reset it to 0 and start a second, nested load for code 0.
                _Cd_Forma_Pagamento = value
                ' This literal must match the Case in OnPropertyChange and the name excluded in
                ' LimparPropriedades. If the property is renamed without updating all three
                ' strings, the load stops happening or the clear step overwrites the code.
                OnPropertyChange("Cd_Forma_Pagamento", value)
            End If
        End Set
    End Property

    ''' <summary>
    ''' After a load, a NULL column leaves this as String.Empty. When no row matches it is Nothing
    ''' instead, because LimparPropriedades gives reference-type properties Nothing. Code that tests
    ''' it for emptiness must allow for both.
    ''' </summary>
    Private _Ds_Forma_Pagamento As String
    Public Property Ds_Forma_Pagamento As String
        Get
            Return _Ds_Forma_Pagamento
        End Get
        Set(value As String)
            _Ds_Forma_Pagamento = value
        End Set
    End Property

    ''' <summary>
    ''' Every X_ Boolean property reads False after LimparPropriedades and keeps False when no row
    ''' matches. That looks the same as a stored false value.
    ''' </summary>
    Private _X_Verifica_Credito As Boolean
    Public Property X_Verifica_Credito As Boolean
        Get
            Return _X_Verifica_Credito
        End Get
        Set(value As Boolean)
            _X_Verifica_Credito = value
        End Set
    End Property

    Private _Cd_Usuario As Integer
    Public Property Cd_Usuario As Integer
        Get
            Return _Cd_Usuario
        End Get
        Set(value As Integer)
            _Cd_Usuario = value
        End Set
    End Property

    Private _Cd_UsuarioAt As Integer
    Public Property Cd_UsuarioAt As Integer
        Get
            Return _Cd_UsuarioAt
        End Get
        Set(value As Integer)
            _Cd_UsuarioAt = value
        End Set
    End Property

    ''' <summary>
    ''' When no row matches, LimparPropriedades leaves this at Date.MinValue, not the server time
    ''' used for a NULL column. Date.MinValue here points to a load that found no row or failed
    ''' before reaching this column.
    ''' </summary>
    Private _Dt_Cadastro As Date
    Public Property Dt_Cadastro As Date
        Get
            Return _Dt_Cadastro
        End Get
        Set(value As Date)
            _Dt_Cadastro = value
        End Set
    End Property

    Private _Dt_Atualizacao As Date
    Public Property Dt_Atualizacao As Date
        Get
            Return _Dt_Atualizacao
        End Get
        Set(value As Date)
            _Dt_Atualizacao = value
        End Set
    End Property

    Private _Ds_Login As String
    Public Property Ds_Login As String
        Get
            Return _Ds_Login
        End Get
        Set(value As String)
            _Ds_Login = value
        End Set
    End Property

    Private _Ds_LoginAt As String
    Public Property Ds_LoginAt As String
        Get
            Return _Ds_LoginAt
        End Get
        Set(value As String)
            _Ds_LoginAt = value
        End Set
    End Property

    Private _Ds_Abreviacao As String
    Public Property Ds_Abreviacao As String
        Get
            Return _Ds_Abreviacao
        End Get
        Set(value As String)
            _Ds_Abreviacao = value
        End Set
    End Property

    Private _X_Pdv As Boolean
    Public Property X_Pdv As Boolean
        Get
            Return _X_Pdv
        End Get
        Set(value As Boolean)
            _X_Pdv = value
        End Set
    End Property

    Private _X_Pdv_Consulta_Cheque As Boolean
    Public Property X_Pdv_Consulta_Cheque As Boolean
        Get
            Return _X_Pdv_Consulta_Cheque
        End Get
        Set(value As Boolean)
            _X_Pdv_Consulta_Cheque = value
        End Set
    End Property

    Private _Cd_Tipo_Pagamento As Integer
    Public Property Cd_Tipo_Pagamento As Integer
        Get
            Return _Cd_Tipo_Pagamento
        End Get
        Set(value As Integer)
            _Cd_Tipo_Pagamento = value
        End Set
    End Property

    Private _X_Caixa_Diario As Boolean
    Public Property X_Caixa_Diario As Boolean
        Get
            Return _X_Caixa_Diario
        End Get
        Set(value As Boolean)
            _X_Caixa_Diario = value
        End Set
    End Property

    Private _X_Contas_AReceber As Boolean
    Public Property X_Contas_AReceber As Boolean
        Get
            Return _X_Contas_AReceber
        End Get
        Set(value As Boolean)
            _X_Contas_AReceber = value
        End Set
    End Property

    Private _X_Verifica_Parcelas As Boolean
    Public Property X_Verifica_Parcelas As Boolean
        Get
            Return _X_Verifica_Parcelas
        End Get
        Set(value As Boolean)
            _X_Verifica_Parcelas = value
        End Set
    End Property

    Private _X_Tef As Boolean
    Public Property X_Tef As Boolean
        Get
            Return _X_Tef
        End Get
        Set(value As Boolean)
            _X_Tef = value
        End Set
    End Property

    ''' <summary>
    ''' Discount amount limit. 0 means no amount limit in ValidarDesconto, and a NULL column loads
    ''' as 0.
    ''' </summary>
    Private _Vl_Maximo_Desconto As Decimal
    Public Property Vl_Maximo_Desconto As Decimal
        Get
            Return _Vl_Maximo_Desconto
        End Get
        Set(value As Decimal)
            _Vl_Maximo_Desconto = value
        End Set
    End Property

    ''' <summary>
    ''' Percentage limit, for example 10 for 10 percent. 0 means no percentage limit in
    ''' ValidarDesconto, and a NULL column loads as 0.
    ''' </summary>
    Private _Pr_Maximo_Desconto As Decimal
    Public Property Pr_Maximo_Desconto As Decimal
        Get
            Return _Pr_Maximo_Desconto
        End Get
        Set(value As Decimal)
            _Pr_Maximo_Desconto = value
        End Set
    End Property

    Private _X_Carne As Boolean
    Public Property X_Carne As Boolean
        Get
            Return _X_Carne
        End Get
        Set(value As Boolean)
            _X_Carne = value
        End Set
    End Property

    Private _Ds_Forma_Pagamento_ECF As String
    Public Property Ds_Forma_Pagamento_ECF As String
        Get
            Return _Ds_Forma_Pagamento_ECF
        End Get
        Set(value As String)
            _Ds_Forma_Pagamento_ECF = value
        End Set
    End Property

    Private _Vl_Adicional_Parcelas As Decimal
    Public Property Vl_Adicional_Parcelas As Decimal
        Get
            Return _Vl_Adicional_Parcelas
        End Get
        Set(value As Decimal)
            _Vl_Adicional_Parcelas = value
        End Set
    End Property

    Private _X_Cheque As Boolean
    Public Property X_Cheque As Boolean
        Get
            Return _X_Cheque
        End Get
        Set(value As Boolean)
            _X_Cheque = value
        End Set
    End Property

    Private _Cd_Carteira_Pdv As Integer
    Public Property Cd_Carteira_Pdv As Integer
        Get
            Return _Cd_Carteira_Pdv
        End Get
        Set(value As Integer)
            _Cd_Carteira_Pdv = value
        End Set
    End Property

    Private _Ds_Carteira_Pdv As String
    Public Property Ds_Carteira_Pdv As String
        Get
            Return _Ds_Carteira_Pdv
        End Get
        Set(value As String)
            _Ds_Carteira_Pdv = value
        End Set
    End Property

    Private _X_Entrada_Percentual As Boolean
    Public Property X_Entrada_Percentual As Boolean
        Get
            Return _X_Entrada_Percentual
        End Get
        Set(value As Boolean)
            _X_Entrada_Percentual = value
        End Set
    End Property

    Private _X_Copia_Cupom As Boolean
    Public Property X_Copia_Cupom As Boolean
        Get
            Return _X_Copia_Cupom
        End Get
        Set(value As Boolean)
            _X_Copia_Cupom = value
        End Set
    End Property

    Private _Cd_Tabela_Contabil As Integer
    Public Property Cd_Tabela_Contabil As Integer
        Get
            Return _Cd_Tabela_Contabil
        End Get
        Set(value As Integer)
            _Cd_Tabela_Contabil = value
        End Set
    End Property

    Private _X_Abre_Gaveta_Pdv As Boolean
    Public Property X_Abre_Gaveta_Pdv As Boolean
        Get
            Return _X_Abre_Gaveta_Pdv
        End Get
        Set(value As Boolean)
            _X_Abre_Gaveta_Pdv = value
        End Set
    End Property

    Private _X_Somente_Venda As Boolean
    Public Property X_Somente_Venda As Boolean
        Get
            Return _X_Somente_Venda
        End Get
        Set(value As Boolean)
            _X_Somente_Venda = value
        End Set
    End Property

    Private _X_Somente_Compra As Boolean
    Public Property X_Somente_Compra As Boolean
        Get
            Return _X_Somente_Compra
        End Get
        Set(value As Boolean)
            _X_Somente_Compra = value
        End Set
    End Property

    Private _Cd_Entidade_Tef As Integer
    Public Property Cd_Entidade_Tef As Integer
        Get
            Return _Cd_Entidade_Tef
        End Get
        Set(value As Integer)
            _Cd_Entidade_Tef = value
        End Set
    End Property

    ''' <summary>
    ''' A NULL column loads as Nothing, which converts to 0 for Decimal. That is the same result as
    ''' the explicit 0 fallback used for Vl_Maximo_Desconto.
    ''' </summary>
    Private _Pr_Administradora_Tef As Decimal
    Public Property Pr_Administradora_Tef As Decimal
        Get
            Return _Pr_Administradora_Tef
        End Get
        Set(value As Decimal)
            _Pr_Administradora_Tef = value
        End Set
    End Property

    Private _Ds_Entidade_Tef As String
    Public Property Ds_Entidade_Tef As String
        Get
            Return _Ds_Entidade_Tef
        End Get
        Set(value As String)
            _Ds_Entidade_Tef = value
        End Set
    End Property

    Private _Nr_Dia_Padrao_Vencimento As Integer
    Public Property Nr_Dia_Padrao_Vencimento As Integer
        Get
            Return _Nr_Dia_Padrao_Vencimento
        End Get
        Set(value As Integer)
            _Nr_Dia_Padrao_Vencimento = value
        End Set
    End Property

    Private _X_Tef_Pos As Boolean
    Public Property X_Tef_Pos As Boolean
        Get
            Return _X_Tef_Pos
        End Get
        Set(value As Boolean)
            _X_Tef_Pos = value
        End Set
    End Property

    ''' <summary>
    ''' Loaded like the other percentages, with NULL giving 0. ValidarDesconto does not read it;
    ''' only Pr_Maximo_Desconto and Vl_Maximo_Desconto enter that check.
    ''' </summary>
    Private _Pr_Maximo_Desconto_Produto_Promocao As Decimal
    Public Property Pr_Maximo_Desconto_Produto_Promocao As Decimal
        Get
            Return _Pr_Maximo_Desconto_Produto_Promocao
        End Get
        Set(value As Decimal)
            _Pr_Maximo_Desconto_Produto_Promocao = value
        End Set
    End Property

    Private _X_Ipi_Primeira_Parcela As Boolean
    Public Property X_Ipi_Primeira_Parcela As Boolean
        Get
            Return _X_Ipi_Primeira_Parcela
        End Get
        Set(value As Boolean)
            _X_Ipi_Primeira_Parcela = value
        End Set
    End Property

    Private _X_Desconta_Retencao_Parcelas As Boolean
    Public Property X_Desconta_Retencao_Parcelas As Boolean
        Get
            Return _X_Desconta_Retencao_Parcelas
        End Get
        Set(value As Boolean)
            _X_Desconta_Retencao_Parcelas = value
        End Set
    End Property

    Private _X_Icmsst_Primeira_Parcela As Boolean
    Public Property X_Icmsst_Primeira_Parcela As Boolean
        Get
            Return _X_Icmsst_Primeira_Parcela
        End Get
        Set(value As Boolean)
            _X_Icmsst_Primeira_Parcela = value
        End Set
    End Property

    Private _X_Integracao_Pedido_Web As Boolean
    Public Property X_Integracao_Pedido_Web As Boolean
        Get
            Return _X_Integracao_Pedido_Web
        End Get
        Set(value As Boolean)
            _X_Integracao_Pedido_Web = value
        End Set
    End Property

    Private _Pr_Adicional_Parcelas As Decimal
    Public Property Pr_Adicional_Parcelas As Decimal
        Get
            Return _Pr_Adicional_Parcelas
        End Get
        Set(value As Decimal)
            _Pr_Adicional_Parcelas = value
        End Set
    End Property

    Private _Cd_Moeda As Integer
    Public Property Cd_Moeda As Integer
        Get
            Return _Cd_Moeda
        End Get
        Set(value As Integer)
            _Cd_Moeda = value
        End Set
    End Property

    Private _Ds_Moeda As String
    Public Property Ds_Moeda As String
        Get
            Return _Ds_Moeda
        End Get
        Set(value As String)
            _Ds_Moeda = value
        End Set
    End Property

    Private _Cd_Status_Situacao_Fluxograma_Orcamentos As Integer
    Public Property Cd_Status_Situacao_Fluxograma_Orcamentos As Integer
        Get
            Return _Cd_Status_Situacao_Fluxograma_Orcamentos
        End Get
        Set(value As Integer)
            _Cd_Status_Situacao_Fluxograma_Orcamentos = value
        End Set
    End Property

    Private _Ds_Status_Situacao_Fluxograma_Orcamentos As String
    Public Property Ds_Status_Situacao_Fluxograma_Orcamentos As String
        Get
            Return _Ds_Status_Situacao_Fluxograma_Orcamentos
        End Get
        Set(value As String)
            _Ds_Status_Situacao_Fluxograma_Orcamentos = value
        End Set
    End Property

    Private _Pr_Tabela_Preco_Markup As Decimal
    Public Property Pr_Tabela_Preco_Markup As Decimal
        Get
            Return _Pr_Tabela_Preco_Markup
        End Get
        Set(value As Decimal)
            _Pr_Tabela_Preco_Markup = value
        End Set
    End Property

    Private _X_Geral_Condicao_Especial As Boolean
    Public Property X_Geral_Condicao_Especial As Boolean
        Get
            Return _X_Geral_Condicao_Especial
        End Get
        Set(value As Boolean)
            _X_Geral_Condicao_Especial = value
        End Set
    End Property

    Private _X_Desconta_Retencao_Pis_Cofins_Parcelas As Boolean
    Public Property X_Desconta_Retencao_Pis_Cofins_Parcelas As Boolean
        Get
            Return _X_Desconta_Retencao_Pis_Cofins_Parcelas
        End Get
        Set(value As Boolean)
            _X_Desconta_Retencao_Pis_Cofins_Parcelas = value
        End Set
    End Property

    Private _X_Desconta_Frete_Parcelas As Boolean
    Public Property X_Desconta_Frete_Parcelas As Boolean
        Get
            Return _X_Desconta_Frete_Parcelas
        End Get
        Set(value As Boolean)
            _X_Desconta_Frete_Parcelas = value
        End Set
    End Property

    Private _X_Frete_Primeira_Parcela As Boolean
    Public Property X_Frete_Primeira_Parcela As Boolean
        Get
            Return _X_Frete_Primeira_Parcela
        End Get
        Set(value As Boolean)
            _X_Frete_Primeira_Parcela = value
        End Set
    End Property

    Private _X_Calcular_Adicional_Primeira_Parcela As Boolean
    Public Property X_Calcular_Adicional_Primeira_Parcela As Boolean
        Get
            Return _X_Calcular_Adicional_Primeira_Parcela
        End Get
        Set(value As Boolean)
            _X_Calcular_Adicional_Primeira_Parcela = value
        End Set
    End Property

    Private _X_Entrada_Valor As Boolean
    Public Property X_Entrada_Valor As Boolean
        Get
            Return _X_Entrada_Valor
        End Get
        Set(value As Boolean)
            _X_Entrada_Valor = value
        End Set
    End Property

    Private _Pr_Comissao As Decimal
    Public Property Pr_Comissao As Decimal
        Get
            Return _Pr_Comissao
        End Get
        Set(value As Decimal)
            _Pr_Comissao = value
        End Set
    End Property

    ''' <summary>
    ''' The query filters by code only, so an inactive method loads like any other. This flag only
    ''' carries the column value for callers to check.
    ''' </summary>
    Private _X_Ativo As Boolean
    Public Property X_Ativo As Boolean
        Get
            Return _X_Ativo
        End Get
        Set(value As Boolean)
            _X_Ativo = value
        End Set
    End Property

    Private _Nr_Padrao_Gerar_Financeiro_Tef As Integer
    Public Property Nr_Padrao_Gerar_Financeiro_Tef As Integer
        Get
            Return _Nr_Padrao_Gerar_Financeiro_Tef
        End Get
        Set(value As Integer)
            _Nr_Padrao_Gerar_Financeiro_Tef = value
        End Set
    End Property

    Private _Vl_Minimo_Venda_Permitir_Desconto As Decimal
    Public Property Vl_Minimo_Venda_Permitir_Desconto As Decimal
        Get
            Return _Vl_Minimo_Venda_Permitir_Desconto
        End Get
        Set(value As Decimal)
            _Vl_Minimo_Venda_Permitir_Desconto = value
        End Set
    End Property

    Private _Pr_Desconto_Sugerido As Decimal
    Public Property Pr_Desconto_Sugerido As Decimal
        Get
            Return _Pr_Desconto_Sugerido
        End Get
        Set(value As Decimal)
            _Pr_Desconto_Sugerido = value
        End Set
    End Property

    Private _Vl_Minimo_Parcela As Decimal
    Public Property Vl_Minimo_Parcela As Decimal
        Get
            Return _Vl_Minimo_Parcela
        End Get
        Set(value As Decimal)
            _Vl_Minimo_Parcela = value
        End Set
    End Property

    Private _Nr_Forma_Pagamento_Nfe As Integer
    Public Property Nr_Forma_Pagamento_Nfe As Integer
        Get
            Return _Nr_Forma_Pagamento_Nfe
        End Get
        Set(value As Integer)
            _Nr_Forma_Pagamento_Nfe = value
        End Set
    End Property

    Private _Nr_Bandeira_Cartao_Nfe As Integer
    Public Property Nr_Bandeira_Cartao_Nfe As Integer
        Get
            Return _Nr_Bandeira_Cartao_Nfe
        End Get
        Set(value As Integer)
            _Nr_Bandeira_Cartao_Nfe = value
        End Set
    End Property

    Private _X_Detalhar_Parcelas_Xml_Nfe As Boolean
    Public Property X_Detalhar_Parcelas_Xml_Nfe As Boolean
        Get
            Return _X_Detalhar_Parcelas_Xml_Nfe
        End Get
        Set(value As Boolean)
            _X_Detalhar_Parcelas_Xml_Nfe = value
        End Set
    End Property

    Private _Pr_Indice_Venda As Decimal
    Public Property Pr_Indice_Venda As Decimal
        Get
            Return _Pr_Indice_Venda
        End Get
        Set(value As Decimal)
            _Pr_Indice_Venda = value
        End Set
    End Property

    Private _Nr_Metodo_Indice_Venda As Integer
    Public Property Nr_Metodo_Indice_Venda As Integer
        Get
            Return _Nr_Metodo_Indice_Venda
        End Get
        Set(value As Integer)
            _Nr_Metodo_Indice_Venda = value
        End Set
    End Property

    Private _Nr_Dia_Padrao_Da_Virada As Integer
    Public Property Nr_Dia_Padrao_Da_Virada As Integer
        Get
            Return _Nr_Dia_Padrao_Da_Virada
        End Get
        Set(value As Integer)
            _Nr_Dia_Padrao_Da_Virada = value
        End Set
    End Property

    Private _X_Obrigatorio_Senha_Supervisor_Fechamento_Venda As Boolean
    Public Property X_Obrigatorio_Senha_Supervisor_Fechamento_Venda As Boolean
        Get
            Return _X_Obrigatorio_Senha_Supervisor_Fechamento_Venda
        End Get
        Set(value As Boolean)
            _X_Obrigatorio_Senha_Supervisor_Fechamento_Venda = value
        End Set
    End Property

    Private _X_Desconta_Retencoes_Primeira_Parcela As Boolean
    Public Property X_Desconta_Retencoes_Primeira_Parcela As Boolean
        Get
            Return _X_Desconta_Retencoes_Primeira_Parcela
        End Get
        Set(value As Boolean)
            _X_Desconta_Retencoes_Primeira_Parcela = value
        End Set
    End Property

    Private _X_Gerar_Cr_Entidade_Tef_Nota_Venda As Boolean
    Public Property X_Gerar_Cr_Entidade_Tef_Nota_Venda As Boolean
        Get
            Return _X_Gerar_Cr_Entidade_Tef_Nota_Venda
        End Get
        Set(value As Boolean)
            _X_Gerar_Cr_Entidade_Tef_Nota_Venda = value
        End Set
    End Property

    Private _Nr_Metodo_Titulos_Vencido_Fim_Semana As Integer
    Public Property Nr_Metodo_Titulos_Vencido_Fim_Semana As Integer
        Get
            Return _Nr_Metodo_Titulos_Vencido_Fim_Semana
        End Get
        Set(value As Integer)
            _Nr_Metodo_Titulos_Vencido_Fim_Semana = value
        End Set
    End Property

    Private _X_Abrir_Detalhamento_Parcelas_Fechamento_Venda_Pdv As Boolean
    Public Property X_Abrir_Detalhamento_Parcelas_Fechamento_Venda_Pdv As Boolean
        Get
            Return _X_Abrir_Detalhamento_Parcelas_Fechamento_Venda_Pdv
        End Get
        Set(value As Boolean)
            _X_Abrir_Detalhamento_Parcelas_Fechamento_Venda_Pdv = value
        End Set
    End Property

    ''' <summary>
    ''' This is the last column the load reads. Any conversion failure earlier in the row leaves it
    ''' at False, even when the database holds true.
    ''' </summary>
    Private _X_Permitir_Troco_Tef As Boolean
    Public Property X_Permitir_Troco_Tef As Boolean
        Get
            Return _X_Permitir_Troco_Tef
        End Get
        Set(value As Boolean)
            _X_Permitir_Troco_Tef = value
        End Set
    End Property


    ''' <summary>
    ''' Raised synchronously, so the load does not start until every handler has returned. A handler
    ''' that assigns a different code runs that load first, and the outer load then still runs with
    ''' the value it was given.
    ''' </summary>
    Public Event PropertyChanged(sender As Object, e As PropertyChangedEventArgs) Implements INotifyPropertyChanged.PropertyChanged

    ''' <summary>
    ''' Leaves the code at 0 and loads nothing; set Cd_Forma_Pagamento afterwards to load a method.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Assigning the property here triggers the database load during construction. No handler can
    ''' be attached yet, so that PropertyChanged reaches nobody. A code of 0 loads nothing.
    ''' </summary>
    Public Sub New(Codigo_Forma_Pagamento As Integer)

        ' Goes through the same setter path as an outside assignment, so a nonzero code loads at
        ' once. Any load error is logged by the load itself and does not propagate out of the
        ' constructor.
        Cd_Forma_Pagamento = Codigo_Forma_Pagamento

    End Sub

    ''' <summary>
    ''' PropertyChanged is raised before the load, so handlers run while every other property still
    ''' holds the previous method's values. Exceptions from handlers are outside the Try and reach
    ''' the setter. Errors from the load are logged through Trata_Erros and are not rethrown here.
    ''' </summary>
    Private Sub OnPropertyChange(ByVal propertyName As String, ByVal propertyValue As Object)

        ' In VB, RaiseEvent does nothing when no handler is attached, so no check for subscribers
        ' is needed first.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))

        ' ObterFormaDePagamento catches and logs its own errors. This catch therefore only
        ' receives what escapes it, for example from its Finally block or from its error
        ' reporting.
        Try

            ' There is a single Case, so any other property name passed here falls through without
            ' loading anything.
            Select Case propertyName

                Case "Cd_Forma_Pagamento"
                    ' propertyValue arrives as a boxed Integer, and Convert.ToInt32 turns it back
                    ' into the code used in the query.
                    ObterFormaDePagamento(Convert.ToInt32(propertyValue))

            End Select

        Catch ex As Exception

            ' GetCurrentMethod here names OnPropertyChange, not ObterFormaDePagamento.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, "", Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Loads the row of SEL_FINANCEIRO_FORMAS_PAGAMENTO with this code into the properties. Every
    ''' other property is first cleared to its default, so when no row matches the object carries
    ''' no settings of the previous method. Properties set here raise no
    ''' PropertyChanged; only the code change does.
    ''' </summary>
    Private Sub ObterFormaDePagamento(Codigo_Forma_Pagamento As Integer)
        ' A new recordset is created for each call and released in Finally, so separate loads
        ' share no cursor state.
        Dim oRs As New ADODB.Recordset
        Dim SQL As String

        ' Codigo_Forma_Pagamento is an Integer, so only its digits, with a minus sign if negative,
        ' are appended to the text. A code with no row just returns an empty result.
        SQL = "SELECT * FROM SEL_FINANCEIRO_FORMAS_PAGAMENTO " &
        "WHERE CD_FORMA_PAGAMENTO = " & Codigo_Forma_Pagamento

        Try
            ' Clearing happens before the connection is used. If opening the query fails, the
            ' object is left at defaults rather than holding the previous method's settings next
            ' to the new code.
            LimparPropriedades()
            With oRs

                ' 1 is ADO's adStateOpen. The check makes sure Open is only called on a closed
                ' recordset.
                If .State = 1 Then .Close()

                ' The load depends on ConexaoBd.CnBanco being usable at this moment. If it isn't,
                ' Open throws and the catch logs it, with the properties already cleared.
                .ActiveConnection = ConexaoBd.CnBanco
                ' A client-side cursor makes ADO fetch the whole result, so RecordCount below
                ' holds the real row count. A server-side cursor may report -1, and the load would
                ' then be skipped.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' The SQL text is the Source argument. The connection argument is left empty
                ' because ActiveConnection was set above.
                .Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                ' With zero rows, the properties keep the defaults from LimparPropriedades and
                ' nothing is logged. A missing method therefore looks like a successful load to
                ' the caller.
                If .RecordCount > 0 Then
                    ' If the query returns more than one row, each row overwrites the one before,
                    ' so the last row wins.
                    While Not .EOF
                        ' Each assignment from Field.Value relies on implicit conversion from
                        ' Object to the property's type. A value that can't convert raises an
                        ' exception, and the catch stops the load at that property.
                        Ds_Forma_Pagamento = If(Not IsDBNull(oRs.Fields("DS_FORMA_PAGAMENTO").Value), oRs!DS_FORMA_PAGAMENTO.Value, String.Empty)
                        ' The X_ columns are read with no DBNull check. A NULL in one of them
                        ' fails the Boolean conversion, and the catch below logs it. That property
                        ' and every one after it keep their default values.
                        X_Verifica_Credito = oRs!X_VERIFICA_CREDITO.Value
                        ' For numeric columns, Nothing converts to 0. A NULL therefore reads as 0
                        ' and can't be told apart from a stored zero.
                        Cd_Usuario = If(Not IsDBNull(oRs.Fields("CD_USUARIO").Value), oRs!CD_USUARIO.Value, Nothing)
                        Cd_UsuarioAt = If(Not IsDBNull(oRs.Fields("CD_USUARIOAT").Value), oRs!CD_USUARIOAT.Value, Nothing)
                        ' NULL dates fall back to Busca_DataHora_Servidor(4) rather than Date's
                        ' default, so these two dates can't be used to detect a missing value.
                        Dt_Cadastro = If(Not IsDBNull(oRs.Fields("DT_CADASTRO").Value), oRs!DT_CADASTRO.Value, Busca_DataHora_Servidor(4))
                        Dt_Atualizacao = If(Not IsDBNull(oRs.Fields("DT_ATUALIZACAO").Value), oRs!DT_ATUALIZACAO.Value, Busca_DataHora_Servidor(4))
                        Ds_Login = If(Not IsDBNull(oRs.Fields("DS_LOGIN").Value), oRs!DS_LOGIN.Value, String.Empty)
                        Ds_LoginAt = If(Not IsDBNull(oRs.Fields("DS_LOGINAT").Value), oRs!DS_LOGINAT.Value, String.Empty)
                        Ds_Abreviacao = If(Not IsDBNull(oRs.Fields("DS_ABREVIACAO").Value), oRs!DS_ABREVIACAO.Value, String.Empty)
                        X_Pdv = oRs!X_PDV.Value
                        X_Pdv_Consulta_Cheque = oRs!X_PDV_CONSULTA_CHEQUE.Value
                        Cd_Tipo_Pagamento = If(Not IsDBNull(oRs.Fields("CD_TIPO_PAGAMENTO").Value), oRs!CD_TIPO_PAGAMENTO.Value, Nothing)
                        X_Caixa_Diario = oRs!X_CAIXA_DIARIO.Value
                        X_Contas_AReceber = oRs!X_CONTAS_ARECEBER.Value
                        X_Verifica_Parcelas = oRs!X_VERIFICA_PARCELAS.Value
                        X_Tef = oRs!X_TEF.Value
                        ' The explicit 0 fallback here and on the next line gives the same result
                        ' as the Nothing fallback used for other numeric columns.
                        Vl_Maximo_Desconto = If(Not IsDBNull(oRs.Fields("VL_MAXIMO_DESCONTO").Value), oRs!VL_MAXIMO_DESCONTO.Value, 0)
                        Pr_Maximo_Desconto = If(Not IsDBNull(oRs.Fields("PR_MAXIMO_DESCONTO").Value), oRs!PR_MAXIMO_DESCONTO.Value, 0)
                        X_Carne = oRs!X_CARNE.Value
                        Ds_Forma_Pagamento_ECF = If(Not IsDBNull(oRs.Fields("DS_FORMA_PAGAMENTO_ECF").Value), oRs!DS_FORMA_PAGAMENTO_ECF.Value, String.Empty)
                        Vl_Adicional_Parcelas = If(Not IsDBNull(oRs.Fields("VL_ADICIONAL_PARCELAS").Value), oRs!VL_ADICIONAL_PARCELAS.Value, 0)
                        X_Cheque = oRs!X_CHEQUE.Value
                        Cd_Carteira_Pdv = If(Not IsDBNull(oRs.Fields("CD_CARTEIRA_PDV").Value), oRs!CD_CARTEIRA_PDV.Value, Nothing)
                        Ds_Carteira_Pdv = If(Not IsDBNull(oRs.Fields("DS_CARTEIRA_PDV").Value), oRs!DS_CARTEIRA_PDV.Value, String.Empty)
                        X_Entrada_Percentual = oRs!X_ENTRADA_PERCENTUAL.Value
                        X_Copia_Cupom = oRs!X_COPIA_CUPOM.Value
                        Cd_Tabela_Contabil = If(Not IsDBNull(oRs.Fields("CD_TABELA_CONTABIL").Value), oRs!CD_TABELA_CONTABIL.Value, Nothing)
                        X_Abre_Gaveta_Pdv = oRs!X_ABRE_GAVETA_PDV.Value
                        X_Somente_Venda = oRs!X_SOMENTE_VENDA.Value
                        X_Somente_Compra = oRs!X_SOMENTE_COMPRA.Value
                        Cd_Entidade_Tef = If(Not IsDBNull(oRs.Fields("CD_ENTIDADE_TEF").Value), oRs!CD_ENTIDADE_TEF.Value, Nothing)
                        Pr_Administradora_Tef = If(Not IsDBNull(oRs.Fields("PR_ADMINISTRADORA_TEF").Value), oRs!PR_ADMINISTRADORA_TEF.Value, Nothing)
                        Ds_Entidade_Tef = If(Not IsDBNull(oRs.Fields("DS_ENTIDADE_TEF").Value), oRs!DS_ENTIDADE_TEF.Value, String.Empty)
                        Nr_Dia_Padrao_Vencimento = If(Not IsDBNull(oRs.Fields("NR_DIA_PADRAO_VENCIMENTO").Value), oRs!NR_DIA_PADRAO_VENCIMENTO.Value, Nothing)
                        X_Tef_Pos = oRs!X_TEF_POS.Value
                        Pr_Maximo_Desconto_Produto_Promocao = If(Not IsDBNull(oRs.Fields("PR_MAXIMO_DESCONTO_PRODUTO_PROMOCAO").Value), oRs!PR_MAXIMO_DESCONTO_PRODUTO_PROMOCAO.Value, Nothing)
                        X_Ipi_Primeira_Parcela = oRs!X_IPI_PRIMEIRA_PARCELA.Value
                        X_Desconta_Retencao_Parcelas = oRs!X_DESCONTA_RETENCAO_PARCELAS.Value
                        X_Icmsst_Primeira_Parcela = oRs!X_ICMSST_PRIMEIRA_PARCELA.Value
                        X_Integracao_Pedido_Web = oRs!X_INTEGRACAO_PEDIDO_WEB.Value
                        Pr_Adicional_Parcelas = If(Not IsDBNull(oRs.Fields("PR_ADICIONAL_PARCELAS").Value), oRs!PR_ADICIONAL_PARCELAS.Value, Nothing)
                        Cd_Moeda = If(Not IsDBNull(oRs.Fields("CD_MOEDA").Value), oRs!CD_MOEDA.Value, Nothing)
                        Ds_Moeda = If(Not IsDBNull(oRs.Fields("DS_MOEDA").Value), oRs!DS_MOEDA.Value, String.Empty)
                        Cd_Status_Situacao_Fluxograma_Orcamentos = If(Not IsDBNull(oRs.Fields("CD_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS").Value), oRs!CD_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS.Value, Nothing)
                        Ds_Status_Situacao_Fluxograma_Orcamentos = If(Not IsDBNull(oRs.Fields("DS_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS").Value), oRs!DS_STATUS_SITUACAO_FLUXOGRAMA_ORCAMENTOS.Value, String.Empty)
                        Pr_Tabela_Preco_Markup = If(Not IsDBNull(oRs.Fields("PR_TABELA_PRECO_MARKUP").Value), oRs!PR_TABELA_PRECO_MARKUP.Value, Nothing)
                        X_Geral_Condicao_Especial = oRs!X_GERAL_CONDICAO_ESPECIAL.Value
                        X_Desconta_Retencao_Pis_Cofins_Parcelas = oRs!X_DESCONTA_RETENCAO_PIS_COFINS_PARCELAS.Value
                        X_Desconta_Frete_Parcelas = oRs!X_DESCONTA_FRETE_PARCELAS.Value
                        X_Frete_Primeira_Parcela = oRs!X_FRETE_PRIMEIRA_PARCELA.Value
                        X_Calcular_Adicional_Primeira_Parcela = oRs!X_CALCULAR_ADICIONAL_PRIMEIRA_PARCELA.Value
                        X_Entrada_Valor = oRs!X_ENTRADA_VALOR.Value
                        Pr_Comissao = If(Not IsDBNull(oRs.Fields("PR_COMISSAO").Value), oRs!PR_COMISSAO.Value, Nothing)
                        X_Ativo = oRs!X_ATIVO.Value
                        Nr_Padrao_Gerar_Financeiro_Tef = If(Not IsDBNull(oRs.Fields("NR_PADRAO_GERAR_FINANCEIRO_TEF").Value), oRs!NR_PADRAO_GERAR_FINANCEIRO_TEF.Value, Nothing)
                        Vl_Minimo_Venda_Permitir_Desconto = If(Not IsDBNull(oRs.Fields("VL_MINIMO_VENDA_PERMITIR_DESCONTO").Value), oRs!VL_MINIMO_VENDA_PERMITIR_DESCONTO.Value, Nothing)
                        Pr_Desconto_Sugerido = If(Not IsDBNull(oRs.Fields("PR_DESCONTO_SUGERIDO").Value), oRs!PR_DESCONTO_SUGERIDO.Value, Nothing)
                        Vl_Minimo_Parcela = If(Not IsDBNull(oRs.Fields("VL_MINIMO_PARCELA").Value), oRs!VL_MINIMO_PARCELA.Value, Nothing)
                        Nr_Forma_Pagamento_Nfe = If(Not IsDBNull(oRs.Fields("NR_FORMA_PAGAMENTO_NFE").Value), oRs!NR_FORMA_PAGAMENTO_NFE.Value, Nothing)
                        Nr_Bandeira_Cartao_Nfe = If(Not IsDBNull(oRs.Fields("NR_BANDEIRA_CARTAO_NFE").Value), oRs!NR_BANDEIRA_CARTAO_NFE.Value, Nothing)
                        X_Detalhar_Parcelas_Xml_Nfe = oRs!X_DETALHAR_PARCELAS_XML_NFE.Value
                        Pr_Indice_Venda = If(Not IsDBNull(oRs.Fields("PR_INDICE_VENDA").Value), oRs!PR_INDICE_VENDA.Value, Nothing)
                        Nr_Metodo_Indice_Venda = If(Not IsDBNull(oRs.Fields("NR_METODO_INDICE_VENDA").Value), oRs!NR_METODO_INDICE_VENDA.Value, Nothing)
                        Nr_Dia_Padrao_Da_Virada = If(Not IsDBNull(oRs.Fields("NR_DIA_PADRAO_DA_VIRADA").Value), oRs!NR_DIA_PADRAO_DA_VIRADA.Value, Nothing)
                        X_Obrigatorio_Senha_Supervisor_Fechamento_Venda = oRs!X_OBRIGATORIO_SENHA_SUPERVISOR_FECHAMENTO_VENDA.Value
                        X_Desconta_Retencoes_Primeira_Parcela = oRs!X_DESCONTA_RETENCOES_PRIMEIRA_PARCELA.Value
                        X_Gerar_Cr_Entidade_Tef_Nota_Venda = oRs!X_GERAR_CR_ENTIDADE_TEF_NOTA_VENDA.Value
                        ' This column is read through Fields(...) rather than the ! operator. Both
                        ' return the Value of the same field.
                        Nr_Metodo_Titulos_Vencido_Fim_Semana = If(Not IsDBNull(oRs.Fields("NR_METODO_TITULOS_VENCIDO_FIM_SEMANA").Value), oRs.Fields("NR_METODO_TITULOS_VENCIDO_FIM_SEMANA").Value, Nothing)
                        X_Abrir_Detalhamento_Parcelas_Fechamento_Venda_Pdv = oRs!X_ABRIR_DETALHAMENTO_PARCELAS_FECHAMENTO_VENDA_PDV.Value
                        X_Permitir_Troco_Tef = oRs!X_PERMITIR_TROCO_TEF.Value

                        ' Without MoveNext, EOF never becomes True and the loop repeats the same
                        ' row forever.
                        .MoveNext()
                    End While

                End If

            End With

        Catch ex As Exception

            ' Built from ex with True, so file and line information is included in the trace when
            ' symbols are available.
            _st = New StackTrace(ex, True)
            ' TratarErro receives this class's name, this method's name, the exception and its
            ' trace, and Trata_Erros receives TratarErro's result. The load is not retried and no
            ' exception reaches the setter.
            Call Trata_Erros(TratarErro(GetType(FormaDePagamento).Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, _st), "", Nothing)

        Finally

            ' Runs after success and after failure, so the recordset is closed even when the load
            ' stopped halfway through the row.
            If oRs.State = 1 Then oRs.Close()
            ' Drops the reference so the COM recordset is no longer held by this method.
            oRs = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Resets every writable public property except Cd_Forma_Pagamento to its type's default: 0 for
    ''' numbers, False for Booleans, Date.MinValue for dates and Nothing for strings. It works
    ''' through reflection, so a property added later is cleared with no change here. Each value
    ''' goes through the property's setter, so a setter with side effects would run during the
    ''' clear.
    ''' </summary>
    Private Sub LimparPropriedades()
        ' GetProperties() with no arguments returns public properties only, so private fields such
        ' as _st are left alone.
        For Each p As System.Reflection.PropertyInfo In GetType(FormaDePagamento).GetProperties()
            If p.Name <> "Cd_Forma_Pagamento" AndAlso p.CanWrite Then
                ' Activator.CreateInstance on a value type yields its default, which is the same
                ' value a new object's field starts with.
                p.SetValue(Me, If(p.PropertyType.IsValueType, Activator.CreateInstance(p.PropertyType), Nothing), Nothing)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True when the discount ValorTotal - ValorTotalComDesconto is within this method's
    ''' limits. Pr_Maximo_Desconto and Vl_Maximo_Desconto at 0 mean the limit is not set, and which
    ''' branch applies depends on which of them is set. With neither set, or with either one
    ''' negative, the result is False, so no discount passes, not even zero. Any error also gives
    ''' False.
    ''' </summary>
    Public Function ValidarDesconto(ValorTotal As Double, ValorTotalComDesconto As Double) As Boolean
        ' Starts False, so every path that doesn't set True returns False, including a caught
        ' exception.
        Dim Retorno As Boolean = False
        Dim VlrDesconto As Decimal = 0
        Dim VlrMaximoPermitidoPeloDescontoPercentual As Decimal = 0
        Dim PercentualDesconto As Decimal = 0

        ' A ValorTotal or difference outside Decimal's range, or NaN, fails the implicit
        ' conversion to Decimal. The catch logs it and the result stays False.
        Try

            ' ValorTotal is Double and VlrDesconto is Decimal, so the difference is converted
            ' implicitly.
            VlrDesconto = ValorTotal - ValorTotalComDesconto

            ' The cap is computed in Double and stored as Decimal. For example, total 80 with
            ' Pr_Maximo_Desconto 12.5 gives 10.
            VlrMaximoPermitidoPeloDescontoPercentual = ValorMaximoDescontoPeloPercentual(ValorTotal)

            ' ValorTotal is converted to Decimal for this call. On a zero total the callee returns
            ' 0, which makes the second branch fail.
            PercentualDesconto = PercentualDoDesconto(ValorTotal, VlrDesconto)

            ' Percentage limit only. For example, total 200 with Pr_Maximo_Desconto 10 gives a cap
            ' of 20: a discount of 15 passes and 25 fails. A zero discount passes here as long as
            ' the total is positive, and a zero total always fails because the cap is then 0.
            If Pr_Maximo_Desconto > 0 AndAlso Vl_Maximo_Desconto = 0 AndAlso VlrMaximoPermitidoPeloDescontoPercentual > 0 AndAlso VlrMaximoPermitidoPeloDescontoPercentual >= VlrDesconto Then

                ' A negative discount, where ValorTotalComDesconto exceeds ValorTotal, also lands
                ' here whenever the cap is positive. Total 100 with a discounted value of 105 and
                ' Pr_Maximo_Desconto 10 gives -5 <= 10, which passes.
                Retorno = True

            ElseIf Pr_Maximo_Desconto = 0 AndAlso Vl_Maximo_Desconto > 0 AndAlso PercentualDesconto > 0 AndAlso VlrDesconto <= Vl_Maximo_Desconto Then

                ' Amount limit only. The discount must be positive and at most Vl_Maximo_Desconto.
                ' With a limit of 30, a discount of 25 on 200 passes. A zero discount fails
                ' because its percentage is 0, and a zero total fails because PercentualDoDesconto
                ' then returns 0.
                Retorno = True

            ElseIf Pr_Maximo_Desconto > 0 AndAlso Vl_Maximo_Desconto > 0 Then

                ' With both limits set, the discount percentage must be within Pr_Maximo_Desconto,
                ' and the amount must be within the cap derived from it and within
                ' Vl_Maximo_Desconto. For example, total 300 at 5 gives a cap of 15, so a discount
                ' of 12 (4 percent) passes and 18 fails.
                If PercentualDesconto <= Pr_Maximo_Desconto AndAlso VlrDesconto <= VlrMaximoPermitidoPeloDescontoPercentual AndAlso VlrDesconto <= Vl_Maximo_Desconto Then
                    ' Zero and negative discounts pass this test. Total 0 with a discounted value
                    ' of 0 gives percentage 0 from the caught division, cap 0 and discount 0, so
                    ' every condition holds. Total 100 with a discounted value of 110, Pr 5 and Vl
                    ' 20 gives -10, which also passes.
                    Retorno = True

                Else

                    ' The stricter limit decides. Total 300 with Pr 5 and Vl 10 allows a cap of
                    ' 15, but a discount of 12 (4 percent) still fails because 12 > 10.
                    Retorno = False

                End If
            Else

                ' Reached when both limits are 0 or either one is negative. It is also reached
                ' when a discount is too large for a percentage-only limit, because the later
                ' branches need Pr_Maximo_Desconto at 0 or Vl_Maximo_Desconto above 0.
                Retorno = False

            End If


        Catch ex As Exception

            _st = New StackTrace(ex, True)
            Call Trata_Erros(TratarErro(GetType(FormaDePagamento).Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, _st), "", Nothing)

        End Try

        Return Retorno

    End Function

    ''' <summary>
    ''' Discount amount that Pr_Maximo_Desconto allows on Valor. For example, Valor 250 with
    ''' Pr_Maximo_Desconto 8 gives 20. A zero percentage, including a NULL column, gives 0.
    ''' </summary>
    Public Function ValorMaximoDescontoPeloPercentual(Valor As Double) As Double
        ' Starts at 0, which is also what is returned when any other exception is caught and
        ' logged.
        Dim Retorno As Double = 0

        Try

            ' Pr_Maximo_Desconto / 100 is computed in Decimal, and multiplying by the Double Valor
            ' gives a Double. A negative Valor gives a negative cap, which the > 0 test in the
            ' first branch of ValidarDesconto rejects.
            Retorno = Valor * (Pr_Maximo_Desconto / 100)

        Catch ex As DivideByZeroException
            Retorno = 0
        Catch ex As Exception

            _st = New StackTrace(ex, True)
            Call Trata_Erros(TratarErro(GetType(FormaDePagamento).Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, _st), "", Nothing)

        End Try

        Return Retorno

    End Function

    ''' <summary>
    ''' Discount as a percentage of ValorTotal. For example, 15 off 200 gives 7.5. The division is
    ''' done in Decimal, so a zero ValorTotal raises DivideByZeroException and the result is 0
    ''' instead.
    ''' </summary>
    Public Function PercentualDoDesconto(ValorTotal As Decimal, ValorDesconto As Decimal) As Decimal
        ' Retorno is a Double, so the Decimal quotient is converted to Double here and back to
        ' Decimal on return. That keeps roughly 15 to 17 significant digits instead of Decimal's
        ' 28.
        Dim Retorno As Double = 0

        Try

            ' The discount is scaled by 100 before dividing, so 15 off 200 becomes 1500 / 200 =
            ' 7.5. A negative discount gives a negative percentage. If the product overflows
            ' Decimal, OverflowException goes to the general catch, which logs it, and 0 is
            ' returned.
            Retorno = (ValorDesconto * 100) / ValorTotal

        Catch ex As DivideByZeroException
            Retorno = 0
        Catch ex As Exception

            _st = New StackTrace(ex, True)
            Call Trata_Erros(TratarErro(GetType(FormaDePagamento).Name, System.Reflection.MethodInfo.GetCurrentMethod.Name, ex, _st), "", Nothing)

        End Try

        Return Retorno

    End Function

End Class
