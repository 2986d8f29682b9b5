' Declares the form's state fields, builds its controls in the constructor, and frees the
' designer's component container before the base Form disposes itself.
Imports System.Net.Mail
Imports System.Windows
Imports nMivorio.Tools
Imports NFe.Classes.Informacoes.Lacre

Partial Public Class frm_Ordem_Servico_Servicos
    Inherits System.Windows.Forms.Form

#Region "Declarações"
    Public MoedaCliente As New prj_PDV.Financeiro.Moedas.Moeda
    Dim VlUnitarioMoeda As Decimal = 0
    Dim TbOrdem_ServicoItens As New ADODB.Recordset
    Dim TbOrdem_Servico_Total As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset
    Dim X_Usa_Dados_Adicionais As Boolean = False
    Dim X_Calculou_Horas As Boolean = False
    Dim X_Calculou_Horimetro As Boolean = False
    Dim X_Calculou_Horas_Periodo_Manha As Boolean = False
    Dim X_Calculou_Horas_Periodo_Tarde As Boolean = False
    Dim frm_Chamou_Item As String = ""
    ''' <summary>
    ''' Percentage kept as text with a comma decimal separator, starting at zero.
    ''' </summary>
    Dim Pr_Comissao_Vendedor As String = "0,00"
    Dim Nr_Tipo_Horimetro As Integer = 0
    Dim Hora_Total_Manha As String = "0"
    Dim Hora_Total_Tarde As String = "0"
    ''' <summary>
    ''' Each array starts with a single slot (index 0 to 0), so holding more values needs ReDim.
    ''' </summary>
    Dim Vetor_Dados_Atual(0 To 0) As String
    Dim Vetor_Dados_Anterior(0 To 0) As String
#End Region

    ''' <summary>
    ''' InitializeComponent creates the form's controls, so they exist only after this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            ' components stays Nothing unless the designer added container-held components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Placed in Finally so the base Form still disposes even if disposing the container
            ' throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
End Class
