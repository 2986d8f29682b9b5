' Declares the designer-managed half of a Windows Forms window. It holds label, text box and
' button controls for item type, company, branch, date range and movement printer, a payment-type
' combo box, and toolbar and group controls for deleting data. It also holds the form's private
' working state: a query string, count and log fields, requisition settings, a fixed culture, a
' printer value, timing values and five repository references. The constructor builds the
' controls, and Dispose releases them before handing off to the base form.
Imports System.ComponentModel
Imports System.String
Imports Componentes = nMivorio.Componentes
Imports System.Globalization
Imports nMivorio_NFe.geral
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports TalneTix.Repositorio
Imports nMivorio.TabOrder
Imports TalneTix.BD
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents label_TipoItem As Label
    Friend WithEvents btn_Tipo_Item As Button
    Friend WithEvents lbl_Tipo_Item As Label
    Friend WithEvents gb_ExcluirDados As GroupBox
    Friend WithEvents btn_ExecutarExclusaoParcial As Button
    Friend WithEvents txt_DtInicial As TextBox
    Friend WithEvents txt_DtFinal As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents btn_ExecutarExclusao As Button
    Friend WithEvents txt_Filial As TextBox
    Friend WithEvents lbl_Filial As Label
    Friend WithEvents btn_Filial As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents txt_Empresa As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents btn_Empresa As Button
    Friend WithEvents lbl_Empresa As Label
    Friend WithEvents ToolStripSeparator3 As ToolStripSeparator
    Friend WithEvents btn_ExcluirDados As ToolStripButton
    Friend WithEvents ToolStripSeparator4 As ToolStripSeparator
    Friend WithEvents Label9 As Label
    Friend WithEvents txt_Impressora_Movimento As TextBox
    Friend WithEvents btn_Impressora_Movimento As Button
    Friend WithEvents lbl_Impressora_Movimento As Label
    Friend WithEvents cmbTipoPagamento As ComboBox
    Friend WithEvents Label2 As Label

    Private SqlPesq As String = ""
    Private Nr_Arquivos As String
    Private Nr_Arquivos_Corrente As Long
    Private Cod_Log As Long
    Private Nr_Metodo_Gerar_Item_Requisicao As Long = 0
    Private X_Gerar_Requisicao_Pedido As Boolean = False
    ''' <summary>
    ''' A fixed en-US culture formats numbers the same way whatever the machine's regional settings
    ''' are, with "." as the decimal separator and "," for grouping. For example, 1234.5 with format
    ''' N2 gives "1,234.50".
    ''' </summary>
    Private cultureInfo As CultureInfo = CultureInfo.GetCultureInfo("en-US")
    Private impressoraStr As Impressora

    'tempo
    Private t_inicioArquivo As DateTime
    Private t_fimArquivo As DateTime
    Private t_diferencaArquivo As TimeSpan

    ''' <summary>
    ''' This second set of start, end and span values is kept apart from the Arquivo set above, so a
    ''' per-item timing and an overall timing can be held at once without one overwriting the other.
    ''' </summary>
    Private t_inicioTotal As DateTime
    Private t_fimTotal As DateTime
    Private t_diferencaTotal As TimeSpan

#Region "Repositorios"
    Private _financeiroRepositorio As Financeiro.FinanceiroRepositorio
    Private _faturamentoRepositorio As Faturamentos.FaturamentoRepositorio
    Private _materialRepositorio As TalneTix.Repositorio.Materiais.MaterialRepositorio
    Private _repositorioPadrao As TalneTix.Repositorio.Padroes.PadroesRepositorio
    Private _pdvRepositorio As TalneTix.Repositorio.PDV.PdvRepositorio
#End Region

    ''' <summary>
    ''' InitializeComponent must run first, because until it returns every WithEvents control field
    ''' above is still Nothing.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' The container is released only on explicit disposal, not on a finalizer pass.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Being in Finally, the base form is disposed even if releasing the container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
