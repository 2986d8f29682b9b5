Partial Public Class frm_Busca_Dados_SEFAZ

#Region "Variaveis Publicas"

    Private TbPermissoes As New ADODB.Recordset
    Private Nr_Inscricao As String

    ' Variaveis para o Download de CAPTHCA da Sefaz
    Dim Code_Captcha As String = ""
    Dim Code_View As String = ""
    Dim Code_Validation As String = ""


#End Region

    ''' <summary>
    ''' Controls stay Nothing until InitializeComponent runs; touch none before it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

End Class
