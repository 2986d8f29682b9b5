' Holds the designer-declared part of a Windows Forms contact screen. The constructor builds the
' controls through InitializeComponent, and Dispose releases the designer container before handing
' off to the base form. The fields cover weekday combo boxes, text boxes, status-strip labels with
' a history button, and contact grid columns. Private state for other members includes ADODB
' recordsets, a binding source over a DataSet, and OleDb and SQL adapters. It also holds an entity
' code and description, the calling form's name, and two arrays for current and previous data.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Entities

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_Contatos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run first, because every WithEvents control field stays Nothing
    ''' until it assigns them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form's disposal run even if disposing the container
        ' throws.
        Try
            ' The container is released only on explicit disposal, since disposing is False when
            ' called from finalization, and only if one was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Each weekday from Segunda to Domingo gets a combo box paired with its own label.
    ''' </summary>
    Friend WithEvents cmb_Quarta As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents cmb_Terca As ComboBox
    Friend WithEvents Label28 As Label
    Friend WithEvents cmb_Segunda As ComboBox
    Friend WithEvents Label13 As Label
    Friend WithEvents cmb_Domingo As ComboBox
    Friend WithEvents Label10 As Label
    Friend WithEvents cmb_Sabado As ComboBox
    Friend WithEvents Label11 As Label
    Friend WithEvents cmb_Sexta As ComboBox
    Friend WithEvents Label12 As Label
    Friend WithEvents cmb_Quinta As ComboBox
    Friend WithEvents Label15 As Label
    Friend WithEvents txt_Time As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents txt_Hobby As TextBox
    Friend WithEvents stb_Usuarios As StatusStrip
    Friend WithEvents ed_DtCadastro As ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As ToolStripStatusLabel
    Friend WithEvents btn_Historico_Alteracoes As ToolStripButton
    Friend WithEvents Label79 As Label
    Friend WithEvents txt_DtNascimento As TextBox
    Friend WithEvents CD_CONTATO As DataGridViewTextBoxColumn
    Friend WithEvents DS_CONTATO As DataGridViewTextBoxColumn
    Friend WithEvents DT_CADASTRO As DataGridViewTextBoxColumn
    Friend WithEvents NR_DDD As DataGridViewTextBoxColumn
    Friend WithEvents NR_TELEFONE As DataGridViewTextBoxColumn
    Friend WithEvents DS_DEPARTAMENTO As DataGridViewTextBoxColumn
    Friend WithEvents DT_NASCIMENTO As DataGridViewTextBoxColumn
    Friend WithEvents DS_OBS As DataGridViewTextBoxColumn
    Friend WithEvents lbl_Classificacao As Label
    Friend WithEvents btn_Classificacao As Button
    Friend WithEvents Label59 As Label
    Friend WithEvents txt_Classificacao As TextBox
    Friend WithEvents lbl_Tipo As Label
    Friend WithEvents btn_Tipo As Button
    Friend WithEvents Label58 As Label
    Friend WithEvents txt_Tipo As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txt_Grupo As TextBox

    ''' <summary>
    ''' Both recordsets and the DataSet/BindingSource are created with the form, while the adapters
    ''' and myDataSet stay Nothing until assigned.
    ''' </summary>
    Private TbContatos As New ADODB.Recordset
    Private TbPermissoes As New ADODB.Recordset
    Private Ds_Pesquisa As New DataSet
    Private Bs_Pesquisa As New BindingSource
    Private Dt_Adapter As OleDb.OleDbDataAdapter
    Private myDA As SqlDataAdapter
    Private myDataSet As DataSet
    Private Nr_Umidade As String

    Private Cod_Entidade As Int64
    Private Desc_Entidade As String
    Private frm_Chamou_Local As String

    ''' <summary>
    ''' Upper bound 0 gives each array exactly one element, and class-level Dim makes them Private,
    ''' so holding more needs a ReDim.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String
End Class
