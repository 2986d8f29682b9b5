' Abstract base with Id and Descricao, constructible only through derived classes.
Namespace SATCFe.Modelo
Public MustInherit Class BaseEnumToClass
    Public Property Id As Integer
    Public Property Descricao As String

    Protected Sub New()
    End Sub
End Class
End Namespace
