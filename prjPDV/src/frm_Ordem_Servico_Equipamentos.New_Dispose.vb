' Declares the form's recordset and array fields, builds its designer controls in the constructor,
' and releases the designer's component container in Dispose before handing disposal to the base
' form.
Imports System.Net.Mail

Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Mivorio.Empresarial.Configuracoes
Imports Mivorio.Empresarial.Entidades
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Negocios
Imports MRG.Controle.UI
Imports Mivorio.Empresarial
Imports jalneMex.Gerar_Documentos

Imports Ninject

Imports Mivorio.SuporteOnline
Imports Mivorio.Controle
Imports nMivorio.TabOrder

Partial Public Class frm_Ordem_Servico_Equipamentos
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer

    Dim TbOrdem_ServicoItens As New ADODB.Recordset
    Dim TbOrdem_Servico_Total As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset

    ''' <summary>
    ''' Upper bound 0 gives each array one element until it is resized.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is released only on explicit disposal, not from finalization.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base form is still disposed if releasing components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
