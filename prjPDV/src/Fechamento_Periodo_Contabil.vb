''' <summary>
''' Holds a company and branch's start and end dates and whether that period is closed, all as
''' public fields.
''' </summary>
Public Class Fechamento_Periodo_Contabil
    Public Cd_Empresa As Integer
    Public Cd_Filial As Integer
    Public X_Periodo_Fechado As Boolean
    Public Dt_Inicial As Date
    Public Dt_Final As Date

    Public Sub New()
    End Sub

End Class
