''' <summary>
''' Exposes one item row through String properties while keeping numbers in typed private fields.
''' Each getter turns its field into text and each setter converts the text back, so a conversion
''' runs on every read and write of a numeric property.
''' </summary>
Public Class ProdutoGrid
    ''' <summary>
    ''' These are Integer and Decimal backing fields. Reading a property gives their text form in
    ''' the current culture, so the decimal separator follows the machine's settings.
    ''' </summary>
    Private _CD_ID As Integer
    Private _CD_ITEM As Integer
    Private _CD_CODBARRA As String
    Private _CD_MATERIAL As Integer
    Private _DS_MATERIAL As String
    Private _DS_UNIDADE As String
    Private _NR_SITTRIBUTARIA_ECF As String
    Private _AL_ICMS As Decimal
    Private _NR_QUANTIDADE As Decimal
    Private _VL_UNITARIO As Decimal
    Private _VL_TOTAL As Decimal
    Private _VL_DESCONTO_ITEM As Decimal
    Private _VL_DESCONTO_RATEADO As Decimal
    Private _VL_ACRESCIMO_ITEM As Decimal
    Private _VL_ACRESCIMO_RATEADO As Decimal
    ''' <summary>
    ''' The cancel flag is text on both sides, so any string is stored exactly as given.
    ''' </summary>
    Private _X_CANCELADO As String
    Private _X_PROMOCAO As Boolean

    ''' <summary>
    ''' Setting text that does not parse as a number throws InvalidCastException. Text holding a
    ''' fraction is rounded to a whole number before it is stored.
    ''' </summary>
    Public Property CD_ID As String
        Get
            Return _CD_ID
        End Get
        Set(value As String)
            _CD_ID = value
        End Set
    End Property

    Public Property CD_ITEM As String
        Get
            Return _CD_ITEM
        End Get
        Set(value As String)
            _CD_ITEM = value
        End Set
    End Property

    Public Property CD_CODBARRA As String
        Get
            Return _CD_CODBARRA
        End Get
        Set(value As String)
            _CD_CODBARRA = value
        End Set
    End Property

    Public Property CD_MATERIAL As String
        Get
            Return _CD_MATERIAL
        End Get
        Set(value As String)
            _CD_MATERIAL = value
        End Set
    End Property

    Public Property DS_MATERIAL As String
        Get
            Return _DS_MATERIAL
        End Get
        Set(value As String)
            _DS_MATERIAL = value
        End Set
    End Property

    Public Property DS_UNIDADE As String
        Get
            Return _DS_UNIDADE
        End Get
        Set(value As String)
            _DS_UNIDADE = value
        End Set
    End Property

    Public Property NR_SITTRIBUTARIA_ECF As String
        Get
            Return _NR_SITTRIBUTARIA_ECF
        End Get
        Set(value As String)
            _NR_SITTRIBUTARIA_ECF = value
        End Set
    End Property

    ''' <summary>
    ''' The backing field is Decimal, so text with a fraction keeps its fraction. Text that does not
    ''' parse as a number throws InvalidCastException.
    ''' </summary>
    Public Property AL_ICMS As String
        Get
            Return _AL_ICMS
        End Get
        Set(value As String)
            _AL_ICMS = value
        End Set
    End Property

    ''' <summary>
    ''' Writing a value and reading it back returns the number formatted again by the current
    ''' culture, which need not match the text that was written.
    ''' </summary>
    Public Property NR_QUANTIDADE As String
        Get
            Return _NR_QUANTIDADE
        End Get
        Set(value As String)
            _NR_QUANTIDADE = value
        End Set
    End Property

    Public Property VL_UNITARIO As String
        Get
            Return _VL_UNITARIO
        End Get
        Set(value As String)
            _VL_UNITARIO = value
        End Set
    End Property

    ''' <summary>
    ''' The total is stored as given. Nothing in this class recomputes it from quantity and unit
    ''' price, so callers must keep the three consistent.
    ''' </summary>
    Public Property VL_TOTAL As String
        Get
            Return _VL_TOTAL
        End Get
        Set(value As String)
            _VL_TOTAL = value
        End Set
    End Property

    Public Property VL_DESCONTO_ITEM As String
        Get
            Return _VL_DESCONTO_ITEM
        End Get
        Set(value As String)
            _VL_DESCONTO_ITEM = value
        End Set
    End Property

    ''' <summary>
    ''' Rateado values are kept apart from the item discount and surcharge, and this class never
    ''' adds them together.
    ''' </summary>
    Public Property VL_DESCONTO_RATEADO As String
        Get
            Return _VL_DESCONTO_RATEADO
        End Get
        Set(value As String)
            _VL_DESCONTO_RATEADO = value
        End Set
    End Property

    Public Property VL_ACRESCIMO_ITEM As String
        Get
            Return _VL_ACRESCIMO_ITEM
        End Get
        Set(value As String)
            _VL_ACRESCIMO_ITEM = value
        End Set
    End Property

    Public Property VL_ACRESCIMO_RATEADO As String
        Get
            Return _VL_ACRESCIMO_RATEADO
        End Get
        Set(value As String)
            _VL_ACRESCIMO_RATEADO = value
        End Set
    End Property

    Public Property X_CANCELADO As String
        Get
            Return _X_CANCELADO
        End Get
        Set(value As String)
            _X_CANCELADO = value
        End Set
    End Property

    ''' <summary>
    ''' Boolean on both sides, so unlike the numeric properties it needs no conversion.
    ''' </summary>
    Public Property X_PROMOCAO As Boolean
        Get
            Return _X_PROMOCAO
        End Get
        Set(value As Boolean)
            _X_PROMOCAO = value
        End Set
    End Property
End Class
