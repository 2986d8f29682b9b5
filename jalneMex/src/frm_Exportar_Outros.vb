' Declares the controls of a Windows Forms export window as WithEvents fields: unit, reseller and
' group inputs, a book-detail group with order number, nature and summarized account,
' activity-branch check boxes and a month combo box. The constructor runs InitializeComponent, and
' Dispose releases the components container before the base form. A private field holds an
' IsimpRepositorio.
Imports System.Xml.XPath

Imports System.Data.OleDb

Imports Mivorio.Empresarial.Repositorio.Exportacoes.ISimp

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Exportar_Outros
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally ensures MyBase.Dispose still runs if disposing the container throws, so the
        ' form's own handle and resources are always released.
        Try
            ' The container is released only on explicit disposal (disposing True) and when it is
            ' not Nothing; the finalizer path (False) leaves managed objects alone.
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
    ''' WithEvents lets Handles clauses bind to these controls' events, and Friend makes them
    ''' reachable from code in the same assembly.
    ''' </summary>
    Friend WithEvents lbl_Unidade As System.Windows.Forms.Label
    Friend WithEvents btn_Unidade As System.Windows.Forms.Button
    Friend WithEvents txt_Unidade As System.Windows.Forms.TextBox
    Friend WithEvents lab_Cod_Revenda As System.Windows.Forms.Label
    Friend WithEvents txt_Cod_Revenda As System.Windows.Forms.TextBox
    Friend WithEvents lab_Grupo As System.Windows.Forms.Label
    Friend WithEvents txt_Grupo As System.Windows.Forms.TextBox
    Friend WithEvents btn_Grupo As System.Windows.Forms.Button
    Friend WithEvents lbl_Grupo As System.Windows.Forms.Label
    Friend WithEvents gb_Detalhamento_Livro As System.Windows.Forms.GroupBox
    Friend WithEvents btn_Conta_Escrit_Resumida As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txt_Conta_Escrit_Resumida As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txt_Natureza_Livro As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txt_Nr_Ordem_Livro As System.Windows.Forms.TextBox
    Friend WithEvents lbl_Conta_Escrit_Resumida As System.Windows.Forms.Label
    Friend WithEvents gb_Ramo_Atividade As System.Windows.Forms.GroupBox
    Friend WithEvents ckb_Transformacao As System.Windows.Forms.CheckBox
    Friend WithEvents ckb_Producao As System.Windows.Forms.CheckBox
    Friend WithEvents ckb_Comercializacao_Internacional As System.Windows.Forms.CheckBox
    Friend WithEvents ckb_Comercializacao_Nacional As System.Windows.Forms.CheckBox
    Friend WithEvents ckb_Fabricacao As System.Windows.Forms.CheckBox
    Friend WithEvents ckb_Consumo As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents cmbMeses As System.Windows.Forms.ComboBox
    Friend WithEvents ckb_Transporte As System.Windows.Forms.CheckBox
    Friend WithEvents ckb_Armazenagem As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Starts as Nothing, so it must be assigned before any member call on it.
    ''' </summary>
    Private _iSimpRepositorio As IsimpRepositorio

End Class
