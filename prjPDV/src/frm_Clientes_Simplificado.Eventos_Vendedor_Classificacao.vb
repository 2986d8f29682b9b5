' Handles the events of this customer form's salesperson, search code, classification, number,
' phone area code, birthday, complement and notes fields, plus its two report buttons. Each lookup
' field follows the same path: on Validating, numeric text is placed into a query on CnBanco and
' opened through Abrir_RecordSet. The result then fills a description label or sets a message on
' frm_Principal.ErrorProvider. The status bar on frm_Principal is shared across handlers and set
' to a waiting text before each query, then to "Pronto." after it. Search buttons assign the
' shared frm_Nome before calling Centra_Pesquisa, and the code lookup assigns Codigo_Pesquisado
' before calling Localizar.
Imports System.Reflection

Partial Public Class frm_Clientes_Simplificado
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Pressing the key whose code equals Cd_Campo_Pesq opens the same search as the button,
    ''' passing this handler's sender and key arguments straight through.
    ''' </summary>
    Private Sub txt_Vendedor_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Vendedor.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Vendedor_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The typed character is turned into its integer code and passed to Numeros, and the integer
    ''' returned becomes the character the box actually receives, so Numeros decides what each
    ''' keystroke turns into.
    ''' </summary>
    Private Sub txt_Vendedor_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Vendedor.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' A match with txt_DescCampo leaves the handler before any query, so neither the label, the
    ''' error marker nor the status bar changes.
    ''' </summary>
    Private Sub txt_Vendedor_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Vendedor.Validating
        Try
            If txt_Vendedor.Text = txt_DescCampo Then Exit Sub
            Dim Sql As String
            ' Text that is not numeric, including an empty box, clears the label and the error
            ' with no query, so the field may be left blank.
            If IsNumeric(txt_Vendedor.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                ' DoEvents lets the waiting text paint on the status bar before the query blocks
                ' the UI thread.
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset
                With Rst
                    .ActiveConnection = CnBanco
                    ' A client-side cursor makes RecordCount report the real number of rows, which
                    ' the zero test below relies on.
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' A salesperson matches when DS_FILIAIS_ACESSO is null, equals the branch
                    ' code, or holds it as one item of its semicolon list. With branch "3", the
                    ' list "1;3" matches through ';1;3;' LIKE '%;3;%'. Whatever Get_Filtro_Entidade_Filial
                    ' returns is appended after the closing parenthesis exactly as it is.
                    Sql = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " &
                                                 txt_Vendedor.Text & " AND X_VENDEDOR = 1 AND (DS_FILIAIS_ACESSO IS NULL OR " &
                                                 "DS_FILIAIS_ACESSO = '" & Codigo_Filial & "' OR ';' + DS_FILIAIS_ACESSO + ';' LIKE '%;" & Codigo_Filial &
                                                 ";%')" & Get_Filtro_Entidade_Filial(Me)
                    Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, Sql)
                    Sql = String.Empty
                    ' With no row, the error is shown and Cancel keeps focus in the box until a
                    ' valid code is typed or the text is made non-numeric.
                    If .RecordCount = 0 Then
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Nenhum Vendedor com este Código.")
                        e.Cancel = True
                    Else
                        ' Only the first row's DS_ENTIDADE is read, even if several rows match.
                        lbl_Vendedor.Text = .Fields("DS_ENTIDADE").Value
                        Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
                    End If
                    .Close()
                    Rst = Nothing
                End With
            Else
                lbl_Vendedor.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "")
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' frm_Nome is assigned before the search opens and gets the suffix "_Vendedor", while the
    ''' classification button uses "_Classificacao". This lets the shared variable tell apart the
    ''' two fields that start a search.
    ''' </summary>
    Private Sub btn_Vendedor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Vendedor.Click
        Try
            frm_Nome = Me.Name & "_Vendedor"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' A blank number shows an error but does not set Cancel, so focus can still leave the box.
    ''' Non-blank text runs Formata_Campos and then clears the error.
    ''' </summary>
    Private Sub txt_Numero_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Numero.Validating
        Try
            If Trim(txt_Numero.Text) = "" Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Numero, "O Número não pode ficar em branco.")
            Else
                Formata_Campos()
                Provider_Erro(frm_Principal.ErrorProvider, txt_Numero, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Codigo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo.GotFocus
        ComFocus(txt_Codigo, "Código para Pesquisar.", 0)
    End Sub
    Private Sub txt_Codigo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Codigo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_Codigo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Codigo.LostFocus
        SemFocus(txt_Codigo, 1)
    End Sub
    ''' <summary>
    ''' Typing a code looks up an existing record to load into the form rather than one to store.
    ''' Non-numeric text skips the query entirely and only resets the status bar.
    ''' </summary>
    Private Sub txt_Codigo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Codigo.Validating
        Try
            If txt_Codigo.Text = txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Codigo.Text) Then
                Dim Rst As New ADODB.Recordset
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
                Application.DoEvents()

                Dim Sql As String
                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                    Dim Str_Cod As String = ""
                    ' For code 25 this yields "(CD_ENTIDADE = 25) AND (X_CLIENTE = 1 OR
                    ' X_PRODUTOR_RURAL = 1)", so only entities flagged as customer or rural
                    ' producer are found.
                    Str_Cod = "(CD_ENTIDADE = " & txt_Codigo.Text & ") AND " &
                        "(X_CLIENTE = 1 OR X_PRODUTOR_RURAL = 1)"

                    ' When Codigo_Usuario_Vendedor is above zero, the text returned by
                    ' Verifica_Vendedores_Entidade is appended directly after the criteria above,
                    ' narrowing them further.
                    If Codigo_Usuario_Vendedor > 0 Then
                        Str_Cod &= Verifica_Vendedores_Entidade()
                    End If

                    Sql = "SELECT CD_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE " & Str_Cod
                    Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, Sql)
                    Sql = String.Empty

                    If .RecordCount > 0 Then
                        ' Codigo_Pesquisado must hold the found code before Localizar runs.
                        Codigo_Pesquisado = .Fields("CD_ENTIDADE").Value
                        Localizar()
                    Else
                        ' On no match the box is given focus, emptied and Novo(0) is called.
                        ' Cancel is not set here, so focus is kept through the explicit Focus call
                        ' instead.
                        MsgBox("Nenhum Registro Localizado!" & vbNewLine &
                        "O Código Digitado é Utilizado Apenas para Pesquisa.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        ' Focus is requested only while the box is enabled, since a disabled
                        ' control cannot receive it.
                        If txt_Codigo.Enabled Then txt_Codigo.Focus()
                        txt_Codigo.Text = ""
                        Novo(0)
                    End If
                    .Close()
                    Rst = Nothing
                End With
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_DDD_Celular_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DDD_Celular.GotFocus
        ComFocus(txt_DDD_Celular, "Número do DDD do Celular.", 0)
    End Sub
    ''' <summary>
    ''' One handler serves both txt_DDD and txt_DDD_Celular, so both area-code boxes filter keys the
    ''' same way.
    ''' </summary>
    Private Sub txt_DDD_Celular_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DDD.KeyPress, txt_DDD_Celular.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    Private Sub txt_DDD_Celular_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DDD_Celular.LostFocus
        SemFocus(txt_DDD_Celular, 1)
    End Sub

    Private Sub btn_CadastroDoCliente_Click(sender As Object, e As EventArgs) Handles btn_CadastroDoCliente.Click
        Relatorio()
    End Sub
    Private Sub btn_FichaCadastral_Click(sender As Object, e As EventArgs) Handles btn_FichaCadastral.Click
        ' Text exactly 14 characters long sends the registration sheet to Relatorio_PF, and every
        ' other length sends it to Relatorio_PJ.
        If txt_NrCNPJ.Text.Length = 14 Then
            Relatorio_PF()
        Else
            Relatorio_PJ()
        End If
    End Sub

    Private Sub txt_Classificacao_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Classificacao.GotFocus
        ComFocus(txt_Classificacao, "Código da Classificação.", 1)
    End Sub
    Private Sub txt_Classificacao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Classificacao.LostFocus
        SemFocus(txt_Classificacao, 1)
    End Sub
    Private Sub txt_Classificacao_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Classificacao.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Classificacao_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_Classificacao_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Classificacao.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub
    ''' <summary>
    ''' Mirrors the salesperson check but queries TBL_ENTIDADES_CLASSIFICACAO with no branch filter.
    ''' An unknown code cancels validation, and non-numeric text clears the label.
    ''' </summary>
    Private Sub txt_Classificacao_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Classificacao.Validating
        Try
            If txt_Classificacao.Text = txt_DescCampo Then Exit Sub
            Dim Sql As String
            If IsNumeric(txt_Classificacao.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Classificação."
                Application.DoEvents()

                Dim Rst As New ADODB.Recordset

                With Rst
                    .ActiveConnection = CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Typing 12 gives "SELECT DS_CLASSIFICACAO FROM
                    ' DBO.TBL_ENTIDADES_CLASSIFICACAO WHERE CD_CLASSIFICACAO = 12", where the
                    ' leading space of the second literal keeps WHERE and the column apart.
                    Sql = "SELECT DS_CLASSIFICACAO FROM DBO.TBL_ENTIDADES_CLASSIFICACAO WHERE" &
                            " CD_CLASSIFICACAO = " & txt_Classificacao.Text
                    Abrir_RecordSet(MethodInfo.GetCurrentMethod.Name, Me.Name, Rst, Sql)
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
                lbl_Classificacao.Text = ""
                Provider_Erro(frm_Principal.ErrorProvider, txt_Classificacao, "")
            End If
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Uses frm_PesqPadrao with "frm_Entidades_Classificacao", while the salesperson search uses
    ''' frm_PesqEntidades with "frm_Vendedor".
    ''' </summary>
    Private Sub btn_Classificacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Classificacao.Click
        Try
            frm_Nome = Me.Name & "_Classificacao"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Entidades_Classificacao")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_OBS_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_OBS.GotFocus
        ComFocus(txt_OBS, "Observações Gerais.", 0)
    End Sub
    Private Sub txt_OBS_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_OBS.LostFocus
        SemFocus(txt_OBS, 1)
    End Sub

    Private Sub txt_DtAniversario_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtAniversario.GotFocus
        Try
            ComFocus(txt_DtAniversario, "Data de Aniversário.", 0)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub txt_DtAniversario_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtAniversario.KeyPress
        ' Letras takes and returns the character itself, unlike the Numeros filter, which goes
        ' through integer codes.
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_DtAniversario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtAniversario.LostFocus
        Try
            SemFocus(txt_DtAniversario, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Non-blank text is handed with the box to Format_Data, whose result goes through CBool. A
    ''' false result cancels validation, and a blank box only clears the error marker.
    ''' </summary>
    Private Sub txt_DtAniversario_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtAniversario.Validating
        Try
            If Trim(txt_DtAniversario.Text) <> "" Then
                If Not CBool(Format_Data(txt_DtAniversario, txt_DtAniversario.Text)) Then
                    e.Cancel = True
                End If
            Else
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtAniversario, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Complemento_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Complemento.GotFocus
        ComFocus(txt_Complemento, "Complemento do Endereço.", 0)
    End Sub
    Private Sub txt_Complemento_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Complemento.KeyPress
        e.KeyChar = Letras(e.KeyChar)
    End Sub
    Private Sub txt_Complemento_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Complemento.LostFocus
        SemFocus(txt_Complemento, 1)
    End Sub

    ''' <summary>
    ''' Has no body and no Handles clause, so nothing happens unless it is called directly.
    ''' </summary>
    Private Sub web_DocumentCompleted()
    End Sub

End Class
