' Holds the designer-side half of a partial Windows Forms class: the constructor, the Dispose
' override and the declarations of the form's labels, text boxes, lookup buttons, group boxes,
' tool strip items and combo box. It also declares private per-instance fields (a query string,
' three line counters, four value strings and a saved-line counter) that the class's methods share
' and that start at zero or empty for each new form.
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio
Imports System.Data.SqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Importar_SITEF
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run before anything reads these controls, because each WithEvents
    ''' field stays Nothing until it runs.
    ''' </summary>
    Sub New()
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' Components are released only on an explicit Dispose (disposing True), not from
            ' finalization, and only when the designer created a container.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes the base Form release its window handle and resources even
            ' if disposing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents allows Handles clauses to bind event handlers to these fields, and assigning a
    ''' new control to a field moves those handlers to it.
    ''' </summary>
    Friend WithEvents lbl_Historico_Contabil As System.Windows.Forms.Label
    Friend WithEvents gb_Credito As System.Windows.Forms.GroupBox
    Friend WithEvents gb_Diversos As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Forma_Pagamento_Diversos As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Forma_Pagamento_Diversos As System.Windows.Forms.Label
    Friend WithEvents txt_Carteira_Diversos As System.Windows.Forms.TextBox
    Friend WithEvents btn_Forma_Pagamento_Diversos As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btn_Carteira_Diversos As System.Windows.Forms.Button
    Friend WithEvents lbl_Carteira_Diversos As System.Windows.Forms.Label
    Friend WithEvents gb_Debito As System.Windows.Forms.GroupBox
    Friend WithEvents txt_Forma_Pagamento_Debito As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Forma_Pagamento_Debito As System.Windows.Forms.Label
    Friend WithEvents txt_Carteira_Debito As System.Windows.Forms.TextBox
    Friend WithEvents btn_Forma_Pagamento_Debito As System.Windows.Forms.Button
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents btn_Carteira_Debito As System.Windows.Forms.Button
    Friend WithEvents lbl_Carteira_Debito As System.Windows.Forms.Label
    Friend WithEvents txt_Conta_Corrente_Diversos As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btn_Conta_Corrente_Diversos As System.Windows.Forms.Button
    Friend WithEvents lbl_Conta_Corrente_Diversos As System.Windows.Forms.Label
    Friend WithEvents txt_Conta_Corrente_Debito As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btn_Conta_Corrente_Debito As System.Windows.Forms.Button
    Friend WithEvents lbl_Conta_Corrente_Debito As System.Windows.Forms.Label
    ''' <summary>
    ''' These unqualified types resolve through a project-level import, because this file's own
    ''' Imports do not include System.Windows.Forms.
    ''' </summary>
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents btn_ExcluirDados As ToolStripButton
    Friend WithEvents gb_ExcluirDados As GroupBox
    Friend WithEvents txt_DtInicial As TextBox
    Friend WithEvents txt_DtFinal As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents btn_ExecutarExclusao As Button
    Friend WithEvents cmb_AgruparLcto As ComboBox
    Friend WithEvents Label19 As Label
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents Label20 As Label

    ''' <summary>
    ''' Dim at class level declares Private fields, so every method of this form instance shares and
    ''' can change them.
    ''' </summary>
    Dim SqlPesq As String = ""
    Dim QtdLinhasCredito As Int64 = 0
    Dim QtdLinhasDebito As Int64 = 0
    Dim QtdLinhasTicket As Int64 = 0

    ''' <summary>
    ''' The amounts are kept as text rather than numbers, so any arithmetic on them needs a
    ''' conversion first.
    ''' </summary>
    Dim Vl_Credito As String = ""
    Dim Vl_Debito As String = ""
    Dim Vl_Ticket As String = ""
    Dim Vl_Linha As String = ""

    Dim QtdLinhaSalvo As Int64 = 0

End Class
