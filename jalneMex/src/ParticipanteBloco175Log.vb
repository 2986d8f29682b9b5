''' <summary>
''' One change record for an entity: field name, old value, new value and date.
''' </summary>
Public Class ParticipanteBloco175Log


    Public CodigoEntidade As Integer
    Public NomeCampo As String
    Public ValorAnterior As String
    Public ValorAtual As String
    Public DataLog As Date

End Class
