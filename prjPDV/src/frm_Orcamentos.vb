' Declares the controls of a Windows Forms form as Friend WithEvents fields, followed by a few
' private fields that hold settings and flags for each form instance. The controls are text boxes
' paired with labels and lookup buttons, menu items, toolbar buttons and many layout panels.
' Because the control fields are WithEvents, a handler bound with a Handles clause follows
' whichever control is currently stored in the field, so assigning a new control moves the event
' wiring with it. Every method of the partial class shares the private state, and each field
' starts at its type's default value: False, Nothing or 0.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' This is a plain TextBox, so a due date arrives through its Text property as a String, and
    ''' any code that needs a date value has to convert that text itself.
    ''' </summary>
    Friend WithEvents txt_DtVencimento As TextBox
    Friend WithEvents Label8 As Label
    ''' <summary>
    ''' This field is declared as a ToolStripSeparator despite its name, so it is only a divider
    ''' between menu items and has no click action of its own.
    ''' </summary>
    Friend WithEvents ToolStripMenuItem2 As ToolStripSeparator
    Friend WithEvents btn_Rastreamento As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As ToolStripSeparator
    Friend WithEvents btn_Imprimir_Romaneio As ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As ToolStripSeparator
    Friend WithEvents btn_Abrir_Ordem_Servico As ToolStripMenuItem
    Friend WithEvents lbl_Obra As Label
    Friend WithEvents txt_Obra As TextBox
    Friend WithEvents btn_Obra As Button
    Friend WithEvents Label29 As Label
    Friend WithEvents ed_VlICMS_Subst As TextBox
    Friend WithEvents btn_Detalhamento_Atualizar_Valor_Unitario_Custo_Medio As ToolStripMenuItem
    Friend WithEvents btn_Detalhamento_Atualizar_Valor_Unitario_Valor_Venda_Cad_Produto As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents btn_Importar_Lancamentos_Anteriores As ToolStripMenuItem
    ''' <summary>
    ''' Because these panels are Friend, code anywhere in the same assembly can reach and change
    ''' them, not just this form.
    ''' </summary>
    Friend WithEvents Panel17 As Panel
    Friend WithEvents Panel16 As Panel
    Friend WithEvents Panel15 As Panel
    Friend WithEvents Panel14 As Panel
    Friend WithEvents Panel13 As Panel
    Friend WithEvents Panel12 As Panel
    Friend WithEvents Panel11 As Panel
    Friend WithEvents Panel10 As Panel
    Friend WithEvents Panel9 As Panel
    Friend WithEvents Panel8 As Panel
    Friend WithEvents Panel7 As Panel
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Panel5 As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lay_Produto As Panel
    Friend WithEvents Panel26 As Panel
    Friend WithEvents Panel25 As Panel
    Friend WithEvents Panel24 As Panel
    Friend WithEvents Panel23 As Panel
    Friend WithEvents Panel22 As Panel
    Friend WithEvents Panel21 As Panel
    Friend WithEvents Panel20 As Panel
    Friend WithEvents Panel19 As Panel
    Friend WithEvents Panel18 As Panel
    ''' <summary>
    ''' Unlike the Button and ToolStripMenuItem fields, this one is a ToolStripButton, so it sits
    ''' directly on a ToolStrip and raises its Click as a ToolStripItem.
    ''' </summary>
    Friend WithEvents btn_Importar_Doc As ToolStripButton
    Friend WithEvents lbl_Cliente_Nome As Label
    Friend WithEvents Panel27 As Panel
    Friend WithEvents txt_Contato As TextBox
    Friend WithEvents Label33 As Label
    Friend WithEvents btn_Contato As Button
    Friend WithEvents lbl_Contato As Label
    Friend WithEvents lbl_Cliente_Fantasia As Label
    Friend WithEvents Panel28 As Panel
    Friend WithEvents txt_Moeda As TextBox
    Friend WithEvents btn_Moeda As Button
    Friend WithEvents lbl_Moeda As Label
    Friend WithEvents Panel32 As Panel
    Friend WithEvents txt_Email As TextBox
    Friend WithEvents Label38 As Label
    Friend WithEvents pnl_Tipo_Orcamento As Panel
    Friend WithEvents txt_Tipo_Orcamento As TextBox
    Friend WithEvents lbl_Tipo_Orcamento As Label
    Friend WithEvents btn_Tipo_Orcamento As Button
    Friend WithEvents lbl_Pessoa_Compradora As Label
    Friend WithEvents lbl_PrDesconto_Cascata As Label
    Friend WithEvents pnl_Tabela_Preco As Panel
    Friend WithEvents txt_Tabela_Preco As TextBox
    Friend WithEvents btn_Tabela_Preco As Button
    Friend WithEvents lbl_Tabela_Preco As Label
    Friend WithEvents Panel29 As Panel
    Friend WithEvents txt_VlCotacao As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents pnl_nrpeso_bruto As Panel
    Friend WithEvents txt_NrPeso_Bruto As TextBox
    Friend WithEvents Label41 As Label
    Friend WithEvents pnl_nrpeso_liquido As Panel
    Friend WithEvents txt_NrPeso_Liquido As TextBox
    Friend WithEvents Label40 As Label
    Friend WithEvents pnl_nrvolumes As Panel
    Friend WithEvents txt_NrVolumes As TextBox
    Friend WithEvents Label42 As Label
    Friend WithEvents btn_Nova_Anotacao_Agenda As ToolStripMenuItem
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents Label39 As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents Label44 As Label

    '//Criação dos Cursores

    ''' <summary>
    ''' Starts as False and carries its last assigned value across later actions on the same form
    ''' instance.
    ''' </summary>
    Private X_Alterou_Valores As Boolean

    ''' <summary>
    ''' These three flags start as False, so any behavior that checks them stays off until code sets
    ''' them to True.
    ''' </summary>
    Private X_OBS_Carteira_NF As Boolean
    Private X_OBS_FrPagto_NF As Boolean
    Private X_OBS_Vendedor_NF As Boolean
    ''' <summary>
    ''' These default texts start as Nothing, and String.IsNullOrEmpty treats Nothing the same as an
    ''' empty text. Calling an instance member such as Trim on one of them before it is assigned
    ''' throws a NullReferenceException.
    ''' </summary>
    Private Ds_Validade_Padrao As String
    Private Ds_Impostos_Padrao As String
    Private Cod_Status_Padrao As String
    Private Ds_Status_Padrao As String

    ''' <summary>
    ''' String fields start as Nothing, not as an assigned text value, until code stores something
    ''' in them.
    ''' </summary>
    Private Cd_Situacao As String
    Private Ds_Situacao As String
    ''' <summary>
    ''' This flag starts as False for each new form instance and keeps whatever value was last
    ''' assigned to it for the life of that instance.
    ''' </summary>
    Private X_PDV As Boolean

    ''' <summary>
    ''' This flag starts as False, so any check that requires a situation stays inactive until code
    ''' sets it to True.
    ''' </summary>
    Private X_Obrigar_Situacao As Boolean
    ''' <summary>
    ''' Numeric settings declared As Long start at 0 until code assigns them. Code reading them
    ''' before assignment sees 0, not a missing value.
    ''' </summary>
    Private Nr_Relatorio_Padrao As Long

End Class
