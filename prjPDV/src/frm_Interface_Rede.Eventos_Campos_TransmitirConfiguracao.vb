' Holds the network-interface form's field focus handlers, its buttons and its combo handlers.
' Each field shown passes a caption and the flag 0 to ComFocus when it gets focus, and the flag 1
' to SemFocus when it loses focus. Each combo change shown calls VerificaCampos. The transmit
' button asks the user to confirm. TransmitirConfiguracao then reads one
' TBL_SAT_CONFIGURACOES_REDE row by id, builds a config XML string, and sends it with the
' activation code and a fresh session number through EquipamentoSAT.ConfigurarInterfaceDeRede.
' TratarRetorno logs the reply under that same session number, closes the loading indicator and
' shows the outcome.
Partial Public Class frm_Interface_Rede
    Inherits System.Windows.Forms.Form

#Region "Campos"

    Private Sub txt_SenhaWifi_GotFocus(sender As Object, e As EventArgs) Handles txt_SenhaWifi.GotFocus
        ComFocus(Me.txt_SenhaWifi, "Senha da Rede WiFi.", 0)
    End Sub

    Private Sub txt_SenhaWifi_LostFocus(sender As Object, e As EventArgs) Handles txt_SenhaWifi.LostFocus
        SemFocus(Me.txt_SenhaWifi, 1)
    End Sub

    Private Sub cmb_TipoRedeLan_GotFocus(sender As Object, e As EventArgs) Handles cmb_TipoRedeLan.GotFocus
        ComFocus(Me.cmb_TipoRedeLan, "Tipo de Rede LAN.", 0)
    End Sub

    Private Sub cmb_TipoRedeLan_LostFocus(sender As Object, e As EventArgs) Handles cmb_TipoRedeLan.LostFocus
        SemFocus(Me.cmb_TipoRedeLan, 1)
    End Sub

    Private Sub txt_EnderecoIP_GotFocus(sender As Object, e As EventArgs) Handles txt_EnderecoIP.GotFocus
        ComFocus(Me.txt_EnderecoIP, "Endereço IP.", 0)
    End Sub

    Private Sub txt_EnderecoIP_LostFocus(sender As Object, e As EventArgs) Handles txt_EnderecoIP.LostFocus
        SemFocus(Me.txt_EnderecoIP, 1)
    End Sub

    Private Sub txt_MascaraSubRede_GotFocus(sender As Object, e As EventArgs) Handles txt_MascaraSubRede.GotFocus
        ComFocus(Me.txt_MascaraSubRede, "Máscara de SubRede.", 0)
    End Sub

    Private Sub txt_MascaraSubRede_LostFocus(sender As Object, e As EventArgs) Handles txt_MascaraSubRede.LostFocus
        SemFocus(Me.txt_MascaraSubRede, 1)
    End Sub

    Private Sub txt_GatewayPadrao_GotFocus(sender As Object, e As EventArgs) Handles txt_GatewayPadrao.GotFocus
        ComFocus(Me.txt_GatewayPadrao, "Gateway Padrão.", 0)
    End Sub

    Private Sub txt_GatewayPadrao_LostFocus(sender As Object, e As EventArgs) Handles txt_GatewayPadrao.LostFocus
        SemFocus(Me.txt_GatewayPadrao, 1)
    End Sub

    Private Sub txt_DNSPreferencial_GotFocus(sender As Object, e As EventArgs) Handles txt_DNSPreferencial.GotFocus
        ComFocus(Me.txt_DNSPreferencial, "Gateway Padrão.", 0)
    End Sub

    Private Sub txt_DNSPreferencial_LostFocus(sender As Object, e As EventArgs) Handles txt_DNSPreferencial.LostFocus
        SemFocus(Me.txt_DNSPreferencial, 1)
    End Sub

    Private Sub txt_DNSAlternativo_GotFocus(sender As Object, e As EventArgs) Handles txt_DNSAlternativo.GotFocus
        ComFocus(Me.txt_DNSAlternativo, "Gateway Padrão.", 0)
    End Sub

    Private Sub txt_DNSAlternativo_LostFocus(sender As Object, e As EventArgs) Handles txt_DNSAlternativo.LostFocus
        SemFocus(Me.txt_DNSAlternativo, 1)
    End Sub

    Private Sub txt_UsuarioRede_GotFocus(sender As Object, e As EventArgs) Handles txt_UsuarioRede.GotFocus
        ComFocus(Me.txt_UsuarioRede, "Usuário de Login para Rede.", 0)
    End Sub

    Private Sub txt_UsuarioRede_LostFocus(sender As Object, e As EventArgs) Handles txt_UsuarioRede.LostFocus
        SemFocus(Me.txt_UsuarioRede, 1)
    End Sub

    Private Sub txt_SenhaRedeLan_GotFocus(sender As Object, e As EventArgs) Handles txt_SenhaRedeLan.GotFocus
        ComFocus(Me.txt_SenhaRedeLan, "Senha de Login para Rede.", 0)
    End Sub

    Private Sub txt_SenhaRedeLan_LostFocus(sender As Object, e As EventArgs) Handles txt_SenhaRedeLan.LostFocus
        SemFocus(Me.txt_SenhaRedeLan, 1)
    End Sub

    Private Sub cmb_Proxy_GotFocus(sender As Object, e As EventArgs) Handles cmb_Proxy.GotFocus
        ComFocus(Me.cmb_Proxy, "Rede Usa Proxy.", 0)
    End Sub

    Private Sub cmb_Proxy_LostFocus(sender As Object, e As EventArgs) Handles cmb_Proxy.LostFocus
        SemFocus(Me.cmb_Proxy, 1)
    End Sub

    Private Sub txt_IPProxy_GotFocus(sender As Object, e As EventArgs) Handles txt_IPProxy.GotFocus
        ComFocus(Me.txt_IPProxy, "IP do Servidor Proxy.", 0)
    End Sub

    Private Sub txt_IPProxy_LostFocus(sender As Object, e As EventArgs) Handles txt_IPProxy.LostFocus
        SemFocus(Me.txt_IPProxy, 1)
    End Sub

    Private Sub txt_PortaProxy_GotFocus(sender As Object, e As EventArgs) Handles txt_PortaProxy.GotFocus
        ComFocus(Me.txt_PortaProxy, "Porta do Servidor Proxy.", 0)
    End Sub

    Private Sub txt_PortaProxy_LostFocus(sender As Object, e As EventArgs) Handles txt_PortaProxy.LostFocus
        SemFocus(Me.txt_PortaProxy, 1)
    End Sub

    Private Sub txt_PortaProxy_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PortaProxy.KeyPress
        ' The typed character is turned into its code and passed through Numeros, and whatever
        ' code comes back replaces the key. The text box therefore receives Numeros' result rather
        ' than the raw keystroke.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub


    Private Sub txt_UsuarioProxy_GotFocus(sender As Object, e As EventArgs) Handles txt_UsuarioProxy.GotFocus
        ComFocus(Me.txt_UsuarioProxy, "Usuário para Login Proxy.", 0)
    End Sub

    Private Sub txt_UsuarioProxy_LostFocus(sender As Object, e As EventArgs) Handles txt_UsuarioProxy.LostFocus
        SemFocus(Me.txt_UsuarioProxy, 1)
    End Sub

    Private Sub txt_SenhaProxy_GotFocus(sender As Object, e As EventArgs) Handles txt_SenhaProxy.GotFocus
        ComFocus(Me.txt_SenhaProxy, "Senha para Login Proxy.", 0)
    End Sub

    Private Sub txt_SenhaProxy_LostFocus(sender As Object, e As EventArgs) Handles txt_SenhaProxy.LostFocus
        SemFocus(Me.txt_SenhaProxy, 1)
    End Sub
#End Region


#Region "Botoes"
    ''' <summary>
    ''' Only stores this form's name in frm_Nome, and only when txt_Codigo holds a number. A blank
    ''' or non-numeric code does nothing.
    ''' </summary>
    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click
        If IsNumeric(txt_Codigo.Text) Then
            frm_Nome = Me.Name
        End If
    End Sub

    Private Sub btn_TransferirConfiguracoes_Click(sender As Object, e As EventArgs) Handles btn_TransferirConfiguracoes.Click
        ' Without a numeric code, including an empty box, the prompt is skipped and nothing is
        ' sent.
        If IsNumeric(Me.txt_Codigo.Text) Then
            ' DefaultButton2 makes No the answer for Enter. With YesNo the only other answer is
            ' Yes, so anything but No goes on to transmit.
            If MsgBox("Deseja transmitir configurações ao Equipamento SAT?",
                      MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.Question,
                      My.Application.Info.Title) <> MsgBoxResult.No Then
                TransmitirConfiguracao(Me.txt_Codigo.Text)
            End If
        End If
    End Sub

    ''' <summary>
    ''' nConfig is untyped and used only through Val. So "15" and 15 both select CD_ID 15, and text
    ''' Val cannot read, such as "abc", selects CD_ID 0.
    ''' </summary>
    Public Sub TransmitirConfiguracao(nConfig)
        Dim s_RetornoSAT() As String

        ' The session number is made once, before the Try, so the device call and the later log in
        ' TratarRetorno share the same number.
        Dim nSessao = EquipamentoSAT.GeraNumeroSessao()
        Dim rs As ADODB.Recordset = Nothing

        Try
            frm_Principal.st_Status.Text = "Aguarde... Transferindo configurações."
            ' DoEvents lets the status bar repaint before the blocking database and device work
            ' starts.
            Application.DoEvents()

            Loading_Inicia()

            ' Both early exits reset the loading indicator and status text themselves, because
            ' they leave before TratarRetorno, which otherwise closes the indicator.
            If Not IsNumeric(CodigoDoEquipamentoSAT) Then
                MsgBox("Código do equipamento não localizado." & vbNewLine &
                       "Verifique ativação do equipamento.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Loading_Fim()
                frm_Principal.st_Status.Text = "Pronto."
                Exit Sub
            End If

            Dim s_Comando As String = String.Empty
            Dim s_XML As String = String.Empty

            ' The activation code is looked up per company and branch from the form's txt_Empresa
            ' and txt_Filial. Val turns a blank box into 0, giving "CD_EMPRESA = 0 AND CD_FILIAL =
            ' 0".
            Dim s_Ativacao As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "CD_ATIVACAO", "TBL_SAT_ATIVACAO", "CD_EMPRESA = " & Val(Me.txt_Empresa.Text) & " AND CD_FILIAL = " & Val(Me.txt_Filial.Text), "", "", False)
            ' Trim makes a code made only of spaces count as missing, just like an empty one.
            If Trim(s_Ativacao) = "" Then
                MsgBox("Não encontrada chave de ativação. Configurações não enviadas." & vbNewLine &
                       "Por favor, verifique tela de Ativação!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Loading_Fim()
                frm_Principal.st_Status.Text = "Pronto."
                Exit Sub
            End If

            rs = New ADODB.Recordset
            If rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            rs.ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount below return the real row count. A
            ' server-side cursor can report -1, which would fail the > 0 test even when a row
            ' exists.
            rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            s_Comando = "SELECT * FROM dbo.TBL_SAT_CONFIGURACOES_REDE WHERE CD_ID = " & Val(nConfig)
            rs.Open(s_Comando, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

            s_Comando = String.Empty

            ' With no matching row, only the loading indicator is closed: no message is shown and
            ' nothing is sent to the device.
            If rs.RecordCount > 0 Then
                s_XML &= "<config>"
                ' Any CD_TIPO_INTERFACE other than 0 is sent as WIFI, so 1 and 2 both become WIFI.
                s_XML &= "<tipoInter>" & IIf(rs.Fields("CD_TIPO_INTERFACE").Value = 0, "ETHE", "WIFI") & "</tipoInter>"

                ' Each optional tag is written only when its column is not NULL. A NULL column
                ' leaves the tag out entirely, while an empty string still writes an empty tag.
                ' Free-text values are XML-escaped, others are concatenated as stored, and the tags
                ' keep this fixed order.
                If Not IsDBNull(rs.Fields("DS_REDE_WIFI").Value) Then s_XML &= "<SSID>" & System.Security.SecurityElement.Escape(CStr(rs.Fields("DS_REDE_WIFI").Value)) & "</SSID>"
                If Not IsDBNull(rs.Fields("DS_TIPO_SEGURANCA_WIFI").Value) Then s_XML &= "<seg>" & rs.Fields("DS_TIPO_SEGURANCA_WIFI").Value & "</seg>"
                If Not IsDBNull(rs.Fields("DS_SENHA_WIFI").Value) Then s_XML &= "<codigo>" & System.Security.SecurityElement.Escape(CStr(rs.Fields("DS_SENHA_WIFI").Value)) & "</codigo>"

                ' CD_TIPO_REDE maps 0 to DHCP and 1 to PPPoE. Every other value, such as 2 or 5,
                ' becomes IPFIX.
                s_XML &= "<tipoLan>" & IIf(rs.Fields("CD_TIPO_REDE").Value = 0, "DHCP", IIf(rs.Fields("CD_TIPO_REDE").Value = 1, "PPPoE", "IPFIX")) & "</tipoLan>"

                If Not IsDBNull(rs.Fields("DS_IP_REDE").Value) Then s_XML &= "<lanIP>" & rs.Fields("DS_IP_REDE").Value & "</lanIP>"
                If Not IsDBNull(rs.Fields("DS_MASCARA_REDE").Value) Then s_XML &= "<lanMask>" & rs.Fields("DS_MASCARA_REDE").Value & "</lanMask>"
                If Not IsDBNull(rs.Fields("DS_GATEWAY_PADRAO").Value) Then s_XML &= "<lanGW>" & rs.Fields("DS_GATEWAY_PADRAO").Value & "</lanGW>"
                If Not IsDBNull(rs.Fields("DS_DNS_PREFERENCIAL").Value) Then s_XML &= "<lanDNS1>" & rs.Fields("DS_DNS_PREFERENCIAL").Value & "</lanDNS1>"
                If Not IsDBNull(rs.Fields("DS_DNS_ALTERNATIVO").Value) Then s_XML &= "<lanDNS2>" & rs.Fields("DS_DNS_ALTERNATIVO").Value & "</lanDNS2>"
                If Not IsDBNull(rs.Fields("DS_USUARIO_REDE").Value) Then s_XML &= "<usuario>" & System.Security.SecurityElement.Escape(CStr(rs.Fields("DS_USUARIO_REDE").Value)) & "</usuario>"
                If Not IsDBNull(rs.Fields("DS_SENHA_REDE").Value) Then s_XML &= "<senha>" & System.Security.SecurityElement.Escape(CStr(rs.Fields("DS_SENHA_REDE").Value)) & "</senha>"

                If Not IsDBNull(rs.Fields("CD_TIPO_PROXY").Value) Then s_XML &= "<proxy>" & rs.Fields("CD_TIPO_PROXY").Value & "</proxy>"
                If Not IsDBNull(rs.Fields("DS_IP_PROXY").Value) Then s_XML &= "<proxy_ip>" & rs.Fields("DS_IP_PROXY").Value & "</proxy_ip>"
                If Not IsDBNull(rs.Fields("CD_PORTA_PROXY").Value) Then s_XML &= "<proxy_porta>" & rs.Fields("CD_PORTA_PROXY").Value & "</proxy_porta>"
                If Not IsDBNull(rs.Fields("DS_USUARIO_PROXY").Value) Then s_XML &= "<proxy_user>" & System.Security.SecurityElement.Escape(CStr(rs.Fields("DS_USUARIO_PROXY").Value)) & "</proxy_user>"
                If Not IsDBNull(rs.Fields("DS_SENHA_PROXY").Value) Then s_XML &= "<proxy_senha>" & System.Security.SecurityElement.Escape(CStr(rs.Fields("DS_SENHA_PROXY").Value)) & "</proxy_senha>"

                ' The closing tag is added last, after every optional tag, so the string sent is a
                ' single config element.
                s_XML &= "</config>"

                ' The reply comes back as a string array. TratarRetorno reads entries 1 and 2, and
                ' entry 6 when it exists.
                s_RetornoSAT = EquipamentoSAT.ConfigurarInterfaceDeRede(nSessao, s_Ativacao, s_XML)

                TratarRetorno(nSessao, s_RetornoSAT)
            Else
                Loading_Fim()
            End If

            ' On the normal path the recordset is closed and released here. The Catch closes it
            ' only if it is still open.
            rs.Close()
            rs = Nothing
            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch ex As Exception
            ' Errors from the activation lookup, the query, the XML build or the device call all
            ' land here. The recordset is closed before the message goes to Trata_Erros.
            If rs IsNot Nothing AndAlso rs.State = ADODB.ObjectStateEnum.adStateOpen Then rs.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                           Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Expects the reply code at index 1 and the message at index 2. A shorter array throws inside
    ''' the Try and is reported through Trata_Erros instead of the message box.
    ''' </summary>
    Public Sub TratarRetorno(Sessao As Integer, ByRef retorno() As String)
        Try
            Dim ArquivoCFe = String.Empty

            ' Length > 6 means at least seven entries, so index 6 exists. For example, a
            ' five-entry reply logs an empty file name.
            If retorno.Length > 6 Then
                ArquivoCFe = retorno(6).ToString()
            End If

            ' The log uses the global Codigo_Empresa and Codigo_Filial, not the form's company and
            ' branch boxes used for the activation lookup. It is written before the user sees any
            ' message.
            SATCFe.LogRetornoSAT.Gravar(CInt(Codigo_Empresa), CInt(Codigo_Filial), "ConfigurarInterfaceDeRede", Sessao, retorno, ArquivoCFe)

            Loading_Fim()

            ' Code 12000, after trimming, shows only the code and message. Any other code adds the
            ' advice to check the data entered.
            MsgBox("Retorno: " & retorno(1) & vbNewLine &
                       "Mensagem: " & retorno(2) &
                        IIf(Trim(retorno(1).ToString) <> "12000", vbNewLine & "Verifique dados informados.", ""),
                        MsgBoxStyle.Information, My.Application.Info.Title)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name,
                           Me.Name, Nothing)
        End Try
    End Sub

#End Region

#Region "ComboBox"
    ''' <summary>
    ''' All four combo handlers call the same VerificaCampos, so a change to the interface, LAN
    ''' type, security or proxy choice runs the same routine.
    ''' </summary>
    Private Sub cmb_TipoInterface_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_TipoInterface.SelectedIndexChanged
        Call VerificaCampos()
    End Sub

    Private Sub cmb_TipoRedeLan_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_TipoRedeLan.SelectedIndexChanged
        Call VerificaCampos()
    End Sub

    Private Sub cmb_TipoSeguranca_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_TipoSeguranca.SelectedIndexChanged
        Call VerificaCampos()
    End Sub

    Private Sub cmb_Proxy_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Proxy.SelectedIndexChanged
        Call VerificaCampos()
    End Sub
#End Region

End Class
