Imports System.Windows.Forms
Imports jalneMex

' The host's part, as examples/jalneMexHost does it: the session handed to Conexao, and Conectar
' opening the screen that the tag names in the host's MDI window.
Public Class ConexaoTests

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ''' <summary>The seed's company 1, branch 1 and user ADMIN, the period, and the host's MDI
    ''' window, status bar and menu images (blank), as the host fills them.</summary>
    Friend Shared Function Sessao(tag As String, periodo As String) As jalneMex.Conexao
        Dim host As New jalneMex.Conexao
        host.CnBanco_Principal.Open(Conexao)
        host.CnBanco_Log_Principal = host.CnBanco_Principal
        host.Codigo_Empresa_Principal = 1
        host.Codigo_Filial_Principal = 1
        host.Codigo_Usuario_Principal = 1
        host.Ds_Periodo = periodo
        host.st_Status_Principal = New ToolStripStatusLabel
        host.ErrorProvider_Principal = New ErrorProvider
        host.ProgressBar_Principal = New ProgressBar
        host.Loading_Principal = New MRG.Controls.UI.LoadingCircleToolStripMenuItem
        host.img_Menus_Principal = New ImageList
        For i = 0 To 164
            host.img_Menus_Principal.Images.Add(New Drawing.Bitmap(16, 16))
        Next
        host.frm_Pai_Principal = New Form With {.IsMdiContainer = True}
        host.frm_Pai_Principal.Show()
        host.Tag_Exportacao = tag
        Return host
    End Function

    ' The CT-e accounting tag opens the tax-system integration with its CT-e export ("Saídas -
    ' Conhecimento de Transporte") ticked and the option groups locked.
    <Fact>
    Public Sub IntegracaoContabilCte_AbreComConhecimentoDeTransporteMarcado()
        Dim sessao = ConexaoTests.Sessao("frm_Integracao_Contabil_CTE", "01/11/2026 a 30/11/2026")
        Using New FechaMensagens
            sessao.Conectar()
        End Using
        Dim tela = sessao.frm_Pai_Principal.ActiveMdiChild
        Assert.Equal("frm_Integracao_Mivorio_Tributario", tela.Name)
        Dim marcadas = Campo(Of CheckedListBox)(tela, "ckd_Opcoes").CheckedItems.Cast(Of Object).Select(Function(item) item.ToString()).ToList()
        Assert.Contains("Saídas - Conhecimento de Transporte", marcadas)
        Assert.DoesNotContain("Produção e Estoque - Ordem de Produção - Terceiros", marcadas)
        Assert.False(Campo(Of GroupBox)(tela, "grp_Opcoes_Exportacao").Enabled)
        tela.Close()
        sessao.frm_Pai_Principal.Close()
    End Sub

End Class
