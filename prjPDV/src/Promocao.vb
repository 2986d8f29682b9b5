''' <summary>
''' Holds a promotion's code, text start/end dates and maximum percentage.
''' </summary>
Public Class Promocao
	Public DataFim As String = ""
	Public DataInicio As String = ""
	Public CodigoPromocao As String = ""
	Public PercentualMaximo As Decimal = 0

End Class
