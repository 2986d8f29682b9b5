' Handles the address, phone and contact fields of the simplified customer form, plus a duplicate
' CPF/CNPJ check and a SINTEGRA lookup window. Each text box has GotFocus and LostFocus handlers
' that call ComFocus and SemFocus, and a KeyPress filter that replaces the typed character.
' Required or formatted fields also have a Validating handler that sets or clears a message on
' frm_Principal.ErrorProvider. The phone validators strip dashes and then put one back according
' to digit count, so validating already formatted text again gives the same result.
' Verifica_CNPJ_CPF_Duplicado queries TBL_ENTIDADES over CnBanco and can jump to the matching
' record. btn_Validar_Click rebuilds an MDI child holding a WebBrowser whose page is chosen by the
' state code in Ds_UF.
Partial Public Class frm_Clientes_Simplificado
    Inherits System.Windows.Forms.Form


    Private Sub btn_Cidade_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Cidade.Click
        Try


            ' frm_Nome is assigned before Centra_Pesquisa runs, so anything that reads it during
            ' or after the search sees this form's name.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqCidade, "frm_Cidade")

        Catch EX As Exception

            ' Every handler here reports failures the same way: the exception text, then the
            ' current method name found by reflection, then this form's name. The exception is not
            ' rethrown, so the event simply ends.
            Call Trata_Erros(EX.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Endereco_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Endereco.GotFocus

        ' Endereco, Numero, DDD, Telefone and Celular pass 0 as the third argument, while
        ' txt_Vendedor passes 1.
        Call ComFocus(txt_Endereco, "Endereço do Cliente.", 0)

    End Sub

    Private Sub txt_Endereco_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Endereco.KeyPress

        ' The typed character is swapped for whatever Letras returns for it. Returning a different
        ' character changes what is inserted into the box.
        e.KeyChar = Letras(e.KeyChar)

    End Sub

    Private Sub txt_Endereco_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Endereco.LostFocus

        Call SemFocus(txt_Endereco, 1)

    End Sub

    Private Sub txt_Numero_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Numero.GotFocus

        Call ComFocus(txt_Numero, "Número do Endereço do Cliente.", 0)

    End Sub

    Private Sub txt_Numero_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Numero.KeyPress

        ' Numero uses the same Letras filter as the text fields, not the Numeros filter used by
        ' DDD and the phone boxes.
        e.KeyChar = Letras(e.KeyChar)

    End Sub


    Private Sub txt_Numero_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Numero.LostFocus

        Try

            Call SemFocus(txt_Numero, 1)

        Catch EX As Exception

            Call Trata_Erros(EX.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Bairro_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Bairro.KeyPress

        e.KeyChar = Letras(e.KeyChar)

    End Sub


    Private Sub txt_Bairro_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Bairro.LostFocus

        Call SemFocus(txt_Bairro, 1)

    End Sub


    Private Sub txT_DDD_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DDD.GotFocus

        Call ComFocus(txt_DDD, "Número do DDD do Telefone.", 0)

    End Sub

    Private Sub txT_DDD_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DDD.KeyPress

        ' The character goes to Numeros as its character code, and the integer it returns is
        ' turned back into a character. For example, '5' is passed as 53.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txT_DDD_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DDD.LostFocus

        Call SemFocus(txt_DDD, 1)

    End Sub

    ''' <summary>
    ''' Like the other required-field validators here, this one never sets e.Cancel, so focus can
    ''' leave a blank DDD box. The box only gets an error mark.
    ''' </summary>
    Private Sub txt_DDD_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DDD.Validating

        Try

            'Se o valor Foi alterado faz a Critica do mesmo
            If Me.txt_DDD.Text = txt_DescCampo Then Exit Sub

            ' Trim makes a box holding only spaces count as empty.
            If Trim(Me.txt_DDD.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DDD, "DDD do Cliente é Obrigatório.")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_DDD, "")
            End If

        Catch EX As Exception

            Call Trata_Erros(EX.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Telefone_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Telefone.GotFocus

        Call ComFocus(txt_Telefone, "Número do Telefone de Contato.", 0)

    End Sub


    Private Sub txt_Telefone_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Telefone.KeyPress

        ' Same code-point round trip through Numeros as the DDD box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub


    Private Sub txt_Telefone_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Telefone.LostFocus

        Call SemFocus(txt_Telefone, 1)

    End Sub

    Private Sub txt_Telefone_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Telefone.Validating

        Try


            'Se o valor Foi alterado faz a Critica do mesmo
            If Me.txt_Telefone.Text = txt_DescCampo Then Exit Sub

            If Trim(Me.txt_Telefone.Text) = "" Then
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone, "Telefone do Cliente é Obrigatório.")
            Else
                Call Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Telefone, "")

                ' Dashes are removed first so that an already formatted value such as "1234-5678"
                ' is measured as 8 digits and reformatted the same way.
                txt_Telefone.Text = Replace(txt_Telefone.Text, "-", "")


                ' Length is counted after removing dashes, so "123-4567" becomes 7 characters and
                ' is rejected.
                If Len(txt_Telefone.Text) < 8 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "Nr. de Telefone Informado é Inválido.")
                    ' Cancelling the Validating event keeps focus in the box until a longer number
                    ' is typed.
                    e.Cancel = True
                    Exit Sub

                ElseIf Len(txt_Telefone.Text) = 8 Then
                    ' With 8 digits the number is split 4 + 4. For example, "12345678" gives
                    ' "1234-5678".
                    txt_Telefone.Text = Mid(txt_Telefone.Text, 1, 4) + "-" + Mid(txt_Telefone.Text, 5, 8)
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")

                ElseIf Len(txt_Telefone.Text) = 11 Then

                    ' With 11 digits the first 4 digits are split from the remaining 7, e.g.
                    ' "12345678901" gives "1234-5678901". Lengths 10 and above 11 are kept
                    ' without a dash.
                    txt_Telefone.Text = Mid(txt_Telefone.Text, 1, 4) + "-" + Mid(txt_Telefone.Text, 5, 11)
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")

                ElseIf Len(txt_Telefone.Text) = 9 Then
                    ' With 9 digits the number is split 5 + 4, e.g. "912345678" gives "91234-5678".
                    txt_Telefone.Text = Mid(txt_Telefone.Text, 1, 5) + "-" + Mid(txt_Telefone.Text, 6, 4)

                End If
            End If

        Catch EX As Exception

            Call Trata_Erros(EX.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Celular_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Celular.GotFocus

        Call ComFocus(txt_Celular, "Número do Celular p/ Contato.", 0)

    End Sub

    Private Sub txt_Celular_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Celular.KeyPress

        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub


    Private Sub txt_Celular_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Celular.LostFocus

        Call SemFocus(txt_Celular, 1)

    End Sub


    ''' <summary>
    ''' Returns True only when the user accepts jumping to an existing entity with the same
    ''' CPF/CNPJ. In every other case, including an exception and a numeric lbl_Cod, the Boolean
    ''' return value stays at its default of False.
    ''' </summary>
    Private Function Verifica_CNPJ_CPF_Duplicado() As Boolean

        Dim Sql As String
        Dim Rst As ADODB.Recordset

        Try

            ' The check runs only while lbl_Cod does not hold a number.
            If IsNumeric(lbl_Cod.Text) = False Then

                frm_Principal.st_Status.Text = "Aguarde... Verificando CNPJ/CPF."

                ' Lets the form repaint so the status text shows before the query blocks the UI
                ' thread.
                Application.DoEvents()

                Rst = New ADODB.Recordset
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                ' When an IE is filled in, a match needs both the document number and the IE.
                ' Without one, any row with the same document number counts.
                If Trim(txt_IE.Text) <> "" Then
                    ' Single quotes in the typed values are doubled so they stay inside the SQL
                    ' string literals.
                    Sql = "SELECT CD_ENTIDADE, NR_CPFCNPJ, DS_ENTIDADE, NR_IE" +
                          " FROM DBO.TBL_ENTIDADES" +
                          " WHERE (NR_CPFCNPJ = '" + Replace(txt_NrCNPJ.Text, "'", "''") + "') AND (NR_IE = '" + Replace(txt_IE.Text, "'", "''") + "')"
                Else
                    Sql = "SELECT CD_ENTIDADE, NR_CPFCNPJ, DS_ENTIDADE, NR_IE" +
                          " FROM DBO.TBL_ENTIDADES" +
                          " WHERE (NR_CPFCNPJ = '" + Replace(txt_NrCNPJ.Text, "'", "''") + "')"
                End If

                Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Rst, Sql)
                Sql = String.Empty

                If Rst.RecordCount > 0 Then
                    ' The question defaults to No (vbDefaultButton2), so pressing Enter keeps the
                    ' current entry. Only the first matching row is shown.
                    If MsgBox("CNPJ Já Cadastrado. Para a Entidade: " & Rst.Fields("CD_ENTIDADE").Value & " - " &
                              Rst.Fields("DS_ENTIDADE").Value & Chr(13) & Chr(13) & "Pesquisando Registro." & vbNewLine & vbNewLine &
                              "Confirma Localizar o Cadastro?", vbYesNo + vbQuestion + vbDefaultButton2,
                               My.Application.Info.Title) = vbYes Then

                        ' Focus moves to txt_Codigo, when it is enabled, before the record is
                        ' loaded and the key is sent.
                        If txt_Codigo.Enabled = True Then txt_Codigo.Focus()

                        ' The code is read before Rst.Close, because field values cannot be read
                        ' from a closed recordset.
                        Codigo_Pesquisado = Rst.Fields("CD_ENTIDADE").Value
                        Rst.Close()
                        Call Localizar()

                        ' The key name returned by Busca_Descricao_Tecla for Cd_Editar is wrapped
                        ' in braces, which is the SendKeys syntax for a named key. It is queued
                        ' for the focused control after Localizar has run.
                        SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Editar) + "}")

                        Verifica_CNPJ_CPF_Duplicado = True

                        Exit Function

                    Else

                        Rst.Close()
                        Verifica_CNPJ_CPF_Duplicado = False

                        Exit Function

                    End If
                End If

                Rst.Close()
                Rst = Nothing

                Verifica_CNPJ_CPF_Duplicado = False

            End If

        Catch ex As Exception

            Call Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Function

    Private Sub txt_Fantasia_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Fantasia.Validating

        Try

            If Trim(txt_Fantasia.Text) = "" Then

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Fantasia, "Nome Fantasia é Obrigatório.")
            Else

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Fantasia, "")

                ' This runs on the non-blank branch.
                If txt_Fantasia.Text = "" Then txt_Fantasia.Text = txt_Entidade.Text

            End If

        Catch EX As Exception

            Call Trata_Erros(EX.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Bairro_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Bairro.Validating

        Try

            If Trim(txt_Bairro.Text) = "" Then

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Bairro, "Nome do Bairro é Obrigatório.")
            Else

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Bairro, "")

            End If

        Catch EX As Exception

            Call Trata_Erros(EX.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub frm_PesqInscricoes_Closed()

        Try

            frm_PesqInscricoes.Dispose()

        Catch EX As Exception

            Call Trata_Erros(EX.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Validar_Click(sender As Object, e As EventArgs) Handles btn_Validar.Click

        Try

            ' Either way a fresh form and WebBrowser are built, so only one lookup window exists
            ' at a time. Closing an open one first raises FormClosed, which disposes it.
            If frm_PesqInscricoes.IsDisposed Then

                frm_PesqInscricoes = New Form
                web = New WebBrowser

            Else

                frm_PesqInscricoes.Close()

                frm_PesqInscricoes = New Form
                web = New WebBrowser

            End If

            ' Ds_UF is matched against two-letter state codes plus "SU". Any other value,
            ' including an empty one, falls to the national page in Case Else.
            Select Case Ds_UF

                Case "AC" : web.Navigate("http://sefaznet.ac.gov.br/portalsefaz/servlet/hpfsinco")
                Case "AL" : web.Navigate("http://www.sefaz.al.gov.br/asp/sintegra/sintegra.asp?estado=AL")
                Case "AP" : web.Navigate("http://www.sintegra.ap.gov.br/")
                Case "AM" : web.Navigate("http://www.sefaz.am.gov.br/sintegra/sintegra0.asp")
                Case "BA" : web.Navigate("http://www.sefaz.ba.gov.br/Sintegra/sintegra.asp?estado=BA")
                Case "CE" : web.Navigate("http://www.sefaz.ce.gov.br/Sintegra/Sintegra.Asp?estado=CE")
                Case "DF" : web.Navigate("http://www.fazenda.df.gov.br/area.cfm?id_area=110")
                Case "ES" : web.Navigate("http://www.sintegra.es.gov.br/")
                Case "GO" : web.Navigate("http://www.sefaz.go.gov.br/sintegra/sintegra.asp")
                Case "MA" : web.Navigate("http://www.sefaz.ma.gov.br/sintegra/sintegra.asp")
                Case "MT" : web.Navigate("http://www.sefaz.mt.gov.br/sid/consulta/infocadastral/consultar/publica")
                Case "MS" : web.Navigate("http://www.sintegra.ms.gov.br/sintegra.asp?estado=ms")
                Case "MG" : web.Navigate("http://www.sintegra.fazenda.mg.gov.br/")
                Case "PA" : web.Navigate("http://www.sefa.pa.gov.br/sintegra/consultapublica/index.cfm?fuseaction=inicio")
                Case "PB" : web.Navigate("http://sintegra.receita.pb.gov.br/sintegra/sintegra.asp?estado=pb")
                Case "PR" : web.Navigate("http://www.sintegra.fazenda.pr.gov.br/sintegra/")
                Case "PE" : web.Navigate("http://www.sintegra.sefaz.pe.gov.br/")
                Case "PI" : web.Navigate("http://web.sintegra.sefaz.pi.gov.br/")
                Case "RJ" : web.Navigate("http://www.fazenda.rj.gov.br/projetoCPS")
                Case "RN" : web.Navigate("http://ww3.set.rn.gov.br/sintegra")
                Case "RS" : web.Navigate("http://www.sefaz.rs.gov.br/asp/SEF_root/inf/sintegra_entrada.asp")
                Case "RO" : web.Navigate("http://www.sefin.ro.gov.br/sint_consul.asp")
                Case "RR" : web.Navigate("http://sintegra.sefaz.rr.gov.br/")
                Case "SC" : web.Navigate("http://sistemas.sef.sc.gov.br/sintegra")
                Case "SP" : web.Navigate("http://pfeserv1.fazenda.sp.gov.br/sintegrapfe/sintegra.html")
                Case "SE" : web.Navigate("http://www.sefaz.se.gov.br/sintegra")
                Case "TO" : web.Navigate("http://sintegra.sefaz.to.gov.br/")
                Case "SU" : web.Navigate("http://www.suframa.gov.br/sintegra")
                Case Else : web.Navigate("http://www.sintegra.gov.br/")

            End Select

            ' The browser fills the whole child window and resizes with it.
            web.Dock = DockStyle.Fill

            ' Both handlers are attached to the new objects created above, so each window and
            ' browser gets its own single subscription.
            AddHandler web.DocumentCompleted, AddressOf web_DocumentCompleted
            AddHandler frm_PesqInscricoes.FormClosed, AddressOf frm_PesqInscricoes_Closed

            ' Making the window an MDI child keeps it inside frm_Principal. Its size is fixed at
            ' 500 x 350 when it opens.
            frm_PesqInscricoes.MdiParent = frm_Principal
            frm_PesqInscricoes.Size = New Size(500, 350)
            frm_PesqInscricoes.WindowState = FormWindowState.Normal

            ' The title shows the state code when one is set, for example "SINTEGRA - SP".
            ' Otherwise it is just "SINTEGRA".
            If Trim(Ds_UF) <> "" Then

                frm_PesqInscricoes.Text = "SINTEGRA - " + Ds_UF

            Else

                frm_PesqInscricoes.Text = "SINTEGRA"

            End If

            frm_PesqInscricoes.Controls.Add(web)
            frm_PesqInscricoes.Show()

            ' After Show, a window that comes up minimized is restored to normal.
            If frm_PesqInscricoes.WindowState = FormWindowState.Minimized Then frm_PesqInscricoes.WindowState = FormWindowState.Normal

        Catch EX As Exception

            Call Trata_Erros(EX.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Celular_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Celular.Validating

        Try


            ' Validation is skipped when the text equals txt_DescCampo, the same guard used by the
            ' DDD and Telefone validators.
            If Me.txt_Celular.Text = txt_DescCampo Then Exit Sub

            If Len(txt_Celular.Text) > 0 Then

                txt_Celular.Text = Replace(txt_Celular.Text, "-", "")

                ' Fewer than 8 digits after dash removal cancels validation and keeps focus in the
                ' box.
                If Len(txt_Celular.Text) < 8 Then
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Celular, "Nr. de Telefone Celular Informado é Inválido.")
                    e.Cancel = True
                    Exit Sub
                Else
                    If Len(txt_Celular.Text) = 9 Then
                        ' With 9 digits the split is 5 + 4. For example, "912345678" gives
                        ' "91234-5678".
                        txt_Celular.Text = Mid(txt_Celular.Text, 1, 5) + "-" + Mid(txt_Celular.Text, 6, 8)
                    Else
                        ' Every other length of 8 or more is split after the fourth digit, and at
                        ' most 8 further characters are kept. For example, "12345678" gives
                        ' "1234-5678" and "1234567890" gives "1234-567890". Characters past the
                        ' twelfth digit are dropped.
                        txt_Celular.Text = Mid(txt_Celular.Text, 1, 4) + "-" + Mid(txt_Celular.Text, 5, 8)
                    End If
                    Call Provider_Erro(frm_Principal.ErrorProvider, txt_Celular, "")
                End If
            Else

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Celular, "")

            End If

        Catch EX As Exception

            Call Trata_Erros(EX.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Endereco_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Endereco.Validating

        Try

            ' A blank or space-only address gets the error mark, but e.Cancel is not set, so the
            ' user can still move on.
            If Trim(txt_Endereco.Text) = "" Then

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Endereco, "O Endereço não pode ficar em branco.")

            Else

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Endereco, "")

            End If


        Catch EX As Exception

            Call Trata_Erros(EX.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Vendedor_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Vendedor.GotFocus

        Call ComFocus(txt_Vendedor, "Código do Vendedor.", 1)

    End Sub

    Private Sub txt_Vendedor_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Vendedor.LostFocus

        Call SemFocus(txt_Vendedor, 1)

    End Sub


End Class
