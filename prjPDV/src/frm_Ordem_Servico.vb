' Declares part of a Windows Forms form class: WithEvents controls that handler methods can bind
' to with Handles clauses, plus private fields that keep per-instance state between calls.
Imports prj_PDV.AlteracoesLog
Imports prj_PDV.Autorizacao_Consultas
Imports prj_PDV.Classes_de_Apoio
Imports prj_PDV.Controladores
Imports prj_PDV.Estoque.Recebimentos
Imports prj_PDV.Financeiro.Moedas
Imports prj_PDV.Vendas

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    'Necessário pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend makes these controls reachable from anywhere in the assembly, and WithEvents lets
    ''' Handles clauses attach; assigning a new control to one of these fields moves those bindings
    ''' to it.
    ''' </summary>
    Friend WithEvents btn_Moeda As Button
    Friend WithEvents lbl_Moeda As Label
    Friend WithEvents label_Moeda As Label
    ''' <summary>
    ''' This is a ToolStripMenuItem rather than a control, so it only shows once it is added to a
    ''' menu or context menu strip.
    ''' </summary>
    Friend WithEvents btn_Atualizar_Valor_Ultima_Cotacao As ToolStripMenuItem
    Friend WithEvents pnlCotacao As Panel
    Friend WithEvents txt_VlCotacao As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Panel23 As Panel
    Friend WithEvents txt_Vendedor_Indicador_Venda As TextBox
    Friend WithEvents btn_Indicador_Venda As Button
    Friend WithEvents lbl_Vendedor_Indicador_Venda As Label
    Friend WithEvents Label48 As Label
    Friend WithEvents Label47 As Label
    Friend WithEvents Label46 As Label
    Friend WithEvents Label45 As Label
    Friend WithEvents Label44 As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents Label42 As Label
    Friend WithEvents Label41 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label49 As Label


    ''' <summary>
    ''' Class-level Dim fields are Private; until code assigns them, Booleans start False, Integers
    ''' 0 and Strings Nothing.
    ''' </summary>
    Dim X_Alterou_Valores As Boolean
    Dim Nr_Regime_Apuracao_Custo As Integer
    Dim Cd_Situacao As String
    Dim Ds_Situacao As String
    Dim Cod_Status_Padrao As String
    Dim Ds_Status_Padrao As String

    ''' <summary>
    ''' Not Shared, so each open form instance keeps its own value.
    ''' </summary>
    Dim X_PDV As Boolean

    Dim Cod_Tipo_Atendimento As String

End Class
