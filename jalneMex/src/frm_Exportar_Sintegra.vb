' Partial class whose constructor runs InitializeComponent; each instance also creates its own
' Form and Conexao objects.
Imports jalneMex.SintegraEntities
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.BancoDadosMivorio
Imports Mivorio.Empresarial.Excecoes
Imports Mivorio.Empresarial.ModuloSistema

Partial Public Class frm_Exportar_Sintegra

    Public frm As New Form
    Public Conexao_PDV As New Conexao

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
