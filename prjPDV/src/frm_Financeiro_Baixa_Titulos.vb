' Declares the controls and fields of a Windows Forms form centred on a summary data grid of
' receivable installments. The grid has one checkbox column and text columns for each
' installment's dates, amounts, interest, fine and balance. Labels next to it show selected
' balance, interest and fine values, and there are a barcode text box, two toolbar buttons and
' payment-method inputs. Being a Partial class, it merges at compile time with the other
' declarations of frm_Financeiro_Baixa_Titulos. Those declarations supply the member bodies that
' use these fields.
#Region "Imports"
Imports ADODB
Imports System.Math
Imports CrystalDecisions
Imports CrystalDecisions.Shared
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.CrystalReports.Engine
Imports Microsoft.VisualBasic.CallType
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Exceptions
Imports Mivorio.Empresarial.Repositorio.Lancamentos_Financeiros
Imports Mivorio.Empresarial.Repositorio.Pessoas
Imports Mivorio.Empresarial.Repositorio.Padroes
Imports Mivorio.Empresarial.Repositorio.Financeiro
Imports Mivorio.Empresarial.Repositorio.Usuarios
Imports Mivorio.Empresarial.Dominio
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor
Imports Mivorio.Empresarial.Dominio.HerancasDoSistema
Imports Mivorio.Empresarial.Dominio.SubDetalhes
Imports Mivorio.Empresarial.Dominio.HerancaEmpresarial
Imports Mivorio.Empresarial.Design.ViewModels
Imports prj_PDV.modPrincipal
Imports prj_PDV.modGeral
Imports prj_PDV.modTabelas
Imports prj_PDV.modSQLs
Imports nMivorio.Funcoes.Controles.Componentes

Imports Mivorio.Empresarial.Utilitarios.Executavel
Imports Mivorio.Empresarial.Bibliotecas.Formularios

Imports System.ComponentModel
#End Region

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class frm_Financeiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    'Requerido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets any Handles clause in this class bind to the grid's events. Assigning
    ''' another grid instance to this field detaches those handlers from the old grid and attaches
    ''' them to the new one.
    ''' </summary>
    Friend WithEvents dgv_Contas_AReceber As DataHelper.DataGridViewSummary.DataGridViewSummary
    Friend WithEvents pnl_Valores As Panel
    Friend WithEvents Label26 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents lbl_VlSaldo_Total_Selecionado As Label
    Friend WithEvents lbl_VlJuros_Selecionado As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents lbl_VlSaldo_Selecionado As Label
    Friend WithEvents lbl_VlMulta_Selecionado As Label
    Friend WithEvents txt_Cod_Barras_Carne As TextBox
    Friend WithEvents Label16 As Label
    ''' <summary>
    ''' X_BAIXAR is the only checkbox column among the grid's column fields; every column from
    ''' CD_LANCAMENTO to CD_ITEM is a text box column, so checked state can be read only from this
    ''' one.
    ''' </summary>
    Friend WithEvents X_BAIXAR As DataGridViewCheckBoxColumn
    Friend WithEvents CD_LANCAMENTO As DataGridViewTextBoxColumn
    Friend WithEvents CD_FILIAL As DataGridViewTextBoxColumn
    Friend WithEvents CD_EMPRESA As DataGridViewTextBoxColumn
    Friend WithEvents DS_ABREVIACAO_CARTEIRA As DataGridViewTextBoxColumn
    Friend WithEvents CD_FORMA_PAGAMENTO As DataGridViewTextBoxColumn
    Friend WithEvents CD_PORTADOR As DataGridViewTextBoxColumn
    Friend WithEvents DS_ESPECIE As DataGridViewTextBoxColumn
    Friend WithEvents DT_EMISSAO As DataGridViewTextBoxColumn
    Friend WithEvents DT_VENCIMENTO As DataGridViewTextBoxColumn
    Friend WithEvents NR_ATRASO_CR As DataGridViewTextBoxColumn
    Friend WithEvents VL_PARCELA As DataGridViewTextBoxColumn
    Friend WithEvents NR_PARCELA As DataGridViewTextBoxColumn
    Friend WithEvents NR_PARCELAS As DataGridViewTextBoxColumn
    Friend WithEvents NR_DOCUMENTO As DataGridViewTextBoxColumn
    Friend WithEvents CD_CLIENTE As DataGridViewTextBoxColumn
    Friend WithEvents DS_CLIENTE As DataGridViewTextBoxColumn
    Friend WithEvents DS_SITUACAO As DataGridViewTextBoxColumn
    Friend WithEvents VL_RECEBIDO As DataGridViewTextBoxColumn
    Friend WithEvents VL_DESCONTO As DataGridViewTextBoxColumn
    Friend WithEvents VL_JURO As DataGridViewTextBoxColumn
    Friend WithEvents DT_PAGAMENTO_CR As DataGridViewTextBoxColumn
    Friend WithEvents VL_SALDO As DataGridViewTextBoxColumn
    Friend WithEvents VL_JUROS_MENSAL As DataGridViewTextBoxColumn
    Friend WithEvents VL_MULTA_MENSAL As DataGridViewTextBoxColumn
    Friend WithEvents VL_SALDO_JUROS As DataGridViewTextBoxColumn
    Friend WithEvents X_MOVIMENTA_LIMITE_CREDITO As DataGridViewTextBoxColumn
    Friend WithEvents CD_NOTA_FATURAMENTO As DataGridViewTextBoxColumn
    Friend WithEvents CD_ID As DataGridViewTextBoxColumn
    Friend WithEvents CD_ID_BAIXA As DataGridViewTextBoxColumn
    Friend WithEvents CD_ITEM As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Being ToolStripButton fields rather than Button, these two raise their Click events through
    ''' the ToolStrip item model, so Handles clauses must target these field names.
    ''' </summary>
    Friend WithEvents btn_Nenhum As ToolStripButton
    Friend WithEvents btn_Todos As ToolStripButton
    Friend WithEvents Label28 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents lblFormaPagamento As Label
    Friend WithEvents btnFormaPagamento As Button
    Friend WithEvents Label30 As Label
    Friend WithEvents txtFormaPagamento As TextBox

#Region "Atributos"

    ''' <summary>
    ''' A Private field of a reference type starts as Nothing, so the repository must be assigned
    ''' before any of its members are called.
    ''' </summary>
    Private _configuracoesPadraoRepositorio As PadroesRepositorio

#End Region

    ''' <summary>
    ''' Integer fields default to 0, which is also the index of a grid's first row, so an unassigned
    ''' rowIndex cannot be told apart from a real selection of row 0.
    ''' </summary>
    Private rowIndex As Integer

End Class
