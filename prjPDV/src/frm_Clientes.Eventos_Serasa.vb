' Handles events of the customer form: keystroke filtering and focus handling for several numeric,
' percentage and date fields, and buttons that query a remote consultation web service by CPF or
' CNPJ. The two query buttons follow the same sequence. They read the login and stored password
' for the current branch and company from TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SERASA, then read the
' account balance, run the query and read the balance again, treating the difference as the fee.
' They then insert a row into TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA and show the result. The
' company-synthesis query runs for a record without a numeric code and copies the returned name
' and address into the form; the simple query needs a record with a code and only reports
' restrictions. Status text on frm_Principal and the Loading_Inicia/Loading_Fim pair bracket the
' remote steps, while field handlers delegate to shared helpers such as ComFocus, SemFocus,
' Numeros, NumerosD and Formata_Campos.
Imports Mivorio.Empresarial.Utilitarios

Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

#Region "*************** BOTOES DE OPERACAO DO FORMULARIO ********************"

#Region "CONTROLE DO TXT_NR_DIAS_DESCONTO_BOLETO"

    ''' <summary>
    ''' On leaving the field, hands it to the shared SemFocus helper with flag 1, the same pairing
    ''' used by the other whole-number fields of this form.
    ''' </summary>
    Private Sub txt_NrDias_Desconto_Boleto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDias_Desconto_Boleto.LostFocus
        Call SemFocus(Me.txt_NrDias_Desconto_Boleto, 1)
    End Sub

    Private Sub txt_NrDias_Desconto_Boleto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDias_Desconto_Boleto.KeyPress
        ' The typed character is turned into its integer code, passed through Numeros, and
        ' replaced by the character for the code it returns, so Numeros alone decides what reaches
        ' the box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

#End Region

#Region "CONTROLE DO BTN_SERASA_CONSULTA_SINTESE_EMPRESARIAL"

    ''' <summary>
    ''' Looks up the typed CPF or CNPJ on the service and fills name, trade name, address, city and
    ''' activity from the answer. It runs only when lbl_Cod is not numeric, and the history row it
    ''' writes uses 0 as entity code.
    ''' </summary>
    Private Sub btn_Serasa_Consulta_Sintese_Empresarial_Click(ByVal sender As System.Object,
                                                              ByVal e As System.EventArgs) Handles btn_Serasa_Consulta_Sintese_Empresarial.Click
        Try

            '----------------------------- CONSULTA SINTESE EMPRESARIAL ------------------------------------

            Dim EmailUsu As String
            Dim EmailPas As String
            ' Fee for this query, kept as text but derived as the balance before the query minus
            ' the balance after it.
            Dim TaxaConsulta As String
            Dim SaldoAtualizado As String
            Dim SaldoAnterior As String

            ' Address returned by the service; it is read only when the lookup reports success.
            Dim EnderecoCad As Serasa_CDC.Endereco
            Dim ClienteDados As Serasa_CDC.PessoaJuridicaNFe

            ' Leaves when the record already has a numeric code, which matches the 0 written as
            ' entity code in the history insert below.
            If IsNumeric(Me.lbl_Cod.Text) Then Exit Sub
            If Me.txt_NrCNPJ.Text = "" Then Exit Sub

            ' The wait cursor covers the validation and all remote calls; the error exits below
            ' set it back to Default.
            Cursor.Current = Cursors.WaitCursor

            Call Loading_Inicia()

            ' Strips dots, slash and dash so only the digits are left for the length test, e.g.
            ' "12.345.678/0001-95" becomes "12345678000195".
            Me.txt_NrCNPJ.Text = Replace(Me.txt_NrCNPJ.Text, ".", "")
            Me.txt_NrCNPJ.Text = Replace(Me.txt_NrCNPJ.Text, "/", "")
            Me.txt_NrCNPJ.Text = Replace(Me.txt_NrCNPJ.Text, "-", "")

            ' After stripping, 11 characters is treated as a CPF and 14 as a CNPJ; any other
            ' length marks the field with an error and stops before any remote call.
            If Len(Me.txt_NrCNPJ.Text) <> 14 And Len(Me.txt_NrCNPJ.Text) <> 11 Then

                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_NrCNPJ, "Informe um CNPJ ou CPF Válido..")

                Cursor.Current = Cursors.Default

                Call Loading_Fim()

                Exit Sub

            Else

                If Len(Me.txt_NrCNPJ.Text) = 11 Then

                    ' CPF check digits are verified before the number is formatted or sent
                    ' anywhere.
                    If Funcoes.CPF_VALIDO(Me.txt_NrCNPJ.Text) = True Then

                        ' Puts the CPF mask back in place, e.g. "12345678901" becomes
                        ' "123.456.789-01"; this masked text is what the service receives and what
                        ' the history row records.
                        Me.txt_NrCNPJ.Text = Mid(Me.txt_NrCNPJ.Text, 1, 3) & "." &
                                     Mid(Me.txt_NrCNPJ.Text, 4, 3) & "." &
                                     Mid(Me.txt_NrCNPJ.Text, 7, 3) & "-" &
                                     Mid(Me.txt_NrCNPJ.Text, 10, 2)

                        ' Stops when Verifica_CNPJ_CPF_Duplicado reports the number as already
                        ' registered, so no query is made for it.
                        If Verifica_CNPJ_CPF_Duplicado() = True Then

                            Call Loading_Fim()

                            Exit Sub

                        End If

                        ' An empty message clears any error indicator left on the field by an
                        ' earlier attempt.
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_NrCNPJ, "")

                    Else

                        ' An invalid CPF keeps the error on the field and ends the method without
                        ' contacting the service.
                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_NrCNPJ,
                                           "O Número " & Me.txt_NrCNPJ.Text & " é um CPF Informado é Inválido.")

                        Cursor.Current = Cursors.Default

                        Call Loading_Fim()

                        Exit Sub

                    End If

                ElseIf Len(Me.txt_NrCNPJ.Text) = 14 Then

                    ' CNPJ check digits are verified by UtilitarioTexto.CnpjValido before
                    ' formatting.
                    If UtilitarioTexto.CnpjValido(Me.txt_NrCNPJ.Text) = True Then

                        ' CNPJ mask by position, e.g. "12345678000195" becomes
                        ' "12.345.678/0001-95".
                        Me.txt_NrCNPJ.Text = Mid(Me.txt_NrCNPJ.Text, 1, 2) & "." &
                                     Mid(Me.txt_NrCNPJ.Text, 3, 3) & "." &
                                     Mid(Me.txt_NrCNPJ.Text, 6, 3) & "/" &
                                     Mid(Me.txt_NrCNPJ.Text, 9, 4) & "-" &
                                     Mid(Me.txt_NrCNPJ.Text, 13, 2)

                        If Verifica_CNPJ_CPF_Duplicado() = True Then

                            Call Loading_Fim()

                            Exit Sub

                        End If

                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_NrCNPJ, "")

                    Else

                        Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_NrCNPJ,
                                           "O Número " & Me.txt_NrCNPJ.Text & " é um CNPJ Informado é Inválido.")

                        Cursor.Current = Cursors.Default

                        Call Loading_Fim()

                        Exit Sub

                    End If

                End If

            End If

            '-------------RECUPERA USUARIO E PASSWORD WEB SERVER (EMAIL/SENHA)------------

            frm_Principal.st_Status.Text = "Aguarde... Buscando Usuário Serasa."

            ' DoEvents lets the status bar repaint before each blocking database or web call;
            ' without it the text would not change until the handler returns.
            Call Application.DoEvents()

            ' Reads the service login from the configuration row of the current branch and
            ' company, filtered by Codigo_Filial and Codigo_Empresa.
            EmailUsu = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name,
                                                  Me.Name,
                                                  "DS_EMAIL",
                                                  "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SERASA",
                                                  "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa,
                                                  "",
                                                  "",
                                                  False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Senha Serasa."

            Call Application.DoEvents()

            ' Reads the stored password from the same configuration row; it is passed through
            ' Cryptografia.clsCrypto before each use below.
            EmailPas = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name,
                                                  Me.Name,
                                                  "DS_EMAIL_SENHA",
                                                  "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SERASA",
                                                  "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa,
                                                  "",
                                                  "",
                                                  False)


            '--------------------- VALIDA CONFIGURACAO EMAIL E SENHA SERASA ----------------

            If Trim(EmailUsu) = "" Or Trim(EmailPas) = "" Then

                ' A login or password that is blank after Trim means the service is not
                ' configured; the user is pointed to the configuration menu and no query is made.
                MsgBox("Dados para Consulta Serasa não Configurados! Verifique as Configurações." & vbNewLine &
                       "[Menu / Gerenciador Empresa / Configurações Serasa].", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Cursor.Current = Cursors.Default

                Call Loading_Fim()

                Exit Sub

            End If

            ' One CancelEventArgs is shared by the city and activity validating calls below; its
            ' Cancel flag is not read afterwards.
            Dim ErroMsg As New ComponentModel.CancelEventArgs
            Dim ClsCrypto As New Cryptografia
            ' The balance service object is separate from the Serasa_CDC client used for the
            ' lookup itself.
            Dim ConsultaSerasa As New Serasa_WS.ConsultaCPFWebService

            '------------------------------ BUSCA CUSTO CONSULTA SERASA -----------------------

            With ConsultaSerasa
                ' The endpoint is set before the first balance call.
                .Url = "https://www.consultacpf.com/webservices/producao/consultacpf.asmx"
            End With

            frm_Principal.st_Status.Text = "Aguarde... Buscando Saldo Consulta Serasa."

            Call Application.DoEvents()

            ' Balance before the query, later compared with the balance after it to get the fee.
            SaldoAnterior = ConsultaSerasa.ConsultaSaldoCliente(EmailUsu, ClsCrypto.clsCrypto(EmailPas, False)).Saldo

            '-------------------------------- INICIA CDC (CLIENTE DE CONSULTA)-----------------------------------------------

            Dim ConsultaCDC As New Serasa_CDC.CDC

            With ConsultaCDC
                ' Starts as an empty instance and is replaced by the address in the service answer
                ' when the lookup succeeds.
                EnderecoCad = New Serasa_CDC.Endereco

                ' The lookup client gets its own endpoint, distinct from the balance service.
                .Url = "https://www.consultacpf.com/webservices/producao/cdc.asmx"

                frm_Principal.st_Status.Text = "Aguarde... Retorno WebService."

                Call Application.DoEvents()

                ' Sends the masked number and gets back a Serasa_CDC.PessoaJuridicaNFe; its
                ' Status, Mensagem, name, address and CNAE drive the rest of the method.
                ClienteDados = .PessoaJuridicaNFe(EmailUsu,
                                                  ClsCrypto.clsCrypto(EmailPas, False),
                                                  Me.txt_NrCNPJ.Text)
            End With

            '------------------------------ BUSCA CUSTO CONSULTA SERASA -----------------------------------------------------

            frm_Principal.st_Status.Text = "Aguarde... Buscando Saldo Consulta Serasa."

            Call Application.DoEvents()

            ' Balance after the query; must be read after the lookup so the difference reflects
            ' the charge for it.
            SaldoAtualizado = ConsultaSerasa.ConsultaSaldoCliente(EmailUsu,
                                                                  ClsCrypto.clsCrypto(EmailPas, False)).Saldo

            ' A non-numeric balance is taken as 0 so the subtraction and CDbl calls below do not
            ' fail on conversion.
            If Not IsNumeric(SaldoAnterior) Then SaldoAnterior = "0"

            If Not IsNumeric(SaldoAtualizado) Then SaldoAtualizado = "0"

            ' Text minus text is converted to numbers implicitly and the result stored back as
            ' text; e.g. a balance of 50 before and 47 after gives a fee of 3.
            TaxaConsulta = SaldoAnterior - SaldoAtualizado

            '--------------------------------- HISTORICO DE CONSULTA ----------------------------------

            frm_Principal.st_Status.Text = "Aguarde... Gravando Histórico Consulta Serasa."

            Call Application.DoEvents()

            ' Writes the query to the history with entity code 0 and the masked number inside the
            ' description. CDbl followed by Replace turns a comma decimal separator into a period
            ' so the SQL literal parses, e.g. 12,5 becomes 12.5. The row is written whether or not
            ' the service returned data.
            Call CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA " &
              "(CD_ENTIDADE, " &
              "CD_USUARIO, " &
              "DS_TIPO_CONSULTA, " &
              "VL_SALDO_ANTES_CONSULTA, " &
              "VL_CONSULTA)" &
              "VALUES (" &
              "0, " &
              "" & Codigo_Usuario & ", " &
              "'CONSULTA SINTESE EMPRESARIAL " & Me.txt_NrCNPJ.Text & "', " &
              "" & Replace(CDbl(SaldoAnterior), ",", ".") & ", " &
              "" & Replace(CDbl(TaxaConsulta), ",", ".") & ")")


            '------------------------------- FIM HISTORICO DE CONSULTA -------------------------------

            Call Loading_Fim()

            '-------------------------------------INICIO Conferencia se Existe Restricao ----------------------------------------

            If ClienteDados.Status = True Then

                '------------------------------ BUSCA EDNERECO CADASTRAL SERASA -----------------------
                EnderecoCad = ClienteDados.Endereco

                ' On success the form fields are overwritten with the service data; EnderecoCad
                ' now holds the returned address.
                Me.txt_Entidade.Text = ClienteDados.RazaoSocial
                Me.txt_Fantasia.Text = ClienteDados.NomeFantasia
                Me.txt_Endereco.Text = EnderecoCad.Logradouro
                Me.txt_Bairro.Text = EnderecoCad.Bairro

                ' The street number is copied only when numeric; any other text, such as "KM 5",
                ' puts 0 in the field.
                If IsNumeric(EnderecoCad.Numero) Then

                    Me.txt_Numero.Text = EnderecoCad.Numero

                Else

                    Me.txt_Numero.Text = 0

                End If


                ' Complement is copied as returned, with no check.
                Me.txt_Complemento.Text = EnderecoCad.Complemento

                ' Inserts the hyphen into the eight-digit postal code, e.g. "12345678" becomes
                ' "12345-678".
                Me.txt_CEP.Text = Mid(EnderecoCad.CEP, 1, 5) & "-" & Mid(EnderecoCad.CEP, 6, 3)

                ' Resolves the returned city name and state into the local city code; single
                ' quotes are doubled so names containing an apostrophe remain valid SQL literals.
                Me.txt_Cidade.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name,
                                                         Me.Name,
                                                         "CD_CIDADE",
                                                         "TBL_ENDERECO_CIDADES",
                                                         "DS_CIDADE = '" & Replace(EnderecoCad.Cidade, "'", "''") & "' AND DS_UF = '" & Replace(EnderecoCad.Estado, "'", "''") & "'",
                                                         "",
                                                         "",
                                                         False)

                ' Calls the city field's own validation as if the user had left it, so whatever
                ' that handler does for a typed code also happens for the code set here.
                Call txt_Cidade_Validating(Me, ErroMsg)

                ' Busca_Atividade_Federal converts the returned CNAE into the local activity code,
                ' which is then validated the same way as the city.
                Me.txt_Atividade.Text = Funcoes.Busca_Atividade_Federal(ClienteDados.CNAE)

                Call txt_Atividade_Validating(Me, ErroMsg)


                ' Format "Standard" shows the fee with two decimals and the current culture's
                ' separators.
                MsgBox("Dados Importados com Sucesso!" & vbNewLine & vbNewLine &
                       "Taxa Cobrança Serasa: " & Format(CDbl(TaxaConsulta), "Standard"),
                       MsgBoxStyle.Information,
                       My.Application.Info.Title)

            Else

                ' On a failed lookup the service's own message is shown with the fee, which has
                ' already been recorded in the history.
                MsgBox(ClienteDados.Mensagem & vbNewLine & vbNewLine &
                       "Taxa Cobrança Serasa: " & Format(CDbl(TaxaConsulta), "Standard"),
                       MsgBoxStyle.Exclamation,
                       My.Application.Info.Title)

            End If

            '-------------------------------------FIM Conferencia se Existe Restricao ----------------------------------------

            Cursor.Current = Cursors.Default

        Catch ex As Exception

            ' Any failure in validation, database or web calls ends up here, reported with the
            ' method name and this form's name.
            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                             Me.Name,
                             Nothing)

        End Try

    End Sub

#End Region

#Region "CONTROLE DO BTN_SERASA_CONSULTA_SIMPLES"

    ''' <summary>
    ''' Runs a simple restriction query for the CPF or CNPJ of a record that has a code and reports
    ''' whether restrictions exist. Unlike the synthesis query, it neither validates nor reformats
    ''' the number and changes no form field.
    ''' </summary>
    Private Sub btn_Serasa_Consulta_Simples_Click(ByVal sender As System.Object,
                                                  ByVal e As System.EventArgs) Handles btn_Serasa_Consulta_Simples.Click
        Try

            '----------------------------- CONSULTA SIMPLES -------------------------------------

            Dim EmailUsu As String
            Dim EmailPas As String
            Dim SaldoAtualizado As String

            ' Balance before the query, kept as text like the other balances.
            Dim ConsultaSerasa_Saldo As String
            Dim ConsultaSerasa_Retorno As Serasa_WS.SERASAConsultaSimples


            ' A numeric record code is required because it is written as CD_ENTIDADE in the
            ' history row.
            If Not IsNumeric(Me.lbl_Cod.Text) Then Exit Sub
            If Me.txt_NrCNPJ.Text = "" Then Exit Sub

            ' No wait cursor is set here; only the loading indicator marks the remote steps.
            Call Loading_Inicia()

            '-------------RECUPERA USUARIO E PASSWORD WEB SERVER (EMAIL/SENHA)------------

            frm_Principal.st_Status.Text = "Aguarde... Buscando Usuário Serasa."

            Call Application.DoEvents()

            EmailUsu = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name,
                                                  Me.Name,
                                                  "DS_EMAIL",
                                                  "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SERASA",
                                                  "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa,
                                                  "",
                                                  "",
                                                  False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Senha Serasa."

            Call Application.DoEvents()

            EmailPas = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name,
                                                  Me.Name,
                                                  "DS_EMAIL_SENHA",
                                                  "TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SERASA",
                                                  "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa,
                                                  "",
                                                  "",
                                                  False)


            '--------------------- VALIDA CONFIGURACAO EMAIL E SENHA SERASA ----------------

            If Trim(EmailUsu) = "" Or Trim(EmailPas) = "" Then

                ' Same configuration check as the synthesis query; nothing is queried while login
                ' or password is blank.
                MsgBox("Dados para Consulta Serasa não Configurados! Verifique as Configurações." & vbNewLine &
                       "[Menu / Gerenciador Empresa / Configurações Serasa].", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                Call Loading_Fim()

                Exit Sub

            End If

            Dim ClsCrypto As New Cryptografia
            Dim ConsultaSerasa As New Serasa_WS.ConsultaCPFWebService

            With ConsultaSerasa

                ' Balance reads and the simple query all go through this one service object.
                .Url = "https://www.consultacpf.com/webservices/producao/consultacpf.asmx"

                '------------------------------ BUSCA CUSTO CONSULTA SERASA -----------------------

                frm_Principal.st_Status.Text = "Aguarde... Buscando Saldo Consulta Serasa."

                Call Application.DoEvents()

                ' Balance before the query, needed to compute the fee afterwards.
                ConsultaSerasa_Saldo = .ConsultaSaldoCliente(EmailUsu,
                                                             ClsCrypto.clsCrypto(EmailPas, False)).Saldo

                '------------------------------- CONSULTA SERASA SIMPLES --------------------------------

                frm_Principal.st_Status.Text = "Aguarde... Buscando Consultando Serasa."

                Call Application.DoEvents()

                ' The number is sent exactly as typed in txt_NrCNPJ, with or without mask.
                ConsultaSerasa_Retorno = .ConsultaSimplesSERASA(EmailUsu,
                                                                ClsCrypto.clsCrypto(EmailPas, False),
                                                                Me.txt_NrCNPJ.Text)

                '------------------------------ BUSCA CUSTO CONSULTA SERASA -----------------------

                frm_Principal.st_Status.Text = "Aguarde... Buscando Saldo Consulta Serasa."

                Call Application.DoEvents()

                ' Balance after the query; the difference from ConsultaSerasa_Saldo is the fee.
                SaldoAtualizado = .ConsultaSaldoCliente(EmailUsu,
                                                        ClsCrypto.clsCrypto(EmailPas, False)).Saldo

                ' Non-numeric balances become 0 before the subtraction, as in the synthesis query.
                If Not IsNumeric(ConsultaSerasa_Saldo) Then ConsultaSerasa_Saldo = "0"

                If Not IsNumeric(SaldoAtualizado) Then SaldoAtualizado = "0"

                '----------------------------- CONFIGURA TAXA CONSULTA -----------------------------------

                Dim TaxaConsulta As String

                ' Implicit numeric subtraction, e.g. 30 before and 28.5 after gives a fee of 1.5.
                TaxaConsulta = ConsultaSerasa_Saldo - SaldoAtualizado

                '------------------------------- REGISTRO HISTORICO CONSULTAS -------------------------------

                frm_Principal.st_Status.Text = "Aguarde... Gravando Histórico Consulta Serasa."

                Call Application.DoEvents()

                ' Same history insert as the synthesis query, but linked to the record through
                ' lbl_Cod and with a fixed description; the decimal comma is again replaced by a
                ' period.
                Call CnBanco.Execute("INSERT INTO DBO.TBL_ENTIDADES_HISTORICO_CONSULTA_SERASA " &
                                     "(    CD_ENTIDADE, " &
                                     "    CD_USUARIO, " &
                                     "    DS_TIPO_CONSULTA, " &
                                     "    VL_SALDO_ANTES_CONSULTA, " &
                                     "VL_CONSULTA)" &
                                     "VALUES (" &
                                     "" & Me.lbl_Cod.Text & ", " &
                                     "" & Codigo_Usuario & ", " &
                                     "'CONSULTA SIMPLES', " &
                                     "" & Replace(CDbl(ConsultaSerasa_Saldo), ",", ".") & ", " &
                                     "" & Replace(CDbl(TaxaConsulta), ",", ".") & ")")

                '------------------------------- FIM HISTORICO DE CONSULTA -------------------------------

                Call Loading_Fim()

                ' An answer of exactly "NADA CONSTA" means no restrictions. Otherwise a positive
                ' fee is read as a completed query with restrictions. A fee of 0 or less is read
                ' as a query that was not charged and is reported as insufficient balance with the
                ' service's message.
                If ConsultaSerasa_Retorno.Mensagem = "NADA CONSTA" Then

                    MsgBox("NENHUMA RESTRIÇÃO LOCALIZADA PARA ENTIDADE ATUAL!" & vbNewLine & vbNewLine &
                           "Taxa Cobrança Serasa: " & Format(CDbl(TaxaConsulta), "Standard"),
                           MsgBoxStyle.Information,
                           My.Application.Info.Title)

                ElseIf TaxaConsulta > 0 Then

                    ' TotalOcorrencias from the service answer is shown as the restriction count.
                    MsgBox("EXISTEM RESTRIÇÕES PARA ENTIDADE ATUAL!" & vbNewLine &
                           "TOTAL DE RESTRIÇÕES: " & ConsultaSerasa_Retorno.TotalOcorrencias & vbNewLine & vbNewLine &
                           "Taxa Cobrança Serasa: " & Format(CDbl(TaxaConsulta), "Standard"),
                           MsgBoxStyle.Information,
                           My.Application.Info.Title)

                Else

                    ' Mensagem carries the service's reason for not completing the query.
                    MsgBox("SALDO INSUFICIENTE PARA CONSULTA SERASA!" & vbNewLine &
                           "Motivo: " & ConsultaSerasa_Retorno.Mensagem & vbNewLine & vbNewLine &
                           "Taxa Cobrança Serasa: " & Format(CDbl(TaxaConsulta), "Standard"),
                           MsgBoxStyle.Information,
                           My.Application.Info.Title)

                End If

            End With

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                             Me.Name,
                             Nothing)

        End Try

    End Sub

#End Region

#Region "CONTROLE DO BTN_SERASA_CONSULTA_PENDENCIAS"

    ''' <summary>
    ''' Opens the restriction-search form only when txt_Entidade is not numeric and a CPF or CNPJ
    ''' has been typed.
    ''' </summary>
    Private Sub btn_Serasa_Consulta_Pendencias_Click(ByVal sender As System.Object,
                                                     ByVal e As System.EventArgs) Handles btn_Serasa_Consulta_Pendencias.Click
        Try

            If Not IsNumeric(Me.txt_Entidade.Text) And Trim(Me.txt_NrCNPJ.Text) <> "" Then

                '--------------------------------------PESQUISA PENDENCIAS ---------------------------------------------

                frm_Nome = Me.Name

                ' frm_Nome is given this form's name before the search form is centred and shown
                ' without maximizing.
                Call Centra_Pesquisa_Sem_Maximizar(frm_Consulta_Pendencias_Serasa)

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                             Me.Name,
                             Nothing)

        End Try

    End Sub

#End Region

#End Region

#Region "*************** TXT_PR_DESCONTO_FINANCEIRO **************"

    ''' <summary>
    ''' On focus, ComFocus receives the field, its description and flag 0.
    ''' </summary>
    Private Sub txt_PrDesconto_Financeiro_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrDesconto_Financeiro.GotFocus
        Call ComFocus(Me.txt_PrDesconto_Financeiro, "Percentual Desconto Financeiro.", 0)
    End Sub

    Private Sub txt_PrDesconto_Financeiro_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrDesconto_Financeiro.KeyPress
        ' NumerosD gets both the key code and the active control's current text, so its decision
        ' can depend on what is already typed.
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrDesconto_Financeiro_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrDesconto_Financeiro.LostFocus
        Call SemFocus(Me.txt_PrDesconto_Financeiro, 1)
    End Sub

    Private Sub txt_PrDesconto_Financeiro_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PrDesconto_Financeiro.Validating
        Try

            ' Formatting is skipped while the text still equals txt_DescCampo.
            If Me.txt_PrDesconto_Financeiro.Text = txt_DescCampo Then Exit Sub

            ' Formata_Campos reformats the form's fields after a changed percentage.
            Call Formata_Campos()

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                             Me.Name,
                             Nothing)

        End Try

    End Sub

#End Region

#Region "*************** TXT_PR_COTA_CAPITAL_FUNRURAL **************"

    ''' <summary>
    ''' Same focus, key and validation handling as the financial discount percentage above.
    ''' </summary>
    Private Sub txt_PrCota_Capital_Funrural_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrCota_Capital_Funrural.GotFocus
        Call ComFocus(Me.txt_PrCota_Capital_Funrural, "Percentual Cota Capital Funrural.", 0)
    End Sub

    Private Sub txt_PrCota_Capital_Funrural_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_PrCota_Capital_Funrural.KeyPress
        e.KeyChar = Convert.ToChar(NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrCota_Capital_Funrural_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_PrCota_Capital_Funrural.LostFocus
        Call SemFocus(Me.txt_PrCota_Capital_Funrural, 1)
    End Sub

    Private Sub txt_PrCota_Capital_Funrural_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_PrCota_Capital_Funrural.Validating
        Try

            ' Skips formatting while the text equals txt_DescCampo, as in the discount field.
            If Me.txt_PrCota_Capital_Funrural.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                             Me.Name,
                             Nothing)

        End Try

    End Sub

#End Region

#Region "*************** TXT_NR_DIAS_LIBERA_VENDA **************"

    Private Sub txt_NrDiasLibera_Venda_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDiasLibera_Venda.GotFocus
        ' Whole-number field: flag 1 is passed to ComFocus here, where the percentage fields pass
        ' 0.
        Call ComFocus(Me.txt_NrDiasLibera_Venda, "Número de Dias para Liberar Crédito/Vendas para Clientes.", 1)
    End Sub

    Private Sub txt_NrDiasLibera_Venda_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDiasLibera_Venda.KeyPress
        ' Day counts accept only what Numeros lets through, with no decimal handling.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDiasLibera_Venda_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDiasLibera_Venda.LostFocus
        Call SemFocus(Me.txt_NrDiasLibera_Venda, 1)
    End Sub

#End Region

#Region "*************** TXT_NR_PERIODICIDADE_COMPRAS **************"

    Private Sub txt_NrPeriodicidade_Compras_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrPeriodicidade_Compras.GotFocus
        ' Same whole-number handling as the credit release days field.
        Call ComFocus(Me.txt_NrPeriodicidade_Compras, "Dias de Periodicidade de Compra.", 1)
    End Sub

    Private Sub txt_NrPeriodicidade_Compras_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrPeriodicidade_Compras.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrPeriodicidade_Compras_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrPeriodicidade_Compras.LostFocus
        Call SemFocus(Me.txt_NrPeriodicidade_Compras, 1)
    End Sub

#End Region

#Region "*************** TXT_NR_DIAS_VALIDADE_ORCAMENTO **************"

    Private Sub txt_NrDias_Validade_Orcamento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDias_Validade_Orcamento.GotFocus
        ' Same whole-number handling for the quote validity days.
        Call ComFocus(Me.txt_NrDias_Validade_Orcamento, "Número de Dias de Validade para Orçamentos.", 1)
    End Sub

    Private Sub txt_NrDias_Validade_Orcamento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrDias_Validade_Orcamento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDias_Validade_Orcamento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrDias_Validade_Orcamento.LostFocus
        Call SemFocus(Me.txt_NrDias_Validade_Orcamento, 1)
    End Sub

#End Region

    ''' <summary>
    ''' Opens the default mail handler with a new message to the address in txt_Email through the
    ''' mailto: protocol; a blank address does nothing.
    ''' </summary>
    Private Sub btn_Abrir_Email_Click(ByVal sender As Object, ByVal e As EventArgs)

        If Trim(Me.txt_Email.Text) <> "" Then

            Process.Start("mailto:" & Me.txt_Email.Text)

        End If

    End Sub

#Region "*************** txt_Dt_Abertura ***************"

    Private Sub txt_DtAbertura_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtAbertura.GotFocus
        ' The date field is entered as typed digits and formatted on validation.
        Call ComFocus(Me.txt_DtAbertura, "Data de Abertura.", 0)
    End Sub

    Private Sub txt_DtAbertura_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtAbertura.LostFocus
        Call SemFocus(Me.txt_DtAbertura, 1)
    End Sub

    Private Sub txt_DtAbertura_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtAbertura.KeyPress
        ' Keys pass through Numeros, the same filter as the whole-number fields; separators are
        ' added by Format_Data.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Non-empty text is checked and formatted by Format_Data, whose result is converted with
    ''' CBool. False cancels validation so focus stays on the field, while empty text is accepted
    ''' and its error indicator cleared.
    ''' </summary>
    Private Sub txt_DtAbertura_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtAbertura.Validating
        Try

            If Trim(Me.txt_DtAbertura.Text) <> "" Then

                If Not CBool(Format_Data(Me.txt_DtAbertura, Me.txt_DtAbertura.Text)) Then e.Cancel = True

            Else

                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DtAbertura, "")

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbNewLine &
                             "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name,
                             Me.Name,
                             Nothing)

        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Opens the comments detail form only for a record with a numeric code, after frm_Nome
    ''' receives this form's name.
    ''' </summary>
    Private Sub btn_Detalhamento_Comentarios_Click(ByVal sender As System.Object,
                                                   ByVal e As System.EventArgs) Handles btn_Detalhamento_Comentarios.Click
        If IsNumeric(Me.lbl_Cod.Text) Then

            frm_Nome = Me.Name

            Call Centra_Detalhamento(frm_Clientes_Comentarios, 1)

        End If

    End Sub

#Region "*************** txt_Vendedor_Indicador_Venda *************"

    ''' <summary>
    ''' Salesperson code field: described on focus with flag 0 and released with flag 1.
    ''' </summary>
    Private Sub txt_Vendedor_Indicador_Venda_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Vendedor_Indicador_Venda.GotFocus
        Call ComFocus(Me.txt_Vendedor_Indicador_Venda, "Código do Vendedor que Indicou a Venda.", 0)
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Vendedor_Indicador_Venda.LostFocus
        Call SemFocus(Me.txt_Vendedor_Indicador_Venda, 1)
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Vendedor_Indicador_Venda.KeyPress
        ' Codes are typed through the Numeros filter like the other whole-number fields.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

#End Region

End Class
