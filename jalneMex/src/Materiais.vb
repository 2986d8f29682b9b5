''' <summary>
''' Holds a material code together with a nature code and its description as three plain read/write
''' string properties, which can be set at construction or later.
''' </summary>
Public Class Materiais

#Region "* Construtores"

    Sub New()

    End Sub

    ''' <summary>
    ''' Sets all three properties at once; the parameterless constructor leaves them all Nothing.
    ''' </summary>
    Sub New(_CD_MATERIAL As String, _CD_NATUREZA As String, _DS_NATUREZA As String)
        Me.CD_MATERIAL = _CD_MATERIAL
        Me.CD_NATUREZA = _CD_NATUREZA
        Me.DS_NATUREZA = _DS_NATUREZA
    End Sub

#End Region

#Region "* Propriedades"

    Private _CD_MATERIAL As String
    Property CD_MATERIAL() As String
        Get
            Return Me._CD_MATERIAL
        End Get
        Set(ByVal value As String)
            Me._CD_MATERIAL = value
        End Set
    End Property

    Private _CD_NATUREZA As String
    Property CD_NATUREZA() As String
        Get
            Return Me._CD_NATUREZA
        End Get
        Set(ByVal value As String)
            Me._CD_NATUREZA = value
        End Set
    End Property

    Private _DS_NATUREZA As String
    Property DS_NATUREZA() As String
        Get
            Return Me._DS_NATUREZA
        End Get
        Set(ByVal value As String)
            Me._DS_NATUREZA = value
        End Set
    End Property

#End Region

End Class
