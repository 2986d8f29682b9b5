' Loads one client record by code into the form, starts a blank record, fills the address from a
' postal-code web lookup, strips separators from the street number and handles closing. Localizar
' reads the shared Codigo_Pesquisado, opens the shared TbClientes recordset on it and then resets
' the code to zero, so each code is used for one search; a second recordset fetches the seller's
' name. Novo and the FormClosing handler can offer to save through Gravar(0) when btn_Editar is
' disabled, and then check the form's error provider to decide whether to stop. CEP_WebService
' calls ConexaoInternet as a reachability probe, then reads the XML reply into a DataSet and
' matches the city in the database. FormClosed closes TbClientes and TbPermissoes if they are open
' and releases both.
Imports ADODB
Imports System.Net

Partial Public Class frm_Clientes_Simplificado
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each column is copied only when it passes IsNumeric or IsDate, or is not DBNull, so a null
    ''' column leaves the control's text as it stood after Type_Cast(Me).
    ''' </summary>
    Private Sub Localizar()

        Try

            ' Zero means no code was chosen. Exit Try still runs the Finally block, so Loading_Fim
            ' is called here even though Loading_Inicia never ran.
            If Codigo_Pesquisado = 0 Then

                Exit Try

            Else

                Call Type_Cast(Me)

                ' The status text is set before DoEvents so the label repaints before the query
                ' blocks the UI thread.
                frm_Principal.st_Status.Text = "Aguarde... Buscando Registro."
                'Roda Windows
                Application.DoEvents()
                'Mostra Circulo de Siglas
                Call Loading_Inicia()
                '
                With TbClientes

                    ' State 1 is ADO's open state. The shared recordset is closed before it is
                    ' reopened, because calling Open on an open recordset raises an error.
                    If .State = 1 Then .Close()

                    ' The Open call below passes no connection, so it uses the recordset's
                    ' existing ActiveConnection, with cursor type 2 and lock type 2 in ADO's
                    ' numbering.
                    Dim Sql As String
                    '=============================================================================== BUSCA REGISTRO POR CÓDIGO
                    Sql = "SELECT * FROM DBO.SEL_CLIENTES WHERE (CD_ENTIDADE = " & Codigo_Pesquisado & ")"
                    'Apenas Codigo Pesquisado ====================================================================================
                    .Open(Sql, , 2, 2)

                    ' The code is cleared as soon as the query is issued, so the next call loads
                    ' nothing unless a new code is set, even if filling the controls fails later.
                    Codigo_Pesquisado = 0

                    Sql = String.Empty

                    ' When no row matches, only Controla_Botoes(4) runs. X_Localizou keeps its
                    ' previous value, and the status stays at "Buscando Registro." because Exit
                    ' Try skips the "Pronto." line.
                    If .RecordCount <= 0 Then

                        Call Controla_Botoes(4)

                        Exit Try

                    Else

                        ' This method sets X_Localizou only on a hit and never sets it back to
                        ' False.
                        X_Localizou = True

                        '=================================================== TXT
                        If IsNumeric(.Fields("CD_ENTIDADE").Value) Then txt_Codigo.Text = .Fields("CD_ENTIDADE").Value
                        ' The same code is also shown in lbl_Cod, next to txt_Codigo.
                        If IsNumeric(.Fields("CD_ENTIDADE").Value) Then lbl_Cod.Text = .Fields("CD_ENTIDADE").Value
                        If IsNumeric(.Fields("CD_CIDADE").Value) Then txt_Cidade.Text = .Fields("CD_CIDADE").Value
                        If IsNumeric(.Fields("NR_NUMERO").Value) Then txt_Numero.Text = .Fields("NR_NUMERO").Value
                        If IsNumeric(.Fields("CD_VENDEDOR").Value) Then txt_Vendedor.Text = .Fields("CD_VENDEDOR").Value
                        If IsNumeric(.Fields("CD_CLASSIFICACAO").Value) Then txt_Classificacao.Text = .Fields("CD_CLASSIFICACAO").Value
                        If IsNumeric(.Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value) Then txt_NrDias_Validade_Orcamento.Text = .Fields("NR_DIAS_VALIDADE_ORCAMENTO").Value
                        '=================================================== LBL
                        If IsDate(.Fields("DT_CADASTRO").Value) Then lbl_DtCadastro.Text = .Fields("DT_CADASTRO").Value
                        ' The dates reach the labels through implicit Date-to-String conversion,
                        ' so their format follows that conversion rather than a fixed pattern.
                        If IsDate(.Fields("DT_ATUALIZACAO").Value) Then lbl_DtAtualizacao.Text = .Fields("DT_ATUALIZACAO").Value
                        '=================================================== MLTXT
                        If Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then txt_Entidade.Text = .Fields("DS_ENTIDADE").Value
                        If Not IsDBNull(.Fields("NR_IE").Value) Then txt_IE.Text = .Fields("NR_IE").Value
                        If Not IsDBNull(.Fields("NR_CPFCNPJ").Value) Then txt_NrCNPJ.Text = .Fields("NR_CPFCNPJ").Value

                        If Not IsDBNull(.Fields("DS_FANTASIA").Value) Then txt_Fantasia.Text = .Fields("DS_FANTASIA").Value
                        If Not IsDBNull(.Fields("NR_CEP").Value) Then txt_CEP.Text = .Fields("NR_CEP").Value
                        If Not IsDBNull(.Fields("DS_ENDERECO").Value) Then txt_Endereco.Text = .Fields("DS_ENDERECO").Value
                        If Not IsDBNull(.Fields("DS_BAIRRO").Value) Then txt_Bairro.Text = .Fields("DS_BAIRRO").Value
                        If Not IsDBNull(.Fields("NR_DDD").Value) Then txt_DDD.Text = .Fields("NR_DDD").Value
                        If Not IsDBNull(.Fields("NR_DDD_CELULAR").Value) Then txt_DDD_Celular.Text = .Fields("NR_DDD_CELULAR").Value
                        If Not IsDBNull(.Fields("NR_TELEFONE").Value) Then txt_Telefone.Text = .Fields("NR_TELEFONE").Value
                        If Not IsDBNull(.Fields("NR_CELULAR").Value) Then txt_Celular.Text = .Fields("NR_CELULAR").Value
                        If Not IsDBNull(.Fields("DS_EMAIL").Value) Then txt_Email.Text = .Fields("DS_EMAIL").Value
                        If Not IsDBNull(.Fields("DS_CONTATO").Value) Then txt_Contato.Text = .Fields("DS_CONTATO").Value
                        If Not IsDBNull(.Fields("DS_OBS").Value) Then txt_OBS.Text = .Fields("DS_OBS").Value
                        If IsDate(.Fields("DT_ANIVERSARIO").Value) Then txt_DtAniversario.Text = .Fields("DT_ANIVERSARIO").Value
                        If Not IsDBNull(.Fields("DS_COMPLEMENTO").Value) Then txt_Complemento.Text = .Fields("DS_COMPLEMENTO").Value

                        ' This value is copied with no null test. CEP_WebService also sets it from
                        ' the city table, so whichever of the two runs last decides it.
                        X_ESTRANGEIRA = .Fields("X_ESTRANGEIRA").Value

                        ' The seller is looked up only when txt_Vendedor parses as a number; that
                        ' text is then put into the SQL as it stands.
                        If IsNumeric(txt_Vendedor.Text) Then

                            frm_Principal.st_Status.Text = "Aguarde... Buscando Vendedor."
                            'Roda Windows
                            Application.DoEvents()

                            'Vendedor
                            Dim TbVendedor As New Recordset

                            With TbVendedor

                                .ActiveConnection = CnBanco
                                ' CursorLocation 3 is ADO's client-side cursor, so the whole
                                ' result is fetched before Abrir_RecordSet returns.
                                .CursorLocation = 3

                                Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Vendedor.Text & ")"
                                'Mostra RecordSet
                                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbVendedor, Sql)

                                Sql = String.Empty

                                ' The EOF test covers a seller code with no row. In that case, or
                                ' when the name is null, lbl_Vendedor keeps its previous text.
                                If Not .EOF AndAlso Not IsDBNull(.Fields("DS_ENTIDADE").Value) Then lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value

                                .Close()

                            End With
                            ' The recordset is already closed above; this only drops the method's
                            ' reference to it.
                            TbVendedor = Nothing

                        End If

                        ' The labels below come from columns of the same client row, not from
                        ' separate queries. The city label is built as DS_CIDADE, a slash, then
                        ' DS_UF, and Ds_UF is the same variable CEP_WebService sets.
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Relacionamentos."
                        'Roda Windows
                        Application.DoEvents()

                        'Usuario
                        If Not IsDBNull(.Fields("DS_LOGIN").Value) Then lbl_Usuario.Text = .Fields("DS_LOGIN").Value
                        'UsuarioAT
                        If Not IsDBNull(.Fields("DS_LOGINAT").Value) Then lbl_UsuarioAt.Text = .Fields("DS_LOGINAT").Value
                        'Cidade/Uf
                        If Not IsDBNull(.Fields("DS_CIDADE").Value) Then lbl_Cidade.Text = .Fields("DS_CIDADE").Value & "/" & .Fields("DS_UF").Value
                        'UF
                        If Not IsDBNull(.Fields("DS_UF").Value) Then Ds_UF = .Fields("DS_UF").Value
                        'Grupo
                        If Not IsDBNull(.Fields("DS_CLASSIFICACAO").Value) Then lbl_Classificacao.Text = .Fields("DS_CLASSIFICACAO").Value

                    End If

                End With

                ' Saves the focused control's text as it stands after loading; this is skipped
                ' when no control has focus.
                If Me.ActiveControl IsNot Nothing Then

                    txt_DescCampo = Me.ActiveControl.Text

                End If

                'Mostra Botoes
                Call Controla_Botoes(4)

                ' Reached only after a successful search; both early exits bypass it.
                frm_Principal.st_Status.Text = "Pronto."

            End If 'Codigo_Pesquisado = 0

        Catch ex As Exception

            ' The method name is added to the message so Trata_Erros receives both in one string.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

        Finally

            ' Runs on every path through the Try, including both Exit Try jumps.
            Call Loading_Fim()

        End Try

    End Sub 'Localizar

    ''' <summary>
    ''' With Comando 0 the method does nothing when btn_Novo is disabled, and offers to save when
    ''' btn_Editar is disabled. Comando 2 closes TbClientes. Any other value goes straight to
    ''' Type_Cast and Controla_Botoes(1).
    ''' </summary>
    Private Sub Novo(ByVal Comando As Byte)

        Try
            frm_Principal.st_Status.Text = "Aguarde... Adicionando Novo Registro."
            'Roda Windows
            Application.DoEvents()

            'Comando Não Recebido de Botoes
            If Comando = 0 Then

                If btn_Novo.Enabled = False Then

                    ' Leaving here skips the "Pronto." line, so the status keeps "Adicionando Novo
                    ' Registro."
                    Exit Try

                Else

                    'Btn_Editar Habilitado
                    If btn_Editar.Enabled = False Then

                        ' Answering No skips Gravar and goes on to Type_Cast(Me) and
                        ' Controla_Botoes(1), just as a Yes whose save leaves no error does.
                        Select Case MsgBox("Salvar Registro?", MsgBoxStyle.Question + vbYesNo, My.Application.Info.Title)

                            Case MsgBoxResult.Yes

                                Call Gravar(0)

                                ' A save stopped by a field in error keeps the typed record on
                                ' screen.
                                If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then Exit Try

                        End Select 'MsgBox

                    End If 'btn_Editar.Enabled

                End If 'btn_Novo.Enabled

            ElseIf Comando = 2 Then

                With TbClientes

                    ' Once the shared recordset is closed here, a later Localizar or FormClosed
                    ' finds State not equal to 1 and skips its own Close.
                    If .State = 1 Then .Close()

                End With

            End If 'Comando

            Call Type_Cast(Me)

            'Mostra Botoes
            Call Controla_Botoes(1)

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub 'Novo

    ''' <summary>
    ''' The request uses the CEP value with hyphens removed, while the formatting below works on
    ''' txt_CEP.Text. Address fields come from the first row of the reply's first table, trimmed,
    ''' uppercased and passed through TirarAcento.
    ''' </summary>
    Sub CEP_WebService()

        Try
            Dim ds As New DataSet

            ' The same URL is requested twice: once by this probe, then by ReadXml. When the probe
            ' fails the user has already seen a message box, and the CEP is reformatted and its
            ' error indicator cleared before leaving.
            If Not ConexaoInternet("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP.Replace("-", "").Trim & "&formato=xml") Then

                txt_CEP.Text = Replace(txt_CEP.Text, "-", "")
                ' Tracing "12345678": Mid(1,5) gives "12345" and Mid(6,8) gives "678", so the
                ' result is "12345-678". The length 8 only caps the tail, so "123456789" becomes
                ' "12345-6789".
                txt_CEP.Text = Mid(txt_CEP.Text, 1, 5) & "-" & Mid(txt_CEP.Text, 6, 8)

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "")

                Exit Sub

            End If

            ' The DataSet infers its tables from the XML. If CIDADE, UF, BAIRRO, TIPO_LOGRADOURO
            ' or LOGRADOURO is missing, indexing the row throws and control goes to the Catch.
            ds.ReadXml("http://cep.republicavirtual.com.br/web_cep.php?cep=" & CEP.Replace("-", "").Trim & "&formato=xml")

            ' An empty reply table changes no field and sets no error indicator.
            If ds.Tables(0).Rows.Count > 0 Then

                lbl_Cidade.Text = TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper) & "/" & ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper
                Ds_UF = ds.Tables(0).Rows(0)("UF").ToString.Trim.ToUpper

                txt_Bairro.Text = TirarAcento(ds.Tables(0).Rows(0)("BAIRRO").ToString.Trim.ToUpper)
                txt_Endereco.Text = TirarAcento(ds.Tables(0).Rows(0)("TIPO_LOGRADOURO").ToString.Trim.ToUpper) & " " & TirarAcento(ds.Tables(0).Rows(0)("LOGRADOURO").ToString.Trim.ToUpper)

                txt_CEP.Text = Replace(txt_CEP.Text, "-", "")
                txt_CEP.Text = Mid(txt_CEP.Text, 1, 5) & "-" & Mid(txt_CEP.Text, 6, 8)

                Dim TbCidade As New Recordset
                Dim Sql As String
                With TbCidade

                    .ActiveConnection = CnBanco
                    .CursorLocation = 3

                    ' The city name is cleaned the same way as the label text, so the two match.
                    ' Single quotes in the city and UF are doubled so they stay inside the SQL
                    ' string literals.
                    Sql = "SELECT CD_CIDADE, DS_CIDADE, X_ESTRANGEIRA FROM DBO.SEL_ENDERECO_CIDADES WHERE DS_CIDADE = '" & Replace(TirarAcento(ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper), "'", "''") & "' AND DS_UF = '" & Replace(Ds_UF, "'", "''") & "'"
                    'Mostra RecordSet
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, TbCidade, Sql)

                    Sql = String.Empty

                    ' The client-side cursor makes RecordCount usable here. When several cities
                    ' match, only the first row is read.
                    If .RecordCount = 0 Then

                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Nenhuma Cidade Localizado no Banco de Dados com o CEP Informado.")

                    Else

                        ' txt_Cidade receives the city code; the name went to lbl_Cidade above.
                        txt_Cidade.Text = .Fields("CD_CIDADE").Value

                        X_ESTRANGEIRA = .Fields("X_ESTRANGEIRA").Value

                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "")

                    End If
                    .Close()

                End With 'TbCidade
                TbCidade = Nothing

                ' An empty CIDADE in the reply flags the CEP as not found. Otherwise both
                ' indicators are cleared, including any message set on txt_Cidade just above.
                If ds.Tables(0).Rows(0)("CIDADE").ToString.Trim.ToUpper = "" Then

                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "CEP Nr. " & txt_CEP.Text & " não Localizado.")

                Else

                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "")
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "")

                End If

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub 'CEP_WebService

    ''' <summary>
    ''' Returns True only when GetResponse completes. Any exception inside the Try, such as a
    ''' name-resolution failure, a timeout or an HTTP error status raised as WebException, shows a
    ''' message and returns False. The Uri constructor runs before the Try, so a malformed url
    ''' throws to the caller.
    ''' </summary>
    Public Function ConexaoInternet(ByVal url As String) As Boolean

        Dim request As WebRequest = WebRequest.Create(New Uri(url))
        Try
            ' Only reachability matters, so the response is closed at once without reading its
            ' body.
            request.GetResponse.Close()
            request = Nothing

            Return True

        Catch
            MsgBox("Não  Foi Possivel Acessar a Internet. Informe Manualmente os Dados do Endereço.", MsgBoxStyle.Critical, My.Application.Info.Title)
            request = Nothing

            Return False

        End Try

    End Function 'ConexaoInternet

    Private Sub Formata_Campos()

        Try
            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            'Roda Windows
            Application.DoEvents()

            ' Tracing "1.234,5": both commas and dots are removed, giving "12345". Other
            ' characters are left as they are.
            txt_Numero.Text = Replace(txt_Numero.Text, ",", "")
            txt_Numero.Text = Replace(txt_Numero.Text, ".", "")

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub 'Formata_Campos

    Private Sub frm_Clientes_Simplificado_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Try

            With TbClientes

                ' The State check avoids closing a recordset that Novo(2) or an earlier search
                ' already closed.
                If .State = 1 Then .Close()

            End With 'TbClientes
            TbClientes = Nothing


            With TbPermissoes

                If .State = 1 Then .Close()

            End With 'TbPermissoes
            TbPermissoes = Nothing

            Call Libera_Form(Me)

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub 'frm_Clientes_Simplificado_FormClosed

    Private Sub frm_Clientes_Simplificado_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        Try

            ' The prompt and the error check run only when TbPermissoes allows X_Alterar;
            ' otherwise the close goes ahead with no question.
            If TbPermissoes.Fields("X_Alterar").Value = True Then

                'Btn_Editar Habilitado
                If btn_Editar.Enabled = False Then

                    ' Cancel keeps the form open. Yes calls Gravar(0). No clears the error
                    ' provider and disposes the form only when the MDI parent is closing.
                    Select Case MsgBox(Me.Text & " não salvo." & Chr(13) & "Salvar Registro?",
                                   MsgBoxStyle.Question + vbYesNoCancel + MsgBoxStyle.DefaultButton3, My.Application.Info.Title)

                        Case MsgBoxResult.Cancel

                            e.Cancel = True

                            ' Exit Sub skips the error check below, so e.Cancel stays True.
                            Exit Sub

                        Case MsgBoxResult.Yes

                            Call Gravar(0)

                        Case MsgBoxResult.No
                            'Mensagem "Não" foi clicado

                            'Define Objeto ErroProvider
                            Call frm_Principal.ErrorProvider.Clear()

                            If e.CloseReason = CloseReason.MdiFormClosing Then

                                ' This is reached only when the close comes from the MDI parent,
                                ' not when the user closes this form alone.
                                Me.Dispose()

                            End If

                    End Select 'MsgBox

                End If 'btn_Editar.Enabled

                'Verificando se Existe Erro
                e.Cancel = Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider)

            End If 'TbPermissoes.Fields("X_Alterar").Value = True

        Catch ex As Exception

            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub 'frm_Clientes_Simplificado_FormClosing


End Class 'frm_Clientes_Simplificado
