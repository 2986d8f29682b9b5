' Checks a supervisor's credentials before an operator action may go ahead, then records who gave
' the authorization. The calling window puts its name in Variaveis.frm_Chamou before it opens this
' dialog. Autorizar uses that name to pick which permission column of TBL_USUARIOS must be true
' and which TBL_PDV column or global variable gets the authorizer's code. Load resets
' Variaveis.X_Autorizou_Credito to False, and only a complete run of Autorizar sets it to True
' before closing, so callers read that flag once the dialog is gone. When frm_Principal.st_PDV
' does not yet hold a numeric sale code, Autorizar first recovers that code by asking the fiscal
' printer for its current coupon number.
Imports System.Data.SqlClient
Imports ADODB
Imports Pririro.Fiscal.ECF
Imports Mivorio.Empresarial.Bibliotecas.Criptografias

Public Class frm_Autoriza_Credito
    ''' <summary>
    ''' Created in Load and used only by Autorizar to cipher the typed password, so Load must run
    ''' before any confirm click.
    ''' </summary>
    Private _criptografia As CriptografiaServico

    ''' <summary>
    ''' Runs in three stages: validate the credentials, resolve the current sale code when st_PDV
    ''' lacks one, then write the authorizer's code where the caller needs it. Every rejection exits
    ''' early and leaves X_Autorizou_Credito False. On success the form closes.
    ''' </summary>
    Private Sub Autorizar()
        Try
            Dim _Recordset As New Recordset
            Dim xSQL As String
            Dim xFinal As Long

            ' This caller skips the database entirely and checks the typed password against a
            ' fixed literal. Me.Close does not end the method, so the sale-code lookup and the
            ' final steps below still run, with xFinal still at 0.
            Select Case Variaveis.frm_Chamou
                Case "frm_Principal_Cadastros_PAF_ECF"
                    If Not txt_Senha.Text = "#ECF!@" Then
                        MsgBox("Senha do Usuário Inválida.", MsgBoxStyle.Critical, My.Application.Info.Title)
                        txt_Senha.Focus()
                        Exit Sub
                    End If

                    Variaveis.X_Autorizou_Credito = True
                    Me.Close()
                Case Else
                    ' A client-side cursor makes ADO fill RecordCount, which the empty-result
                    ' check below depends on.
                    With _Recordset
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' A numeric entry is matched as a user code and any other entry as a
                        ' login, and only active users (X_ATIVO = 1) can match. For example, "15"
                        ' yields (CD_CODUSUARIO = 15) and "caixa01" yields (DS_LOGIN = 'caixa01').
                        ' Single quotes in a login are doubled so the value stays inside its SQL
                        ' literal.
                        xSQL = String.Format("SELECT CD_CODUSUARIO, " &
                                             "DS_LOGIN, " &
                                             "DS_SENHA, " &
                                             "DS_USUARIO, " &
                                             "X_LIBERAR_QUANTIDADE_CONFERENCIA, " &
                                             "X_LIBERAR_CODIGO_BARRAS_CONFERENCIA, " &
                                             "X_AUTORIZA_CREDITO, " &
                                             "X_AUTORIZA_ORDEM_COMPRA, " &
                                             "X_CANCELA_NF, " &
                                             "X_PERMITE_DESCONTO_PDV, " &
                                             "X_PERMITE_DESCONTO_ITEM_PDV, " &
                                             "X_CANCELA_CUPOM_NAO_FISCAL, " &
                                             "X_CANCELA_ITEM_CUPOM_FISCAL, " &
                                             "X_PERMITE_DESCONTO_ITEM_EM_PROMOCAO_PDV, " &
                                             "X_PERMITE_CANCELAR_CUPOM_FISCAL, " &
                                             "X_AUTORIZA_VENDA_VALOR_ABAIXO_MINIMO " &
                                                 "FROM DBO.TBL_USUARIOS " &
                                                 "WHERE {0} AND (X_ATIVO = 1)",
                                             If(IsNumeric(txt_Usuario.Text), String.Format("(CD_CODUSUARIO = {0})", txt_Usuario.Text), String.Format("(DS_LOGIN = '{0}')", txt_Usuario.Text.Replace("'", "''"))))
                        Abrir_RecordSet(Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, _Recordset, xSQL)
                        xSQL = String.Empty

                        ' Each rejection below follows the same pattern: a message, focus on the
                        ' field to correct, closing and releasing the recordset, then exit without
                        ' touching X_Autorizou_Credito.
                        If .RecordCount = 0 Then
                            MsgBox("Nenhum Usuário com está Identificação.", MsgBoxStyle.Critical, My.Application.Info.Title)
                            txt_Usuario.Focus()
                            .Close()
                            _Recordset = Nothing
                            Exit Sub
                        End If

                        ' The stored DS_SENHA is compared with the ciphered form of the typed
                        ' text, so stored values must have been written with the same
                        ' CriptografiaServico cipher.
                        If .Fields("DS_SENHA").Value <> _criptografia.Cifra(txt_Senha.Text) Then
                            MsgBox("Senha do Usuário Inválida.", MsgBoxStyle.Critical, My.Application.Info.Title)
                            txt_Senha.Focus()
                            .Close()
                            _Recordset = Nothing
                            Exit Sub
                        End If

                        ' Maps each calling window to the permission flag it requires. Several
                        ' callers share a flag: X_AUTORIZA_CREDITO covers the financial-pending,
                        ' frm_Descontos, payment-method and operator-report callers, and
                        ' X_CANCELA_ITEM_CUPOM_FISCAL covers both item-cancel callers. A caller
                        ' missing from this list is authorized by login and password alone.
                        Select Case Variaveis.frm_Chamou
                            Case "frm_Principal_Autoriza_Credito_Pendencia_Financeira"
                                If .Fields("X_AUTORIZA_CREDITO").Value = False Then
                                    MsgBox("Usuário sem Permissão para Liberar Pendência Financeira.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            Case "frm_Conferencias_Produtos_Quantidades"
                                If .Fields("X_LIBERAR_QUANTIDADE_CONFERENCIA").Value = False Then
                                    MsgBox("Usuário sem Permissão para Liberar Quantidade!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            Case "frm_Conferencias_Produtos"
                                If .Fields("X_LIBERAR_CODIGO_BARRAS_CONFERENCIA").Value = False Then
                                    MsgBox("Usuário sem Permissão para Habilitar Código de Barras!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            Case "frm_Descontos"
                                If .Fields("X_AUTORIZA_CREDITO").Value = False Then
                                    MsgBox("Usuário sem Permissão para Liberar Desconto.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            Case "frm_Principal_Descontos"
                                If .Fields("X_PERMITE_DESCONTO_PDV").Value = False Then
                                    MsgBox("Usuário sem Permissão para Liberar Desconto.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            Case "frm_Principal_Descontos_Item"
                                If .Fields("X_PERMITE_DESCONTO_ITEM_PDV").Value = False Then
                                    MsgBox("Usuário sem Permissão para Liberar Desconto.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            Case "frm_Descontos_Acrescimo_Item_Descontos_Item_Promoção"
                                If .Fields("X_PERMITE_DESCONTO_ITEM_EM_PROMOCAO_PDV").Value = False Then
                                    MsgBox("Usuário sem Permissão para Liberar Desconto no Item em Promoção.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            ' The three coupon-cancel screens share one flag. On success the
                            ' authorizer's code is also left in Cod_Usuario_Cancelou_Cupom_Fiscal
                            ' for those screens to read.
                            Case "frm_Principal_Cancelar_Cupom", "frm_NFCe_Gerenciamento_Cancelar_Cupom", "frm_SATCFe_Gerenciamento_Cancelar_Cupom"
                                If .Fields("X_PERMITE_CANCELAR_CUPOM_FISCAL").Value = False Then
                                    MsgBox("Usuário Sem Permissão para Cancelar Cupom-Fiscal.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                Else
                                    Variaveis.Cod_Usuario_Cancelou_Cupom_Fiscal = ""
                                    Variaveis.Cod_Usuario_Cancelou_Cupom_Fiscal = .Fields("CD_CODUSUARIO").Value
                                End If
                            Case "frm_Principal_Cancelar_Item"
                                If .Fields("X_CANCELA_ITEM_CUPOM_FISCAL").Value = False Then
                                    MsgBox("Usuário Sem Permissão para Cancelar Cupom/Item.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            Case "frm_Principal_Cancelar_NC"
                                If .Fields("X_CANCELA_CUPOM_NAO_FISCAL").Value = False Then
                                    MsgBox("Usuário sem Permissão para Liberar Cancelamento Não Fiscal.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            Case "frm_Principal_Cancela_Item_Cupom"
                                If .Fields("X_CANCELA_ITEM_CUPOM_FISCAL").Value = False Then
                                    MsgBox("Usuário sem Permissão para Liberar Cancelamento De Item do Cupom Fiscal.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            Case "frm_Principal_Forma_Pagamento_Supervisor"
                                If .Fields("X_AUTORIZA_CREDITO").Value = False Then
                                    MsgBox("Usuário sem Permissão para Liberar a Forma de Pagamento.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            Case "frm_Principal_Relatorio_Operador"
                                If .Fields("X_AUTORIZA_CREDITO").Value = False Then
                                    MsgBox("Usuário sem Permissão para a Impressão do Relatório do Operador.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                            Case "frm_Descontos_Acrescimo_ItemvalorMinimo"
                                If .Fields("X_AUTORIZA_VENDA_VALOR_ABAIXO_MINIMO").Value = False Then
                                    MsgBox("Usuário sem permissão para a venda abaixo do mínimo.", MsgBoxStyle.Critical, My.Application.Info.Title)
                                    txt_Usuario.Focus()
                                    .Close()
                                    _Recordset = Nothing
                                    Exit Sub
                                End If
                        End Select

                        ' The authorizer's code, used below in the TBL_PDV updates and in
                        ' Cod_Usuario_Autorizou_Desconto.
                        xFinal = .Fields("CD_CODUSUARIO").Value

                        .Close()
                        _Recordset = Nothing
                    End With
            End Select

            ' If st_PDV does not hold a sale code, the current coupon number is read from
            ' whichever printer model is configured. The code then looks up the TBL_PDV row with
            ' that NR_CUPOM_FISCAL for this CD_IMPRESSORA. A numeric result is written back to
            ' st_PDV so the updates below can target it. With no matching model or no matching
            ' row, st_PDV is left unchanged and those updates are skipped.
            If Not IsNumeric(frm_Principal.st_PDV.Text) Then
                Dim sNumero_Ultimo_Cupom_Impressora As String = ""
                Select Case Variaveis.Codigo_Modelo_Impressora
                    Case ModeloImpressora.Pririro
                        ' In this branch the coupon number comes from the Cupom property of the
                        ' object built by ImpressoraFiscal.Construir, not from a text buffer.
                        Dim X_ImpressoraFiscal As ImpressoraFiscal = ImpressoraFiscal.Construir()
                        sNumero_Ultimo_Cupom_Impressora = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_PDV", "TBL_PDV", "NR_CUPOM_FISCAL = " & X_ImpressoraFiscal.Cupom.Numero & " AND CD_IMPRESSORA = " & Variaveis.Cd_Impressora, "", "", False)
                    Case ModeloImpressora.Daruma
                        ' The call fills the six-character buffer. This branch treats a return of
                        ' 1 as success and otherwise passes the code on for display, but it still
                        ' runs the lookup with whatever the buffer holds.
                        Dim xMensagem As String = Space(6)
                        Dim xRetorno As String = 26
                        Variaveis.iRetorno = rRetornarInformacao_ECF_Daruma(xRetorno, xMensagem)
                        If Not Variaveis.iRetorno = 1 Then
                            DarumaFramework_Mostrar_Retorno_ECF(Variaveis.iRetorno)
                        End If
                        sNumero_Ultimo_Cupom_Impressora = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_PDV", "TBL_PDV", "NR_CUPOM_FISCAL = " & xMensagem & " AND CD_IMPRESSORA = " & Variaveis.Cd_Impressora, "", "", False)
                    Case ModeloImpressora.Epson
                        ' The call fills an 84-character counters buffer, of which only the first
                        ' six characters are used as the coupon number. A return of 0 is success
                        ' here, and any other value is passed to the check routine.
                        Dim xSubTotal As String = Space(84)
                        Variaveis.iRetorno = EPSON_Obter_Contadores(xSubTotal)
                        If Not Variaveis.iRetorno = 0 Then Call Epson_Verifica_iRetorno_Impressora("Autoriza Credito - EPSON_Obter_Contadores")
                        Dim xCupomVendas As String = Mid(xSubTotal, 1, 6)
                        sNumero_Ultimo_Cupom_Impressora = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_PDV", "TBL_PDV", "NR_CUPOM_FISCAL = " & xCupomVendas & " AND CD_IMPRESSORA = " & Variaveis.Cd_Impressora, "", "", False)
                    Case ModeloImpressora.ElginX5
                        ' The six-character buffer receives the coupon number, and the check
                        ' routine is called whatever the return value was.
                        Dim X_NumeroCupom As String = Space(6)
                        Variaveis.iRetorno = Elgin_NumeroCupom(X_NumeroCupom)
                        Call Elgin_Verifica_iRetorno_Impressora("Autoriza Credito - Elgin_NumeroCupom")
                        sNumero_Ultimo_Cupom_Impressora = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_PDV", "TBL_PDV", "NR_CUPOM_FISCAL = " & X_NumeroCupom & " AND CD_IMPRESSORA = " & Variaveis.Cd_Impressora, "", "", False)
                    Case ModeloImpressora.Sweda
                        ' Same shape as the previous branch: a six-character buffer, then an
                        ' unconditional check of iRetorno before the lookup.
                        Dim X_NumeroCupom As String = Space(6)
                        Variaveis.iRetorno = ECF_NumeroCupom(X_NumeroCupom)
                        Call Sweda_Verifica_iRetorno_Impressora("Autoriza Credito - ECF_NumeroCupom")
                        sNumero_Ultimo_Cupom_Impressora = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_PDV", "TBL_PDV", "NR_CUPOM_FISCAL = " & X_NumeroCupom & " AND CD_IMPRESSORA = " & Variaveis.Cd_Impressora, "", "", False)
                    Case ModeloImpressora.PririroUsb
                        ' This branch uses a seven-character buffer. The CInt round trip drops
                        ' leading zeros, so "0001234" becomes "1234" before it goes into the
                        ' filter. Text that is not numeric makes CInt throw, which lands in the
                        ' Catch below.
                        Dim X_NumeroCupom As String = Space(7)
                        Variaveis.iRetorno = Pririro_FI_NumeroCupom(X_NumeroCupom)
                        Call Pririro_Verifica_iRetorno_Impressora("Autoriza Credito - Pririro_FI_NumeroCupom", False)
                        X_NumeroCupom = CInt(X_NumeroCupom)
                        sNumero_Ultimo_Cupom_Impressora = Busca_Campo_Tabela(Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_PDV", "TBL_PDV", "NR_CUPOM_FISCAL = " & X_NumeroCupom & " AND CD_IMPRESSORA = " & Variaveis.Cd_Impressora, "", "", False)
                End Select
                ' Only a numeric lookup result replaces st_PDV, so an empty result leaves the
                ' earlier text in place.
                If IsNumeric(sNumero_Ultimo_Cupom_Impressora) Then
                    frm_Principal.st_PDV.Text = sNumero_Ultimo_Cupom_Impressora
                End If
            End If

            ' Records the authorizer for the callers that need it stamped on the sale. Setting the
            ' status text before DoEvents lets the status bar repaint before the database call
            ' blocks.
            Select Case Variaveis.frm_Chamou
                Case "frm_Descontos"
                    frm_Principal.st_Status.Text = "Aguarde... Autorizando Desconto."
                    System.Windows.Forms.Application.DoEvents()

                    ' Without a numeric sale code there is no row to update, so the stamping is
                    ' skipped and the method continues to the common steps.
                    If Not IsNumeric(frm_Principal.st_PDV.Text) Then
                        Exit Select
                    End If

                    CnBanco.Execute("UPDATE DBO.TBL_PDV SET CD_USUARIO_AUTORIZOU_DESCONTO = " & xFinal & " WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                Case "frm_Principal"
                    frm_Principal.st_Status.Text = "Aguarde... Autorizando Cancelamento."
                    System.Windows.Forms.Application.DoEvents()

                    If Not IsNumeric(frm_Principal.st_PDV.Text) Then
                        Exit Select
                    End If

                    ' Here the code is stored as the user who cancelled, rather than as the
                    ' discount authorizer.
                    CnBanco.Execute("UPDATE DBO.TBL_PDV SET CD_USUARIO_CANCELOU = " & xFinal & " WHERE CD_PDV = " & frm_Principal.st_PDV.Text)
                Case "frm_Principal_Cancelar_NC"
                    frm_Principal.st_Status.Text = "Aguarde... Autorizando Cancelamento Não Fiscal."
                    System.Windows.Forms.Application.DoEvents()

                    ' A non-fiscal cancel has no TBL_PDV update here; the code is only handed over
                    ' through this variable.
                    Variaveis.Cod_Usuario_Cancelou_NC = ""
                    Variaveis.Cod_Usuario_Cancelou_NC = xFinal

            End Select

            ' GravarMD5 runs for every caller, after any UPDATE above, and uses the TBL_PDV row
            ' named by the current st_PDV text as its filter.
            GravarMD5("CD_PDV = " & frm_Principal.st_PDV.Text, "TBL_PDV", "")
            ' These two assignments are made for every successful caller, not only discount
            ' callers, and the flag is what the opener checks after the dialog closes.
            Variaveis.Cod_Usuario_Autorizou_Desconto = xFinal
            Variaveis.X_Autorizou_Credito = True
            Me.Close()
        Catch ex As Exception
            ' On any failure here, including database, printer or CInt errors, the form stays
            ' open. X_Autorizou_Credito keeps its current value, which is False unless the
            ' fixed-password branch had already set it.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Passes each key typed on the form to Enter_Tab along with the form itself.
    ''' </summary>
    Private Sub frm_Autoriza_Credito_KeyPress(sender As Object, e As KeyPressEventArgs) Handles MyBase.KeyPress
        Call Enter_Tab(Me, e)
    End Sub

    ' Each caller names itself in frm_Chamou just before opening this window; once it closes, a window
    ' that names its caller by frm_Nome (the product search) finds frm_Chamou empty again.
    Private Sub frm_Autoriza_Credito_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Variaveis.frm_Chamou = ""
    End Sub

    ''' <summary>
    ''' Resetting the flag here keeps an earlier authorization from being read by the next caller.
    ''' The cipher service must exist before Confirm can succeed.
    ''' </summary>
    Private Sub frm_Autoriza_Credito_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            _criptografia = New CriptografiaServico()

            Variaveis.X_Autorizou_Credito = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Autorizar handles its own errors, so this Catch only sees failures raised outside its Try.
    ''' </summary>
    Private Sub cmd_Confirmar_Click(sender As Object, e As EventArgs) Handles cmd_Confirmar.Click
        Try
            Autorizar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Cancelling sets the flag to False explicitly before closing, so the caller reads a refusal.
    ''' </summary>
    Private Sub cmd_Cancelar_Click(sender As Object, e As EventArgs) Handles cmd_Cancelar.Click
        Variaveis.X_Autorizou_Credito = False
        Me.Close()
    End Sub

    ''' <summary>
    ''' ComFocus receives the field and its prompt text on entry, and SemFocus is called for the
    ''' same field when it loses focus.
    ''' </summary>
    Private Sub txt_Usuario_GotFocus(sender As Object, e As EventArgs) Handles txt_Usuario.GotFocus
        Call ComFocus(txt_Usuario, "Nome de Usuário.", 0)
    End Sub

    Private Sub txt_Usuario_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Usuario.KeyPress
        ' Dropping the comma keystroke keeps it from entering the text that Autorizar tests with
        ' IsNumeric and places in the query.
        If e.KeyChar = "," Then
            e.Handled = True
        End If
    End Sub

    Private Sub txt_Usuario_LostFocus(sender As Object, e As EventArgs) Handles txt_Usuario.LostFocus
        Call SemFocus(txt_Usuario, 1)
    End Sub

    Private Sub txt_Senha_GotFocus(sender As Object, e As EventArgs) Handles txt_Senha.GotFocus
        Call ComFocus(txt_Senha, "Digite sua Senha.", 0)
    End Sub

    Private Sub txt_Senha_LostFocus(sender As Object, e As EventArgs) Handles txt_Senha.LostFocus
        Call SemFocus(txt_Senha, 1)
    End Sub
End Class
