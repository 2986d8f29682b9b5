''' <summary>
''' Holds a code and a description as two String properties, filled by the two-argument constructor
''' or left as Nothing by the empty one.
''' </summary>
Public Class Natureza

    Private _CD_NATUREZA As String
    Private _DS_NATUREZA As String

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Parameter names shadow the backing fields, so these lines set the properties from the
    ''' parameters.
    ''' </summary>
    Public Sub New(ByVal _CD_NATUREZA As String, ByVal _DS_NATUREZA As String)
        CD_NATUREZA = _CD_NATUREZA
        DS_NATUREZA = _DS_NATUREZA
    End Sub

    Public Property CD_NATUREZA() As String
        Get
            Return _CD_NATUREZA
        End Get
        Set(ByVal value As String)
            _CD_NATUREZA = value
        End Set
    End Property

    Public Property DS_NATUREZA() As String
        Get
            Return _DS_NATUREZA
        End Get
        Set(ByVal value As String)
            _DS_NATUREZA = value
        End Set
    End Property
End Class
