''' <summary>
''' Record of an integer Cod_ID and three string values; the string ID converts implicitly to
''' Integer, so non-numeric text throws on construction.
''' </summary>
Public Class Titulos_Baixa_TEF_Avulso

    Public Cod_ID As Integer
    Public Vl_Pagamento As String = ""
    Public Vl_Juros As String = ""
    Public Vl_Saldo As String = ""

    Public Sub New(ByVal _Cod_ID As String, _Vl_Pagamento As String, _Vl_Juros As String, _Vl_Saldo As String)

        Me.Cod_ID = _Cod_ID
        Me.Vl_Pagamento = _Vl_Pagamento
        Me.Vl_Juros = _Vl_Juros
        Me.Vl_Saldo = _Vl_Saldo

    End Sub

End Class
