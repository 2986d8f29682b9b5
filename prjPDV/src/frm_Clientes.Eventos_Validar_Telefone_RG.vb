' Field handlers for this form: a button that opens a browser window on a lookup page chosen by
' the state code in Ds_UF, and focus, keystroke and validation handlers for phone, address,
' origin, identity-document and registration boxes. The phone-type Validating handlers strip
' dashes, check the length and write the text back in a dashed layout, cancelling the focus change
' when it is too short. The origin handler looks its code up in the database and copies the
' description into lbl_Origem. Pressing the key held in Cd_Campo_Pesq in the origin or seller box
' runs the matching button click, and every Try block reports failures through Trata_Erros with
' the handler's name.
Partial Public Class frm_Clientes
    Inherits System.Windows.Forms.Form

''' <summary>
''' Builds a fresh browser window each time, so there is never more than one lookup window, and it
''' always reflects the current Ds_UF.
''' </summary>
Private Sub btn_Validar_Click(sender As Object, e As EventArgs) Handles btn_Validar.Click

        Try

            ' Both branches end with a new Form and a new WebBrowser in the shared fields. A
            ' window still open is closed first, so a second click replaces the old window rather
            ' than stacking another one.
            If frm_PesqInscricoes.IsDisposed Then
                frm_PesqInscricoes = New Form
                web = New WebBrowser

            Else
                frm_PesqInscricoes.Close()
                frm_PesqInscricoes = New Form
                web = New WebBrowser
            End If

            ' The URL is picked by an exact, case-sensitive match on Ds_UF. Any value not listed,
            ' including an empty string or a lower-case code such as "sp", falls to Case Else and
            ' opens the general page.
            Select Case Ds_UF

                Case "AC"
                    web.Navigate("http://sefaznet.ac.gov.br/portalsefaz/servlet/hpfsinco")

                Case "AL"
                    web.Navigate("http://www.sefaz.al.gov.br/asp/sintegra/sintegra.asp?estado=AL")

                Case "AP"
                    web.Navigate("http://www.sintegra.ap.gov.br/")

                Case "AM"
                    web.Navigate("http://www.sefaz.am.gov.br/sintegra/sintegra0.asp")

                Case "BA"
                    web.Navigate("http://www.sefaz.ba.gov.br/Sintegra/sintegra.asp?estado=BA")

                Case "CE"
                    web.Navigate("http://www.sefaz.ce.gov.br/Sintegra/Sintegra.Asp?estado=CE")

                Case "DF"
                    web.Navigate("http://www.fazenda.df.gov.br/area.cfm?id_area=110")

                Case "ES"
                    web.Navigate("http://www.sintegra.es.gov.br/")

                Case "GO"
                    web.Navigate("http://www.sefaz.go.gov.br/sintegra/sintegra.asp")

                Case "MA"
                    web.Navigate("http://www.sefaz.ma.gov.br/sintegra/sintegra.asp")

                Case "MT"
                    web.Navigate("http://www.sefaz.mt.gov.br/sid/consulta/infocadastral/consultar/publica")

                Case "MS"
                    web.Navigate("http://www.sintegra.ms.gov.br/sintegra.asp?estado=ms")

                Case "MG"
                    web.Navigate("http://www.sintegra.fazenda.mg.gov.br/")

                Case "PA"
                    web.Navigate("http://www.sefa.pa.gov.br/sintegra/consultapublica/index.cfm?fuseaction=inicio")

                Case "PB"
                    web.Navigate("http://sintegra.receita.pb.gov.br/sintegra/sintegra.asp?estado=pb")

                Case "PR"
                    web.Navigate("http://www.sintegra.fazenda.pr.gov.br/sintegra/")

                Case "PE"
                    web.Navigate("http://www.sintegra.sefaz.pe.gov.br/")

                Case "PI"
                    web.Navigate("http://web.sintegra.sefaz.pi.gov.br/")

                Case "RJ"
                    web.Navigate("http://www.fazenda.rj.gov.br/projetoCPS")

                Case "RN"
                    web.Navigate("http://ww3.set.rn.gov.br/sintegra")

                Case "RS"
                    web.Navigate("http://www.sefaz.rs.gov.br/asp/SEF_root/inf/sintegra_entrada.asp")

                Case "RO"
                    web.Navigate("http://www.sefin.ro.gov.br/sint_consul.asp")

                Case "RR"
                    web.Navigate("http://sintegra.sefaz.rr.gov.br/")

                Case "SC"
                    web.Navigate("http://sistemas.sef.sc.gov.br/sintegra")

                Case "SP"
                    web.Navigate("http://pfeserv1.fazenda.sp.gov.br/sintegrapfe/sintegra.html")

                Case "SE"
                    web.Navigate("http://www.sefaz.se.gov.br/sintegra")

                Case "TO"
                    web.Navigate("http://sintegra.sefaz.to.gov.br/")

                Case "SU"
                    web.Navigate("http://www.suframa.gov.br/sintegra")

                Case Else
                    web.Navigate("http://www.sintegra.gov.br/")

            End Select

            ' Fill docking makes the browser take the whole client area of the 500x350 window set
            ' below.
            web.Dock = DockStyle.Fill

            ' The handlers are attached to the newly created objects each time, so
            ' web_DocumentCompleted and frm_PesqInscricoes_Closed see events from the current
            ' window only.
            AddHandler web.DocumentCompleted, AddressOf web_DocumentCompleted
            AddHandler frm_PesqInscricoes.FormClosed, AddressOf frm_PesqInscricoes_Closed

            ' Setting frm_Principal as MdiParent opens the lookup as a child window inside the
            ' main form rather than as a separate top-level window.
            frm_PesqInscricoes.MdiParent = frm_Principal

            frm_PesqInscricoes.Size = New Size(500, 350)
            frm_PesqInscricoes.WindowState = FormWindowState.Normal

            ' Trim makes a Ds_UF of only spaces count as empty, giving the title "SINTEGRA". A
            ' value such as "MG" gives "SINTEGRA - MG".
            If Trim(Ds_UF) <> "" Then
                frm_PesqInscricoes.Text = "SINTEGRA - " & Ds_UF
            Else
                frm_PesqInscricoes.Text = "SINTEGRA"
            End If

            frm_PesqInscricoes.Controls.Add(web)
            frm_PesqInscricoes.Show()

            ' This guard restores the window if it is still minimized after Show, so the user sees
            ' the page at once.
            If frm_PesqInscricoes.WindowState = FormWindowState.Minimized Then
                frm_PesqInscricoes.WindowState = FormWindowState.Normal
            End If

        Catch ex As Exception

            ' GetCurrentMethod().Name adds the handler's own name, here "btn_Validar_Click", under
            ' the exception message, so a report shows which event failed.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Telefone_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Telefone.Validating

        Try

            ' When the box holds exactly the txt_DescCampo text, the handler returns without
            ' checking, reformatting or touching the error state.
            If txt_Telefone.Text = txt_DescCampo Then Exit Sub

            ' An empty box is accepted. The empty message passed to Provider_Erro is the same one
            ' every successful branch here uses.
            If Len(txt_Telefone.Text) <= 0 Then

                Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")

                Exit Sub

            Else

                ' Dashes are removed first, so validating an already formatted value gives the
                ' same result again. For example, "1234-5678" becomes "12345678" and is written
                ' back as "1234-5678".
                txt_Telefone.Text = Replace(txt_Telefone.Text, "-", "")

                ' Len counts every remaining character, not only digits. Setting e.Cancel keeps
                ' focus in the box until the entry reaches at least 8 characters.
                If Len(txt_Telefone.Text) < 8 Then

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "Nr. de Telefone Informado é Inválido.")

                    e.Cancel = True

                ElseIf Len(txt_Telefone.Text) = 8 Then

                    ' An 8-character entry is split 4-4. For example, "32165498" becomes
                    ' "3216-5498".
                    txt_Telefone.Text = Mid(txt_Telefone.Text, 1, 4) & "-" & Mid(txt_Telefone.Text, 5, 8)

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")

                ElseIf Len(txt_Telefone.Text) = 11 Then

                    ' 11 digits keep a 4-digit prefix, e.g. "12345678901" -> "1234-5678901".
                    ' Lengths 10 and over 11 stay without a dash.
                    txt_Telefone.Text = Mid(txt_Telefone.Text, 1, 4) & "-" & Mid(txt_Telefone.Text, 5, 11)

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")

                ElseIf Len(txt_Telefone.Text) = 9 Then

                    ' 9 digits split 5-4, e.g. "912345678" -> "91234-5678".
                    txt_Telefone.Text = Mid(txt_Telefone.Text, 1, 5) & "-" & Mid(txt_Telefone.Text, 6, 4)

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")

                Else

                    ' Lengths 10 and 12 or more are accepted as typed, with the dashes already
                    ' stripped.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")

                End If

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Works like txt_Telefone_Validating, but any length from 8 up is accepted and given a dash.
    ''' </summary>
    Private Sub txt_Celular_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Celular.Validating

        Try

            If txt_Celular.Text = txt_DescCampo Then Exit Sub

            If Len(txt_Celular.Text) <= 0 Then

                Provider_Erro(frm_Principal.ErrorProvider, txt_Celular, "")

                Exit Sub

            Else

                txt_Celular.Text = Replace(txt_Celular.Text, "-", "")

                If Len(txt_Celular.Text) < 8 Then

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Celular, "Nr. de Telefone Celular Informado é Inválido.")

                    e.Cancel = True

                Else

                    ' A 9-character entry is split 5-4, so "987654321" becomes "98765-4321". Every
                    ' other accepted length gets its dash after the fourth character.
                    If Len(txt_Celular.Text) = 9 Then

                        txt_Celular.Text = Mid(txt_Celular.Text, 1, 5) & "-" & Mid(txt_Celular.Text, 6, 8)

                    Else

                        ' Mid takes at most 8 characters from position 5. For example, "12345678"
                        ' becomes "1234-5678" and "1234567890" becomes "1234-567890".
                        txt_Celular.Text = Mid(txt_Celular.Text, 1, 4) & "-" & Mid(txt_Celular.Text, 5, 8)

                    End If

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Celular, "")

                End If

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' The fax box has a single layout: from 8 characters up, a dash always goes after the fourth
    ''' character, whatever the length.
    ''' </summary>
    Private Sub txt_Fax_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Fax.Validating

        Try

            If txt_Fax.Text = txt_DescCampo Then Exit Sub

            If Len(txt_Fax.Text) <= 0 Then

                Provider_Erro(frm_Principal.ErrorProvider, txt_Fax, "")

                Exit Sub

            Else

                txt_Fax.Text = Replace(txt_Fax.Text, "-", "")

                If Len(txt_Fax.Text) < 8 Then

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Fax, "Nr. de Telefone Fax Informado é Inválido.")

                    e.Cancel = True

                Else

                    txt_Fax.Text = Mid(txt_Fax.Text, 1, 4) & "-" & Mid(txt_Fax.Text, 5, 8)

                    Provider_Erro(frm_Principal.ErrorProvider, txt_Fax, "")

                End If

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' A blank or whitespace-only address gets an error message but e.Cancel is not set, so focus
    ''' can still leave the box.
    ''' </summary>
    Private Sub txt_Endereco_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Endereco.Validating

        Try

            If Trim(txt_Endereco.Text) = "" Then

                Provider_Erro(frm_Principal.ErrorProvider, txt_Endereco, "O Endereço não pode ficar em branco.")

            Else

                Provider_Erro(frm_Principal.ErrorProvider, txt_Endereco, "")

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Letra_GotFocus(sender As Object, e As EventArgs) Handles txt_Letra.GotFocus

        ComFocus(txt_Letra, "Letra do Logradouro / Endereço.", 0)

    End Sub

    Private Sub txt_Letra_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Letra.KeyPress

        ' Whatever Letras returns replaces the typed character before the box receives it. The RG,
        ' issuing-body and RG UF boxes share this keystroke handler.
        e.KeyChar = Letras(e.KeyChar)

    End Sub

    Private Sub txt_Letra_LostFocus(sender As Object, e As EventArgs) Handles txt_Letra.LostFocus

        SemFocus(txt_Letra, 1)

    End Sub

    Private Sub txt_Origem_GotFocus(sender As Object, e As EventArgs) Handles txt_Origem.GotFocus

        ' The origin and seller code boxes pass 1 as the last ComFocus argument, while the
        ' free-text boxes in this file pass 0.
        ComFocus(txt_Origem, "Código da Origem do Cliente.", 1)

    End Sub

    Private Sub txt_Origem_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Origem.KeyDown

        ' Cd_Campo_Pesq is compared with the key code, so pressing that key opens the same search
        ' as clicking btn_Origem.
        If e.KeyCode = Cd_Campo_Pesq Then

            btn_Origem_Click(sender, e)

        End If

    End Sub

    Private Sub txt_Origem_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Origem.KeyPress

        ' The typed character is turned into its code, filtered through Numeros, and the returned
        ' code is turned back into the character the box receives.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Origem_LostFocus(sender As Object, e As EventArgs) Handles txt_Origem.LostFocus

        SemFocus(txt_Origem, 1)

    End Sub

    Private Sub txt_Origem_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Origem.Validating

        Try

            If txt_Origem.Text = txt_DescCampo Then Exit Sub

            ' Only text that IsNumeric accepts reaches the query, because the text is placed
            ' directly into the WHERE clause. For example, "12" gives "WHERE CD_ORIGEM = 12".
            If IsNumeric(txt_Origem.Text) = True Then

                ' DoEvents lets the status bar repaint the waiting message before the query blocks
                ' the UI thread.
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Origem."
                Application.DoEvents()

                Dim RdoOrigens As New ADODB.Recordset

                With RdoOrigens

                    .ActiveConnection = CnBanco
                    ' A client-side cursor gives a real RecordCount once the recordset is open,
                    ' which the zero-row check below depends on.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Dim Sq_Pesquisa As String = "SELECT CD_ORIGEM, " & _
                                                "DS_ORIGEM " & _
                                                "FROM DBO.TBL_ENTIDADES_ORIGENS " & _
                                                "WHERE CD_ORIGEM = " & txt_Origem.Text
                    Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RdoOrigens, Sq_Pesquisa)

                    Sq_Pesquisa = String.Empty

                    ' When no origin has that code, the box keeps focus with an error. When one
                    ' does, its description goes into lbl_Origem.
                    If .RecordCount = 0 Then

                        Provider_Erro(frm_Principal.ErrorProvider, txt_Origem, "Nenhuma Origem com este Código.")

                        e.Cancel = True

                    Else

                        lbl_Origem.Text = .Fields("DS_ORIGEM").Value

                        Provider_Erro(frm_Principal.ErrorProvider, txt_Origem, "")

                    End If

                    .Close()

                    RdoOrigens = Nothing

                End With

            Else

                ' Non-numeric text, including an empty box, clears the description and the error
                ' without cancelling, so the field can be left blank.
                lbl_Origem.Text = ""

                Provider_Erro(frm_Principal.ErrorProvider, txt_Origem, "")

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub btn_Origem_Click(sender As Object, e As EventArgs) Handles btn_Origem.Click

        Try

            ' frm_Nome is set to Me.Name followed by "_Origem" before Centra_Pesquisa runs, so it
            ' already holds that value during the search call.
            frm_Nome = Me.Name & "_Origem"

            Centra_Pesquisa(frm_PesqPadrao, "frm_Origem")

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_RG_GotFocus(sender As Object, e As EventArgs) Handles txt_RG.GotFocus

        ComFocus(txt_RG, "Número do Documento de Identidade - RG.", 0)

    End Sub

    Private Sub txt_RG_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_RG.KeyPress

        e.KeyChar = Letras(e.KeyChar)

    End Sub

    Private Sub txt_RG_LostFocus(sender As Object, e As EventArgs) Handles txt_RG.LostFocus

        SemFocus(txt_RG, 1)

    End Sub

    Private Sub txt_RG_Orgao_Expedidor_GotFocus(sender As Object, e As EventArgs) Handles txt_RG_Orgao_Expedidor.GotFocus

        ComFocus(txt_RG_Orgao_Expedidor, "Órgão Expedidor - RG.", 0)

    End Sub

    Private Sub txt_RG_Orgao_Expedidor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_RG_Orgao_Expedidor.KeyPress

        e.KeyChar = Letras(e.KeyChar)

    End Sub

    Private Sub txt_RG_Orgao_Expedidor_LostFocus(sender As Object, e As EventArgs) Handles txt_RG_Orgao_Expedidor.LostFocus

        SemFocus(txt_RG_Orgao_Expedidor, 1)

    End Sub

    Private Sub txt_RG_UF_GotFocus(sender As Object, e As EventArgs) Handles txt_RG_UF.GotFocus

        ComFocus(txt_RG_UF, "UF de Emissão - RG.", 0)

    End Sub

    Private Sub txt_RG_UF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_RG_UF.KeyPress

        e.KeyChar = Letras(e.KeyChar)

    End Sub

    Private Sub txt_RG_UF_LostFocus(sender As Object, e As EventArgs) Handles txt_RG_UF.LostFocus

        SemFocus(txt_RG_UF, 1)

    End Sub

    Private Sub txt_IE_Subs_Tributario_GotFocus(sender As Object, e As EventArgs) Handles txt_IE_Subs_Tributario.GotFocus

        ComFocus(txt_IE_Subs_Tributario, "Inscrição Substituto Tributário.", 0)

    End Sub

    Private Sub txt_IE_Subs_Tributario_LostFocus(sender As Object, e As EventArgs) Handles txt_IE_Subs_Tributario.LostFocus

        SemFocus(txt_IE_Subs_Tributario, 1)

    End Sub

    Private Sub txt_Suframa_GotFocus(sender As Object, e As EventArgs) Handles txt_Suframa.GotFocus

        ComFocus(txt_Suframa, "Número Suframa.", 0)

    End Sub

    Private Sub txt_Suframa_LostFocus(sender As Object, e As EventArgs) Handles txt_Suframa.LostFocus

        SemFocus(txt_Suframa, 1)

    End Sub

    Private Sub txt_NrRegistro_Junta_GotFocus(sender As Object, e As EventArgs) Handles txt_NrRegistro_Junta.GotFocus

        ComFocus(txt_NrRegistro_Junta, "Número Registro Junta Comercial.", 0)

    End Sub

    Private Sub txt_NrRegistro_Junta_LostFocus(sender As Object, e As EventArgs) Handles txt_NrRegistro_Junta.LostFocus

        SemFocus(txt_NrRegistro_Junta, 1)

    End Sub

    Private Sub txt_Vendedor_GotFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.GotFocus

        ComFocus(txt_Vendedor, "Código do Vendedor.", 1)

    End Sub

    Private Sub txt_Vendedor_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Vendedor.KeyDown

        Try

            ' Works like the origin box: the key in Cd_Campo_Pesq runs btn_Vendedor_Click with
            ' this box as the sender.
            If e.KeyCode = Cd_Campo_Pesq Then

                btn_Vendedor_Click(sender, e)

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)

        End Try

    End Sub

    Private Sub txt_Vendedor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Vendedor.KeyPress

        ' Uses the same character-code round trip through Numeros as the origin box, so both code
        ' fields filter keystrokes the same way.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))

    End Sub

    Private Sub txt_Vendedor_LostFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.LostFocus

        SemFocus(txt_Vendedor, 1)

    End Sub

End Class
