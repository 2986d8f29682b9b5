' Partial form class for network settings: text boxes for IP address, subnet mask, gateway, DNS,
' LAN credentials and proxy address, port and credentials, plus a proxy combo box and a transfer
' toolbar button. The constructor calls InitializeComponent, and Dispose releases the components
' container. Two ADODB recordsets and two string arrays are held as per-form state.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frm_Interface_Rede
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form is disposed even if releasing the components
        ' throws.
        Try
            ' Components are released only on an explicit Dispose call, and only if a container
            ' was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents txt_EnderecoIP As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents txt_GatewayPadrao As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents txt_MascaraSubRede As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents txt_DNSPreferencial As TextBox
    Friend WithEvents Label12 As Label
    Friend WithEvents txt_DNSAlternativo As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents txt_UsuarioRede As TextBox
    Friend WithEvents txt_SenhaRedeLan As TextBox
    Friend WithEvents cmb_Proxy As ComboBox
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents txt_IPProxy As TextBox
    Friend WithEvents Label16 As Label
    Friend WithEvents txt_PortaProxy As TextBox
    Friend WithEvents Label17 As Label
    Friend WithEvents txt_SenhaProxy As TextBox
    Friend WithEvents Label18 As Label
    Friend WithEvents txt_UsuarioProxy As TextBox
    Friend WithEvents btn_TransferirConfiguracoes As ToolStripButton
    Friend WithEvents Label19 As Label

    Dim TbConfiguracoes As New ADODB.Recordset
    Dim TbPermissoes As New ADODB.Recordset

    ''' <summary>
    ''' An upper bound of 0 gives each array exactly one element.
    ''' </summary>
    Dim Vetor_Dados_Atual(0) As String
    Dim Vetor_Dados_Anterior(0) As String

End Class
