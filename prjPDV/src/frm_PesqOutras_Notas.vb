''' <summary>
''' Searches issued notes in the SEL_NOTAS_EMITIDAS view and hands the chosen note's code back to
''' the form that opened this one. Pesquisar builds a WHERE clause from the period shown on the main
''' form, the branch and company, and the field, method and text the user picked, then binds the
''' result to the grid and the navigation bar through one BindingSource. Selecionar copies CD_NOTA
''' of the current row into the shared Codigo_Pesquisado and closes the form. The shared frm_Chamou
''' decides whether a value is returned, and FormClosed clears it and frm_Nome, so the caller must
''' read Codigo_Pesquisado after the close.
''' </summary>
Public Class frm_PesqOutras_Notas

    Dim Filtro_Importacao As String

    ''' <summary>
    ''' Reuses the main form's image list for the navigation bar and the buttons, so the indexes
    ''' used here must match the order of images in frm_Principal.img_Menus.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            Nav_Bar.ImageList = frm_Principal.img_Menus
            btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            btn_MultiSelecao.Image = frm_Principal.img_Menus.Images(11)
            btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            btn_Sair.Image = frm_Principal.img_Menus.Images(9)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the filter as a chain of " AND (...)" terms on top of "(CD_NOTA &gt; 0)", which
    ''' always holds, so every later term can simply be appended. For example, with a nonzero
    ''' Codigo_Usuario, field 1 and text 123, the filter becomes "(CD_NOTA &gt; 0) AND (CD_FILIAL =
    ''' f) AND (CD_EMPRESA = e)", then the period term if present, then " AND (NR_DOCUMENTO = 123)".
    ''' </summary>
    Private Sub Pesquisar()
        Try
            ' Same fallback as in the Shown handler, so a search still has a caller name if it
            ' runs before Shown has set one.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            Dim sSQL As String
            Dim sCampos As String
            Dim dsData As New DataSet
            Dim bsBind As New BindingSource

            ' Apostrophes are removed because the text is pasted inside quoted SQL literals in the
            ' LIKE and CNPJ cases, where an apostrophe would end the literal.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

            ' The search stops here without touching the grid when Get_Texto_Pesquisa returns
            ' False.
            If Not (Get_Texto_Pesquisa(txt_Texto, False)) Then
                Exit Sub
            End If

            sSQL = "(CD_NOTA > 0)"

            ' A user code of zero skips the branch and company restriction, so those searches span
            ' all branches and companies.
            If Codigo_Usuario <> 0 Then
                sSQL = sSQL & " AND (CD_FILIAL = " & Codigo_Filial & ") AND (CD_EMPRESA = " & Codigo_Empresa & ")"
            End If

            ' The period label is read by position: characters 1 to 10 hold the start date and the
            ' text from position 14 holds the end date. The period term is added only when both
            ' parts parse as dates, so a blank or malformed label searches without a date range.
            If IsDate(Mid(frm_Principal.st_Periodo.Text, 1, 10)) And IsDate(Mid(frm_Principal.st_Periodo.Text, 14, 24)) Then
                ' Dates are sent as yyyy-MM-dd strings and converted on the server with style 102,
                ' so the query does not depend on the client's date format.
                sSQL = sSQL & " AND (DT_EMISSAO BETWEEN " &
                    "CONVERT(DATETIME, '" & Format(CDate(Mid(frm_Principal.st_Periodo.Text, 1, 10)), "yyyy-MM-dd") & "', 102) AND " &
                    "CONVERT(DATETIME, '" & Format(CDate(Mid(frm_Principal.st_Periodo.Text, 14, 24)), "yyyy-MM-dd") & "', 102))"
            End If

            ' The case numbers must match the item order of cmb_Campos. The same numbering is used
            ' in the GotFocus, KeyPress and SelectedIndexChanged handlers, so all four must change
            ' together.
            If Trim(txt_Texto.Text) <> "" Then
                Select Case cmb_Campos.SelectedIndex
                    Case 0                          'CODIGO
                        ' CLng throws on text that is not a whole number, and the Catch below
                        ' reports it, so no query runs for that input.
                        sSQL = sSQL & " AND (CD_NOTA =" & CLng(txt_Texto.Text) & ")"
                    Case 1                          'DOCUMENTO
                        sSQL = sSQL & " AND (NR_DOCUMENTO = " & CLng(txt_Texto.Text) & ")"
                    Case 2                          'NOME
                        ' Method 0 matches names that start with the text, and any other method
                        ' matches the text anywhere in the name.
                        If cmb_Metodo.SelectedIndex = 0 Then
                            sSQL = sSQL & " AND (DS_ENTIDADE Like '" & txt_Texto.Text & "%')"
                        Else
                            sSQL = sSQL & " AND (DS_ENTIDADE Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 3                          'DATA DE EMISSAO
                        ' When Format_Data rejects the typed date, the search ends without
                        ' querying.
                        If Not CBool(Format_Data(txt_Texto, txt_Texto.Text)) Then Exit Sub

                        sSQL = sSQL & " AND DT_EMISSAO = CONVERT(DATETIME, '" & Format(CDate(txt_Texto.Text), "yyyy-MM-dd") & "', 102)"
                    Case 4                          'STATUS
                        sSQL = sSQL & " AND (CD_STATUS = " & CLng(txt_Texto.Text) & ")"
                    Case 5                          'TICKET PESAGEM
                        sSQL = sSQL & " AND (CD_CEREAIS = " & CLng(txt_Texto.Text) & ")"
                    Case 6                          'CODIGO DA ENTIDADE
                        sSQL = sSQL & " AND (CD_ENTIDADE = " & CLng(txt_Texto.Text) & ")"
                    Case 7                          'OBSERVACOES
                        If cmb_Metodo.SelectedIndex = 0 Then
                            sSQL = sSQL & " AND (DS_OBS Like '" & txt_Texto.Text & "%')"
                        Else
                            sSQL = sSQL & " AND (DS_OBS Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 8                          'TIPO DE DOCUMENTO
                        If cmb_Metodo.SelectedIndex = 0 Then
                            sSQL = sSQL & " AND (DS_TIPODOCUMENTO Like '" & txt_Texto.Text & "%')"
                        Else
                            sSQL = sSQL & " AND (DS_TIPODOCUMENTO Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 9                          'CIDADE
                        If cmb_Metodo.SelectedIndex = 0 Then
                            sSQL = sSQL & " AND (DS_CIDADE_ENTIDADE Like '" & txt_Texto.Text & "%')"
                        Else
                            sSQL = sSQL & " AND (DS_CIDADE_ENTIDADE Like '%" & txt_Texto.Text & "%')"
                        End If
                    Case 10                         'CGC
                        ' The database function is applied to the stored document number, and the
                        ' typed text is compared with its result exactly as entered.
                        sSQL = sSQL & " AND (DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ_ENTIDADE) = '" & txt_Texto.Text & "')"
                    Case 11                         'CODIGO DA SERIE DA NF
                        sSQL = sSQL & " AND (CD_SERIE_NF = " & CLng(txt_Texto.Text) & ")"
                    Case 12                         'SERIE DA NF DANFE
                        sSQL = sSQL & " AND (NR_SERIE_DANFE = " & CLng(txt_Texto.Text) & ")"
                End Select
            End If

            ' With method 1 the whole filter is passed through Monta_Filtro_Like, and its result
            ' replaces the filter built so far.
            If cmb_Metodo.SelectedIndex = 1 Then
                sSQL = Monta_Filtro_Like(sSQL, txt_Texto)
            End If

            ' With search text, every column of the view is returned. Without it, a fixed column
            ' list is used, in which DS_OPERACAO is derived: CD_OPERACAO 1 gives 'ENTRADA' and any
            ' other value gives 'SAIDA'. Both queries list the newest note code first.
            If Trim(txt_Texto.Text) <> "" Then
                sCampos = "SELECT * FROM DBO.SEL_NOTAS_EMITIDAS WHERE (" & sSQL & ") ORDER BY CD_NOTA DESC"
            Else
                sCampos = "SELECT CD_NOTA, CD_STATUS, CD_FILIAL, CD_SERIE_NF, DS_SERIE_NF, NR_SERIE_DANFE, CD_STATUS_INTEGRACAO_MIVORIO, CD_CHAVE_MIVORIO_TRIBUTARIO, NR_CPFCNPJ_ENTIDADE, CD_TIPODOCUMENTO, DS_CIDADE_ENTIDADE, DS_UF_ENTIDADE, DS_TIPODOCUMENTO, DS_ENTIDADE, DS_STATUS_NFE_RETORNO, DT_EMISSAO, NR_DOCUMENTO, VL_TOTAL, CASE CD_OPERACAO WHEN 1 then 'ENTRADA' ELSE 'SAIDA' END AS DS_OPERACAO FROM DBO.SEL_NOTAS_EMITIDAS WHERE (" & sSQL & ") ORDER BY CD_NOTA DESC"
            End If

            ' DoEvents lets the status label repaint before the query blocks the UI thread.
            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."
            Application.DoEvents()
            Loading_Inicia()

            ' The next lines expect the result table to be named SEL_NOTAS_EMITIDAS inside dsData.
            ' That name is passed here.
            Call Set_Data_Pesquisa(sCampos, dsData, "SEL_NOTAS_EMITIDAS", 0)

            'AJUSTA RELACIONAMENTOS E FONTES DE DADOS DOS GRIDS
            bsBind.DataSource = dsData
            bsBind.DataMember = dsData.Tables("SEL_NOTAS_EMITIDAS").TableName
            ' The grid and the navigation bar share one BindingSource, so moving with either one
            ' changes the same current row that Selecionar reads.
            Nav_Bar.BindingSource = bsBind
            dgv_Pesquisa.DataSource = bsBind

            ' The message appears only when no rows come back. Otherwise focus moves to the grid
            ' so Enter can select a row at once.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Loading_Fim()

            sSQL = String.Empty
            sCampos = String.Empty

            st_Pesquisa.Text = "Pronto."

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Multi_Selecao()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            st_Pesquisa.Text = "Aguarde... Selecionando Dados."
            Select Case frm_Chamou
                Case ""
            End Select

            Close()
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Only the three listed callers receive a code. Any other caller, including an empty name,
    ''' just closes the form. The form closes in both cases, and the code is set before Close runs
    ''' because FormClosed clears the caller name.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            st_Pesquisa.Text = "Aguarde... Selecionando Dados."
            Select Case frm_Chamou
                Case "frm_Outras_Notas"
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells.Item("CD_NOTA").Value
                Case "frm_Custos_Desdobramentos"
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells.Item("CD_NOTA").Value
                Case "frm_Outras_Notas_Transferencia"
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells.Item("CD_NOTA").Value
                Case Else
            End Select

            Close()
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Columns(name) fails for a column the grid does not have, so each name here must exist in the
    ''' grid when the form loads. Turning off AutoGenerateColumns keeps later bindings from adding
    ''' columns beyond those already defined.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns("CD_NOTA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_FILIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_DOCUMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DT_EMISSAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_STATUS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_STATUS_INTEGRACAO_MIVORIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_CHAVE_MIVORIO_TRIBUTARIO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("CD_TIPODOCUMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("DS_UF_ENTIDADE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("NR_SERIE_DANFE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a hint for the chosen search field in the status bar each time the text box gets
    ''' focus, including the focus set by cmb_Campos_SelectedIndexChanged.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                Case 0                          'CODIGO
                    sta_Info.Text = "Código do Lançamento."
                Case 1                          'DOCUMENTO
                    sta_Info.Text = "Número do Documento."
                Case 2                          'ENTIDADE
                    sta_Info.Text = "Nome da Entidade."
                Case 3                          'DATA DE EMISSAO
                    sta_Info.Text = "Data de Emissão."
                Case 4                          'STATUS
                    sta_Info.Text = "Código do Status."
                Case 5                          'TICKET PESAGEM
                    sta_Info.Text = "Ticket de Pesagem."
                Case 6                          'CODIGO DA ENTIDADE
                    sta_Info.Text = "Código da Entidade."
                Case 7                          'OBSERVACOES
                    sta_Info.Text = "Observações."
                Case 8                          'TIPO DOCUMENTO
                    sta_Info.Text = "Tipo de Documento."
                Case 9                          'CIDADE ENTIDADE
                    sta_Info.Text = "Cidade da Entidade."
                Case 10                         'CNPJ/CPF ENTIDADE
                    sta_Info.Text = "CNPJ da Entidade."
                Case 11                         'CODIGO DA SERIE NF
                    sta_Info.Text = "Código da Série da Nota Fiscal."
                Case 12                         'SERIE DA NF DANFE
                    sta_Info.Text = "Série Danfe para Nota Fiscal."
            End Select

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing the shared caller name means the next search form that opens starts from frm_Nome
    ''' again instead of an old caller.
    ''' </summary>
    Private Sub frm_PesqOutras_Notas_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enter is only marked as handled here, while Esc closes the form, the same as the exit
    ''' button.
    ''' </summary>
    Private Sub frm_PesqOutras_Notas_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Select Case Asc(e.KeyChar)
                Case 13                 'ENTER
                    e.Handled = True
                Case 27                 'ESC
                    Me.Close()
            End Select
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the text box starts a search. Enter in the grid selects a row instead.
    ''' </summary>
    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            Select Case e.KeyCode
                Case Windows.Forms.Keys.Enter               'ENTER
                    Call Pesquisar()
            End Select
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each typed character is passed through Numeros for the numeric, date and CNPJ fields and
    ''' through Letras for the text fields, using the same field indexes as Pesquisar.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0, 1, 3, 4, 5, 6, 10, 11, 12                'CAMPOS NUMERICOS E DATA
                    e.KeyChar = ChrW(Numeros(AscW(e.KeyChar)))
                Case Else
                    e.KeyChar = Letras(e.KeyChar)
            End Select
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Changing the method repeats the search only when there is text, so an empty box does not
    ''' load the full list.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            If Trim(txt_Texto.Text) <> "" Then
                Pesquisar()
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The method combo is disabled for fields that are matched exactly. The text is cleared
    ''' because input for one field is usually invalid for another, and the focus call fires the
    ''' GotFocus hint for the new field.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0, 1, 3, 4, 5, 6, 10, 11, 12       'CAMPOS SEM METODO DE PESQUISA
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            txt_Texto.Text = ""
            txt_Texto.Focus()
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.LostFocus
        Try
            Call SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Header alignment runs at load, before any search has bound data.
    ''' </summary>
    Private Sub frm_PesqOutras_Notas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Alinha_Header()
    End Sub

    ''' <summary>
    ''' cmb_Campos is set before cmb_Metodo. When its index changes, its handler clears the text, so
    ''' the method change that follows does not start a search when the form opens.
    ''' </summary>
    Private Sub frm_PesqOutras_Notas_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            cmb_Campos.SelectedIndex = Codigo_Campo
            cmb_Metodo.SelectedIndex = X_Metodo

        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#Region "BARRA DE MENUS"
    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisar()
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This button selects the current row through the same path as a double-click or Enter in the
    ''' grid.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(sender As Object, e As EventArgs) Handles btn_MultiSelecao.Click
        Try
            Call Selecionar()
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Close()
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "DATA GRIDVIEW"
    ''' <summary>
    ''' A double-click returns the current row's code and closes the form.
    ''' </summary>
    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            '*** PASSAR O CODIGO PARA VARIAVEL GLOBAL VIA ENTER
            Select Case e.KeyCode
                Case Windows.Forms.Keys.Enter               'ENTER
                    Call Selecionar()
            End Select
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

#Region "AJUDA"
    ''' <summary>
    ''' Passes both the table name and the view name this form searches to the shared information
    ''' dialog.
    ''' </summary>
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            Call Informacao_Tabelas(Me, "TBL_NOTAS_EMITIDAS", "SEL_NOTAS_EMITIDAS")
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

End Class
