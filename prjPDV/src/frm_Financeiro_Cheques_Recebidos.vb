' Declares a Windows Forms form's controls, two ADODB recordsets and a string field, builds the
' controls in the constructor, and releases the component container when the form is disposed.
Imports ADODB

Imports System.Data.SqlClient
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio

Imports Mivorio.Empresarial.Utilitarios


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Financeiro_Cheques_Recebidos
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Controls are declared WithEvents so that methods with Handles clauses are attached to their
    ''' events, and Friend lets other code in the same assembly reach them.
    ''' </summary>
    Friend WithEvents txt_Praca As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Vendedor As System.Windows.Forms.Label
    Friend WithEvents btn_Vendedor As System.Windows.Forms.Button
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents txt_Vendedor As System.Windows.Forms.TextBox
    Friend WithEvents stb_Usuarios As System.Windows.Forms.StatusStrip
    Friend WithEvents ed_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lbl_NFVenda As System.Windows.Forms.Label
    Friend WithEvents btn_NFVenda As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txt_NFVenda As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmb_Baixado As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_Carteira As System.Windows.Forms.Label
    Friend WithEvents btn_Carteira As System.Windows.Forms.Button
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txt_Carteira As System.Windows.Forms.TextBox
    Friend WithEvents txt_Codigo As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Cod As System.Windows.Forms.Label

    '--> Recordsets Genericos.
    Dim TbChequeRecebidos As Recordset = New Recordset
    ''' <summary>
    ''' A newly created ADODB Recordset is closed, so each of these must be opened before its fields
    ''' are read.
    ''' </summary>
    Dim TbPermissoes As Recordset = New Recordset

    ''' <summary>
    ''' This holds Nothing until code assigns it.
    ''' </summary>
    Private frm_Detalhamento As String

    ''' <summary>
    ''' Field initializers such as the recordsets run before this body, and InitializeComponent must
    ''' finish before any control field is used, since until then they are Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs even if disposing the component
        ' container throws.
        Try
            ' When disposing is False (the finalizer path), managed objects are left alone, and
            ' the Nothing check avoids a NullReferenceException.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form Dispose releases the window handle and the child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
