' Event handlers for the billing-address block and the type, classification, group and freight
' fields of the client form, all built on one pattern. GotFocus passes a hint text to
' Procedures.ComFocus and LostFocus calls Procedures.SemFocus. KeyPress swaps each typed character
' for what Funcoes.Numeros or Funcoes.Letras returns. On Validating, a code field looks its code
' up through ADODB on ConexaoBd.CnBanco and either fills a description label or flags the box and
' cancels. Search buttons, also reached by the Variaveis.Cd_Campo_Pesq key, write a suffixed form
' name into the shared Variaveis.frm_Nome before opening a search form.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports prj_PDV.nMivorio.TabOrder
Imports Mivorio.Empresarial.Bibliotecas
Imports VB = Microsoft.VisualBasic
Imports System.Security.Permissions
Imports System.Windows.Forms

Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form


    Private Sub txt_CEP_Cobranca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_CEP_Cobranca.KeyPress
        ' The character is turned into its code, given to Funcoes.Numeros, and the returned code
        ' is turned back into the key actually entered. Typing "7" sends 55, and whatever code
        ' comes back replaces the keystroke.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_CEP_Cobranca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CEP_Cobranca.LostFocus
        ' LostFocus hands the box and 1 to Procedures.SemFocus, the counterpart of the ComFocus
        ' call made on entry; every box in this file uses 1 here.
        Call Procedures.SemFocus(txt_CEP_Cobranca, 1)
    End Sub

    Private Sub txt_CEP_Cobranca_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_CEP_Cobranca.Validating
        Try

            ' When the text equals Variaveis.txt_DescCampo, the handler returns at once, so
            ' neither the CEP lookup nor the error marker runs for that text.
            If txt_CEP_Cobranca.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            ' Hyphens are removed before counting characters, so "12345-678" and "12345678" both
            ' give 8 and pass, while "1234-567" gives 7 and gets the error; only the length is
            ' tested here.
            If VB.Len(VB.Replace(txt_CEP_Cobranca.Text, "-", "")) = 8 Then
                ' Stores the CEP in CEP_Cobranca exactly as typed, hyphen included, and does so
                ' before the lookup runs.
                CEP_Cobranca = txt_CEP_Cobranca.Text
                ' Funcoes.Get_CEP receives the billing CEP box together with the billing city box,
                ' city label, district box, street box and Ds_UF_Cobranca, plus two False flags.
                Funcoes.Get_CEP(txt_CEP_Cobranca, txt_Cidade_Cobranca, lbl_Cidade_Cobranca, txt_Bairro_Cobranca, txt_Endereco_Cobranca, Ds_UF_Cobranca, False, False)
            Else
                ' Only the error marker is set; e.Cancel stays False, so focus may still leave the
                ' box with a wrong-length CEP.
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Cobranca, "Número do CEP Informado é Inválido.")
            End If

        Catch Exc As Exception
            ' Any exception goes to Procedures.Trata_Erros with its message, the current method
            ' name and the form name, and is not rethrown. Every handler in this file that has a
            ' Try uses the same reporting pattern.
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Cidade_Cobranca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cidade_Cobranca.GotFocus
        ' Hint text plus a flag: the lookup code boxes (billing city, type, classification, group,
        ' freight) pass 1, and the other boxes in this file pass 0.
        Call Procedures.ComFocus(txt_Cidade_Cobranca, "Código da Cidade do Cliente para Cobrança.", 1)
    End Sub

    Private Sub txt_Cidade_Cobranca_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Cidade_Cobranca.KeyDown
        Try
            ' Pressing the key held in Variaveis.Cd_Campo_Pesq calls the search button's Click
            ' handler directly, passing the KeyEventArgs as its EventArgs, so key and button open
            ' the same search.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Cidade_Cobranca_Click(sender, e)
            End If
        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Cidade_Cobranca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Cidade_Cobranca.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Cidade_Cobranca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Cidade_Cobranca.LostFocus
        Call Procedures.SemFocus(txt_Cidade_Cobranca, 1)
    End Sub

    Private Sub txt_Cidade_Cobranca_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Cidade_Cobranca.Validating
        Try
            If txt_Cidade_Cobranca.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            ' Only numeric text runs the query. For example, "3550308" is looked up, while "" or
            ' "abc" takes the Else branch, which clears the label and markers instead of blocking.
            If IsNumeric(txt_Cidade_Cobranca.Text) = True Then

                ' The status text is set first, and Application.DoEvents lets the status bar
                ' repaint before the database call blocks the UI thread.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Cidade Cobrança."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim Sql As String

                With Rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor makes ADO report the real RecordCount; the zero test
                    ' below relies on that instead of the -1 a forward-only server cursor can
                    ' return.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    ' The code typed in the box is appended straight into the WHERE clause; this
                    ' point is reached only after the IsNumeric test.
                    Sql = "SELECT CD_CIDADE, DS_CIDADE, DS_UF " _
                        & "FROM DBO.TBL_ENDERECO_CIDADES " _
                        & "WHERE CD_CIDADE = " & (txt_Cidade_Cobranca.Text)

                    ' Opening is delegated to Procedures.Abrir_RecordSet, which receives the
                    ' method and form names along with the recordset and the query text.
                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, Sql)
                    Sql = String.Empty

                    ' No matching city gives an error marker and e.Cancel = True, which keeps
                    ' focus in the box until a valid code or non-numeric text is entered.
                    If .RecordCount = 0 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Cobranca, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        ' The label joins city and state, so DS_CIDADE "Santos" and DS_UF "SP"
                        ' show as "Santos/SP".
                        lbl_Cidade_Cobranca.Text = .Fields("DS_CIDADE").Value & "/" & .Fields("DS_UF").Value
                        ' A found city sends an empty message for both the city box and the CEP
                        ' box, so a CEP marker from earlier is cleared along with the city one.
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Cobranca, "")
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Cobranca, "")
                    End If

                    .Close()

                End With

                Rst = Nothing

            Else
                ' Non-numeric text, including an emptied box, clears the label and both markers
                ' without cancelling, so leaving the city blank is accepted.
                lbl_Cidade_Cobranca.Text = ""
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade_Cobranca, "")
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_CEP_Cobranca, "")
            End If

        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Cidade_Cobranca_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cidade_Cobranca.Click
        Try
            ' Variaveis.frm_Nome is written before the search form opens; when this form is named
            ' frm_Clientes the value is "frm_Clientes_Cobranca". The suffix is all that differs
            ' between the billing-city, type, classification and group searches, which share this
            ' variable.
            Variaveis.frm_Nome = Me.Name & "_Cobranca"
            Call Procedures.Centra_Pesquisa(frm_PesqCidade, "frm_Cidade")
        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Endereco_Cobranca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Endereco_Cobranca.GotFocus
        Call Procedures.ComFocus(txt_Endereco_Cobranca, "Endereço para Cobrança do Cliente.", 0)
    End Sub

    Private Sub txt_Endereco_Cobranca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Endereco_Cobranca.KeyPress
        ' Unlike Numeros, Funcoes.Letras takes and returns the character itself, with no code
        ' conversion.
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

    Private Sub txt_Endereco_Cobranca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Endereco_Cobranca.LostFocus
        ' The text boxes from here to the best-day and sequence fields follow the same ComFocus,
        ' KeyPress filter and SemFocus trio, with no Validating handler.
        Call Procedures.SemFocus(txt_Endereco_Cobranca, 1)
    End Sub

    Private Sub txt_Numero_Cobranca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Numero_Cobranca.GotFocus
        Call Procedures.ComFocus(txt_Numero_Cobranca, "Número do Endereço para Cobrança do Cliente.", 0)
    End Sub

    Private Sub txt_Numero_Cobranca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Numero_Cobranca.KeyPress
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

    Private Sub txt_Numero_Cobranca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Numero_Cobranca.LostFocus
        Call Procedures.SemFocus(txt_Numero_Cobranca, 1)
    End Sub

    Private Sub txt_CxPostal_Cobranca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CxPostal_Cobranca.GotFocus
        Call Procedures.ComFocus(txt_CxPostal_Cobranca, "Número para Cobrança da Caixa Postal.", 0)
    End Sub

    Private Sub txt_CxPostal_Cobranca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_CxPostal_Cobranca.KeyPress
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

    Private Sub txt_CxPostal_Cobranca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_CxPostal_Cobranca.LostFocus
        Call Procedures.SemFocus(txt_CxPostal_Cobranca, 1)
    End Sub
 
    Private Sub txt_Complemento_Cobranca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Complemento_Cobranca.GotFocus
        Call Procedures.ComFocus(txt_Complemento_Cobranca, "Complemento do Endereço para Cobrança.", 0)
    End Sub

    Private Sub txt_Complemento_Cobranca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Complemento_Cobranca.KeyPress
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

    Private Sub txt_Complemento_Cobranca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Complemento_Cobranca.LostFocus
        Call Procedures.SemFocus(txt_Complemento_Cobranca, 1)
    End Sub

    Private Sub txt_Bairro_Cobranca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Bairro_Cobranca.GotFocus
        Call Procedures.ComFocus(txt_Bairro_Cobranca, "Descrição do Bairro para Cobrança.", 0)
    End Sub

    Private Sub txt_Bairro_Cobranca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Bairro_Cobranca.KeyPress
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

    Private Sub txt_Bairro_Cobranca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Bairro_Cobranca.LostFocus
        Call Procedures.SemFocus(txt_Bairro_Cobranca, 1)
    End Sub

    Private Sub txt_Letra_Cobranca_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Letra_Cobranca.GotFocus
        Call Procedures.ComFocus(txt_Letra_Cobranca, "Letra do Logradouro / Endereço para Cobrança.", 0)
    End Sub

    Private Sub txt_Letra_Cobranca_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Letra_Cobranca.KeyPress
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

    Private Sub txt_Letra_Cobranca_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Letra_Cobranca.LostFocus
        Call Procedures.SemFocus(txt_Letra_Cobranca, 1)
    End Sub

    Private Sub btn_Importar_Doc_Click(sender As Object, e As EventArgs) Handles btn_Importar_Doc.Click
        ' Document import opens only when lbl_Cod holds a number, that is, when a client code is
        ' displayed. Variaveis.frm_Chamou receives this form's name before the import form is
        ' shown.
        If IsNumeric(lbl_Cod.Text) = True Then
            Variaveis.frm_Chamou = Me.Name
            Call Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Importar_Arquivos)
        End If
    End Sub

    Private Sub txt_NrMelhor_Dia_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrMelhor_Dia.GotFocus
        Call Procedures.ComFocus(txt_NrMelhor_Dia, "Melhor dia para Vencimento das Duplicatas.", 0)
    End Sub

    Private Sub txt_NrMelhor_Dia_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrMelhor_Dia.KeyPress
        ' The best-day box filters keys through Funcoes.Numeros even though its ComFocus flag is
        ' 0.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrMelhor_Dia_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrMelhor_Dia.LostFocus
        Call Procedures.SemFocus(txt_NrMelhor_Dia, 1)
    End Sub

    Private Sub txt_NrSequencial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrSequencial.GotFocus
        Call Procedures.ComFocus(txt_NrSequencial, "Sequencial da Entidade.", 0)
    End Sub

    Private Sub txt_NrSequencial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_NrSequencial.KeyPress
        ' The sequence box filters keys through Funcoes.Letras, like the free-text address boxes.
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub

    Private Sub txt_NrSequencial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_NrSequencial.LostFocus
        Call Procedures.SemFocus(txt_NrSequencial, 1)
    End Sub

    ''' <summary>
    ''' Each main-address value is copied to its billing counterpart only when it is non-blank after
    ''' Trim; a billing box whose source is blank keeps its current text. Setting Text in code does
    ''' not raise Validating, so no city or CEP lookup runs here.
    ''' </summary>
    Private Sub lkb_EnderecoCobranca_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles lkb_EnderecoCobranca.LinkClicked
        Try
            If Trim(txt_Numero.Text) <> "" Then
                txt_Numero_Cobranca.Text = txt_Numero.Text
            End If

            If Trim(txt_Complemento.Text) <> "" Then
                txt_Complemento_Cobranca.Text = txt_Complemento.Text
            End If

            If Trim(txt_Cidade.Text) <> "" Then
                txt_Cidade_Cobranca.Text = txt_Cidade.Text
            End If

            If Trim(lbl_Cidade.Text) <> "" Then
                ' The city label is copied directly because the billing city Validating lookup
                ' that would normally fill it does not run when Text is set from code.
                lbl_Cidade_Cobranca.Text = lbl_Cidade.Text
            End If

            If Trim(txt_Endereco.Text) <> "" Then
                txt_Endereco_Cobranca.Text = txt_Endereco.Text
            End If

            If Trim(txt_CxPostal.Text) <> "" Then
                txt_CxPostal_Cobranca.Text = txt_CxPostal.Text
            End If

            If Trim(txt_Bairro.Text) <> "" Then
                txt_Bairro_Cobranca.Text = txt_Bairro.Text
            End If

            If Trim(txt_CEP.Text) <> "" Then
                ' Copying the CEP text leaves CEP_Cobranca unchanged; only the CEP Validating
                ' handler assigns it.
                txt_CEP_Cobranca.Text = txt_CEP.Text
            End If

            If Trim(txt_Letra.Text) <> "" Then
                txt_Letra_Cobranca.Text = txt_Letra.Text
            End If

        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Tipo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tipo.GotFocus
        Call Procedures.ComFocus(txt_Tipo, "Código do Tipo.", 1)
    End Sub

    Private Sub txt_Tipo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tipo.LostFocus
        Call Procedures.SemFocus(txt_Tipo, 1)
    End Sub

    Private Sub txt_Tipo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Tipo.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Tipo_Click(sender, e)
            End If
        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Tipo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tipo.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Tipo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Tipo.Validating
        Try
            ' The type lookup follows the same flow as the billing city: skip on
            ' Variaveis.txt_DescCampo, query on numeric text, then mark and cancel, or show the
            ' description.
            If txt_Tipo.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Tipo.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tipo Cliente."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim Sql As String

                With Rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Sql = "SELECT DS_TIPO " _
                        & "FROM DBO.TBL_ENTIDADES_TIPO " _
                        & "WHERE CD_TIPO = " & (txt_Tipo.Text)

                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, Sql)
                    Sql = String.Empty

                    ' This inner Try/Finally closes the recordset even if filling the label or the
                    ' marker throws, before the outer Catch reports the error.
                    Try
                        If .RecordCount = 0 Then
                            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo, "Nenhum Registro com este Código.")
                            e.Cancel = True
                        Else
                            lbl_Tipo.Text = .Fields("DS_TIPO").Value
                            Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo, "")
                        End If
                    Finally
                        ' State is a set of bit flags, so it is masked with adStateOpen rather
                        ' than compared. For example, a state of 5 (open 1 plus executing 4) AND 1
                        ' is nonzero and the recordset is closed, while 0 (closed) skips Close.
                        If (.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
                            .Close()
                        End If
                    End Try

                End With

                Rst = Nothing

            Else
                ' Non-numeric type text clears the description and marker without cancelling
                ' validation.
                lbl_Tipo.Text = ""
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo, "")
            End If

        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Tipo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Tipo.Click
        Try
            ' Writes the "_Tipos" suffix so the shared search form frm_PesqPadrao is told which
            ' caller it serves, along with the "frm_Entidades_Tipos" argument.
            Variaveis.frm_Nome = Me.Name & "_Tipos"
            Call Procedures.Centra_Pesquisa(frm_PesqPadrao, "frm_Entidades_Tipos")
        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Classificacao_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Classificacao.GotFocus
        Call Procedures.ComFocus(txt_Classificacao, "Código da Classificação.", 1)
    End Sub

    Private Sub txt_Classificacao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Classificacao.LostFocus
        Call Procedures.SemFocus(txt_Classificacao, 1)
    End Sub

    Private Sub txt_Classificacao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Classificacao.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Classificacao_Click(sender, e)
            End If
        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Classificacao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Classificacao.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Classificacao_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Classificacao.Validating
        Try
            ' The classification lookup repeats the city pattern against
            ' TBL_ENTIDADES_CLASSIFICACAO, filling lbl_Classificacao from DS_CLASSIFICACAO or
            ' cancelling when the code is not found.
            If txt_Classificacao.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Classificacao.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Classificação."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim Sql As String

                With Rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Sql = "SELECT DS_CLASSIFICACAO " _
                        & "FROM DBO.TBL_ENTIDADES_CLASSIFICACAO " _
                        & "WHERE CD_CLASSIFICACAO = " & (txt_Classificacao.Text)

                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, Sql)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Classificacao, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Classificacao.Text = .Fields("DS_CLASSIFICACAO").Value
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Classificacao, "")
                    End If

                    .Close()

                End With

                Rst = Nothing

            Else
                lbl_Classificacao.Text = ""
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Classificacao, "")
            End If

        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Classificacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Classificacao.Click
        Try
            ' Same shared search form as the type field, told apart only by the "_Classificacao"
            ' suffix and the "frm_Entidades_Classificacao" argument.
            Variaveis.frm_Nome = Me.Name & "_Classificacao"
            Call Procedures.Centra_Pesquisa(frm_PesqPadrao, "frm_Entidades_Classificacao")
        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Contatos_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Contatos.Click
        Try
            ' Contacts open only when lbl_Cod holds a numeric client code; otherwise the click
            ' does nothing.
            If IsNumeric(lbl_Cod.Text) = False Then
                Exit Sub
            End If
            ' Here Variaveis.frm_Nome gets the plain form name with no suffix, and
            ' Procedures.Centra_Detalhamento is called with 0L.
            Variaveis.frm_Nome = Me.Name
            Call Procedures.Centra_Detalhamento(frm_Contatos, 0L)
        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Grupo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Grupo.GotFocus
        Call Procedures.ComFocus(txt_Grupo, "Código do Grupo de Entidades.", 1)
    End Sub

    Private Sub txt_Grupo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Grupo.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Grupo_Click(sender, e)
            End If
        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Grupo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Grupo.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Grupo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Grupo.LostFocus
        Call Procedures.SemFocus(txt_Grupo, 1)
    End Sub

    Private Sub txt_Grupo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Grupo.Validating
        Try
            ' The group lookup uses the same skip, numeric test, query and mark-or-label steps as
            ' the classification field, against TBL_ENTIDADES_GRUPO.
            If txt_Grupo.Text = Variaveis.txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Grupo.Text) = True Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Grupo."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim Sql As String

                With Rst
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Sql = "SELECT CD_GRUPO, DS_GRUPO " _
                        & "FROM DBO.TBL_ENTIDADES_GRUPO " _
                        & "WHERE CD_GRUPO = " & (txt_Grupo.Text)

                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, Sql)
                    Sql = String.Empty

                    ' An unknown group code marks the box and cancels; a found one writes DS_GRUPO
                    ' into lbl_Grupo and clears the marker.
                    If .RecordCount = 0 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Grupo, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Grupo.Text = .Fields("DS_GRUPO").Value
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Grupo, "")
                    End If

                    .Close()

                End With

                Rst = Nothing

            Else
                lbl_Grupo.Text = ""
                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Grupo, "")
            End If

        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub btn_Grupo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Grupo.Click
        Try
            ' The "_Grupos" suffix is what tells the group search apart from the type and
            ' classification searches, which open the same frm_PesqPadrao.
            Variaveis.frm_Nome = Me.Name & "_Grupos"
            Call Procedures.Centra_Pesquisa(frm_PesqPadrao, "frm_Entidades_Grupos")
        Catch Exc As Exception
            Call Procedures.Trata_Erros(Exc.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Frete_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Frete.GotFocus
        ' The freight code gets hint flag 1 like the other code fields, but in this file it has
        ' only focus handlers and the numeric key filter.
        Call Procedures.ComFocus(txt_Frete, "Código do Frete.", 1)
    End Sub

    Private Sub txt_Frete_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Frete.LostFocus
        Call Procedures.SemFocus(txt_Frete, 1)
    End Sub

    Private Sub txt_Frete_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Frete.KeyPress
        ' Freight keys go through the same code-to-character round trip in Funcoes.Numeros as the
        ' other numeric boxes.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

End Class
