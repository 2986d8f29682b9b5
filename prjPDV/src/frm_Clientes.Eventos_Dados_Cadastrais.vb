' Event handlers for the client form's registration fields. Each text box shows its help text
' through ComFocus on GotFocus and calls SemFocus on LostFocus. Each keystroke is replaced by
' whatever Letras or Numeros returns for it. The key fields (CNPJ/CPF, name, CEP, city, region)
' are checked in Validating, with messages shown through frm_Principal.ErrorProvider. City and
' region codes are looked up in the database to fill their labels, and a search key or button
' opens a lookup form after storing a caller name in the shared frm_Nome. Caught exceptions go to
' Trata_Erros along with the handler and form names.
Imports MRG.Controls.UI
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios
Imports System.ComponentModel

Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works out from the digit count whether the number is a CPF or a CNPJ, checks its check
    ''' digits, and then rewrites the box in masked form. It runs the duplicate check and enables or
    ''' disables the person and spouse group boxes. e.Cancel is not set on any path here, so focus
    ''' can always leave the field even when an error is shown.
    ''' </summary>
    Private Sub txt_NrCNPJ_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_NrCNPJ.Validating
        Try
            ' Whitespace-only input is treated as empty: it only raises the required-field
            ' message, and the text and group boxes are left as they are.
            If Trim(txt_NrCNPJ.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "Número do CNPJ / CPF é Obrigatório.")
            ElseIf txt_NrCNPJ.Text = txt_DescCampo Then 'Texto de Campo Pesquisado
                ' When the text equals txt_DescCampo, the handler returns before any stripping,
                ' masking, duplicate check or group box change.
                Exit Sub
            Else
                'Trata Tudo Menos Números
                txt_NrCNPJ.Text = Replace(txt_NrCNPJ.Text, ".", "")
                ' Only dots, slashes and hyphens are removed, so a value the user already masked,
                ' such as 111.222.333-44, becomes 11122233344 (11 characters). Any other character
                ' stays and counts toward the length.
                txt_NrCNPJ.Text = Replace(txt_NrCNPJ.Text, "/", "")
                txt_NrCNPJ.Text = Replace(txt_NrCNPJ.Text, "-", "")

                ' The length alone picks the branch: 11 characters goes to the CPF path, 14 to the
                ' CNPJ path, and any other length only shows an error and leaves the group boxes
                ' untouched.
                If Len(txt_NrCNPJ.Text) <> 14 And Len(txt_NrCNPJ.Text) <> 11 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "Informe um CNPJ ou CPF Válido..")

                ElseIf Len(txt_NrCNPJ.Text) = 11 Then
                    ' CPF_VALIDO receives the unmasked 11 characters, so it sees digits only and
                    ' no punctuation.
                    If CPF_VALIDO(txt_NrCNPJ.Text) Then

                        ' Mid is 1-based, so 11122233344 is rebuilt as 111.222.333-44. Masking
                        ' happens before the duplicate check, so Verifica_CNPJ_CPF_Duplicado sees
                        ' the masked text.
                        txt_NrCNPJ.Text = Mid(txt_NrCNPJ.Text, 1, 3) & "." & Mid(txt_NrCNPJ.Text, 4, 3) & "." & Mid(txt_NrCNPJ.Text, 7, 3) & "-" & Mid(txt_NrCNPJ.Text, 10, 2)

                        'Verifica Duplicidade
                        Verifica_CNPJ_CPF_Duplicado()

                        ' The CPF error is cleared only after masking and the duplicate check have
                        ' both run.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "")

                    Else
                        ' On an invalid CPF the box keeps the stripped digits, and the message
                        ' embeds that unmasked text.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "O Número " & txt_NrCNPJ.Text & " é um CPF Informado é Inválido.")
                    End If

                    ' The person and spouse groups are enabled for any 11-character entry, whether
                    ' or not the CPF passed the check.
                    gb_PessoaFisica.Enabled = True
                    gb_Conjuge.Enabled = True

                ElseIf Len(txt_NrCNPJ.Text) = 14 Then
                    ' UtilitarioTexto.CnpjValido receives the 14 unmasked characters.
                    If UtilitarioTexto.CnpjValido(txt_NrCNPJ.Text) Then

                        ' Rebuilds the 2.3.3/4-2 mask: 11222333000144 becomes 11.222.333/0001-44,
                        ' with the pieces taken at positions 1, 3, 6, 9 and 13.
                        txt_NrCNPJ.Text = Mid(txt_NrCNPJ.Text, 1, 2) & "." & Mid(txt_NrCNPJ.Text, 3, 3) & "." & Mid(txt_NrCNPJ.Text, 6, 3) & "/" & Mid(txt_NrCNPJ.Text, 9, 4) & "-" & Mid(txt_NrCNPJ.Text, 13, 2)

                        'Verifica Duplicidade
                        Verifica_CNPJ_CPF_Duplicado()

                        ' As with the CPF, the CNPJ error is cleared only after masking and the
                        ' duplicate check.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "")
                    Else
                        Provider_Erro(frm_Principal.ErrorProvider, txt_NrCNPJ, "O Número " & txt_NrCNPJ.Text & " é um CNPJ Informado é Inválido.")
                    End If

                    ' The person and spouse groups are disabled for any 14-character entry, valid
                    ' or not. This is the reverse of the CPF branch.
                    gb_PessoaFisica.Enabled = False
                    gb_Conjuge.Enabled = False

                End If
            End If

        Catch ex As Exception
            ' The same reporting block appears in every Try of this file: the exception text, the
            ' current method's name from reflection, and this form's name.
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

#Region "DADOS CADASTRAIS"
    Private Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        Try
            ' The third ComFocus argument varies between fields (0 here, 1 for CEP, city and
            ' region); its meaning comes from ComFocus itself.
            ComFocus(txt_Entidade, "Razão Social do Cliente.", 0)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Entidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Entidade.KeyPress
        ' This handler has no Try, so an exception thrown by Letras is not routed to Trata_Erros.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        Try
            SemFocus(txt_Entidade, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Requires a name; once one is present it also fills an empty trade-name field with the same
    ''' text.
    ''' </summary>
    Private Sub txt_Entidade_Validating(sender As Object, e As CancelEventArgs) Handles txt_Entidade.Validating
        Try
            If Trim(txt_Entidade.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Nome do Cliente é Obrigatório.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")
                ' The check against "" is exact with no Trim, so a trade name made only of spaces
                ' is not overwritten. A whitespace-only name takes the error branch and is never
                ' copied.
                If txt_Fantasia.Text = "" Then
                    txt_Fantasia.Text = txt_Entidade.Text
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Fantasia_GotFocus(sender As Object, e As EventArgs) Handles txt_Fantasia.GotFocus
        ComFocus(txt_Fantasia, "Nome Fantasia do Cliente.", 0)
    End Sub

    Private Sub txt_Fantasia_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Fantasia.KeyPress

        e.KeyChar = Letras(e.KeyChar)

    End Sub

    Private Sub txt_Fantasia_LostFocus(sender As Object, e As EventArgs) Handles txt_Fantasia.LostFocus
        SemFocus(txt_Fantasia, 1)
    End Sub

    Private Sub txt_CEP_GotFocus(sender As Object, e As EventArgs) Handles txt_CEP.GotFocus
        ComFocus(txt_CEP, "Número do CEP.", 1)
    End Sub

    Private Sub txt_CEP_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_CEP.KeyPress
        ' The key is passed to Numeros as its UTF-16 code, and the returned integer is turned back
        ' into a char that replaces the typed one.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_CEP_LostFocus(sender As Object, e As EventArgs) Handles txt_CEP.LostFocus
        SemFocus(txt_CEP, 1)
    End Sub

    ''' <summary>
    ''' The CEP is accepted for lookup when, after removing hyphens, it has exactly 8 characters:
    ''' 12345-678 becomes 12345678, length 8, so Get_CEP is called. Any other non-empty length only
    ''' shows the invalid message and does not cancel the focus change.
    ''' </summary>
    Private Sub txt_CEP_Validating(sender As Object, e As CancelEventArgs) Handles txt_CEP.Validating
        Try
            ' Because hyphens are removed before the Trim, a box holding only the mask separator
            ' counts as empty.
            If Trim(Replace(txt_CEP.Text, "-", "")) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "Número do CEP é Obrigatório.")
            ElseIf txt_CEP.Text = txt_DescCampo Then 'Texto de Campo Pesquisado
                Exit Sub
            ElseIf Len(Replace(txt_CEP.Text, "-", "")) = 8 Then
                ' The shared CEP field is set before Get_CEP runs. Get_CEP receives the city, city
                ' label, neighborhood and address controls, along with Ds_UF and X_ESTRANGEIRA.
                CEP = txt_CEP.Text
                Get_CEP(txt_CEP, txt_Cidade, lbl_Cidade, txt_Bairro, txt_Endereco, Ds_UF, X_ESTRANGEIRA, True)
            ElseIf Trim(txt_CEP.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "Número do CEP é Obrigatório.")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "Número do CEP Informado é Inválido.")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Cidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Cidade.GotFocus
        ComFocus(txt_Cidade, "Código da Cidade do Cliente.", 1)
    End Sub

    Private Sub txt_Cidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Cidade.KeyDown
        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the same city lookup as the button. The
            ' KeyEventArgs is passed on as the button's EventArgs.
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Cidade_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Cidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Cidade.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Cidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Cidade.LostFocus
        SemFocus(txt_Cidade, 1)
    End Sub

    ''' <summary>
    ''' Looks up the typed city code and shows name/UF in lbl_Cidade. When the code is not found,
    ''' Validating is cancelled so focus stays in the box.
    ''' </summary>
    Private Sub txt_Cidade_Validating(sender As Object, e As CancelEventArgs) Handles txt_Cidade.Validating
        Try
            Dim Ds_SQL As String

            ' Only the exact empty string raises the required message here. Anything else that is
            ' not numeric goes to the last branch.
            If txt_Cidade.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Código da Cidade é Obrigatório.")
            ElseIf txt_Cidade.Text = txt_DescCampo Then 'Texto de Campo Pesquisado
                Exit Sub
            ElseIf IsNumeric(txt_Cidade.Text) Then
                ' DoEvents lets the status bar repaint with the waiting message before the
                ' synchronous query blocks the UI thread. The message is not reset in this
                ' handler.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Cidade."
                Application.DoEvents()

                Dim Rs As New ADODB.Recordset

                With Rs
                    .ActiveConnection = CnBanco
                    ' 3 is ADO's client-side cursor location, which makes RecordCount return the
                    ' real row count instead of -1. The zero test below depends on that.
                    .CursorLocation = 3

                    Ds_SQL = "SELECT" & _
                             " CD_CIDADE, " & _
                             "DS_CIDADE, " & _
                             "DS_UF, " & _
                             "X_ESTRANGEIRA " & _
                             "FROM " & _
                             "DBO.SEL_ENDERECO_CIDADES " & _
                             "WHERE " & _
                             "CD_CIDADE = " & txt_Cidade.Text
                    ' The IsNumeric check above is what keeps the code usable as a bare number in
                    ' the WHERE clause.
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                                         Me.Name, _
                                         Rs, _
                                         Ds_SQL)
                End With
                Ds_SQL = ""

                ' No row for the code shows an error and sets e.Cancel, the only way this handler
                ' holds focus in the field.
                If Rs.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Nenhuma Cidade com este Código.")
                    e.Cancel = True
                Else
                    ' For example, a row with DS_CIDADE Curitiba and DS_UF PR shows Curitiba/PR.
                    lbl_Cidade.Text = Rs.Fields("DS_CIDADE").Value & "/" & Rs.Fields("DS_UF").Value
                    ' X_ESTRANGEIRA is form-level state taken from the city row. It is the same
                    ' variable handed to Get_CEP from the CEP field.
                    X_ESTRANGEIRA = Rs.Fields("X_ESTRANGEIRA").Value

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "")
                    ' A valid city also clears any CEP error, so an unresolved CEP stops blocking
                    ' once the city is set by hand.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_CEP, "")
                End If
                ' The recordset is closed and released only on the normal path. An exception
                ' raised before this point goes straight to the Catch.
                Rs.Close()
                Rs = Nothing
            Else
                ' Non-numeric text clears the label and resets X_ESTRANGEIRA to False. It still
                ' shows the required-field message without cancelling the focus change.
                lbl_Cidade.Text = ""
                X_ESTRANGEIRA = False

                Provider_Erro(frm_Principal.ErrorProvider, txt_Cidade, "Código da Cidade é Obrigatório.")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Cidade_Click(sender As Object, e As EventArgs) Handles btn_Cidade.Click
        Try
            ' frm_Nome is shared state holding the caller's name, and it is set before
            ' Centra_Pesquisa opens frm_PesqCidade. The region button stores a different, suffixed
            ' value, so the two lookups leave different names in it.
            frm_Nome = Me.Name
            Call Centra_Pesquisa(frm_PesqCidade, "frm_Cidade")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Endereco_GotFocus(sender As Object, e As EventArgs) Handles txt_Endereco.GotFocus
        ComFocus(txt_Endereco, "Endereço do Cliente.", 0)
    End Sub

    Private Sub txt_Endereco_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Endereco.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Endereco_LostFocus(sender As Object, e As EventArgs) Handles txt_Endereco.LostFocus
        SemFocus(txt_Endereco, 1)
    End Sub

    Private Sub txt_Numero_GotFocus(sender As Object, e As EventArgs) Handles txt_Numero.GotFocus
        ComFocus(txt_Numero, "Número do Endereço do Cliente.", 0)
    End Sub

    Private Sub txt_Numero_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Numero.KeyPress
        ' The address number goes through Letras rather than Numeros, so the same key handling
        ' applies as for the text fields.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Numero_LostFocus(sender As Object, e As EventArgs) Handles txt_Numero.LostFocus
        Try
            SemFocus(txt_Numero, 1)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_CxPostal_GotFocus(sender As Object, e As EventArgs) Handles txt_CxPostal.GotFocus
        Try
            ComFocus(txt_CxPostal, "Número da Caixa Postal.", 0)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_CxPostal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_CxPostal.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_CxPostal_LostFocus(sender As Object, e As EventArgs) Handles txt_CxPostal.LostFocus
        SemFocus(txt_CxPostal, 1)
    End Sub

    Private Sub txt_Complemento_GotFocus(sender As Object, e As EventArgs) Handles txt_Complemento.GotFocus
        ComFocus(txt_Complemento, "Complemento do Endereço.", 0)
    End Sub

    Private Sub txt_Complemento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Complemento.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Complemento_LostFocus(sender As Object, e As EventArgs) Handles txt_Complemento.LostFocus
        SemFocus(txt_Complemento, 1)
    End Sub

    Private Sub txt_Bairro_GotFocus(sender As Object, e As EventArgs) Handles txt_Bairro.GotFocus
        ComFocus(txt_Bairro, "Descrição do Bairro.", 0)
    End Sub

    Private Sub txt_Bairro_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Bairro.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Bairro_LostFocus(sender As Object, e As EventArgs) Handles txt_Bairro.LostFocus
        SemFocus(txt_Bairro, 1)
    End Sub

    Private Sub txt_InscMunicipal_GotFocus(sender As Object, e As EventArgs) Handles txt_InscMunicipal.GotFocus
        ComFocus(txt_InscMunicipal, "Número da Inscrição Municipal.", 0)
    End Sub

    Private Sub txt_InscMunicipal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_InscMunicipal.KeyPress
        ' A hyphen is let through unchanged; every other key goes through Numeros like the other
        ' numeric fields.
        If e.KeyChar <> "-" Then
            e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
        End If
    End Sub

    Private Sub txt_InscMunicipal_LostFocus(sender As Object, e As EventArgs) Handles txt_InscMunicipal.LostFocus
        SemFocus(txt_InscMunicipal, 1)
    End Sub

#Region "Contatos"

    Private Sub txT_DDD_GotFocus(sender As Object, e As EventArgs) Handles txt_DDD.GotFocus
        ComFocus(txt_DDD, "Número do DDD do Telefone.", 0)
    End Sub

    Private Sub txT_DDD_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DDD.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txT_DDD_LostFocus(sender As Object, e As EventArgs) Handles txt_DDD.LostFocus
        SemFocus(txt_DDD, 1)
    End Sub

    Private Sub txt_Telefone_GotFocus(sender As Object, e As EventArgs) Handles txt_Telefone.GotFocus
        ComFocus(txt_Telefone, "Número do Telefone de Contato.", 0)
    End Sub

    Private Sub txt_Telefone_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Telefone.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Telefone_LostFocus(sender As Object, e As EventArgs) Handles txt_Telefone.LostFocus
        SemFocus(txt_Telefone, 1)
    End Sub

    Private Sub txt_Fax_GotFocus(sender As Object, e As EventArgs) Handles txt_Fax.GotFocus
        ComFocus(txt_Fax, "Número do Fone/Fax de Contato.", 0)
    End Sub

    Private Sub txt_Fax_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Fax.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Fax_LostFocus(sender As Object, e As EventArgs) Handles txt_Fax.LostFocus
        SemFocus(txt_Fax, 1)
    End Sub

    Private Sub txt_Celular_GotFocus(sender As Object, e As EventArgs) Handles txt_Celular.GotFocus
        ComFocus(txt_Celular, "Número do Celular p/ Contato.", 0)
    End Sub

    Private Sub txt_Celular_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Celular.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Celular_LostFocus(sender As Object, e As EventArgs) Handles txt_Celular.LostFocus
        SemFocus(txt_Celular, 1)
    End Sub

    ''' <summary>
    ''' Marital status, site and both email fields have no KeyPress handler, so their keystrokes
    ''' reach the box unfiltered.
    ''' </summary>
    Private Sub txt_Estado_Civil_GotFocus(sender As Object, e As EventArgs) Handles txt_Estado_Civil.GotFocus
        ComFocus(txt_Estado_Civil, "Estado Civil.", 0)
    End Sub

    Private Sub txt_Estado_Civil_LostFocus(sender As Object, e As EventArgs) Handles txt_Estado_Civil.LostFocus
        SemFocus(txt_Estado_Civil, 1)
    End Sub

    Private Sub txt_Site_GotFocus(sender As Object, e As EventArgs) Handles txt_Site.GotFocus
        ComFocus(txt_Site, "Endereço Eletrônico para Contato.", 0)
    End Sub

    Private Sub txt_Site_LostFocus(sender As Object, e As EventArgs) Handles txt_Site.LostFocus
        SemFocus(txt_Site, 1)
    End Sub

    Private Sub txt_Email_GotFocus(sender As Object, e As EventArgs) Handles txt_Email.GotFocus
        ComFocus(txt_Email, "Endereço de Email.", 0)
    End Sub

    Private Sub txt_Email_LostFocus(sender As Object, e As EventArgs) Handles txt_Email.LostFocus
        SemFocus(txt_Email, 1)
    End Sub
    Private Sub txt_Email_Ordem_Compra_GotFocus(sender As Object, e As EventArgs) Handles txt_Email_Ordem_Compra.GotFocus
        ComFocus(txt_Email_Ordem_Compra, "Endereço de Email Ordem de Compra.", 0)
    End Sub
    Private Sub txt_Email_Ordem_Compra_LostFocus(sender As Object, e As EventArgs) Handles txt_Email_Ordem_Compra.LostFocus
        SemFocus(txt_Email_Ordem_Compra, 1)
    End Sub

#End Region

#Region "DADOS DA FAMÍLIA"

#Region "REGIÃO"

    Private Sub txt_Regiao_GotFocus(sender As Object, e As EventArgs) Handles txt_Regiao.GotFocus
        ComFocus(txt_Regiao, "Código da Região.", 1)
    End Sub

    Private Sub txt_Regiao_LostFocus(sender As Object, e As EventArgs) Handles txt_Regiao.LostFocus
        SemFocus(txt_Regiao, 1)
    End Sub

    ''' <summary>
    ''' The search key opens the region lookup the same way the city field does.
    ''' </summary>
    Private Sub txt_Regiao_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Regiao.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                Call btn_Regiao_Click(sender, e)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Regiao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Regiao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' The region is optional. Empty or non-numeric text just clears the label and the error, and
    ''' only a numeric code that matches no row cancels validation.
    ''' </summary>
    Private Sub txt_Regiao_Validating(sender As Object, e As CancelEventArgs) Handles txt_Regiao.Validating
        Try
            Dim Ds_SQL As String

            If txt_Regiao.Text = txt_DescCampo Then 'Texto de Campo Pesquisado
                Exit Sub
            ElseIf IsNumeric(txt_Regiao.Text) Then
                frm_Principal.st_Status.text = "Aguarde... Pesquisando Região."
                Application.DoEvents()

                Dim Rs As New ADODB.Recordset

                With Rs
                    .ActiveConnection = CnBanco
                    ' As in the city lookup, the client-side cursor lets RecordCount be tested
                    ' against zero.
                    .CursorLocation = 3

                    Ds_SQL = "SELECT" & _
                             " CD_REGIAO, " & _
                             "DS_REGIAO " & _
                             "FROM " & _
                             "DBO.TBL_REGIAO " & _
                             "WHERE " & _
                             "CD_REGIAO = " & txt_Regiao.Text
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Rs, Ds_SQL)
                End With
                Ds_SQL = ""

                If Rs.RecordCount = 0 Then
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Regiao, "Nenhuma Região com este Código.")
                    ' An unknown region code keeps focus in the field until it is corrected or
                    ' cleared.
                    e.Cancel = True
                Else
                    lbl_Regiao.Text = Rs.Fields("DS_REGIAO").Value
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Regiao, "")
                End If
                Rs.Close()
                Rs = Nothing

            Else
                ' Clearing the label here means a removed or non-numeric code leaves no stale
                ' region description on screen.
                lbl_Regiao.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Regiao, "")
            End If


        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Regiao_Click(sender As Object, e As EventArgs) Handles btn_Regiao.Click
        Try
            ' The caller name gets a _Regiao suffix, so a form named frm_Clientes stores
            ' frm_Clientes_Regiao. This keeps it distinct from the plain form name that the city
            ' lookup stores.
            frm_Nome = Me.Name & "_Regiao"
            ' The region search uses the generic frm_PesqPadrao with the key frm_Regiao, while the
            ' city uses its own frm_PesqCidade.
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Regiao")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub
#End Region

    Private Sub txt_Pai_GotFocus(sender As Object, e As EventArgs) Handles txt_Pai.GotFocus
        Try
            ComFocus(txt_Pai, "Nome do Pai.", 0)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Pai_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Pai.KeyPress
        ' Parent names share the keystroke filtering and focus handling of the other free-text
        ' fields.
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Pai_LostFocus(sender As Object, e As EventArgs) Handles txt_Pai.LostFocus
        Try
            SemFocus(txt_Pai, 1)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Mae_GotFocus(sender As Object, e As EventArgs) Handles txt_Mae.GotFocus
        Try
            ComFocus(txt_Mae, "Nome da Mãe.", 0)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Mae_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Mae.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub

    Private Sub txt_Mae_LostFocus(sender As Object, e As EventArgs) Handles txt_Mae.LostFocus
        Try
            SemFocus(txt_Mae, 1)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & _
                "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, _
                Me.Name, Nothing)
        End Try
    End Sub
#End Region


#End Region

End Class
