''' <summary>
''' Plain record holding a tax situation, a CFOP and an ICMS rate, with the total, ICMS base, ICMS,
''' reduction and FCP amounts, and a CodigoLancamento key.
''' </summary>
Public Class NFCEBlocoC190

#Region "Propriedades"

    Public CodigoLancamento As Integer
    Public DescricaoSitTributaria As String
    Public AliquotaIcms As Decimal
    Public ValorTotal As Decimal
    Public DescricaoCfop As String
    Public ValorBaseIcms As Decimal
    Public ValorIcms As Decimal
    Public ValorReducao As Decimal

    '/*FCP*/
    Public ValorFcp As Decimal
    Public AliquotaFcp As Decimal

#End Region

End Class
