' Declares the pieces of a designer-generated partial Windows Forms class: a status strip of
' paired label items, a toolbar button, text boxes, a combo box, and two sets of grid columns. It
' also holds an OLE DB adapter, a SQL Server adapter, a DataSet, and an entity code and
' description. Nothing here creates or connects these objects, so each reference field holds
' Nothing until it is assigned.
Imports System.Data.OleDb
Imports System.Data.SqlClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Analise_Credito
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Designer-generated forms keep their disposable components in this container. It is declared
    ''' here but never created.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label32 As Label
    ''' <summary>
    ''' The status items declared below come as ed_ and lbl_ pairs of ToolStripStatusLabel.
    ''' </summary>
    Friend WithEvents stb_Usuarios As StatusStrip
    Friend WithEvents ed_DtCadastro As ToolStripStatusLabel
    Friend WithEvents lbl_DtCadastro As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Cadastro As ToolStripStatusLabel
    Friend WithEvents lbl_Usuario As ToolStripStatusLabel
    Friend WithEvents ed_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents lbl_DtAtualizacao As ToolStripStatusLabel
    Friend WithEvents ed_Usuario_Atualizou As ToolStripStatusLabel
    Friend WithEvents lbl_UsuarioAt As ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator15 As ToolStripSeparator
    Friend WithEvents btn_Historico_Alteracoes As ToolStripButton
    Friend WithEvents cmb_Utiliza_DDA As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txt_OBS_Conta As TextBox
    Friend WithEvents Label5 As Label
    ''' <summary>
    ''' The first set of grid columns puts a button column and an ID column after the visible text
    ''' columns, followed by two more text columns.
    ''' </summary>
    Friend WithEvents CD_BACEN As DataGridViewTextBoxColumn
    Friend WithEvents DS_BACEN As DataGridViewTextBoxColumn
    Friend WithEvents DS_GERENTE As DataGridViewTextBoxColumn
    Friend WithEvents NR_TELEFONE_CONTA As DataGridViewTextBoxColumn
    Friend WithEvents NR_AGENCIA As DataGridViewTextBoxColumn
    Friend WithEvents NR_CONTA As DataGridViewTextBoxColumn
    Friend WithEvents DT_ABERTURA As DataGridViewTextBoxColumn
    Friend WithEvents BTN_EXCLUIR_CONTA As DataGridViewButtonColumn
    Friend WithEvents CD_ID_CONTA As DataGridViewTextBoxColumn
    Friend WithEvents X_UTILIZA_DDA As DataGridViewTextBoxColumn
    Friend WithEvents DS_OBS As DataGridViewTextBoxColumn
    Friend WithEvents txt_Observacoes As TextBox
    Friend WithEvents Label29 As Label
    Friend WithEvents txt_Localidade As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents txt_NomePropriedade As TextBox
    Friend WithEvents Label8 As Label
    ''' <summary>
    ''' The second set of columns repeats that pattern and ends with its own button and ID columns.
    ''' </summary>
    Friend WithEvents DS_TIPO As DataGridViewTextBoxColumn
    Friend WithEvents VL_BEM As DataGridViewTextBoxColumn
    Friend WithEvents DS_ENDERECO As DataGridViewTextBoxColumn
    Friend WithEvents DS_NOME_PROPRIEDADE As DataGridViewTextBoxColumn
    Friend WithEvents DS_LOCALIDADE As DataGridViewTextBoxColumn
    Friend WithEvents DS_OBSERVACOES As DataGridViewTextBoxColumn
    Friend WithEvents BTN_EXCLUIR_BEM As DataGridViewButtonColumn
    Friend WithEvents CD_ID_BEM As DataGridViewTextBoxColumn

    ''' <summary>
    ''' Two adapters from different providers sit side by side, which is why both System.Data.OleDb
    ''' and System.Data.SqlClient are imported. Their connection and command types are not
    ''' interchangeable, so each adapter needs objects from its own provider.
    ''' </summary>
    Dim Dt_Adapter As OleDbDataAdapter
    Dim myDA As SqlDataAdapter
    ''' <summary>
    ''' Declared with Dim at class level, so this field is Private to the form, like the adapters.
    ''' </summary>
    Dim myDataSet As DataSet
    ''' <summary>
    ''' A Long defaults to 0, so this code reads as 0 until something assigns it.
    ''' </summary>
    Dim Cod_Entidade As Long
    ''' <summary>
    ''' Unlike Cod_Entidade, this String starts as Nothing rather than a value.
    ''' </summary>
    Dim Desc_Entidade As String
End Class
