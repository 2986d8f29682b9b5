Imports VB = Microsoft.VisualBasic
Imports System
Imports ADODB
Imports System.Management
Imports Mivorio.Empresaria.DBO

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Funções_botoes_menu"

#End Region
End Class
