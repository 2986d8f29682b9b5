''' <summary>
''' Holds the header values of a document as a set of Control objects, each carrying its value in
''' its Text property. Monetary and percentage fields go through setters that keep a reference to
''' the Control they receive and rewrite its Text to "0" when it is not numeric. Reading code can
''' therefore parse those fields without a blank check. The constructor creates a fresh Control for
''' most fields, so the numeric ones start at "0". The remaining fields are auto-properties that
''' hold any Control handed to them unchanged.
''' </summary>
Public Class Dados_Cabecalho

    ''' <summary>
    ''' Backing fields for the numeric properties. Each is written only by its property setter, so a
    ''' field's Text has passed the IsNumeric check at assignment time, although later edits to the
    ''' same Control are not checked again.
    ''' </summary>
    Private _Vl_Total_Materiais_Contrato As Control
    Private _Vl_Total As Control
    Private _Vl_Frete As Control
    Private _Vl_Outras As Control
    Private _Vl_Seguro As Control
    Private _Vl_Desconto As Control
    Private _Vl_Retencoes As Control
    Private _Vl_Retencoes_Produtos As Control
    Private _Vl_ICMS As Control
    Private _Vl_ICMS_ST As Control
    Private _Vl_IPI As Control
    Private _Vl_PIS As Control
    Private _Vl_COFINS As Control
    Private _Vl_CSLL As Control
    Private _Vl_IRRF As Control
    Private _Vl_Cotacao As Control
    Private _Pr_Desconto_Financeiro As Control

    ''' <summary>
    ''' Assigning through the properties rather than the fields runs each numeric setter. A new
    ''' Control's empty Text fails IsNumeric and becomes "0". Vl_Retencoes_Produtos is not created
    ''' here and stays Nothing until assigned.
    ''' </summary>
    Public Sub New()
        Cod_Moeda = New Control
        Dt_Emissao = New Control
        Nr_Documento = New Control
        Ds_Especie = New Control
        Ds_Marca = New Control
        Ds_Usuario = New Control
        Vl_Total = New Control
        Vl_Frete = New Control
        Vl_Outras = New Control
        Vl_Seguro = New Control
        Vl_Desconto = New Control
        Vl_ICMS = New Control
        Vl_ICMS_ST = New Control
        Vl_IPI = New Control
        Vl_PIS = New Control
        Vl_COFINS = New Control
        Vl_CSLL = New Control
        Vl_IRRF = New Control
        Vl_Cotacao = New Control
        Vl_Retencoes = New Control
        Vl_Total_Materiais_Contrato = New Control
        Cd_Convenio = New Control
        Pr_Desconto_Financeiro = New Control
    End Sub

    ''' <summary>
    ''' The setter stores the caller's own Control, not a copy. The zero-fill therefore changes the
    ''' Text of the control the caller passed in. Passing Nothing throws a NullReferenceException on
    ''' value.Text, after the field has already been replaced.
    ''' </summary>
    Public Property Vl_Total_Materiais_Contrato As Control
        Set(value As Control)
            _Vl_Total_Materiais_Contrato = value
            ' Text is a String, so assigning the integer 0 relies on implicit conversion to "0".
            ' Example: an empty Text or "abc" fails IsNumeric and becomes "0", while "150" is kept
            ' as is.
            If Not IsNumeric(value.Text) Then _Vl_Total_Materiais_Contrato.Text = 0
        End Set
        Get
            Return _Vl_Total_Materiais_Contrato
        End Get
    End Property
    Public Property Vl_Total As Control
        Set(value As Control)
            _Vl_Total = value
            If Not IsNumeric(value.Text) Then _Vl_Total.Text = 0
        End Set
        Get
            Return _Vl_Total
        End Get
    End Property
    Public Property Vl_Frete As Control
        Set(value As Control)
            _Vl_Frete = value
            If Not IsNumeric(value.Text) Then _Vl_Frete.Text = 0
        End Set
        Get
            Return _Vl_Frete
        End Get
    End Property

    Public Property Vl_Outras As Control
        Set(value As Control)
            _Vl_Outras = value
            If Not IsNumeric(value.Text) Then _Vl_Outras.Text = 0
        End Set
        Get
            Return _Vl_Outras
        End Get
    End Property
    Public Property Vl_Seguro As Control
        Set(value As Control)
            _Vl_Seguro = value
            If Not IsNumeric(value.Text) Then _Vl_Seguro.Text = 0
        End Set
        Get
            Return _Vl_Seguro
        End Get
    End Property
    Public Property Vl_Desconto As Control
        Set(value As Control)
            _Vl_Desconto = value
            If Not IsNumeric(value.Text) Then _Vl_Desconto.Text = 0
        End Set
        Get
            Return _Vl_Desconto
        End Get
    End Property
    Public Property Vl_Retencoes As Control
        Set(value As Control)
            _Vl_Retencoes = value
            If Not IsNumeric(value.Text) Then _Vl_Retencoes.Text = 0
        End Set
        Get
            Return _Vl_Retencoes
        End Get
    End Property
    ''' <summary>
    ''' This is the only numeric property the constructor leaves unset. Reading
    ''' Vl_Retencoes_Produtos.Text before something assigns it throws a NullReferenceException.
    ''' </summary>
    Public Property Vl_Retencoes_Produtos As Control
        Set(value As Control)
            _Vl_Retencoes_Produtos = value
            If Not IsNumeric(value.Text) Then _Vl_Retencoes_Produtos.Text = 0
        End Set
        Get
            Return _Vl_Retencoes_Produtos
        End Get
    End Property
    Public Property Vl_ICMS As Control
        Set(value As Control)
            _Vl_ICMS = value
            If Not IsNumeric(value.Text) Then _Vl_ICMS.Text = 0
        End Set
        Get
            Return _Vl_ICMS
        End Get
    End Property
    Public Property Vl_ICMS_ST As Control
        Set(value As Control)
            _Vl_ICMS_ST = value
            If Not IsNumeric(value.Text) Then _Vl_ICMS_ST.Text = 0
        End Set
        Get
            Return _Vl_ICMS_ST
        End Get
    End Property
    Public Property Vl_IPI As Control
        Set(value As Control)
            _Vl_IPI = value
            If Not IsNumeric(value.Text) Then _Vl_IPI.Text = 0
        End Set
        Get
            Return _Vl_IPI
        End Get
    End Property
    Public Property Vl_PIS As Control
        Set(value As Control)
            _Vl_PIS = value
            If Not IsNumeric(value.Text) Then _Vl_PIS.Text = 0
        End Set
        Get
            Return _Vl_PIS
        End Get
    End Property
    Public Property Vl_COFINS As Control
        Set(value As Control)
            _Vl_COFINS = value
            If Not IsNumeric(value.Text) Then _Vl_COFINS.Text = 0
        End Set
        Get
            Return _Vl_COFINS
        End Get
    End Property
    Public Property Vl_CSLL As Control
        Set(value As Control)
            _Vl_CSLL = value
            If Not IsNumeric(value.Text) Then _Vl_CSLL.Text = 0
        End Set
        Get
            Return _Vl_CSLL
        End Get
    End Property
    Public Property Vl_IRRF As Control
        Set(value As Control)
            _Vl_IRRF = value
            If Not IsNumeric(value.Text) Then _Vl_IRRF.Text = 0
        End Set
        Get
            Return _Vl_IRRF
        End Get
    End Property
    Public Property Vl_Cotacao As Control
        Set(value As Control)
            _Vl_Cotacao = value
            If Not IsNumeric(value.Text) Then _Vl_Cotacao.Text = 0
        End Set
        Get
            Return _Vl_Cotacao
        End Get
    End Property

    ''' <summary>
    ''' This property follows the same zero-fill rule as the monetary fields. Only non-numeric input
    ''' is coerced, so the value is not range-checked and, for example, "150" passes unchanged.
    ''' </summary>
    Public Property Pr_Desconto_Financeiro As Control
        Set(value As Control)
            _Pr_Desconto_Financeiro = value
            If Not IsNumeric(value.Text) Then _Pr_Desconto_Financeiro.Text = 0
        End Set
        Get
            Return _Pr_Desconto_Financeiro
        End Get
    End Property
    ''' <summary>
    ''' Cod_Lancamento has neither an initializer nor a constructor assignment, so it is Nothing
    ''' until set.
    ''' </summary>
    Public Property Cod_Lancamento As Control

    Public Property Cod_Moeda As Control

    ''' <summary>
    ''' An "As New" initializer creates a Control when the object is built, before the constructor
    ''' body runs. These fields are never Nothing on a new instance and receive no numeric check.
    ''' </summary>
    Public Property Cod_Status As New Control

    Public Property Cod_Status_NFE As New Control

    Public Property Cod_Entidade As New Control

    Public Property Cod_Carteira As New Control

    Public Property Ds_Carteira As New Control

    Public Property Cod_Forma_Pagamento As New Control

    Public Property Ds_Forma_Pagamento As New Control

    Public Property Ds_Entidade As New Control

    Public Property Dt_Emissao As Control

    Public Property Nr_Documento As Control

    Public Property Ds_Especie As Control

    Public Property Ds_Marca As Control

    Public Property Cd_Convenio As Control

    ''' <summary>
    ''' Ds_Usuario has no declared type, so it is Object. The constructor stores a Control in it,
    ''' but any value is accepted, and member access such as .Text on it is late-bound.
    ''' </summary>
    Public Property Ds_Usuario

End Class
