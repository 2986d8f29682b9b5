''' <summary>
''' Lets the user search the current branch's materials and sends the chosen code and name back to
''' the form that opened it. The shared frm_Chamou string names that caller: it is copied from
''' frm_Nome on load and cleared on close, and it decides both the filters in Pesquisar and the
''' target in Selecionar. Pesquisar builds a WHERE clause with at most one OleDb parameter, fills a
''' DataSet and binds it to the grid and navigator. Double click, Enter or the selection button runs
''' Selecionar, which writes to the caller and closes. Name text already typed on the caller
''' triggers an automatic search when the form is shown.
''' </summary>
Public Class frm_PesqMateriais
    ''' <summary>
    ''' Name of the report form's text box that receives the material code. It is reset to empty in
    ''' Shown and compared with control names in the three report routines.
    ''' </summary>
    Dim txt_Relatorio As String
    ''' <summary>
    ''' Name of the report form's label that receives the description or "SELEÇÃO MULTIPLA". It is
    ''' handled the same way as txt_Relatorio.
    ''' </summary>
    Dim lbl_Relatorio As String
    ''' <summary>
    ''' Branch flag read from X_NOME_VENDA_MATERIAIS. It is False when the branch has no settings
    ''' row.
    ''' </summary>
    Dim X_Nome_Venda_Produto As Boolean
    ''' <summary>
    ''' Set when Shown or Get_Campo_Digitado_Relatorios copies non-numeric text from the caller into
    ''' the search box. Shown checks it to run Pesquisar at once.
    ''' </summary>
    Dim X_Pesquisa_Nome_Digitado As Boolean = False
    ''' <summary>
    ''' The branch's NR_RENASEM. It is empty when the column is NULL or when no branch row exists.
    ''' </summary>
    Dim Ds_Renasem As String

    ''' <summary>
    ''' Reads the single settings row for Codigo_Filial and Codigo_Empresa into the two branch
    ''' fields. Load calls it after Alinha_Header.
    ''' </summary>
    Private Sub Carrega_Configuracoes_Filial()

        Try
            Me.st_Pesquisa.Text = "Aguarde... Carregando Configurações Filial."

            ' Lets the status text repaint before the blocking query runs.
            System.Windows.Forms.Application.DoEvents()

            Dim myCommand As String
            Dim myRecord As New ADODB.Recordset

            myRecord.ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount hold the real row count. A server-side ADO
            ' cursor can report -1 instead, which would fail the > 0 test below.
            myRecord.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            myCommand = "SELECT X_NOME_VENDA_MATERIAIS, NR_RENASEM " &
                        "FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa

            myRecord.Open(myCommand, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            myCommand = String.Empty

            ' With no matching row, both fields fall back to False and empty instead of keeping
            ' values from an earlier run.
            If myRecord.RecordCount > 0 Then

                If myRecord.Fields("X_NOME_VENDA_MATERIAIS").Value = True Then
                    X_Nome_Venda_Produto = True
                Else
                    X_Nome_Venda_Produto = False
                End If

                ' NR_RENASEM may be NULL. Assigning DBNull to the String field would throw, so it
                ' is checked first.
                If Not IsDBNull(myRecord.Fields("NR_RENASEM").Value) Then
                    Ds_Renasem = myRecord.Fields("NR_RENASEM").Value
                Else
                    Ds_Renasem = ""
                End If

            Else

                X_Nome_Venda_Produto = False
                Ds_Renasem = ""

            End If

            ' The recordset is closed here only on success. An exception jumps to the Catch with
            ' it still open.
            myRecord.Close()
            myRecord = Nothing

            Me.st_Pesquisa.Text = "Pronto."

        Catch ex As Exception
            ' The method name comes from reflection, so the same line can be pasted unchanged into
            ' every handler of this form.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Assigns fixed positions of img_Menus to the navigator buttons. A list with fewer images
    ''' throws here, and the error is shown with MsgBox rather than Trata_Erros.
    ''' </summary>
    Private Sub Carrega_Imagens()
        Try

            Nav_Bar.ImageList = img_Menus

            btn_Pesquisar.Image = img_Menus.Images(3)
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_MultiSelecao.Image = img_Menus.Images(11)
            btn_Informacao.Image = img_Menus.Images(8)
            btn_Sair.Image = img_Menus.Images(9)

        Catch ex As Exception
            MsgBox(Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the result set from scratch on every call. Fixed conditions are joined with AND,
    ''' then one condition from the field and method combos is added, and the result is bound
    ''' through a new BindingSource to both dgv_Pesquisa and Nav_Bar.
    ''' </summary>
    Private Sub Pesquisar()
        Try

            ' Pesquisar can run before Shown has restored the caller name, so frm_Nome is used
            ' when frm_Chamou is empty.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            Dim MyFiltro As String
            Dim MyCommand As String
            Dim MyData As New DataSet
            Dim BS As New BindingSource
            Dim MyParametro As String = Nothing

            ' Single quotes are stripped from the box itself, so the user sees the cleaned text
            ' too.
            txt_Texto.Text = Replace(txt_Texto.Text, "'", "")

            'Verificar quais são os produtos sem estoque são Serviços
            MyFiltro = "(CD_MATERIAL > 0)"

            ' Service materials (X_SERVICO) are hidden from every caller except the invoice-entry
            ' items and the two order forms.
            If frm_Chamou <> "frm_NotaFiscal_Entrada_Itens" And frm_Chamou <> "frm_Pedidos_Balcao" And frm_Chamou <> "frm_Pedidos_Rapido" Then
                MyFiltro += " AND (X_SERVICO = 0)"
            End If

            ' Inactive materials are hidden unless the caller is frm_Materiais, so that form can
            ' still find and edit them.
            If frm_Chamou <> "frm_Materiais" Then
                MyFiltro += " AND (X_ATIVO = 1)"
            End If

            ' Every search is limited to the logged-in branch, whatever field is chosen.
            MyFiltro += " AND (CD_FILIAL = " & Codigo_Filial & ")"

            ' With blank text no field condition or parameter is added, and the query returns
            ' every material that passes the fixed filters.
            If Trim(txt_Texto.Text) <> "" Then

                ' Field index map: 0 code, 1 name, 2 invoice name, 3 barcode, 4 identification, 5
                ' subgroup, 6 brand. cmb_Metodo 0 means "starts with" and any other index means
                ' "contains". For example, "PARAF" becomes "PARAF%" or "%PARAF%". Any index
                ' outside 0 to 6 adds no condition and leaves MyParametro Nothing.
                Select Case cmb_Campos.SelectedIndex
                    Case 0
                        ' The code is matched exactly, with no wildcard, so cmb_Metodo does not
                        ' matter here.
                        MyFiltro += " AND (CD_MATERIAL = ?)"
                        MyParametro = txt_Texto.Text
                    Case 1
                        If cmb_Metodo.SelectedIndex = 0 Then
                            MyFiltro += " AND (DS_MATERIAL Like ?)"
                            MyParametro = txt_Texto.Text & "%"
                        Else
                            MyFiltro += " AND (DS_MATERIAL Like ?)"
                            MyParametro = "%" & txt_Texto.Text & "%"
                        End If
                    Case 2
                        If cmb_Metodo.SelectedIndex = 0 Then
                            MyFiltro += " AND (DS_MATERIAL_NF Like ?)"
                            MyParametro = txt_Texto.Text & "%"
                        Else
                            MyFiltro += " AND (DS_MATERIAL_NF Like ?)"
                            MyParametro = "%" & txt_Texto.Text & "%"
                        End If
                    Case 3
                        If cmb_Metodo.SelectedIndex = 0 Then
                            ' cmb_Campos_SelectedIndexChanged disables cmb_Metodo for the barcode
                            ' field, but its last selected index still picks the pattern here.
                            MyFiltro += " AND (CD_CODBARRA Like ?)"
                            MyParametro = txt_Texto.Text & "%"
                        Else
                            MyFiltro += " AND (CD_CODBARRA Like ?)"
                            MyParametro = "%" & txt_Texto.Text & "%"
                        End If
                    Case 4
                        If cmb_Metodo.SelectedIndex = 0 Then
                            MyFiltro += " AND (CD_IDENTIFICACAO Like ?)"
                            MyParametro = txt_Texto.Text & "%"
                        Else
                            MyFiltro += " AND (CD_IDENTIFICACAO Like ?)"
                            MyParametro = "%" & txt_Texto.Text & "%"
                        End If
                    Case 5
                        If cmb_Metodo.SelectedIndex = 0 Then
                            MyFiltro += " AND (DS_SUBGRUPO Like ?)"
                            MyParametro = txt_Texto.Text & "%"
                        Else
                            MyFiltro += " AND (DS_SUBGRUPO Like ?)"
                            MyParametro = "%" & txt_Texto.Text & "%"
                        End If
                    Case 6
                        If cmb_Metodo.SelectedIndex = 0 Then
                            MyFiltro += " AND (DS_MARCA Like ?)"
                            MyParametro = txt_Texto.Text & "%"
                        Else
                            MyFiltro += " AND (DS_MARCA Like ?)"
                            MyParametro = "%" & txt_Texto.Text & "%"
                        End If
                End Select

            End If

            ' Queries the SEL_MATERIAIS_PESQUISA view. The whole filter is wrapped in parentheses
            ' and rows are sorted by name. The CASE turns the RENASEM observation flag into the
            ' text Não or Sim for display.
            MyCommand = "SELECT CD_MATERIAL, DS_MATERIAL, DS_MATERIAL_NF, IM_FOTO, CD_CODBARRA, CD_NCM, NR_INDICE, CD_SUBGRUPO, NR_ESTOQUE_MINIMO, DS_SUBGRUPO, " &
                        "DS_ABREVIATURA, DS_MARCA, VL_MINIMO_VENDA, VL_VENDA_DOIS, NR_MARGEM_SITUACAO_TRIBUTARIA, VL_CUSTO_GERENCIAL, " &
                        "NR_PESO_BRUTO, AL_ICMS_DENTRO_UF, NR_PESO_LIQUIDO, NR_PESO_BRUTO, DS_LOCALIZACAO_ESTOQUE, NR_ESTOQUE_DISPONIVEL, " &
                        "NR_PERCENTUAL_RED_ICMS, VL_VENDA, AL_IPI, NR_PERCENTUAL_COMISSAO, VL_CUSTO_MEDIO, CD_IDENTIFICACAO, VL_CUSTO_REPOSICAO, " &
                        "NR_PESO_LIQUIDO, NR_CERTIFICADO, DS_UF_CERTIFICADO, X_CONTROLADO, X_AGROTOXICO, DS_OBSNF, CD_LOCALIZACAO_ESTOQUE_CADASTRO, " &
                        "DS_LOCALIZACAO_ESTOQUE_CADASTRO, CASE X_EXIBIR_OBSERVACAO_RENASEM WHEN 0 then 'Não' ELSE 'Sim' END AS X_EXIBIR_OBSERVACAO_RENASEM " &
                        "FROM DBO.SEL_MATERIAIS_PESQUISA WHERE (" & MyFiltro & ") ORDER BY DS_MATERIAL"

            Me.sta_Info.Text = "Aguarde... Pesquisando Dados."

            System.Windows.Forms.Application.DoEvents()

            Loading_Inicia()

            ' The adapter is built from CnBanco's connection string rather than the ADODB
            ' connection object, and Fill opens and closes its own connection.
            Dim MySQLAdapter As New OleDb.OleDbDataAdapter(MyCommand, CnBanco.ConnectionString)

            ' OleDb binds parameters by position to "?", so the name "@Texto" is ignored. The
            ' parameter is added only when a "?" was appended, which keeps the two counts equal.
            If MyParametro IsNot Nothing Then
                MySQLAdapter.SelectCommand.Parameters.AddWithValue("@Texto", MyParametro)
            End If

            MySQLAdapter.Fill(MyData, "SEL_MATERIAIS_PESQUISA")

            ' The grid and the navigator share one BindingSource, so moving with Nav_Bar moves the
            ' grid's current row.
            BS.DataSource = MyData
            BS.DataMember = MyData.Tables("SEL_MATERIAIS_PESQUISA").TableName

            Nav_Bar.BindingSource = BS

            dgv_Pesquisa.DataSource = BS

            ' When rows are found, focus goes to the grid so that Enter or a double click selects
            ' straight away.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else
                dgv_Pesquisa.Focus()
            End If

            Loading_Fim()

            MyFiltro = String.Empty
            MyCommand = String.Empty

            Me.sta_Info.Text = "Pronto."

        Catch ex As Exception
            ' The loading indicator and status are reset here too, so they do not stay visible
            ' after a failed query.
            Loading_Fim()
            Me.sta_Info.Text = "Pronto."
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Joins the codes of all selected rows, in grid order, into a semicolon list. For example,
    ''' rows 10 and 25 give "10;25;", and Mid trims the last character to get "10;25". Only the
    ''' frm_Exportar_Outros_Produtos caller is handled, and any other caller just closes the form.
    ''' </summary>
    Private Sub Multi_Selecao()
        Try

            Dim X_Index As Integer = 0

            ' An empty grid leaves the caller's fields untouched and keeps the form open.
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            Me.sta_Info.Text = "Aguarde... Selecionando Dados."

            Select Case frm_Chamou

                Case "frm_Exportar_Outros_Produtos"
                    frm_Exportar_Outros.txt_Produto.Text = ""

                    For X_Index = 0 To dgv_Pesquisa.RowCount - 1
                        If dgv_Pesquisa.Rows(X_Index).Selected = True Then
                            ' The label is set inside the loop, so it reads "SELEÇÃO MULTIPLA"
                            ' only when at least one row is selected.
                            frm_Exportar_Outros.txt_Produto.Text = frm_Exportar_Outros.txt_Produto.Text & dgv_Pesquisa.Rows(X_Index).Cells("CD_MATERIAL").Value & ";"
                            frm_Exportar_Outros.lbl_Produto.Text = "SELEÇÃO MULTIPLA"
                        End If
                    Next

                    frm_Exportar_Outros.txt_Produto.Text = Mid(frm_Exportar_Outros.txt_Produto.Text, 1, (Len(frm_Exportar_Outros.txt_Produto.Text) - 1))

                    ' Provider_Erro is called with an empty message for the caller's product box
                    ' once it has a value.
                    Call Provider_Erro(ErrorProvider, frm_Exportar_Outros.txt_Produto, "")

                    ' A Tab keystroke is queued before this form closes.
                    System.Windows.Forms.SendKeys.Send("{TAB}")

            End Select

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sends the current row to the caller named by frm_Chamou and then closes. frm_Materiais
    ''' receives the code through the global Codigo_Pesquisado. The export forms receive code and
    ''' name in their txt_Produto and lbl_Produto. Callers not listed here get nothing written.
    ''' </summary>
    Private Sub Selecionar()
        Try
            If dgv_Pesquisa.RowCount <= 0 Then
                Exit Sub
            End If

            Me.sta_Info.Text = "Aguarde... Selecionando Dados."

            System.Windows.Forms.Application.DoEvents()

            Select Case frm_Chamou
                Case "frm_Materiais"
                    ' The code is converted to Long because Codigo_Pesquisado carries the value
                    ' back to frm_Materiais.
                    Codigo_Pesquisado = CType(dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value, Long)
                Case "frm_Exportar_Outros_Produtos"

                    ' Only this caller accepts more than one row. The multi-selection path hands
                    ' off to Multi_Selecao, which fills the fields and closes the form itself.
                    If dgv_Pesquisa.SelectedRows.Count > 1 Then
                        Multi_Selecao()
                    Else
                        frm_Exportar_Outros.txt_Produto.Text = dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                        frm_Exportar_Outros.lbl_Produto.Text = dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL").Value
                        Call Provider_Erro(ErrorProvider, frm_Exportar_Outros.txt_Produto, "")
                        System.Windows.Forms.SendKeys.Send("{TAB}")
                    End If

                Case "frm_Exportar_Inventario"
                    frm_Exportar_Inventario.txt_Produto.Text = dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Exportar_Inventario.lbl_Produto.Text = dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL").Value
                    Call Provider_Erro(ErrorProvider, frm_Exportar_Inventario.txt_Produto, "")
                    System.Windows.Forms.SendKeys.Send("{TAB}")
                Case "frm_Exportar_FCI"
                    frm_Exportar_FCI.txt_Produto.Text = dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                    frm_Exportar_FCI.lbl_Produto.Text = dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL").Value
                    Call Provider_Erro(ErrorProvider, frm_Exportar_FCI.txt_Produto, "")
                    System.Windows.Forms.SendKeys.Send("{TAB}")
            End Select

            Me.Close()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only for callers whose name starts with "frm_Rel_". It scans the active MDI child of
    ''' frm_Pai one level inside each GroupBox and writes the current row's code and name into the
    ''' controls named by txt_Relatorio and lbl_Relatorio.
    ''' </summary>
    Private Sub Selecionar_Relatorios()
        Try

            If Mid(frm_Chamou, 1, 8) = "frm_Rel_" Then
                For Each ctl1 As Object In frm_Pai.ActiveMdiChild.Controls
                    ' TypeName compares the exact runtime type name. Controls placed directly on
                    ' the form or inside other containers are not scanned.
                    If TypeName(ctl1) = "GroupBox" Then
                        For Each ctl2 As Object In ctl1.Controls
                            ' ctl2 is typed as Object, so Name and Text are resolved through late
                            ' binding at run time.
                            Select Case ctl2.Name
                                Case txt_Relatorio
                                    ctl2.Text = dgv_Pesquisa.CurrentRow.Cells("CD_MATERIAL").Value
                                    Call Provider_Erro(ErrorProvider, ctl2, "")
                                Case lbl_Relatorio
                                    ctl2.Text = dgv_Pesquisa.CurrentRow.Cells("DS_MATERIAL").Value
                            End Select
                        Next
                    End If
                Next
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same scan as Selecionar_Relatorios. The report text box receives the semicolon list of all
    ''' selected codes with its trailing ";" cut off, and the label receives "SELEÇÃO MULTIPLA".
    ''' </summary>
    Private Sub Multi_Selecao_Relatorios()
        Try

            If Mid(frm_Chamou, 1, 8) = "frm_Rel_" Then
                For Each ctl1 As Object In frm_Pai.ActiveMdiChild.Controls
                    If TypeName(ctl1) = "GroupBox" Then
                        For Each ctl2 As Object In ctl1.Controls
                            Select Case ctl2.Name
                                Case txt_Relatorio
                                    ctl2.Text = ""
                                    For X_Index As Integer = 0 To dgv_Pesquisa.RowCount - 1
                                        If dgv_Pesquisa.Rows(X_Index).Selected = True Then
                                            ctl2.Text = ctl2.Text & dgv_Pesquisa.Rows(X_Index).Cells("CD_MATERIAL").Value & ";"
                                        End If
                                    Next
                                    ctl2.Text = Mid(ctl2.Text, 1, (Len(ctl2.Text) - 1))
                                    Call Provider_Erro(ErrorProvider, ctl2, "")
                                Case lbl_Relatorio
                                    ctl2.Text = "SELEÇÃO MULTIPLA"
                            End Select
                        Next
                    End If
                Next
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' When the report's code box holds non-numeric, non-blank text, this switches the search to
    ''' name/contains, copies that text into txt_Texto and sets X_Pesquisa_Nome_Digitado.
    ''' </summary>
    Private Sub Get_Campo_Digitado_Relatorios()
        Try

            If Mid(frm_Chamou, 1, 8) = "frm_Rel_" Then
                For Each ctl1 As Object In frm_Pai.ActiveMdiChild.Controls
                    If TypeName(ctl1) = "GroupBox" Then
                        For Each ctl2 As Object In ctl1.Controls
                            If ctl2.Name = txt_Relatorio Then
                                If Not IsNumeric(ctl2.Text) Then
                                    If Trim(ctl2.Text) <> "" Then
                                        X_Pesquisa_Nome_Digitado = True
                                        cmb_Campos.SelectedIndex = 1
                                        cmb_Metodo.SelectedIndex = 1
                                        ' The text is assigned after the combos because
                                        ' cmb_Campos_SelectedIndexChanged clears txt_Texto when
                                        ' the field index changes.
                                        txt_Texto.Text = ctl2.Text
                                    End If
                                End If
                            End If
                        Next
                    End If
                Next
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Centres the code headers and right-aligns the numeric ones. Load calls this before any data
    ''' is bound, so every named column must already be defined on the grid, or Columns.Item throws
    ''' into the Catch.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            dgv_Pesquisa.Columns.Item("CD_MATERIAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns.Item("CD_IDENTIFICACAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns.Item("DS_ABREVIATURA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns.Item("NR_INDICE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns.Item("NR_ESTOQUE_DISPONIVEL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns.Item("VL_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns.Item("VL_CUSTO_REPOSICAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns.Item("VL_MINIMO_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns.Item("VL_MINIMO_VENDA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns.Item("NR_ESTOQUE_MINIMO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            ' Turned off after alignment so later bindings do not add a column for each field in
            ' the view.
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Shows a status hint for the chosen field. It uses the same index map as Pesquisar.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Texto.GotFocus
        Try

            Call ComFocus(txt_Texto, "", 0)

            Select Case cmb_Campos.SelectedIndex
                Case 0
                    st_Pesquisa.Text = "Código do Produto."
                Case 1
                    st_Pesquisa.Text = "Nome do Produto."
                Case 2
                    st_Pesquisa.Text = "Nome do Produto NF."
                Case 3
                    st_Pesquisa.Text = "Código de Barras."
                Case 4
                    st_Pesquisa.Text = "Código de Identificação."
                Case 5
                    st_Pesquisa.Text = "Nome SubGrupo."
                Case 6
                    st_Pesquisa.Text = "Nome da Marca."
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the shared caller names so the next search form opened does not inherit a stale
    ''' caller.
    ''' </summary>
    Private Sub frm_PesqMateriais_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = ""
            frm_Chamou = ""
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Enter (13) is swallowed at form level, and Escape (27) closes the form without selecting.
    ''' </summary>
    Private Sub frm_PesqMateriais_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try

            Dim KeyAscii As Integer = Asc(e.KeyChar)

            Select Case KeyAscii
                Case 13
                    e.Handled = True
                Case 27
                    Me.Close()
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Texto.KeyDown
        Try

            ' The search runs on KeyDown, before the form-level KeyPress swallows the Enter
            ' character.
            If e.KeyCode = Keys.Enter Then
                Call Pesquisar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Keystrokes are filtered by field: code and barcode go through Numeros as a character code,
    ''' and the name fields 1, 2 and 5 go through Letras. Identification (4) and brand (6) are not
    ''' filtered.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try

            Select Case cmb_Campos.SelectedIndex
                Case 0, 3
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1, 2, 5
                    e.KeyChar = Letras(e.KeyChar, False)
            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Switching between starts-with and contains reruns the search at once, but only when there is
    ''' text to search for.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            If Trim(txt_Texto.Text) <> "" Then
                Call Pesquisar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' The method combo is disabled for code and barcode. The text is cleared because input typed
    ''' for one field may not suit another.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try

            Select Case cmb_Campos.SelectedIndex
                Case 0, 3
                    cmb_Metodo.Enabled = False
                Case Else
                    cmb_Metodo.Enabled = True
            End Select

            txt_Texto.Text = ""

            txt_Texto.Focus()

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Try
            Call SemFocus(txt_Texto, 1)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' frm_Chamou is copied from frm_Nome before and after the setup calls, so it holds frm_Nome
    ''' when Load ends. This handler has no Try because both calls catch their own errors.
    ''' </summary>
    Private Sub frm_PesqMateriais_Load(sender As Object, e As EventArgs) Handles Me.Load
        frm_Chamou = frm_Nome
        Call Alinha_Header()
        Call Carrega_Configuracoes_Filial()
        frm_Chamou = frm_Nome
    End Sub

    ''' <summary>
    ''' Restores the saved field and method, pre-fills a name search from the caller when one was
    ''' typed there, and runs it.
    ''' </summary>
    Private Sub frm_PesqMateriais_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try

            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Nav_Bar)
            Call Carrega_Configuracoes_Formulario(Me)

            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' Setting the field index runs cmb_Campos_SelectedIndexChanged, which clears the text
            ' and sets the method combo's enabled state.
            cmb_Campos.SelectedIndex = Codigo_Campo
            ' X_Metodo is converted to an index: False gives 0 (starts with) and True gives 1
            ' (contains).
            cmb_Metodo.SelectedIndex = Convert.ToInt32(X_Metodo)

            Select Case frm_Chamou

                Case "frm_Exportar_Outros_Produtos"

                    If Not IsNumeric(frm_Exportar_Outros.txt_Produto.Text) Then
                        If Trim(frm_Exportar_Outros.txt_Produto.Text) <> "" Then
                            X_Pesquisa_Nome_Digitado = True
                            cmb_Campos.SelectedIndex = 1
                            cmb_Metodo.SelectedIndex = 1
                            ' Assigned after both combos for the same reason as in
                            ' Get_Campo_Digitado_Relatorios, since the field change would
                            ' otherwise clear this text.
                            txt_Texto.Text = frm_Exportar_Outros.txt_Produto.Text
                        End If
                    End If

            End Select

            txt_Relatorio = ""
            lbl_Relatorio = ""

            ' Searches right away only when caller text was copied in. Otherwise the user starts
            ' the search.
            If X_Pesquisa_Nome_Digitado = True Then
                Call Pesquisar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        Try
            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Goes through Selecionar, which passes control to Multi_Selecao when more than one row is
    ''' selected.
    ''' </summary>
    Private Sub btn_MultiSelecao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click
        Try
            Call Selecionar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(sender As Object, e As EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' There is no Try here because Selecionar catches its own errors.
        Call Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(sender As Object, e As KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try

            ' Enter on the grid selects the current row instead of waiting for a double click.
            If e.KeyCode = Keys.Enter Then
                Call Selecionar()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Informacao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Informacao.Click
        Try

            ' Passes both the base table and the view this form reads.
            Call Informacao_Tabelas(Me, "TBL_MATERIAIS", "SEL_MATERIAIS_PESQUISA")

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_CellContentClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv_Pesquisa.CellContentClick
        ' Clicking cell content also marks the current row as selected, so it is counted by
        ' SelectedRows and Rows(i).Selected when several codes are collected.
        dgv_Pesquisa.CurrentRow.Selected = True
    End Sub

End Class
