' Declares the controls and private state of a Windows Forms form: text boxes, labels, panels, a
' toolbar button and data grid columns, three private enums, and a few fields for grid position,
' decimal-place counts, a rule text and a change flag. Because the class is Partial, these members
' join the form's other declarations in one class at compile time, so every control and field here
' is state shared across that whole class.
Imports ADODB
Imports System.Data.SqlClient
Imports Mivorio.Empresarial.Bibliotecas.Versoes
Imports prj_PDV.Financeiro.Moedas
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

    'Necessário pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ' Habilita_Campo commands: 1 opens the fields, 2 locks them.
    Private Enum TpCampo
        Cabecalho = 1
        TabGrid = 2
    End Enum

    ' Positions of the icons in frm_Principal.img_Menus.
    Private Enum Tipo_Icon_Menu
        Novo = 0
        Editar = 1
        Excluir = 2
        ''' <summary>
        ''' The values jump from 2 to 4, so this enum gives no name to image index 3; changing any
        ''' of these numbers changes which image position is used.
        ''' </summary>
        Imprimir = 4
        Salvar = 5
        Cancelar = 6
        Ajuda = 7
        Informacoes = 8
        Sair = 9
        Serie = 10
        Historico_de_Alteracoes = 96
    End Enum

    ' Kinds of change handed to Gravar, Novo and Atualiza_Registro_D4.
    Private Enum Of_TipoGravacao As Byte
        ''' <summary>
        ''' Because the enum is backed by Byte, its values range from 0 to 255. The value 1 has no
        ''' member, so a Byte of 1 can still be converted to this type, but ToString then returns
        ''' "1".
        ''' </summary>
        Inclusao = 0
        Exclusao = 2
    End Enum

    ''' <summary>
    ''' Friend WithEvents lets the whole assembly reach each control and lets handlers bind to it
    ''' with Handles clauses; each field is Nothing until the designer code assigns it.
    ''' </summary>
    Friend WithEvents txt_Horimetro_Inicial As TextBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Panel19 As Panel
    Friend WithEvents Panel18 As Panel
    Friend WithEvents Panel17 As Panel
    Friend WithEvents Panel16 As Panel
    Friend WithEvents Panel15 As Panel
    Friend WithEvents Panel14 As Panel
    Friend WithEvents Panel13 As Panel
    Friend WithEvents Panel12 As Panel
    Friend WithEvents Panel11 As Panel
    Friend WithEvents Panel10 As Panel
    Friend WithEvents Panel9 As Panel
    Friend WithEvents Panel7 As Panel
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents lab_Motivo_VlUnitario As Label
    Friend WithEvents txt_Motivo_VlUnitario As TextBox
    Friend WithEvents Panel22 As Panel
    Friend WithEvents txt_Dt_Servico As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents pnl_Vl_Total_Item_Moeda As Panel
    Friend WithEvents ed_Vl_Total_Item_Moeda As TextBox
    Friend WithEvents Label_Vl_Total_Item_Moeda As Label
    Friend WithEvents pnl_Vl_Unitario_Moeda As Panel
    Friend WithEvents txt_Vl_Unitario_Moeda As TextBox
    Friend WithEvents Label_Vl_Unitario_Moeda As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents btn_Excluir As ToolStripButton
    Friend WithEvents Panel8 As Panel
    Friend WithEvents txt_VlDesconto As TextBox
    Friend WithEvents Label31 As Label
    ''' <summary>
    ''' Keeping the grid columns as fields lets code address cells through the column object or its
    ''' Name instead of a numeric index.
    ''' </summary>
    Friend WithEvents CD_ITEM As DataGridViewTextBoxColumn
    Friend WithEvents CD_SERVICO As DataGridViewTextBoxColumn
    Friend WithEvents DS_SERVICO As DataGridViewTextBoxColumn
    Friend WithEvents CD_TECNICO As DataGridViewTextBoxColumn
    Friend WithEvents DS_TECNICO As DataGridViewTextBoxColumn
    Friend WithEvents DS_DEPARTAMENTO As DataGridViewTextBoxColumn
    Friend WithEvents DS_SUBDEPARTAMENTO As DataGridViewTextBoxColumn
    Friend WithEvents NR_QUANTIDADE As DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO As DataGridViewTextBoxColumn
    Friend WithEvents VL_UNITARIO_MOEDA As DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL As DataGridViewTextBoxColumn
    Friend WithEvents VL_DESCONTO As DataGridViewTextBoxColumn
    Friend WithEvents VL_TOTAL_MOEDA As DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As DataGridViewTextBoxColumn
    Friend WithEvents Cancelado As DataGridViewTextBoxColumn

    ''' <summary>
    ''' At class level, Dim declares Private fields. These Integers start at 0, so a zero value
    ''' cannot be told apart from one that was never set.
    ''' </summary>
    Dim Linha_Atual As Integer
    Dim iTopRow As Integer
    Dim Numero_Casas_Decimais_Quantidade As Integer
    Dim Numero_Casas_Decimais_Vl_Unitario As Integer
    ''' <summary>
    ''' This field starts as Nothing, not an empty string, until it is assigned.
    ''' </summary>
    Dim Ds_Regra_OS As String
    ''' <summary>
    ''' This field starts as False.
    ''' </summary>
    Dim X_Tipo_Alteracao As Boolean

End Class
