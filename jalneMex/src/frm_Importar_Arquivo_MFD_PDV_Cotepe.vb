' Designer half of a partial Windows Forms class: it declares the form's controls as WithEvents
' fields, some private state fields, a constructor and the Dispose override. Each control field
' stays Nothing until the constructor's InitializeComponent call creates it, so no control may be
' touched before that. Dispose releases the designer's component container and then always passes
' on to the base Form.
Imports ADODB
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.BD

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Friend lets other code in the same assembly reach these controls, and WithEvents lets
    ''' methods attach to their events through Handles clauses; the clauses take effect when
    ''' InitializeComponent assigns each field.
    ''' </summary>
    Friend WithEvents txt_ReducaoZ As System.Windows.Forms.TextBox
    Friend WithEvents btn_ReducaoZ As System.Windows.Forms.Button
    Friend WithEvents lbl_ReducaoZ As System.Windows.Forms.Label
    Friend WithEvents TreeView As System.Windows.Forms.TreeView
    Friend WithEvents btn_ExecutarExclusao As System.Windows.Forms.Button
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_ExcluirDados As System.Windows.Forms.ToolStripButton
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents btn_Validar_Arquivos As System.Windows.Forms.ToolStripButton
    Friend WithEvents cmb_GeraValenoCaixa As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btn_SalvarTreeView As System.Windows.Forms.ToolStripButton
    Friend WithEvents lbl_Entidade As System.Windows.Forms.Label
    Friend WithEvents btn_Entidade As System.Windows.Forms.Button
    Friend WithEvents lab_Entidade As System.Windows.Forms.Label
    Friend WithEvents txt_Entidade As System.Windows.Forms.TextBox
    Friend WithEvents lab_Cupom_Agrupado As System.Windows.Forms.Label
    Friend WithEvents cmb_Entidades_COTEPE As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_DesabiltarTrigger_PDV As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmb_Considera_Troco As System.Windows.Forms.ComboBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents cmb_Decimais_ICMS As System.Windows.Forms.ComboBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents btn_ExecutarExclusaoParcial As System.Windows.Forms.Button
    Friend WithEvents cmb_ValidaProdutos As System.Windows.Forms.ComboBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents cmb_Considera_Caixa_Movimento_ReducaoZ As System.Windows.Forms.ComboBox
    Friend WithEvents cmb_GeraTransferencia_Caixa As System.Windows.Forms.ComboBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents cmb_Financeiro_E18 As System.Windows.Forms.ComboBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents cmb_Tipo_Geracao_Arquivo As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents btn_Importar_Arquivo_Auxiliar As System.Windows.Forms.ToolStripButton

    ''' <summary>
    ''' SqlPesq starts as an empty string, while Nr_Arquivos has no initializer and so is Nothing
    ''' until assigned.
    ''' </summary>
    Dim SqlPesq As String = ""
    Dim Nr_Arquivos As String
    Dim Nr_Arquivos_Corrente As Long
    Dim Cod_Log As Long
    Dim Nr_Metodo_Gerar_Item_Requisicao As Long = 0
    Dim X_Gerar_Requisicao_Pedido As Boolean = False
    ''' <summary>
    ''' Created with the form, so the list is empty but never Nothing.
    ''' </summary>
    Dim Lista_Pedidos As New List(Of Integer)
    Public NomeArquivos As String = ""

    ''' <summary>
    ''' With no initializers, these Date fields hold Date.MinValue and the TimeSpan fields hold
    ''' TimeSpan.Zero until assigned.
    ''' </summary>
    Private t_inicioArquivo As Date
    Private t_fimArquivo As Date
    Private t_diferencaArquivo As TimeSpan

    Private t_inicioTotal As Date
    Private t_fimTotal As Date
    Private t_diferencaTotal As TimeSpan

    ''' <summary>
    ''' InitializeComponent must run first, because every control field is Nothing before it.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base Dispose still runs even if disposing the container
        ' throws.
        Try
            ' Only on an explicit Dispose (disposing is True) are managed components released;
            ' components can be Nothing, so it is checked first.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Form then releases its window handle and child controls.
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
