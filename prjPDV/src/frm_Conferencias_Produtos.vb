' Lets a user check a sale document's items by scanning or typing product codes and comparing the
' counts with the document. On Shown, the calling form's name picks which source is read: a
' budget, a sale invoice or another invoice. Its items are copied into a temporary table, tagged
' with the current user code. The grid then reads this user's rows from the object named in
' Carrega_Grid_Itens and colours each row. Each accepted code adds a quantity to the rows of that
' material, recomputes the difference and reloads the grid. Autorizar only proceeds when no
' rose-coloured row is left, so the grid colours decide whether the check can be completed.
Imports ADODB
Imports System.ComponentModel
Imports System.Data.OleDb

Public Class frm_Conferencias_Produtos
    ''' <summary>
    ''' Copied from the global frm_Nome in the Shown handler. Pesquisar and Autorizar branch on it,
    ''' and any name other than the three known forms makes either method dispose the form.
    ''' </summary>
    Dim frm_Conferencia As String = ""
    ''' <summary>
    ''' Document number read from the calling form. It is joined unquoted into the SQL, so it must
    ''' be numeric text. It is also shown in the confirmation message.
    ''' </summary>
    Dim Cod_Lancamento As String = ""
    ''' <summary>
    ''' Read from system settings in Load. When true, every matched scan opens the quantity window,
    ''' the same as checking btn_Digitar_Quantidade.
    ''' </summary>
    Dim X_Digitar_Quantidade As Boolean = False
    ''' <summary>
    ''' Read from system settings in Load. When true, a code that finds no material is searched
    ''' again with an extra identification condition.
    ''' </summary>
    Dim X_Pesquisa_Cod_Identificacao_Vinculado As Boolean = False

    ''' <summary>
    ''' Shared by every reload in Carrega_Grid_Itens. The binding source feeds both the grid and
    ''' Nav_Bar, so both follow the same current row.
    ''' </summary>
    Dim Ds_Pesquisa_Itens As New DataSet
    Dim Bs_Pesquisa_Itens As New BindingSource
    Dim Dt_Adapter_Itens As OleDbDataAdapter

    ''' <summary>
    ''' Takes the icons by index from the main form's shared image list, which Nav_Bar also uses as
    ''' its own list.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try
            With Me
                .Nav_Bar.ImageList = frm_Principal.img_Menus

                .btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
                .btn_Sair.Image = frm_Principal.img_Menus.Images(9)
                .btn_Autorizar.Image = frm_Principal.img_Menus.Images(20)
                .btn_Digitar_Quantidade.Image = frm_Principal.img_Menus.Images(119)
                .btn_Ocultar_Conferidos.Image = frm_Principal.img_Menus.Images(124)
            End With
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Deletes this user's earlier rows before inserting, so a new check never mixes with a
    ''' previous one. It then copies the chosen document's items, tagged with the user code, and
    ''' loads the grid with all rows shown.
    ''' </summary>
    Private Sub Pesquisar()
        Try
            frm_Principal.st_Status.Text = "Aguarde... Limpando Dados Temporários."
            Application.DoEvents()

            CnBanco.Execute("DELETE FROM DBO.TMP_CONFERENCIA_TRANSFERENCIAS WHERE CD_USUARIO = " & Codigo_Usuario)

            Select Case frm_Conferencia
                Case "frm_Importar_DAV"
                    Cod_Lancamento = frm_Importar_DAV.txt_Codigo.Text
                    frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Orçamento."
                    Application.DoEvents()

                    ' Only the budget branch fills NR_QUANTIDADE_DIFERENCA, with the full
                    ' quantity, so before any scan the difference equals the ordered amount. The
                    ' invoice branches leave that column unset until the first scan of a material
                    ' computes it.
                    CnBanco.Execute("INSERT INTO DBO.TMP_CONFERENCIA_TRANSFERENCIAS (CD_LANCAMENTO,    CD_USUARIO,          CD_ITEM, CD_MATERIAL, CD_CODBARRA, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE_LANCAMENTO, NR_QUANTIDADE_DIFERENCA)" & _
                    "SELECT                                          CD_ORCAMENTO, " & Codigo_Usuario & ",  CD_ITEM, CD_MATERIAL, CD_CODBARRA, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE,            NR_QUANTIDADE FROM DBO.SEL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & Cod_Lancamento)
                Case "frm_Notas_Faturamento"
                    Cod_Lancamento = frm_Notas_Faturamento.lbl_Cod.Text
                    frm_Principal.st_Status.Text = "Aguarde... Gerando Dados NF Venda."
                    Application.DoEvents()

                    CnBanco.Execute("INSERT INTO DBO.TMP_CONFERENCIA_TRANSFERENCIAS (CD_LANCAMENTO,     CD_USUARIO,          CD_ITEM, CD_MATERIAL, CD_CODBARRA, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE_LANCAMENTO)" & _
                    "SELECT                                          CD_LANCAMENTO, " & Codigo_Usuario & ",  CD_ITEM, CD_MATERIAL, CD_CODBARRA, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE FROM DBO.SEL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = " & Cod_Lancamento)
                Case "frm_Outras_Notas"
                    Cod_Lancamento = frm_Outras_Notas.lbl_Cod.Text
                    frm_Principal.st_Status.Text = "Aguarde... Gerando Dados NF Outras."
                    Application.DoEvents()

                    CnBanco.Execute("INSERT INTO DBO.TMP_CONFERENCIA_TRANSFERENCIAS (CD_LANCAMENTO,  CD_USUARIO,          CD_ITEM, CD_MATERIAL, CD_CODBARRA, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE_LANCAMENTO)" & _
                    "SELECT                                          CD_NOTA,    " & Codigo_Usuario & ",  CD_ITEM, CD_MATERIAL, CD_CODBARRA, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE FROM DBO.SEL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = " & Cod_Lancamento)
                ' An unknown caller ends here. The form is disposed before any grid load, so
                ' nothing can be checked.
                Case Else
                    MsgBox("Dados dos Produtos não Encontrado!", vbExclamation, My.Application.Info.Title)
                    Me.Dispose()

                    Exit Sub
            End Select

            Call Carrega_Grid_Itens(False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from the database on every call and repaints every row. A row turns green
    ''' only when it is flagged 'Sim' and its scanned quantity equals its document quantity. For
    ''' example, with a document quantity of 10, a scanned 6 or 12 stays rose and a scanned 10 turns
    ''' green. When X_Ocultar_Conferido is true, only unchecked rows are read and all of them are
    ''' painted rose without comparing.
    ''' </summary>
    Private Sub Carrega_Grid_Itens(Optional ByVal X_Ocultar_Conferido As Boolean = False)
        Try
            Const NomeTabela As String = "SRE_TMP_CONFERENCIA_TRANSFERENCIAS"
            Dim Sql_Itens As String = ""
            Dim Str As String = ""

            ' Without this, Fill would append to the rows already held under the same table name
            ' and duplicate them.
            Ds_Pesquisa_Itens.Clear()

            If (X_Ocultar_Conferido = True) Then
                ' The flag becomes the text 'Sim' or 'Não' in SQL, and the colour loop below
                ' compares against that text.
                Sql_Itens = "SELECT CD_ID, CD_LANCAMENTO, CD_ITEM, CD_USUARIO, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE_LANCAMENTO, NR_QUANTIDADE_COLETOR, NR_QUANTIDADE_DIFERENCA, CD_CODBARRA, CASE WHEN X_CONFERIDO = 1 THEN 'Sim' ELSE 'Não' END AS X_CONFERIDO FROM DBO." & NomeTabela & " WHERE CD_USUARIO = " & Codigo_Usuario & " AND X_CONFERIDO = 0 ORDER BY CD_LANCAMENTO"
            Else
                Sql_Itens = "SELECT CD_ID, CD_LANCAMENTO, CD_ITEM, CD_USUARIO, CD_MATERIAL, DS_MATERIAL, DS_UNIDADE, NR_QUANTIDADE_LANCAMENTO, NR_QUANTIDADE_COLETOR, NR_QUANTIDADE_DIFERENCA, CD_CODBARRA, CASE WHEN X_CONFERIDO = 1 THEN 'Sim' ELSE 'Não' END AS X_CONFERIDO FROM DBO." & NomeTabela & " WHERE CD_USUARIO = " & Codigo_Usuario & " ORDER BY CD_LANCAMENTO"
            End If

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()

            ' Builds a new OleDb adapter on each call, from the ADO connection's connection
            ' string.
            Dt_Adapter_Itens = New OleDbDataAdapter(Sql_Itens, CnBanco.ConnectionString)
            Dt_Adapter_Itens.Fill(Ds_Pesquisa_Itens, NomeTabela)

            Bs_Pesquisa_Itens.DataSource = Ds_Pesquisa_Itens
            Bs_Pesquisa_Itens.DataMember = Ds_Pesquisa_Itens.Tables(NomeTabela).TableName

            Me.Nav_Bar.BindingSource = Bs_Pesquisa_Itens

            Me.dgv_Detalhamento.DataSource = Bs_Pesquisa_Itens
            Me.dgv_Detalhamento.SelectionMode = DataGridViewSelectionMode.CellSelect

            Dim Cor_Fundo_Verde As System.Drawing.Color = System.Drawing.ColorTranslator.FromHtml("#D2FAD9")

            ' Runs after binding so the cells hold data. Autorizar later reads these colours as
            ' the pending marker, so any change to this rule changes what can be authorized.
            For Item As Int64 = 0 To Me.dgv_Detalhamento.RowCount - 1
                If (X_Ocultar_Conferido = True) Then
                    Me.dgv_Detalhamento.Rows(Item).DefaultCellStyle.BackColor = Color.MistyRose
                Else
                    If (Me.dgv_Detalhamento.Rows(Item).Cells.Item("X_CONFERIDO").Value = "Sim") Then
                        If (Me.dgv_Detalhamento.Rows(Item).Cells.Item("NR_QUANTIDADE_COLETOR").Value = Me.dgv_Detalhamento.Rows(Item).Cells.Item("NR_QUANTIDADE_LANCAMENTO").Value) Then
                            Me.dgv_Detalhamento.Rows(Item).DefaultCellStyle.BackColor = Cor_Fundo_Verde
                        Else
                            Me.dgv_Detalhamento.Rows(Item).DefaultCellStyle.BackColor = Color.MistyRose
                        End If
                    Else
                        Me.dgv_Detalhamento.Rows(Item).DefaultCellStyle.BackColor = Color.MistyRose
                    End If
                End If
            Next

            Str = String.Empty
            Sql_Itens = String.Empty

            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Looks up the columns by name, so they must already exist when Load runs, before any data is
    ''' bound. A missing name throws and is reported through Trata_Erros. Turning off
    ''' AutoGenerateColumns keeps binding from adding columns for the other query fields.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            With Me
                Me.dgv_Detalhamento.Columns("CD_ITEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                Me.dgv_Detalhamento.Columns("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                Me.dgv_Detalhamento.Columns("DS_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
                Me.dgv_Detalhamento.Columns("NR_QUANTIDADE_LANCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                Me.dgv_Detalhamento.Columns("NR_QUANTIDADE_COLETOR").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                Me.dgv_Detalhamento.Columns("NR_QUANTIDADE_DIFERENCA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
                Me.dgv_Detalhamento.AutoGenerateColumns = False
            End With
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Clears the global frm_Chamou so the next opener starts without a caller name, then releases
    ''' the form.
    ''' </summary>
    Private Sub frm_Conferencias_Produtos_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Chamou = String.Empty
            Me.Dispose()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Keys.Enter and Keys.Escape have the values 13 and 27, which equal the character codes
    ''' returned by Asc. Enter moves focus through Enter_Tab, and Escape closes the form.
    ''' </summary>
    Private Sub frm_Conferencias_Produtos_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            Select Case Asc(e.KeyChar)
                Case Keys.Enter
                    Call Enter_Tab(Me, e)
                Case Keys.Escape
                    Me.Close()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' The setting values arrive as text and are converted to Boolean on assignment. If no table or
    ''' row comes back, both flags stay False.
    ''' </summary>
    Private Sub frm_Conferencias_Produtos_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        Try
            Me.lbl_Produto.Text = ""

            Call Alinha_Header()

            Dim Ds_Configuracoes_Padroes As New DataSet

            Ds_Configuracoes_Padroes = Get_Configuracoes_Padrao_Sistema()

            If (Ds_Configuracoes_Padroes.Tables.Count > 0) Then
                If (Ds_Configuracoes_Padroes.Tables(0).Rows.Count > 0) Then
                    X_Digitar_Quantidade = Ds_Configuracoes_Padroes.Tables(0).Rows(0).Item("X_DIGITAR_QUANTIDADE_CONFERENCIA_PRODUTOS").ToString
                    X_Pesquisa_Cod_Identificacao_Vinculado = Ds_Configuracoes_Padroes.Tables(0).Rows(0).Item("X_PESQUISA_CODIGO_IDENTIFICACAO_VINCULADOS").ToString
                End If
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' frm_Conferencia must be set before Pesquisar, because Pesquisar branches on it to choose the
    ''' source document.
    ''' </summary>
    Private Sub frm_Conferencias_Produtos_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)

            frm_Conferencia = frm_Nome

            Call Pesquisar()

            Me.WindowState = FormWindowState.Maximized
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' An empty grid ends the method silently. Any rose row blocks with a message, and the
    ''' confirmation defaults to No. Only a budget gets its checked flag written back. The two
    ''' invoice sources show the success message and close without writing anything.
    ''' </summary>
    Private Sub Autorizar()
        Try
            If (Me.dgv_Detalhamento.RowCount <= 0) Then
                Exit Sub
            End If

            Dim X_Pendente As Boolean = False

            For Item As Int64 = 0 To Me.dgv_Detalhamento.RowCount - 1
                ' Tests the painted colour rather than the data, so the result follows whatever
                ' Carrega_Grid_Itens last drew. In the hidden-checked view every visible row is
                ' rose, so any unchecked row blocks. If that view shows no rows, the RowCount test
                ' above ends the method without a message.
                If (Me.dgv_Detalhamento.Rows(Item).DefaultCellStyle.BackColor = Color.MistyRose) Then
                    X_Pendente = True
                End If
            Next

            If (X_Pendente = True) Then
                MsgBox("Existem Produtos que não foram Validados na Conferência!", vbExclamation, My.Application.Info.Title)

                Exit Sub
            End If

            If (MsgBox("Confirma Conferência do Lançamento Nr: " & Cod_Lancamento & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No) Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status de Conferência."
            Application.DoEvents()

            Select Case frm_Conferencia
                Case "frm_Importar_DAV"
                    CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET X_CONFERIDO = 1 WHERE CD_ORCAMENTO = " & Cod_Lancamento)
                    ' Runs after the update, with the same key filter, so GravarMD5 sees the row
                    ' with X_CONFERIDO already set.
                    Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", Cod_Lancamento), "TBL_ORCAMENTOS", "")
                ' Both invoice sources match here and fall through to the success message with no
                ' database change.
                Case "frm_Notas_Faturamento", "frm_Outras_Notas"
                Case Else
                    MsgBox("Dados dos Produtos não Encontrado!", vbExclamation, My.Application.Info.Title)
                    Me.Dispose()

                    Exit Sub
            End Select

            MsgBox("CONFERÊNCIA DO LANÇAMENTO REALIZADO COM SUCESSO!", vbInformation, My.Application.Info.Title)

            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    Private Sub btn_Autorizar_Click(sender As Object, e As EventArgs) Handles btn_Autorizar.Click
        Call Autorizar()
    End Sub
    Private Sub txt_Produto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Produto.GotFocus
        Call ComFocus(txt_Produto, "Código do Produto.", 0)
    End Sub
    Private Sub txt_Produto_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Produto.LostFocus
        Call SemFocus(txt_Produto, 1)
    End Sub
    ''' <summary>
    ''' Each typed character is passed through Funcoes.Letras, which can replace or suppress it.
    ''' </summary>
    Private Sub txt_Produto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Produto.KeyPress
        e.KeyChar = Funcoes.Letras(e.KeyChar)
    End Sub
    ''' <summary>
    ''' The main scanning path. Text equal to txt_DescCampo is skipped, and non-numeric text only
    ''' clears the label and the error. A number is looked up as a barcode or identification code
    ''' among active materials. The material's filial field must be null, equal to Codigo_Filial, or
    ''' contain it in a semicolon list at the start, middle or end. For example, filial 3 matches
    ''' "3", "3;5", "1;3;5" and "1;3".
    ''' </summary>
    Private Sub txt_Produto_Validating(ByVal sender As Object, ByVal e As CancelEventArgs) Handles txt_Produto.Validating
        Try
            If (txt_Produto.Text = txt_DescCampo) Then
                Exit Sub
            End If

            If (Not IsNumeric(txt_Produto.Text)) Then
                Me.lbl_Produto.Text = ""

                Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")
            Else
                Call Loading_Inicia()

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Produto."
                Application.DoEvents()

                Dim RecAux As New Recordset
                Dim Str_Sql As String = ""
                Dim Qtd_Padrao_Quantidade As String = ""

                With RecAux
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Str_Sql = "SELECT CD_MATERIAL, DS_MATERIAL, NR_INDICE_CALCULO_QUANTIDADE_PESO FROM DBO.SEL_MATERIAIS WHERE (CD_CODBARRA = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "') AND (X_ATIVO = 1) AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"
                    Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RecAux, Str_Sql)

                    Str_Sql = String.Empty

                    ' The second search runs only when the setting is on and the first search
                    ' found nothing. It closes the open recordset before reusing it.
                    If (X_Pesquisa_Cod_Identificacao_Vinculado = True) Then
                        If (.RecordCount = 0) Then
                            If (.State = 1) Then
                                .Close()
                            End If

                            ' Inserts the text returned by
                            ' Funcoes.Get_Materiais_Codigo_Identificacao inside the same OR group
                            ' as the barcode and identification tests.
                            Str_Sql = "SELECT CD_MATERIAL, DS_MATERIAL,NR_INDICE_CALCULO_QUANTIDADE_PESO FROM DBO.SEL_MATERIAIS WHERE (CD_CODBARRA = '" & txt_Produto.Text & "' OR CD_IDENTIFICACAO = '" & txt_Produto.Text & "'" & Funcoes.Get_Materiais_Codigo_Identificacao(txt_Produto.Text, False, "") & ") AND (X_ATIVO = 1) AND (CD_FILIAL_MATERIAL IS NULL OR CD_FILIAL_MATERIAL = '" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & ";%' OR CD_FILIAL_MATERIAL LIKE '%;" & Codigo_Filial & "' OR CD_FILIAL_MATERIAL LIKE '" & Codigo_Filial & ";%')"
                            Call Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, RecAux, Str_Sql)

                            Str_Sql = String.Empty
                        End If
                    End If

                    ' When nothing is found, cancelling validation keeps focus in the box after it
                    ' is cleared.
                    If (.RecordCount = 0) Then
                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "Nenhum Produto com este Código.")

                        txt_Produto.Text = ""
                        lbl_Produto.Text = ""

                        txt_Produto.Focus()

                        Call Loading_Fim()

                        e.Cancel = True
                    Else
                        ' The weight index is held as text and converted again with CDbl where it
                        ' is used as a multiplier.
                        Qtd_Padrao_Quantidade = CDbl(.Fields("NR_INDICE_CALCULO_QUANTIDADE_PESO").Value)

                        ' Replaces the typed barcode with the material code that was found.
                        Me.txt_Produto.Text = .Fields("CD_MATERIAL").Value
                        Me.lbl_Produto.Text = .Fields("DS_MATERIAL").Value

                        ' Only the first grid row holding this material triggers an update. A
                        ' material that is absent from the grid is accepted but changes no
                        ' quantity.
                        For Item As Int64 = 0 To Me.dgv_Detalhamento.RowCount - 1
                            If (Me.dgv_Detalhamento.Rows(Item).Cells.Item("CD_MATERIAL").Value = .Fields("CD_MATERIAL").Value) Then
                                ' The count defaults to 1. The checks below read lbl_NrQuantidade
                                ' after the optional quantity window, so they use whatever it
                                ' holds by then.
                                Me.lbl_NrQuantidade.Text = 1

                                If ((X_Digitar_Quantidade = True Or Me.btn_Digitar_Quantidade.Checked = True)) Then
                                    Call Centra_Pesquisa_Sem_Maximizar(frm_Conferencias_Produtos_Quantidades)
                                End If

                                ' Non-numeric text becomes 0, which the next test then rejects.
                                If (Not (IsNumeric(Me.lbl_NrQuantidade.Text))) Then
                                    Me.lbl_NrQuantidade.Text = 0
                                End If

                                If (CDbl(lbl_NrQuantidade.Text) <= 0) Then
                                    MsgBox("Quantidade deve ser Maior que Zero!", vbExclamation, My.Application.Info.Title)

                                    If (Me.txt_Produto.Enabled) Then
                                        Me.txt_Produto.Focus()
                                    End If

                                    ' Exit Sub skips the common cleanup further down, so the
                                    ' recordset and the loading indicator are closed here first.
                                    .Close()
                                    Call Loading_Fim()

                                    Exit Sub
                                End If

                                ' Upper limit for one scan. The same cleanup happens before
                                ' leaving.
                                If (CDbl(lbl_NrQuantidade.Text) > 99999) Then
                                    MsgBox("Quantidade Máxima Permitida: 99.999,00", vbExclamation, My.Application.Info.Title)

                                    If (Me.txt_Produto.Enabled) Then
                                        Me.txt_Produto.Focus()
                                    End If

                                    .Close()
                                    Call Loading_Fim()

                                    Exit Sub
                                End If

                                ' Applies the material's weight index as a multiplier only when it
                                ' is positive. For example, an index of 0.5 with a count of 4 adds
                                ' 2. An index of zero or less leaves the count unchanged.
                                If (CDbl(Qtd_Padrao_Quantidade) > 0) Then
                                    Me.lbl_NrQuantidade.Text = CDbl(Qtd_Padrao_Quantidade) * CDbl(lbl_NrQuantidade.Text)
                                End If

                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Dados Produto."
                                Application.DoEvents()

                                ' CDbl text may use a comma for decimals under the current
                                ' culture, and SQL needs a dot, so 2,5 is sent as 2.5. The
                                ' statement flags and adds to every row of this material for this
                                ' user, not only the first grid row.
                                CnBanco.Execute("UPDATE DBO.TMP_CONFERENCIA_TRANSFERENCIAS SET X_CONFERIDO = 1, NR_QUANTIDADE_COLETOR = NR_QUANTIDADE_COLETOR + " & Replace((CDbl(lbl_NrQuantidade.Text)), ",", ".") & " WHERE CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & " AND CD_USUARIO = " & Codigo_Usuario)

                                frm_Principal.st_Status.Text = "Aguarde... Atualizando Quantidade Diferença."
                                Application.DoEvents()

                                ' Runs as a separate statement after the addition, so it uses the
                                ' new total. For example, a document quantity of 10 and a scanned
                                ' total of 6 give 4, and a total of 12 gives -2.
                                CnBanco.Execute("UPDATE DBO.TMP_CONFERENCIA_TRANSFERENCIAS SET NR_QUANTIDADE_DIFERENCA = NR_QUANTIDADE_LANCAMENTO - NR_QUANTIDADE_COLETOR WHERE CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & " AND CD_USUARIO = " & Codigo_Usuario)

                                Exit For
                            End If
                        Next

                        ' Reloads all rows and repaints them, whatever state
                        ' btn_Ocultar_Conferidos is in.
                        Call Carrega_Grid_Itens(False)

                        Call Provider_Erro(frm_Principal.ErrorProvider, txt_Produto, "")

                        txt_Produto.Text = ""
                        txt_Produto.Focus()
                    End If

                    .Close()

                    RecAux = Nothing
                End With
            End If

            ' Reached on both the numeric and non-numeric paths, so focus returns to the box and
            ' the loading indicator ends either way.
            If (Me.txt_Produto.Enabled) Then
                Me.txt_Produto.Focus()
            End If

            Call Loading_Fim()
        Catch ex As Exception
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
    ''' <summary>
    ''' Rereads the grid in the chosen mode. Hiding checked rows also paints every remaining row
    ''' rose, which Autorizar treats as pending.
    ''' </summary>
    Private Sub btn_Ocultar_Conferidos_Click(sender As Object, e As EventArgs) Handles btn_Ocultar_Conferidos.Click
        If (btn_Ocultar_Conferidos.Checked = True) Then
            Call Carrega_Grid_Itens(True)
        Else
            Call Carrega_Grid_Itens(False)
        End If
    End Sub
End Class
