' Declares the controls of a Windows Forms form as fields: text boxes, labels, one panel and the
' columns of a data grid. Each field is Friend, so other code in the same assembly can reach it,
' and WithEvents, so a Handles clause in the class can bind to its events. The fields hold
' references only and are Nothing until assigned.
Imports ADODB
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Utilitarios

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_PesqFinanceiro_Baixa_Titulos
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Typed as IContainer, which is IDisposable, so disposing it also disposes the components
    ''' added to it.
    ''' </summary>
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' A TextBox holds its value only as Text, so any rate typed here must be parsed before it can
    ''' be used in a calculation.
    ''' </summary>
    Friend WithEvents txt_PrJuros_Mensal As System.Windows.Forms.TextBox

    Friend WithEvents Label18 As System.Windows.Forms.Label

    ''' <summary>
    ''' Holds the date as plain text as well, with no date validation of its own.
    ''' </summary>
    Friend WithEvents txt_DtBase_Juros As System.Windows.Forms.TextBox

    Friend WithEvents Label21 As System.Windows.Forms.Label

    ''' <summary>
    ''' A Panel groups the labels below it visually, so moving or hiding the panel moves or hides
    ''' them together.
    ''' </summary>
    Friend WithEvents pnl_Valores As System.Windows.Forms.Panel

    Friend WithEvents Label26 As System.Windows.Forms.Label

    Friend WithEvents Label23 As System.Windows.Forms.Label

    ''' <summary>
    ''' Like the other value labels, this shows its amount as a string, so arithmetic on it requires
    ''' converting Label.Text back to a number.
    ''' </summary>
    Friend WithEvents lbl_VlSaldo_Total_Selecionado As System.Windows.Forms.Label

    Friend WithEvents lbl_VlJuros_Selecionado As System.Windows.Forms.Label

    Friend WithEvents Label27 As System.Windows.Forms.Label

    Friend WithEvents Label22 As System.Windows.Forms.Label

    Friend WithEvents lbl_VlSaldo_Selecionado As System.Windows.Forms.Label

    Friend WithEvents lbl_VlMulta_Selecionado As System.Windows.Forms.Label

    ''' <summary>
    ''' The only check box column among these grid columns; each row's cell holds a checked state,
    ''' while every other declared column is a text box column.
    ''' </summary>
    Friend WithEvents X_BAIXAR As System.Windows.Forms.DataGridViewCheckBoxColumn

    Friend WithEvents CD_LANCAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents CD_FILIAL As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents CD_EMPRESA As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents DS_ABREVIACAO_CARTEIRA As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents CD_FORMA_PAGAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents CD_PORTADOR As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents DS_ESPECIE As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents DT_EMISSAO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents DT_VENCIMENTO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents NR_ATRASO_CR As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents VL_PARCELA As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents NR_PARCELA As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents NR_PARCELAS As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents NR_DOCUMENTO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents CD_CLIENTE As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents DS_CLIENTE As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents DS_SITUACAO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents VL_RECEBIDO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents VL_DESCONTO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents VL_JURO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents DT_PAGAMENTO_CR As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents VL_SALDO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents VL_JUROS_MENSAL As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents VL_MULTA_MENSAL As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents VL_SALDO_JUROS As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents CD_NOTA_FATURAMENTO As System.Windows.Forms.DataGridViewTextBoxColumn

    Friend WithEvents X_MOVIMENTA_LIMITE_CREDITO As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' The declaration order of these column fields does not set the display order, which comes
    ''' from the grid's Columns collection and each column's DisplayIndex.
    ''' </summary>
    Friend WithEvents CD_ID As System.Windows.Forms.DataGridViewTextBoxColumn

    ' TELA DESTINADA A CHAMAR AS CONTAS A RECEBER E A PAGAR PARA FINALIZAÇÃO DE PAGAMENTOS

    ' DADOS DO CONTAS A RECEBER

    ' DADOS DO CONTAS A PAGAR

    ' DADOS DAS TRANSFERENCIAS

End Class
