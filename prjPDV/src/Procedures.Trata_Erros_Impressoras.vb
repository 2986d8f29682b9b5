' Handles error reporting and printer configuration for the point-of-sale client. Trata_Erros
' picks a message from the error text, shows it in frm_Erros or ends the application on connection
' loss, and then logs the error through Gravar_Historico_Erros. Enviar_Relatorio_Erro emails an
' error report. The printer routines fill shared module-level fields such as the serial, tax IDs,
' brand, model and firmware from the printer driver, a local file and the database.
' Get_Configuracoes_Impressoras needs the serial from BuscarNumeroFabricacaoECF before it can
' query the printer row.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Reflection
Imports System.Text
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Utilitarios

Partial Module Procedures

    ''' <summary>
    ''' Inserts one row into TBL_HISTORICO_ERROS for the current user and this machine, tagged with
    ''' the 'PDV' application. In the form name, quotes are doubled. In the error text they are
    ''' removed entirely. Any failure, including a lost connection, is swallowed so that logging
    ''' never raises a second error.
    ''' </summary>
    Public Sub Gravar_Historico_Erros(ByVal Erro As String, ByVal Ds_Formulario As String)

        Try
            frm_Principal.st_Status.Text = "Aguarde... Salvando Histórico De Inconsistências"
            RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_HISTORICO_ERROS " &
                "(    CD_USUARIO,              DS_FORM,                 DS_ERRO, DS_ERRO_ADICIONAL,           DS_TERMINAL,            DS_APLICACAO) VALUES " &
                "                                    " &
                "(" & Codigo_Usuario & ", '" & Replace(Ds_Formulario, "'", "''") & "', '" & Replace(Erro, "'", "") & "', '', '" & My.Computer.Name & "', 'PDV')")

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Central error handler. It ends the loading indicator, restores the cursor and appends " [
    ''' FALHOU ]." to the status bar, so the "BARRA STATUS" line in each message shows the failed
    ''' step. It then runs the first branch whose test matches the error text, and always logs the
    ''' error afterwards.
    ''' </summary>
    Public Sub Trata_Erros(ByVal Erro As String, Optional ByVal Ds_Formulario As String = "", Optional ByVal exception As Exception = Nothing)
        Try
            Loading_Fim()
            System.Windows.Forms.Cursor.Current = Cursors.Default

            frm_Principal.st_Status.Text += " [ FALHOU ]."

            ' The exception is handed to frm_Erros only when it is present and carries a stack
            ' trace.
            If Not Information.IsNothing(exception) Then
                If Not String.IsNullOrEmpty(exception.StackTrace) Then
                    frm_Erros.exception = exception
                End If
            End If

            ' *************************************************
            ' TRATAMENTO DAS VIOLAÇÕES DE INTEGRIDADE SQL SERVER
            ' *************************************************
            If Mid(Erro, 5, 6) = "DELETE" Then
                ' Covers messages with "DELETE" at characters 5–10. The table name is cut out
                ' between the text before "dbo." and the text before ", column". If the first part
                ' is p characters long and the second q, Mid takes positions p through q. For p=10
                ' and q=24 it takes 15 characters, starting at the one just before "dbo.". The
                ' "dbo." prefix is then removed.
                Dim Partes1() As String
                Dim Partes2() As String
                Dim Tabela As String
                Partes1 = Split(Erro, "dbo.")
                Partes2 = Split(Erro, ", column")
                Tabela = Replace(Mid(Erro, Len(Partes1(0)), (1 + Len(Partes2(0)) - Len(Partes1(0)))), "dbo.", "")
                frm_Nome = Ds_Formulario
                frm_Erros.txt_Erro.Text = "Existem Informações Relacionadas com os Dados Atuais. " & vbCr & "" &
             "Tabela Relacionada: " & Tabela & vbCr & vbCr &
             "IMPOSSÍVEL EXCLUIR." & vbCr & vbLf &
             "BARRA STATUS: " & frm_Principal.st_Status.Text

                frm_Erros.ShowDialog()
            ElseIf Mid(Erro, 1, 6) = "DELETE" Then
                ' Same table extraction as the branch above, but for messages that begin with
                ' "DELETE".
                Dim Partes1() As String
                Dim Partes2() As String
                Dim Tabela As String
                Partes1 = Split(Erro, "dbo.")
                Partes2 = Split(Erro, ", column")
                Tabela = Replace(Mid(Erro, Len(Partes1(0)), (1 + Len(Partes2(0)) - Len(Partes1(0)))), "dbo.", "")

                frm_Nome = Ds_Formulario
                frm_Erros.txt_Erro.Text = "Existem Informações Relacionadas com os Dados Atuais. " & vbCr & "" &
                               "Tabela Relacionada: " & Tabela & vbCr & vbCr &
                               "IMPOSSÍVEL EXCLUIR." & vbCr & vbLf &
                               "BARRA STATUS: " & frm_Principal.st_Status.Text
                frm_Erros.ShowDialog()

            ElseIf Mid(Erro, 1, 12) = "SQLSERVER - " Then
                ' Messages prefixed "SQLSERVER - " are shown without those 12 characters. Text
                ' starts at character 13.
                frm_Nome = Ds_Formulario
                frm_Erros.txt_Erro.Text = Mid(Erro, 13, Len(Erro)) & vbCr & vbLf & "BARRA STATUS: " & frm_Principal.st_Status.Text
                frm_Erros.ShowDialog()

            ElseIf Erro.IndexOf("CrystalDecisions.CrystalReports") >= 0 Then
                ' Any error text mentioning the report engine's namespace gets a "runtime not
                ' found" header above the raw text.
                frm_Nome = Ds_Formulario
                frm_Erros.txt_Erro.Text = "RUN TIME CRYSTAL REPORTS NÃO ENCONTRADO!" & vbCr & vbLf & Erro &
                vbCr & vbLf & "BARRA STATUS: " & frm_Principal.st_Status.Text
                frm_Erros.ShowDialog()

                'TRATAMENTO FALHA DE CONEXÃO COM O BANCO DE DADOS(SEM CABO, SEM REDE)
            ElseIf Erro.IndexOf("Erro geral de rede. Verifique a documentação da rede") >= 0 Then
                ' On a network-level failure the user is warned and the application exits. Control
                ' then returns here, and the history insert below is still attempted.
                MsgBox("FALHA DE CONEXÃO!" & vbCr & vbLf & "Motivo: " & Erro & vbCr & vbLf & "A APLICAÇÃO SERÁ ENCERRADA...", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Finaliza_Aplicacao()

            ElseIf Erro.IndexOf("Falha de conexão") >= 0 Then

                MsgBox("FALHA DE CONEXÃO!" & vbCr & vbLf & "Motivo: " & Erro & vbCr & vbLf & "A APLICAÇÃO SERÁ ENCERRADA...", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Finaliza_Aplicacao()

                ' *************************************************************************************************
                ' NÃO MOSTRA O ERRO DE DESENVOLVIMENTO:
                ' System.InvalidOperationException: 'SelectedIndex' cannot be set before the control's handle is created.
                ' *************************************************************************************************
            ElseIf Erro.IndexOf("SelectedIndex") < 0 AndAlso Erro.IndexOf("CreateHandle") < 0 AndAlso Erro.IndexOf("Dispose") < 0 Then
                ' Errors containing "SelectedIndex", "CreateHandle" or "Dispose" match no branch.
                ' They are never shown, but they are still logged.
                frm_Nome = Ds_Formulario
                frm_Erros.txt_Erro.Text = Erro & vbCr & vbLf & "BARRA STATUS: " & frm_Principal.st_Status.Text
                frm_Erros.ShowDialog()
            End If

            ' ***************************************************
            ' Iário Código para Registrar o Erro Para Futuramente
            ' Poder Disponibilizá-lo Minimizar os Erros Cometidos
            ' pelos Usuários
            ' ***************************************************
            Gravar_Historico_Erros(Erro, Ds_Formulario)
            Ds_Formulario = String.Empty
        Catch
            ' A failure inside the handler itself is reported only with Err.Description, to avoid
            ' recursing into Trata_Erros.
            MsgBox("ERRO DESCONHECIDO: " & Err.Description)
        End Try

    End Sub

    ''' <summary>
    ''' Sets a marker in frm_Principal.Tag before exiting, so code reacting to the shutdown can see
    ''' the cause. The Catch calls Exit again so the application still closes if setting the Tag
    ''' throws.
    ''' </summary>
    Public Sub Finaliza_Aplicacao()
        Try
            frm_Principal.Tag = "FALHA CONEXÃO SQL SERVER"
            Application.Exit()
        Catch
            Application.Exit()
        End Try
    End Sub

    ''' <summary>
    ''' Padronização Envio de Emails Para Registro de Erros
    ''' </summary>
    Public Sub Enviar_Relatorio_Erro(ByVal Ds_Erro As String, ByVal Ds_Formulario As String)
        ' Cursor and status bar are reset on every path: after a successful send, after a failed
        ' send (inner Catch) and after a failure while building the message (outer Catch).
        Try

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            ' By content, smtpAddress holds the sender mailbox, used both as From and as the
            ' credential user name. emailFrom holds the SMTP host name, passed to SmtpClient with
            ' port 587 and SSL enabled.
            Dim smtpAddress As String = "erros@remetente.example"
            Dim portNumber As Integer = 587
            Dim emailFrom As String = "smtp.gmail.com"
            Dim Senha As String = "<SENHA_SMTP>"
            Dim emailTo As String = "erros@suporte.example"

            Dim mySmtpClient As New System.Net.Mail.SmtpClient(emailFrom, portNumber)
            mySmtpClient.EnableSsl = True
            frm_Principal.st_Status.Text = "Aguarde... Enviando Email."
            ' The sender display name is taken from the company label on the main form.
            Dim msgFrom As New System.Net.Mail.MailAddress(smtpAddress, frm_Principal.lbl_Empresa.Text)
            Dim msgTo As New System.Net.Mail.MailAddress(emailTo, emailTo)

            Dim myMessage As System.Net.Mail.MailMessage = New System.Net.Mail.MailMessage(msgFrom, msgTo)

            ' Cabeçalho da Mensagem
            myMessage.Body = "DESCRIÇÃO DO ERRO"
            ' The body is built line by line: version, user name, the user's e-mail looked up in
            ' TBL_USUARIOS by Codigo_Usuario, form, and server date/time. The error text follows
            ' after blank lines, and the contact footer ends it.
            myMessage.Body = myMessage.Body & vbCr & vbLf & "Versão : " & VersaoPaf
            myMessage.Body = myMessage.Body & vbCr & vbLf & "Usuário: " & frm_Principal.st_Usuario.Text
            myMessage.Body = myMessage.Body & vbCr & vbLf & "Email Usuário: " & Busca_Campo_Tabela(MethodBase.GetCurrentMethod().Name, "", "DS_EMAIL", "TBL_USUARIOS",
"CD_CODUSUARIO = " & Codigo_Usuario, "", "", False)
            myMessage.Body = myMessage.Body & vbCr & vbLf & "Form   : " & Ds_Formulario
            myMessage.Body = myMessage.Body & vbCr & vbLf & "Data   : " & Busca_DataHora_Servidor(4) & vbCr & vbLf & vbCr & vbLf & vbCr & vbLf & Ds_Erro
            myMessage.Body = myMessage.Body & vbCr & vbLf & vbCr & vbLf & vbCr & vbLf & vbCr & vbLf & vbCr & vbLf & "" &
                 "" &
                 "Software - Sistema de Gestão." & vbLf &
                 "Fone (00)0000-0000"
            ' Assunto Da Mensagem
            myMessage.Subject = "Relatorio de Erro"

            ' A screenshot named Print_Erro.jpeg in the application folder is attached only if the
            ' file exists. Otherwise the mail goes without attachment.
            If System.IO.File.Exists(My.Application.Info.DirectoryPath & "\Print_Erro.jpeg") Then
                myMessage.Attachments.Add(New Net.Mail.Attachment(My.Application.Info.DirectoryPath & "\Print_Erro.jpeg"))
            End If

            Dim myCredential As System.Net.NetworkCredential
            myCredential = New System.Net.NetworkCredential(smtpAddress, Senha, "")
            mySmtpClient.Credentials = myCredential

            ' A send failure is shown to the user but does not skip the cleanup and status reset
            ' that follow.
            Try
                ' Send mail
                mySmtpClient.Send(myMessage)
                MsgBox("Email Enviado com Sucesso!", MsgBoxStyle.Information, My.Application.Info.Title)
            Catch ex As Exception
                System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
                MsgBox(ex.Message, 16, My.Application.Info.Title)
            End Try

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            ' Disposing the message also releases the attached screenshot file.
            myMessage.Dispose()
            myMessage = Nothing
            mySmtpClient.Dispose()
            mySmtpClient = Nothing

            Ds_Formulario = String.Empty

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            MsgBox(ex.Message, 16, My.Application.Info.Title)
        End Try
    End Sub

    ''' <summary>
    ''' For the USB model, a 20-space buffer is passed to the driver, which writes the serial into
    ''' it. A return other than 1 is handed to the driver's own return-code check. For every other
    ''' model the current Nr_Fabricacao is copied unchanged.
    ''' </summary>
    Private Sub BuscarNumeroFabricacaoECF()
        If Codigo_Modelo_Impressora = ModeloImpressora.PririroUsb Then

            Nr_Fabricacao = Space(20)
            iRetorno = Pririro_ECF.Pririro_FI_NumeroSerieMFD(Nr_Fabricacao)
            If iRetorno <> 1 Then
                Pririro_ECF.Pririro_Verifica_iRetorno_Impressora("Pririro_FI_NumeroSerieMFD", False)
            End If
            Nr_Fabricacao_ECF = Nr_Fabricacao
        Else
            Nr_Fabricacao_ECF = Nr_Fabricacao
        End If
    End Sub

    ''' <summary>
    ''' Loads the model description for printer Nr_Codigo_Impressora_PDV into Ds_Marca_ECF by
    ''' joining the printer table to its model table.
    ''' </summary>
    Public Sub ObterMarcaImpressora()

        Dim sb As New StringBuilder

        sb.Append("SELECT IMPRESSORAS_MODELOS.DS_MODELO ")
        sb.Append("  FROM TBL_PDV_IMPRESSORAS IMPRESSORAS ")
        sb.Append("  JOIN TBL_PDV_IMPRESSORAS_MODELOS IMPRESSORAS_MODELOS ")
        sb.Append("    ON IMPRESSORAS.CD_MODELO = IMPRESSORAS_MODELOS.CD_MODELO ")
        sb.Append(String.Format("WHERE CD_IMPRESSORA = {0}", Nr_Codigo_Impressora_PDV))

        Ds_Marca_ECF = retornarValorConsulta(Of String)(sb.ToString, "", False)


    End Sub

    ''' <summary>
    ''' Fills the printer configuration globals in a fixed order. First the serial comes from the
    ''' driver. If none, it is read from ConfigECF.txt. Then the matching row of SEL_PDV_IMPRESSORAS
    ''' is read.
    ''' </summary>
    Public Sub Get_Configuracoes_Impressoras()

        Dim Res As New ADODB.RecordsetClass
        Dim SQL As String = ""

        Try

            Ds_Versao_ER_ECF = "0206"

            frm_Principal.st_Status.Text = "Aguarde... Carregando Configurações Financeiras."

            ' Both branches assign Nr_Fabricacao_ECF, and the file read below replaces it when no
            ' serial is known.
            BuscarNumeroFabricacaoECF()

            ' Only when the driver produced no serial is the first line of ConfigECF.txt read and
            ' passed through clsCrypto. If the file is missing, Nr_Fabricacao_ECF keeps the value
            ' copied from Nr_Fabricacao.
            If Trim(Nr_Fabricacao) = "" Then

                If IO.File.Exists(My.Application.Info.DirectoryPath & "\ConfigECF.txt") Then

                    Dim Criptos As New Cryptografia

                    frm_Principal.lbl_Produto.Text = "Verificando Configuração do ECF."

                    Using re As New System.IO.StreamReader(My.Application.Info.DirectoryPath & "\ConfigECF.txt")
                        Nr_Fabricacao_ECF = re.ReadLine
                        Nr_Fabricacao_ECF = Criptos.clsCrypto(Nr_Fabricacao_ECF, False)
                    End Using

                End If

            End If


            ' The query looks the printer up by serial. The model column is aliased DS_MARCA, so
            ' it overwrites Ds_Marca_ECF if present.
            SQL = "SELECT NR_SERIE, " &
            "NR_CPFCNPJ_FILIAL, " &
            "NR_IE_FILIAL, NR_IM_FILIAL, " &
            "DS_TIPO_ECF, " &
            "DS_MODELO AS DS_MARCA, " &
            "DS_MODELO_ECF, NR_CAIXA, " &
            "DS_VERSAO_SOFTWARE_BASICO_ECF, " &
            "DT_VERSAO_SOFTWARE_BASICO_ECF, " &
            "HR_VERSAO_SOFTWARE_BASICO_ECF FROM DBO.SEL_PDV_IMPRESSORAS WHERE NR_SERIE = '" & Replace(Nr_Fabricacao_ECF, "'", "''") & "'"

            ' The result is read late-bound by column name. Each global is assigned only when its
            ' column is not Nothing, so null columns leave earlier values in place.
            Dim resultados As Object = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(SQL)

            If resultados IsNot Nothing Then

                ' *********************************
                ' Obtém as Configurações do Registro
                ' *********************************

                If resultados.NR_CPFCNPJ_FILIAL IsNot Nothing Then
                    ' Tax IDs keep only what remains after "/", "-", "." and spaces are removed.
                    ' For example, "12.345/6-7" becomes "1234567".
                    Nr_CNPJ_ECF = resultados.NR_CPFCNPJ_FILIAL
                    Nr_CNPJ_ECF = Replace(Nr_CNPJ_ECF, "/", "")
                    Nr_CNPJ_ECF = Replace(Nr_CNPJ_ECF, "-", "")
                    Nr_CNPJ_ECF = Replace(Nr_CNPJ_ECF, ".", "")
                    Nr_CNPJ_ECF = Replace(Nr_CNPJ_ECF, " ", "")
                End If

                If resultados.NR_IE_FILIAL IsNot Nothing Then
                    Nr_IE_ECF = resultados.NR_IE_FILIAL
                    Nr_IE_ECF = Replace(Nr_IE_ECF, "/", "")
                    Nr_IE_ECF = Replace(Nr_IE_ECF, "-", "")
                    Nr_IE_ECF = Replace(Nr_IE_ECF, ".", "")
                    Nr_IE_ECF = Replace(Nr_IE_ECF, " ", "")
                End If

                If resultados.NR_IM_FILIAL IsNot Nothing Then
                    Nr_IM_ECF = resultados.NR_IM_FILIAL
                    Nr_IM_ECF = Replace(Nr_IM_ECF, "/", "")
                    Nr_IM_ECF = Replace(Nr_IM_ECF, "-", "")
                    Nr_IM_ECF = Replace(Nr_IM_ECF, ".", "")
                    Nr_IM_ECF = Replace(Nr_IM_ECF, " ", "")
                End If

                If resultados.NR_SERIE IsNot Nothing Then
                    ' The serial from the database replaces the value found above.
                    Nr_Fabricacao_ECF = resultados.NR_SERIE
                End If

                If resultados.DS_TIPO_ECF IsNot Nothing Then
                    Ds_Tipo_ECF = resultados.DS_TIPO_ECF
                End If

                If resultados.DS_MARCA IsNot Nothing Then
                    Ds_Marca_ECF = resultados.DS_MARCA
                End If

                If resultados.DS_MODELO_ECF IsNot Nothing Then
                    Ds_Modelo_ECF = resultados.DS_MODELO_ECF
                End If

                If resultados.DS_VERSAO_SOFTWARE_BASICO_ECF IsNot Nothing Then
                    Ds_Firmware_ECF = resultados.DS_VERSAO_SOFTWARE_BASICO_ECF
                End If

                If resultados.HR_VERSAO_SOFTWARE_BASICO_ECF IsNot Nothing Then
                    Data_Hora_SW_ECF = resultados.HR_VERSAO_SOFTWARE_BASICO_ECF
                End If

                If resultados.DT_VERSAO_SOFTWARE_BASICO_ECF IsNot Nothing Then
                    Data_Hora_Usuario_SW_ECF = resultados.DT_VERSAO_SOFTWARE_BASICO_ECF
                End If

                If resultados.NR_CAIXA IsNot Nothing Then
                    Nr_Caixa_ECF = resultados.NR_CAIXA
                End If

                ' These fields are set to fixed widths of one and two spaces on every successful
                ' lookup.
                Ds_MFA_ECF = " "
                Ds_MFA_Adicional_ECF = Space(2)

            End If

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name,
                "")
        End Try

    End Sub

    Public Function BuscarCodigoCaixa() As Integer
        ' Returns NR_CAIXA of the printer row matching the current user, branch and company codes.
        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(String.Format("SELECT NR_CAIXA FROM TBL_PDV_IMPRESSORAS WHERE CD_USUARIO = {0} AND CD_FILIAL = {1} AND CD_EMPRESA = {2}", Codigo_Usuario, Codigo_Filial, Codigo_Empresa))

    End Function

    ''' <summary>
    ''' Queries firmware version and software-basic date/time from the driver of the configured
    ''' model. Each string is pre-filled with spaces of the width the driver writes into. In the
    ''' cases with two calls, iRetorno ends up holding the second call's result.
    ''' </summary>
    Public Sub Get_Informacoes_Impressoras()

        Dim VB5 As String = String.Empty
        Dim VB6 As String = String.Empty
        Dim VB7 As String = String.Empty
        Dim VB8 As String = String.Empty
        Dim VB9 As String = String.Empty
        Dim VB10 As String = String.Empty
        Dim VB11 As String = String.Empty
        Dim VB12 As String = String.Empty

        Try

            Select Case Codigo_Modelo_Impressora

                Case ModeloImpressora.Epson
                    VB5 = Space(9)
                    VB6 = Space(9)
                    iRetorno = Epson_ECF.EPSON_Obter_Versao_SWBasico(VB5, VB6)
                Case ModeloImpressora.ElginX5
                    VB5 = Space(8)
                    iRetorno = Elgin_ECF.Elgin_VersaoFirmware(VB5)
                    VB6 = Space(6)
                    VB7 = Space(6)
                    iRetorno = Elgin_ECF.Elgin_DataHoraSoftwareBasico(VB6, VB7)
                Case ModeloImpressora.Sweda
                    ' In this case the three strings are passed empty, with no width prepared.
                    iRetorno = ECF_ECF.ECF_DataHoraGravacaoUsuarioSWBasicoMFAdicional(VB10, VB11, VB12)
                Case ModeloImpressora.PririroUsb
                    VB5 = Space(6)
                    iRetorno = Pririro_ECF.Pririro_FI_VersaoFirmwareCV0909(VB5)
                    VB6 = Space(21)
                    VB9 = Space(21)
                    VB8 = Space(2)
                    iRetorno = Pririro_ECF.Pririro_FI_DataHoraGravacaoUsuarioSWBasicoMFAdicional(VB6, VB9, VB8)
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name,
                "")
        End Try

    End Sub

    ''' <summary>
    ''' Returns True directly. The Catch only routes an exception to Trata_Erros with the method
    ''' name.
    ''' </summary>
    Public Function Dados_Impressora_RegistroR() As Boolean

        Try
            Return True
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name,
                "")
        End Try

    End Function

End Module
