' Handles the customer form's seller, agreement, agreement company, credit limit, commission and
' e-mail fields, and the imports from the SEFAZ RS and Receita Federal lookup forms. Lookup fields
' share one pattern. KeyDown forwards the search key to the matching button, and the button sets
' the shared frm_Nome and opens a search form. Validating resolves the typed code through an ADO
' Recordset on CnBanco, then shows the description in a label or flags the box through
' frm_Principal.ErrorProvider. The two import buttons set Me.Tag and frm_Nome before opening their
' form, clear Tag afterwards, and call Localizar when Codigo_Pesquisado comes back positive.
Imports System.ComponentModel
Imports ADODB

Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The search key opens the seller search by calling the button handler directly; the
    ''' KeyEventArgs is accepted where that handler expects plain EventArgs.
    ''' </summary>
    Private Sub txt_Vendedor_Indicador_Venda_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Vendedor_Indicador_Venda.KeyDown

        Try
            ' --------------------------------------------------
            ' Se a tecla for F4, pesquisa os nomes digitados...
            ' --------------------------------------------------
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Vendedor_Indicador_Venda_Click(sender, e)
            End If

        Catch Ex As Exception
            ' Errors are reported rather than rethrown, with the handler's name appended via
            ' reflection so the message shows which event failed.
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_Indicador_Venda_Validating(sender As Object, e As CancelEventArgs) Handles txt_Vendedor_Indicador_Venda.Validating

        Try
            ' Text equal to the shared txt_DescCampo counts as unchanged, so no lookup runs and
            ' e.Cancel stays false, letting focus move on.
            If txt_Vendedor_Indicador_Venda.Text = txt_DescCampo Then Exit Sub

            ' Only numeric text is looked up; anything else, including an empty box, just clears
            ' the seller name without touching the database.
            If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
                ' DoEvents lets the status bar repaint with the wait message before the query
                ' blocks the UI thread.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                Application.DoEvents()

                Dim Sql As String

                Dim rst As New Recordset
                With rst
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount report the real row count, which the
                    ' zero test below depends on.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' The row must be a seller allowed at this branch: DS_FILIAIS_ACESSO null
                    ' means every branch, otherwise it must equal Codigo_Filial or list it between
                    ' semicolons. Wrapping both sides in ';' also bounds the first and last
                    ' entries. With '2;15;7' and branch 5 the test is ';2;15;7;' LIKE '%;5;%',
                    ' which fails, while branch 15 matches.
                    Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Vendedor_Indicador_Venda.Text & " AND X_VENDEDOR = 1 AND (DS_FILIAIS_ACESSO IS NULL OR DS_FILIAIS_ACESSO = '" & Codigo_Filial & "' OR ';' + DS_FILIAIS_ACESSO + ';' LIKE '%" & ";" & Codigo_Filial & ";" & "%')"

                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rst, Sql)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        ' Setting e.Cancel keeps focus in the box until a valid code is typed or
                        ' the text is made non-numeric.
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "Nenhum Registro com este Código.")

                        e.Cancel = True
                    Else
                        lbl_Vendedor_Indicador_Venda.Text = .Fields("DS_ENTIDADE").Value
                        ' An empty message removes any error icon left on the box by an earlier
                        ' failed lookup.
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "")
                    End If

                    .Close()
                End With

                ' liberando a memória
                rst = Nothing

            Else
                lbl_Vendedor_Indicador_Venda.Text = ""
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Bound to btn_Indicador_Venda.Click despite its name. frm_Nome gets the
    ''' '_Vendedor_Indicador_Venda' suffix here, while the agreement-company lookup opens the same
    ''' frm_PesqEntidades with its own suffix.
    ''' </summary>
    Private Sub btn_Vendedor_Indicador_Venda_Click(sender As Object, e As EventArgs) Handles btn_Indicador_Venda.Click

        Try
            frm_Nome = Me.Name & "_Vendedor_Indicador_Venda"
            frm_PesqEntidades.Text = "Pesquisa Vendedores"
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Each field below pairs ComFocus, which receives the box and its status caption, with
    ''' SemFocus when focus leaves.
    ''' </summary>
    Private Sub txt_Email_Boletos_GotFocus(sender As Object, e As EventArgs) Handles txt_Email_Boletos.GotFocus
        ComFocus(txt_Email_Boletos, "Email Envio de Boletos.", 0)
    End Sub

    Private Sub txt_Email_Boletos_LostFocus(sender As Object, e As EventArgs) Handles txt_Email_Boletos.LostFocus
        Call SemFocus(txt_Email_Boletos, 1)
    End Sub

    Private Sub txt_Email_Pedidos_GotFocus(sender As Object, e As EventArgs) Handles txt_Email_Pedidos.GotFocus
        Call ComFocus(txt_Email_Pedidos, "Email Envio de Pedidos.", 0)
    End Sub

    Private Sub txt_Email_Pedidos_LostFocus(sender As Object, e As EventArgs) Handles txt_Email_Pedidos.LostFocus
        Call SemFocus(txt_Email_Pedidos, 1)
    End Sub

    Private Sub txt_Email_Orcamentos_GotFocus(sender As Object, e As EventArgs) Handles txt_Email_Orcamentos.GotFocus
        Call ComFocus(txt_Email_Orcamentos, "Email Envio de Orçamentos.", 0)
    End Sub

    Private Sub txt_Email_Orcamentos_LostFocus(sender As Object, e As EventArgs) Handles txt_Email_Orcamentos.LostFocus
        Call SemFocus(txt_Email_Orcamentos, 1)
    End Sub

    Private Sub newCaptcha()

    End Sub

    Private Sub btn_Importar_Cadastro_Sefaz_RS_Click(sender As Object, e As EventArgs) Handles btn_Importar_Cadastro_Sefaz_RS.Click
        'https://www.sefaz.rs.gov.br/Cadastro/Servlet/hrefdscimp.htm

        Try

            ' Princípio do Tag...

            ' Entidades_Clientes			;1
            ' Entidades_Fornecedores		;2
            ' Entidades_Transportadoras		;3
            ' Entidades_Vendedores			;4

            Me.Tag = "SEFAZ_RS"
            ' Tag and frm_Nome are set before the import form opens, and Tag is emptied right
            ' after the call returns, so the marker lasts only for that import.
            frm_Nome = Me.Name

            Call Centra_Pesquisa_Sem_Maximizar(frm_Busca_Dados_SEFAZ)

            Me.Tag = ""

            ' After either import, the individual-person and spouse group boxes are left disabled
            ' whatever the outcome.
            gb_PessoaFisica.Enabled = False
            gb_Conjuge.Enabled = False

            ' --------------------------------------------------
            ' Se obteve algum registro, retorna...
            ' --------------------------------------------------
            If Codigo_Pesquisado > 0 Then
                ' Localizar runs only when Codigo_Pesquisado is above zero; zero or a negative
                ' value leaves the form as it was.
                Call Localizar()
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Importar_Cadastro_Receita_Federal_Click(sender As Object, e As EventArgs) Handles btn_Importar_Cadastro_Receita_Federal.Click
        Dim Url_Prj As String

        Try

            ' Princípio do Tag...

            ' Entidades_Clientes			        ; 1
            ' Entidades_Fornecedores		        ; 2
            ' Entidades_Transportadoras	            ; 3
            ' Entidades_Vendedores			        ; 4

            ' Site da Receita Federal - Busca Cadastro de Pessoa Jurídica
            Me.Tag = "SRF"
            frm_Nome = Me.Name

            ' The trimmed copy serves only as a blank test; the untrimmed box text is what goes to
            ' the clipboard.
            Url_Prj = Trim(txt_NrCNPJ.Text)

            ' grava no clipboard o conteúdo selecionado no form...
            If Url_Prj <> "" Then
                ' Clipboard.SetText rejects an empty string, so the copy is skipped for a blank
                ' CNPJ and the previous clipboard content stays.
                Call Clipboard.SetText(txt_NrCNPJ.Text)
            End If

            ' chama o form
            Call Centra_Pesquisa(frm_Busca_Dados_SRF, "")

            ' After the lookup form closes, txt_DescCampo takes the focused control's text, so a
            ' Validating handler here on that control sees it as unchanged and skips its lookup.
            If Not Me.ActiveControl Is Nothing Then txt_DescCampo = Me.ActiveControl.Text

            Me.Tag = ""

            gb_PessoaFisica.Enabled = False
            gb_Conjuge.Enabled = False

            ' --------------------------------------------------
            ' Se obteve algum registro, retorna...
            ' --------------------------------------------------
            If Codigo_Pesquisado > 0 Then
                Call Localizar()
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub txt_NrRegistro_Internacional_GotFocus(sender As Object, e As EventArgs) Handles txt_NrRegistro_Internacional.GotFocus
        Call ComFocus(txt_NrRegistro_Internacional, "Número Registro Internacional.", 0)
    End Sub

    Private Sub txt_NrRegistro_Internacional_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrRegistro_Internacional.KeyPress
        ' The character returned by Letras replaces the typed key, so that function decides what
        ' reaches the box.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_NrRegistro_Internacional_LostFocus(sender As Object, e As EventArgs) Handles txt_NrRegistro_Internacional.LostFocus
        Call SemFocus(txt_NrRegistro_Internacional, 1)
    End Sub

    Private Sub btn_Pessoas_Autorizadas_Crediario_Click(sender As Object, e As EventArgs) Handles btn_Pessoas_Autorizadas_Crediario.Click

        ' The detail form opens only while lbl_Cod shows a numeric code; otherwise the click does
        ' nothing and reports nothing.
        If IsNumeric(lbl_Cod.Text) Then
            frm_Nome = Me.Name
            Call Centra_Detalhamento(frm_Entidades_Pessoas_Autorizadas, 1)
        End If

    End Sub
    Private Sub txt_Convenio_GotFocus(sender As Object, e As EventArgs) Handles txt_Convenio.GotFocus
        Call ComFocus(txt_Convenio, "Código do Convênio.", 0)
    End Sub

    Private Sub txt_Convenio_LostFocus(sender As Object, e As EventArgs) Handles txt_Convenio.LostFocus
        Call SemFocus(txt_Convenio, 1)
    End Sub

    Private Sub txt_Convenio_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Convenio.KeyDown
        Try
            ' --------------------------------------------------
            ' Se a tecla for F4, pesquisa os nomes digitados...
            ' --------------------------------------------------
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Convenio_Click(sender, e)
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' The key goes to Funcoes.Numeros as a character code, and the code it returns becomes the
    ''' typed character; the same filter guards the credit date box.
    ''' </summary>
    Private Sub txt_Convenio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Convenio.KeyPress
        ' --------------------------------------------------------------
        ' permitindo apenas números
        ' --------------------------------------------------------------
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Convenio_Validating(sender As Object, e As CancelEventArgs) Handles txt_Convenio.Validating

        Try
            If txt_Convenio.Text = txt_DescCampo Then Exit Sub

            ' Same lookup as the seller field, against TBL_CONVENIOS with no branch filter; here
            ' the non-numeric path also clears the error icon along with the label.
            If IsNumeric(txt_Convenio.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Moeda."
                System.Windows.Forms.Application.DoEvents()

                Dim rst As New Recordset
                With rst
                    Dim Sql As String

                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Sql = "SELECT DS_CONVENIO FROM DBO.TBL_CONVENIOS WHERE CD_CONVENIO = " & txt_Convenio.Text
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rst, Sql)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Convenio, "Nenhuma Registro com este Código.")
                        ' Cancelling keeps focus in the agreement box until a code that exists is
                        ' typed or the box is emptied.
                        e.Cancel = True
                    Else
                        lbl_Convenio.Text = .Fields("DS_CONVENIO").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Convenio, "")
                    End If

                    .Close()
                End With

                ' liberando a memória
                rst = Nothing

            Else
                lbl_Convenio.Text = ""

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Convenio, "")
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub btn_Convenio_Click(sender As Object, e As EventArgs) Handles btn_Convenio.Click

        Try
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqConvenios, "frm_Convenios")

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_VlLimite_Credito_GotFocus(sender As Object, e As EventArgs) Handles txt_VlLimite_Credito.GotFocus
        Call ComFocus(txt_VlLimite_Credito, "Valor do Limite de Crédito.", 0)
    End Sub

    ''' <summary>
    ''' NumerosD also receives the text already in the focused box, so whether a key is accepted can
    ''' depend on what has been typed so far.
    ''' </summary>
    Private Sub txt_VlLimite_Credito_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_VlLimite_Credito.KeyPress
        ' --------------------------------------------------------------
        ' permitindo apenas números
        ' --------------------------------------------------------------
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_VlLimite_Credito_LostFocus(sender As Object, e As EventArgs) Handles txt_VlLimite_Credito.LostFocus
        Call SemFocus(txt_VlLimite_Credito, 1)
    End Sub

    Private Sub txt_VlLimite_Credito_Validating(sender As Object, e As CancelEventArgs) Handles txt_VlLimite_Credito.Validating
        Try
            ' Unchanged text skips the work; otherwise Formata_Campos runs, and this handler never
            ' cancels validation, so focus always moves on.
            If txt_VlLimite_Credito.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub


    Private Sub txt_DtLimite_Credito_GotFocus(sender As Object, e As EventArgs) Handles txt_DtLimite_Credito.GotFocus
        Call ComFocus(txt_DtLimite_Credito, "Data Limite de Crédito.", 0)
    End Sub

    Private Sub txt_DtLimite_Credito_LostFocus(sender As Object, e As EventArgs) Handles txt_DtLimite_Credito.LostFocus
        Call SemFocus(txt_DtLimite_Credito, 1)
    End Sub

    Private Sub txt_DtLimite_Credito_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtLimite_Credito.KeyPress
        ' --------------------------------------------------------------
        ' permitindo apenas números
        ' --------------------------------------------------------------
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtLimite_Credito_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtLimite_Credito.Validating

        Try
            If Trim(txt_DtLimite_Credito.Text) <> "" Then
                ' A non-blank date goes to Format_Data with its box, and a result that converts to
                ' False cancels validation. A blank date is allowed and only clears the error
                ' icon.
                If Not CBool(Format_Data(txt_DtLimite_Credito, txt_DtLimite_Credito.Text)) Then e.Cancel = True
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtLimite_Credito, "")
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub txt_Empresa_Convenio_GotFocus(sender As Object, e As EventArgs) Handles txt_Empresa_Convenio.GotFocus
        Call ComFocus(txt_Empresa_Convenio, "Código do Fornecedor.", 1)
    End Sub

    Private Sub txt_Empresa_Convenio_LostFocus(sender As Object, e As EventArgs) Handles txt_Empresa_Convenio.LostFocus
        Call SemFocus(txt_Empresa_Convenio, 1)
    End Sub

    Private Sub txt_Empresa_Convenio_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Empresa_Convenio.KeyPress
        ' This box is filtered by Letras rather than Funcoes.Numeros, and its Validating handler
        ' treats non-numeric text as a search term.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Empresa_Convenio_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Empresa_Convenio.KeyDown
        Try
            ' --------------------------------------------------
            ' Se a tecla for F4, pesquisa os nomes digitados...
            ' --------------------------------------------------
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Empresa_Convenio_Click(sender, e)
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    Private Sub txt_Empresa_Convenio_Validating(sender As Object, e As CancelEventArgs) Handles txt_Empresa_Convenio.Validating

        Try
            If txt_Empresa_Convenio.Text = txt_DescCampo Then Exit Sub

            ' Numeric text is matched either as an entity code or against NR_CPFCNPJ cleaned by
            ' DBO.LIMPAR_CNPJ_ALFANUMERICO, restricted to rows with X_CLIENTE = 1.
            If IsNumeric(txt_Empresa_Convenio.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Empresa Convênio."
                System.Windows.Forms.Application.DoEvents()

                Dim rst As New Recordset
                With rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Dim Sql As String
                    ' The same text is used unquoted as a code and quoted as a CNPJ. Typing 42
                    ' matches entity 42, or any customer whose cleaned CNPJ is exactly '42'.
                    Sql = "SELECT CD_ENTIDADE, DS_ENTIDADE " &
                                        " FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Empresa_Convenio.Text & " OR DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & txt_Empresa_Convenio.Text & "') AND (X_CLIENTE = 1)"
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, rst, Sql)
                    Sql = String.Empty

                    ' No match keeps focus in the box. When several rows match, such as one by
                    ' code and another by CNPJ, the first row returned is used.
                    If .RecordCount = 0 Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa_Convenio, "Nenhum Fornecedor com este Código")
                        e.Cancel = True
                    Else
                        ' Writing CD_ENTIDADE back means the box ends up holding the entity code
                        ' even when a CNPJ was typed.
                        txt_Empresa_Convenio.Text = .Fields("CD_ENTIDADE").Value
                        lbl_Empresa_Convenio.Text = .Fields("DS_ENTIDADE").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa_Convenio, "")
                    End If

                    .Close()
                End With

                ' liberando a memória
                rst = Nothing

            Else

                ' Non-empty, non-numeric text opens the customer search with the same frm_Nome as
                ' the button. If the box is still not numeric once that call returns, text, label
                ' and error are cleared instead of cancelling.
                If txt_Empresa_Convenio.Text <> "" Then
                    frm_Nome = Me.Name & "_Empresa_Convenio"
                    Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")
                    If Not IsNumeric(txt_Empresa_Convenio.Text) Then
                        txt_Empresa_Convenio.Text = ""
                        lbl_Empresa_Convenio.Text = ""
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa_Convenio, "")
                    End If
                Else
                    ' An empty box is accepted: the company name and any error icon are cleared.
                    lbl_Empresa_Convenio.Text = ""

                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa_Convenio, "")
                End If
            End If

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

    ''' <summary>
    ''' Uses the same '_Empresa_Convenio' suffix and search form as the fallback in Validating, so
    ''' both paths start the search identically.
    ''' </summary>
    Private Sub btn_Empresa_Convenio_Click(sender As Object, e As EventArgs) Handles btn_Empresa_Convenio.Click

        Try
            frm_Nome = Me.Name & "_Empresa_Convenio"
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_PrComissaoVendedor_GotFocus(sender As Object, e As EventArgs) Handles txt_PrComissaoVendedor.GotFocus
        Call ComFocus(txt_PrComissaoVendedor, "Percentual Comissão Vendedor.", 0)
    End Sub

    Private Sub txt_PrComissaoVendedor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_PrComissaoVendedor.KeyPress
        ' --------------------------------------------------------------
        ' permitindo apenas números
        ' --------------------------------------------------------------
        e.KeyChar = Convert.ToChar(Funcoes.NumerosD(Convert.ToInt32(e.KeyChar), Me.ActiveControl.Text))
    End Sub

    Private Sub txt_PrComissaoVendedor_LostFocus(sender As Object, e As EventArgs) Handles txt_PrComissaoVendedor.LostFocus
        Call SemFocus(txt_PrComissaoVendedor, 1)
    End Sub

    Private Sub txt_PrComissaoVendedor_Validating(sender As Object, e As CancelEventArgs) Handles txt_PrComissaoVendedor.Validating
        Try
            ' Same rule as the credit limit: unchanged text skips Formata_Campos, and validation
            ' is never cancelled here.
            If txt_PrComissaoVendedor.Text = txt_DescCampo Then Exit Sub

            Call Formata_Campos()

        Catch Ex As Exception
            Call Trata_Erros(Ex.Message & vbCrLf &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub


End Class
