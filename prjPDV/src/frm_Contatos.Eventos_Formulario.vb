' Handles the contact form's field-level events: each input box gets focus, keystroke and
' validation handlers, and the coded fields (entity, department, type, classification) are
' resolved against their lookup tables through ADODB. Validating handlers query by the typed code,
' show the description in a matching label, and set e.Cancel to hold focus when no row matches;
' the entity lookup also stores Cod_Entidade and Desc_Entidade and reloads the grid. The search
' buttons, and the key held in Cd_Campo_Pesq, set frm_Nome and open a search form through
' Centra_Pesquisa. Enter in the observations box confirms and then runs Gravar, Novo and
' Carrega_Grid in that order, and double-clicking a grid row loads that contact through Localizar.
Imports System.ComponentModel
Imports System.Reflection
Imports ADODB
Imports prj_PDV.ConexaoBd
Imports Utils = prj_PDV.Funcoes

Partial Public Class frm_Contatos
    Inherits System.Windows.Forms.Form

#Region "EVENTOS DO FORMULÁRIO"


    ''' <summary>
    ''' Pressing the key stored in Cd_Campo_Pesq opens the entity search by calling the button
    ''' handler directly, so both paths share the same code; the KeyEventArgs is passed on as plain
    ''' EventArgs.
    ''' </summary>
    Private Sub txt_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Entidade_Click(sender, e)
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The typed character's code goes through Utils.Numeros, and the returned code replaces the
    ''' keystroke, so that function decides what reaches the box; the same filter guards every
    ''' numeric field on this form.
    ''' </summary>
    Private Sub txt_Entidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Entidade.KeyPress
        e.KeyChar = Convert.ToChar(Utils.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Resolves the entity code into its description. Unlike the other lookups, a match also fills
    ''' Cod_Entidade and Desc_Entidade and reloads the grid, so the contact list follows the chosen
    ''' entity.
    ''' </summary>
    Private Sub txt_Entidade_Validating(sender As Object, e As CancelEventArgs) Handles txt_Entidade.Validating
        Try

            ' An empty code marks the error but does not set e.Cancel, so focus may still leave
            ' the box with no entity chosen.
            If txt_Entidade.Text = "" Then
                ' Provider_Erro attaches the message to the box through the main form's
                ' ErrorProvider; an empty message, used throughout this form, clears it.
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código da Entidade é Obrigatório.")
                Exit Sub
            End If

            ' When the text equals txt_DescCampo the handler leaves before any lookup, keeping
            ' whatever marker and label were already shown.
            If txt_Entidade.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Entidade.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                ' DoEvents lets the status bar repaint with the waiting message before the query
                ' blocks the UI thread.
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim Sql As String

                With Rst

                    .ActiveConnection = ConexaoBd.CnBanco
                    ' A client-side cursor makes RecordCount return the real row count, which the
                    ' zero test below depends on; a server-side cursor can report -1, which would
                    ' not match the not-found test.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Sql = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES" & _
                          " WHERE CD_ENTIDADE = " & txt_Entidade.Text

                    ' The lines after this call read RecordCount and Fields, so they rely on Rst
                    ' being open when Abrir_RecordSet returns; the method and form names travel
                    ' with the recordset and SQL text.
                    Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Me.Name, Rst, Sql)
                    Sql = String.Empty

                    ' No matching row: the marker is set and e.Cancel keeps focus in the box until
                    ' a valid code is typed or the search is used.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Entidade.Text = .Fields("DS_ENTIDADE").Value
                        ' Cod_Entidade keeps the code as the box's text and Desc_Entidade the
                        ' label text; both change only on a successful lookup, so a failed one
                        ' leaves the previous entity in them.
                        Cod_Entidade = txt_Entidade.Text
                        Desc_Entidade = lbl_Entidade.Text
                        ' Clears a marker left by an earlier failed attempt.
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "")

                        ' --- CARREGA O GRID DO FORMA NORMAL
                        Carrega_Grid()
                    End If

                    ' The recordset is closed on both branches before the reference is dropped.
                    .Close()
                    Rst = Nothing

                End With

            Else
                ' A non-numeric code blanks the description and marks the error without
                ' cancelling, so focus can move on; Cod_Entidade is not changed here.
                lbl_Entidade.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Entidade, "Código da Entidade é Obrigatório.")
            End If
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Sets frm_Nome to this form's name before Centra_Pesquisa shows frm_PesqEntidades with
    ''' "frm_Clientes" as its second argument; the other search buttons append a suffix to frm_Nome
    ''' so each lookup is told apart.
    ''' </summary>
    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click
        ' After the search returns, the grid reloads only if the entity box holds a number, so an
        ' empty or non-numeric box leaves the grid as it was.
        Try

            ' --- CHAMA A PESQUISA DE CLIENTES
            frm_Nome = Me.Name : Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes")

            ' --- CARREGA O GRID
            If IsNumeric(txt_Entidade.Text) Then Carrega_Grid()

        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the current row's contact: RowCount guards an empty grid and IsNumeric skips rows
    ''' whose CD_CONTATO is blank or non-numeric. The code is stored in Codigo_Pesquisado just
    ''' before Localizar runs.
    ''' </summary>
    Private Sub dgv_Detalhamento_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Detalhamento.DoubleClick
        If dgv_Detalhamento.RowCount > 0 AndAlso IsNumeric(dgv_Detalhamento.CurrentRow.Cells("CD_CONTATO").Value) Then
            Codigo_Pesquisado = dgv_Detalhamento.CurrentRow.Cells("CD_CONTATO").Value
            Localizar()
        End If
    End Sub

    ''' <summary>
    ''' Each GotFocus handler passes the box and a hint text to ComFocus, and each LostFocus handler
    ''' passes the box to SemFocus.
    ''' </summary>
    Private Sub txT_DDD_GotFocus(sender As Object, e As EventArgs) Handles txt_DDD.GotFocus
        ComFocus(Me.txt_DDD, "Número do DDD do Telefone.", 0)
    End Sub
    Private Sub txT_DDD_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DDD.KeyPress
        e.KeyChar = Convert.ToChar(Utils.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txT_DDD_LostFocus(sender As Object, e As EventArgs) Handles txt_DDD.LostFocus
        SemFocus(Me.txt_DDD, 1)
    End Sub

    ''' <summary>
    ''' Only the phone box wraps its focus calls in Try/Catch, routing errors to Trata_Erros like
    ''' the other handlers.
    ''' </summary>
    Private Sub txt_Telefone_GotFocus(sender As Object, e As EventArgs) Handles txt_Telefone.GotFocus
        Try
            ComFocus(Me.txt_Telefone, "Número do Telefone de Contato.", 0)
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Telefone_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Telefone.KeyPress
        e.KeyChar = Convert.ToChar(Utils.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Telefone_LostFocus(sender As Object, e As EventArgs) Handles txt_Telefone.LostFocus
        Try
            SemFocus(Me.txt_Telefone, 1)
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub


    ''' <summary>
    ''' Normalises the phone number on leave. Hyphens are stripped first, so a value formatted on an
    ''' earlier pass, like "1234-5678", becomes "12345678" and is formatted the same way again
    ''' instead of being counted as nine characters.
    ''' </summary>
    Private Sub txt_Telefone_Validating(sender As Object, e As CancelEventArgs) Handles txt_Telefone.Validating
        Try
            If txt_Telefone.Text = txt_DescCampo Then Exit Sub

            If Len(txt_Telefone.Text) > 0 Then

                txt_Telefone.Text = Replace(txt_Telefone.Text, "-", "")

                ' Fewer than 8 digits cancels the move. 8, 9 or 11 digits get a hyphen; any other
                ' length is kept as typed and clears an earlier error marker.
                If Len(txt_Telefone.Text) < 8 Then
                    ' Checked after stripping, so a 7-digit entry such as "1234567" stops here and
                    ' focus stays in the box.
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "Nr. de Telefone Informado é Inválido.")
                    e.Cancel = True
                    Exit Sub

                ElseIf Len(txt_Telefone.Text) = 8 Then
                    ' Eight digits: "12345678" becomes "1234-5678"; a Mid length of 8 simply takes
                    ' the rest of the string.
                    txt_Telefone.Text = Mid(txt_Telefone.Text, 1, 4) + "-" + Mid(txt_Telefone.Text, 5, 8)
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")

                ElseIf Len(txt_Telefone.Text) = 11 Then
                    ' Eleven digits: "12345678901" becomes "1234-5678901", the hyphen after the
                    ' fourth digit and all seven remaining digits kept together.
                    txt_Telefone.Text = Mid(txt_Telefone.Text, 1, 4) + "-" + Mid(txt_Telefone.Text, 5, 11)
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")

                ElseIf Len(txt_Telefone.Text) = 9 Then
                    ' 9 digits: "123456789" becomes "12345-6789".
                    txt_Telefone.Text = Mid(txt_Telefone.Text, 1, 5) + "-" + Mid(txt_Telefone.Text, 6, 4)
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")

                Else
                    Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")
                End If

            Else
                ' An empty phone is accepted and clears any marker, so the field is optional.
                Provider_Erro(frm_Principal.ErrorProvider, txt_Telefone, "")
                Exit Sub

            End If
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Contato_GotFocus(sender As Object, e As EventArgs) Handles txt_Contato.GotFocus
        ComFocus(Me.txt_Contato, "Nome da Pessoa para Contato.", 0)
    End Sub
    Private Sub txt_Contato_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Contato.KeyPress
        ' Utils.Letras takes and returns the character itself rather than its numeric code, unlike
        ' the digit filter used on the code boxes.
        e.KeyChar = Utils.Letras(e.KeyChar)
    End Sub

    Private Sub txt_Contato_LostFocus(sender As Object, e As EventArgs) Handles txt_Contato.LostFocus
        SemFocus(Me.txt_Contato, 1)
    End Sub

    ''' <summary>
    ''' Trim treats a blank-only name as empty. A missing name only shows the marker; e.Cancel is
    ''' never set here, so focus is not held.
    ''' </summary>
    Private Sub txt_Contato_Validating(sender As Object, e As CancelEventArgs) Handles txt_Contato.Validating
        Try


            If Trim(txt_Contato.Text) <> "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Contato, "")
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_Contato, "Nome do Contato é Obrigatório.")
            End If
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_OBS_GotFocus(sender As Object, e As EventArgs) Handles txt_OBS.GotFocus
        ComFocus(Me.txt_OBS, "Observações Gerais.", 0)
    End Sub

    Private Sub txt_OBS_LostFocus(sender As Object, e As EventArgs) Handles txt_OBS.LostFocus
        SemFocus(Me.txt_OBS, 1)
    End Sub

    ''' <summary>
    ''' Enter in the observations box is the save trigger. DefaultButton2 makes No the default
    ''' choice, so an extra Enter on the dialog does not save.
    ''' </summary>
    Private Sub txt_OBS_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_OBS.KeyDown

        If e.KeyCode = Keys.Enter Then
            If MsgBox("Confirma Gravar o Contato?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.Yes Then
                ' Gravar stores the record, Novo resets the form for the next entry, focus returns
                ' to the name box, and Carrega_Grid runs last so the grid is reloaded after the
                ' save.
                Call Gravar(0) : Novo(0) : txt_Contato.Focus() : Carrega_Grid()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Maximizes the form once it is first displayed.
    ''' </summary>
    Private Sub frm_Contatos_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Me.WindowState = FormWindowState.Maximized
    End Sub

    Private Sub txt_Email_GotFocus(sender As Object, e As EventArgs) Handles txt_Email.GotFocus
        ComFocus(Me.txt_Email, "Endereço de Email.", 0)
    End Sub

    Private Sub txt_Email_LostFocus(sender As Object, e As EventArgs) Handles txt_Email.LostFocus
        SemFocus(Me.txt_Email, 1)
    End Sub

    Private Sub txt_Time_GotFocus(sender As Object, e As EventArgs) Handles txt_Time.GotFocus
        ComFocus(Me.txt_Time, "Time do Contato.", 0)
    End Sub

    Private Sub txt_Time_LostFocus(sender As Object, e As EventArgs) Handles txt_Time.LostFocus
        SemFocus(Me.txt_Time, 1)
    End Sub

    Private Sub txt_Grupo_GotFocus(sender As Object, e As EventArgs) Handles txt_Grupo.GotFocus
        ComFocus(Me.txt_Grupo, "Grupo do Contato.", 0)
    End Sub

    Private Sub txt_Grupo_LostFocus(sender As Object, e As EventArgs) Handles txt_Grupo.LostFocus
        SemFocus(Me.txt_Grupo, 1)
    End Sub

    Private Sub txt_Hobby_GotFocus(sender As Object, e As EventArgs) Handles txt_Hobby.GotFocus
        ComFocus(Me.txt_Hobby, "Hobby do Contato.", 0)
    End Sub

    Private Sub txt_Hobby_LostFocus(sender As Object, e As EventArgs) Handles txt_Hobby.LostFocus
        SemFocus(Me.txt_Hobby, 1)
    End Sub

    Private Sub txt_Departamento_GotFocus(sender As Object, e As EventArgs) Handles txt_Departamento.GotFocus
        ComFocus(Me.txt_Departamento, "Código do Departamento.", 0)
    End Sub

    Private Sub txt_Departamento_LostFocus(sender As Object, e As EventArgs) Handles txt_Departamento.LostFocus
        SemFocus(Me.txt_Departamento, 1)
    End Sub

    ''' <summary>
    ''' Same search-key shortcut as the entity box, routed to the department search.
    ''' </summary>
    Private Sub txt_Departamento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Departamento.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Departamento_Click(sender, e)
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Departamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Departamento.KeyPress
        e.KeyChar = Convert.ToChar(Utils.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Same lookup pattern as the entity field against TBL_DEPARTAMENTOS, but a match only fills
    ''' lbl_Departamento; no shared field is set and the grid is not reloaded.
    ''' </summary>
    Private Sub txt_Departamento_Validating(sender As Object, e As CancelEventArgs) Handles txt_Departamento.Validating
        Try

            ' Empty code: marked as required but not cancelled.
            If txt_Departamento.Text = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "Código do Departamento é Obrigatório.")
                Exit Sub
            End If

            If txt_Departamento.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Departamento.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Departamento."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim Sql As String

                With Rst

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Sql = "SELECT DS_DEPARTAMENTO FROM DBO.TBL_DEPARTAMENTOS" & _
                          " WHERE CD_DEPARTAMENTO = " & txt_Departamento.Text

                    Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Me.Name, Rst, Sql)
                    Sql = String.Empty

                    ' Not found holds focus with e.Cancel; a found code clears the marker.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Departamento.Text = .Fields("DS_DEPARTAMENTO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "")
                    End If

                    .Close()
                    Rst = Nothing

                End With

            Else
                ' Non-numeric text blanks the label and shows the required message without
                ' cancelling.
                lbl_Departamento.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Departamento, "Código do Departamento é Obrigatório.")
            End If
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' frm_Nome becomes this form's name plus "_Departamentos" before frm_PesqPadrao opens for
    ''' "frm_Departamentos"; the same search form serves type and classification with other
    ''' suffixes.
    ''' </summary>
    Private Sub btn_Departamento_Click(sender As Object, e As EventArgs) Handles btn_Departamento.Click
        Try
            ' --- CHAMA A PESQUISA DE DEPARTAMENTOS
            frm_Nome = Me.Name & "_Departamentos" : Centra_Pesquisa(frm_PesqPadrao, "frm_Departamentos")
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DtNascimento_GotFocus(sender As Object, e As EventArgs) Handles txt_DtNascimento.GotFocus
        ComFocus(Me.txt_DtNascimento, "Data de Nascimento.", 0)
    End Sub

    Private Sub txt_DtNascimento_LostFocus(sender As Object, e As EventArgs) Handles txt_DtNascimento.LostFocus
        SemFocus(Me.txt_DtNascimento, 1)
    End Sub

    Private Sub txt_DtNascimento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtNascimento.KeyPress
        e.KeyChar = Convert.ToChar(Utils.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' A filled date goes to Format_Data, which receives the box and its text and returns a
    ''' Boolean; False holds focus with e.Cancel. An empty date clears the marker, so the field is
    ''' optional.
    ''' </summary>
    Private Sub txt_DtNascimento_Validating(sender As Object, e As CancelEventArgs) Handles txt_DtNascimento.Validating
        Try

            If Trim(txt_DtNascimento.Text) <> "" Then
                If Format_Data(txt_DtNascimento, txt_DtNascimento.Text) = False Then
                    e.Cancel = True
                End If
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtNascimento, "")
            End If

        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Type and classification boxes pass 1 as ComFocus's last argument where the other boxes pass
    ''' 0.
    ''' </summary>
    Private Sub txt_Tipo_GotFocus(sender As Object, e As EventArgs) Handles txt_Tipo.GotFocus
        ComFocus(Me.txt_Tipo, "Código do Tipo.", 1)
    End Sub

    Private Sub txt_Tipo_LostFocus(sender As Object, e As EventArgs) Handles txt_Tipo.LostFocus
        SemFocus(Me.txt_Tipo, 1)
    End Sub

    Private Sub txt_Tipo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Tipo.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Tipo_Click(sender, e)
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Tipo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Tipo.KeyPress
        e.KeyChar = Convert.ToChar(Utils.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' The type code is optional: unlike entity and department there is no empty check, so empty or
    ''' non-numeric text falls to the Else branch, which blanks lbl_Tipo and clears the marker.
    ''' </summary>
    Private Sub txt_Tipo_Validating(sender As Object, e As CancelEventArgs) Handles txt_Tipo.Validating
        Try

            If txt_Tipo.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Tipo.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tipo Cliente."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim Sql As String

                With Rst

                    ' Client cursor again, so the RecordCount test is exact.
                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Sql = "SELECT DS_TIPO FROM DBO.TBL_ENTIDADES_TIPO" & _
                          " WHERE CD_TIPO = " & txt_Tipo.Text

                    Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Me.Name, Rst, Sql)
                    Sql = String.Empty

                    ' Only a numeric code with no row in TBL_ENTIDADES_TIPO cancels the move.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Tipo.Text = .Fields("DS_TIPO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo, "")
                    End If

                    .Close()
                    Rst = Nothing

                End With

            Else
                lbl_Tipo.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo, "")
            End If
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frm_PesqPadrao for "frm_Entidades_Tipos" with frm_Nome carrying the "_Tipos" suffix.
    ''' </summary>
    Private Sub btn_Tipo_Click(sender As Object, e As EventArgs) Handles btn_Tipo.Click
        Try
            ' --- CHAMA A PESQUISA DE TIPO DE CLIENTE
            frm_Nome = Me.Name & "_Tipos" : Centra_Pesquisa(frm_PesqPadrao, "frm_Entidades_Tipos")
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Classificacao_GotFocus(sender As Object, e As EventArgs) Handles txt_Classificacao.GotFocus
        ComFocus(Me.txt_Classificacao, "Código da Classificação.", 1)
    End Sub

    Private Sub txt_Classificacao_LostFocus(sender As Object, e As EventArgs) Handles txt_Classificacao.LostFocus
        SemFocus(Me.txt_Classificacao, 1)
    End Sub

    Private Sub txt_Classificacao_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Classificacao.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Classificacao_Click(sender, e)
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Classificacao_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Classificacao.KeyPress
        e.KeyChar = Convert.ToChar(Utils.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Mirrors the type lookup against TBL_ENTIDADES_CLASSIFICACAO: optional, cancelled only when a
    ''' numeric code has no row, and on success only the label changes.
    ''' </summary>
    Private Sub txt_Classificacao_Validating(sender As Object, e As CancelEventArgs) Handles txt_Classificacao.Validating
        Try

            If txt_Classificacao.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Classificacao.Text) Then

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Classificação."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                Dim Sql As String

                With Rst

                    .ActiveConnection = ConexaoBd.CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Sql = "SELECT DS_CLASSIFICACAO FROM DBO.TBL_ENTIDADES_CLASSIFICACAO" & _
                          " WHERE CD_CLASSIFICACAO = " & txt_Classificacao.Text

                    Abrir_RecordSet(MethodInfo.GetCurrentMethod().Name, Me.Name, Rst, Sql)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Classificacao, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Classificacao.Text = .Fields("DS_CLASSIFICACAO").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Classificacao, "")
                    End If

                    .Close()
                    Rst = Nothing

                End With

            Else
                ' Empty or non-numeric text: label blanked and marker cleared, with no cancel.
                lbl_Classificacao.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Classificacao, "")
            End If
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' frm_Nome gets the "_Classificacao" suffix before the shared search form opens for
    ''' "frm_Entidades_Classificacao".
    ''' </summary>
    Private Sub btn_Classificacao_Click(sender As Object, e As EventArgs) Handles btn_Classificacao.Click
        Try
            ' --- CHAMA A PESQUISA DE CLASSIFICAÇÃO
            frm_Nome = Me.Name & "_Classificacao" : Centra_Pesquisa(frm_PesqPadrao, "frm_Entidades_Classificacao")
        Catch ex As Exception
            ' --- EXIBI A MENSAGEM DE ERRO
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region


End Class
