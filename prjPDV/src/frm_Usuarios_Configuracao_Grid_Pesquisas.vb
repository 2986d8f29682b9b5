' Lets the current user choose which columns of a search grid are visible, storing the choice per
' calling form and user as a serialized XML blob in TBL_CONFIGURACOES_GRID_PESQUISAS. Pesquisar
' reads that record, deserializes the whole List(Of Grid_DataGridView) into grids, picks the grid
' that had focus on the calling search form, and shows its columns as rows in dgv_Pesquisa, sorted
' by header text. Salvar_Grid writes the edited Visible flags back into grids and reserializes the
' whole list into the same record. Pesquisar fills grids, Me.Tag and Formulario, and Salvar_Grid
' depends on all three, so Pesquisar must run first; the Load handler makes sure it does.
Imports System.Xml.Serialization
Imports System.IO

Public Class frm_Usuarios_Configuracao_Grid_Pesquisas

    'Pesquisa 
    Private Ds_Faturamento As New DataSet
    ''' <summary>
    ''' Binds that table to both dgv_Pesquisa and the navigator bar, sorted by HeaderText, so the
    ''' grid's row order differs from the column order in grids.
    ''' </summary>
    Private Bs_Faturamento As New BindingSource
    Private Dt_Adapter_Faturamento As OleDb.OleDbDataAdapter

    ''' <summary>
    ''' Every grid configured for the calling form, as deserialized in Pesquisar. Salvar_Grid
    ''' changes entries in place and serializes the whole list back, so settings of the grids not
    ''' being edited are written back unchanged.
    ''' </summary>
    Dim grids As New List(Of Grid_DataGridView)
    ''' <summary>
    ''' Instance of the calling search form created by reflection in Pesquisar. It is never shown;
    ''' only its Controls and its Name are used.
    ''' </summary>
    Dim Formulario As Form
    Dim Campo

    ' Evento de carregamento para o menu
    Private Sub Carrega_Imagens()
        Try

            Me.nav_Bar_Faturamento.ImageList = frm_Principal.img_Menus
            Me.bar_Menu.ImageList = frm_Principal.img_Menus

            ' Icons are taken by position from the main form's shared image list, so reordering
            ' that list changes the icons shown here.
            Me.btn_Pesquisar.Image = frm_Principal.img_Menus.Images(3)
            Me.btn_Imprimir.Image = frm_Principal.img_Menus.Images(4)
            Me.btn_Salvar.Image = frm_Principal.img_Menus.Images(5)
            Me.btn_Cancelar.Image = frm_Principal.img_Menus.Images(6)
            Me.btn_Ajuda.Image = frm_Principal.img_Menus.Images(7)
            Me.btn_Informacao.Image = frm_Principal.img_Menus.Images(8)
            Me.btn_Sair.Image = frm_Principal.img_Menus.Images(9)
            Me.btn_Todos.Image = frm_Principal.img_Menus.Images(58)
            Me.btn_Nenhum.Image = frm_Principal.img_Menus.Images(17)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Reloads the configuration from the database and rebinds dgv_Pesquisa. Load, btn_Pesquisar,
    ''' btn_Todos and btn_Nenhum all call it. Any failure, such as a missing record field or an
    ''' unknown grid name, ends in the Catch block, which reports through Trata_Erros.
    ''' </summary>
    Private Sub Pesquisar()
        'Este evento irá disparar a pesquisar.
        Try
            Dim ls_sql As String = ""
            Dim NomeComponente As String

            'Neste ponto, será disparada a execução da procedure para a realização das buscas.
            st_Pesquisa.Text = "Aguarde... Pesquisando Dados."

            'Loading...
            Call Loading_Inicia()

            'Neste local, serão setados os Critérios de Pesquisa, conforme os Objetivos de Negócios de cada Tela.
            Dim Criterio As String = "(DS_FORM_PESQUISA = '" & frm_Nome & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ") AND (DS_APLICACAO = 'PDV')"

            NomeComponente = ""

            ' Chooses the grid to edit from the calling form's name and whichever control has
            ' focus on that form's default instance. Example: frm_Nome "frm_PesqMateriais" with
            ' dgv_Lotes focused gives "dgv_Lotes"; any other focused control, or a form not
            ' listed, gives "dgv_Pesquisa". If the calling form has no active control,
            ' ActiveControl is Nothing, .Name raises, and the Catch block handles it.
            Select Case frm_Nome
                Case "frm_PesqFinanceiro_Titulos_AReceber"
                    Select Case frm_PesqFinanceiro_Titulos_AReceber.ActiveControl.Name
                        Case "dgv_Pesquisa_Parcela" : NomeComponente = "dgv_Pesquisa_Parcela"
                        Case "dgv_Pesquisa_Parcela_Baixa" : NomeComponente = "dgv_Pesquisa_Parcela_Baixa"
                        Case Else : NomeComponente = "dgv_Pesquisa"
                    End Select
                Case "frm_Pendencias_Financeiras"
                    Select Case frm_Pendencias_Financeiras.ActiveControl.Name
                        Case "dgv_Pendencias_Grupo" : NomeComponente = "dgv_Pendencias_Grupo"
                        Case Else : NomeComponente = "dgv_Pendencias"
                    End Select
                Case "frm_PesqMateriais"
                    Select Case frm_PesqMateriais.ActiveControl.Name
                        Case "dgv_Estoque" : NomeComponente = "dgv_Estoque"
                        Case "dgv_Tabela_Preco" : NomeComponente = "dgv_Tabela_Preco"
                        Case "dgv_Series" : NomeComponente = "dgv_Series"
                        Case "dgv_Lotes" : NomeComponente = "dgv_Lotes"
                        Case "dgv_Almoxarifado" : NomeComponente = "dgv_Almoxarifado"
                        Case "dgv_VlVenda_Indice_Pagamento" : NomeComponente = "dgv_VlVenda_Indice_Pagamento"
                        Case Else : NomeComponente = "dgv_Pesquisa"
                    End Select
                Case "frm_PesqMateriais_Gravar_Itens"
                    Select Case frm_PesqMateriais_Gravar_Itens.ActiveControl.Name
                        Case "dgv_Estoque" : NomeComponente = "dgv_Estoque"
                        Case "dgv_Tabela_Preco" : NomeComponente = "dgv_Tabela_Preco"
                        Case "dgv_Series" : NomeComponente = "dgv_Series"
                        Case "dgv_Lotes" : NomeComponente = "dgv_Lotes"
                        Case "dgv_Almoxarifado" : NomeComponente = "dgv_Almoxarifado"
                        Case "dgv_VlVenda_Indice_Pagamento" : NomeComponente = "dgv_VlVenda_Indice_Pagamento"
                        Case Else : NomeComponente = "dgv_Pesquisa"
                    End Select
                Case "frm_PesqOutras_Notas"
                    Select Case frm_PesqOutras_Notas.ActiveControl.Name
                        Case "dgv_Pesquisa_Itens" : NomeComponente = "dgv_Pesquisa_Itens"
                        Case "dgv_Pesquisa_Servico" : NomeComponente = "dgv_Pesquisa_Servico"
                        Case "dgv_Pesquisa_Parcela" : NomeComponente = "dgv_Pesquisa_Parcela"
                        Case Else : NomeComponente = "dgv_Pesquisa"
                    End Select
                Case "frm_PesqNotas_Faturamento"
                    Select Case frm_PesqNotas_Faturamento.ActiveControl.Name
                        Case "dgv_Pesquisa_Itens" : NomeComponente = "dgv_Pesquisa_Itens"
                        Case "dgv_Pesquisa_Servico" : NomeComponente = "dgv_Pesquisa_Servico"
                        Case "dgv_Pesquisa_Parcela" : NomeComponente = "dgv_Pesquisa_Parcela"
                        Case Else : NomeComponente = "dgv_Pesquisa"
                    End Select
                Case "frm_PesqPreVenda"
                    Select Case frm_PesqPreVenda.ActiveControl.Name
                        Case "dgv_Pesquisa_Itens" : NomeComponente = "dgv_Pesquisa_Itens"
                        Case Else : NomeComponente = "dgv_Pesquisa"
                    End Select
                Case "frm_PesqOrdem_Servico"
                    Select Case frm_PesqOrdem_Servico.ActiveControl.Name
                        Case "dgv_Pesquisa_Itens" : NomeComponente = "dgv_Pesquisa_Itens"
                        Case "dgv_Pesquisa_Servico" : NomeComponente = "dgv_Pesquisa_Servico"
                        Case Else : NomeComponente = "dgv_Pesquisa"
                    End Select
                Case "frm_PesqOrcamentos"
                    Select Case frm_PesqOrcamentos.ActiveControl.Name
                        Case "dgv_Pesquisa_Itens" : NomeComponente = "dgv_Pesquisa_Itens"
                        Case "dgv_Pesquisa_Servico" : NomeComponente = "dgv_Pesquisa_Servico"
                        Case "dgv_Pesquisa_Parcela" : NomeComponente = "dgv_Pesquisa_Parcela"
                        Case Else : NomeComponente = "dgv_Pesquisa"
                    End Select
                Case "frm_PesqNotaFiscal_Entrada"
                    Select Case frm_PesqNotaFiscal_Entrada.ActiveControl.Name
                        Case "dgv_Pesquisa_Itens" : NomeComponente = "dgv_Pesquisa_Itens"
                        Case "dgv_Pesquisa_Parcela" : NomeComponente = "dgv_Pesquisa_Parcela"
                        Case Else : NomeComponente = "dgv_Pesquisa"
                    End Select
                Case Else
                    NomeComponente = "dgv_Pesquisa"
            End Select

            frm_Principal.st_Status.Text = "Aguarde... Buscando Configurações da Colunas."
            ' Lets the status text repaint before the blocking query runs.
            Application.DoEvents()
            Dim rsConfig As New ADODB.Recordset
            With rsConfig
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                ' Single quotes in frm_Nome are doubled so the name stays a valid SQL literal,
                ' while Codigo_Usuario is concatenated as a number.
                ls_sql = "SELECT * FROM DBO.TBL_CONFIGURACOES_GRID_PESQUISAS WHERE (DS_FORM_PESQUISA = '" & Replace(frm_Nome, "'", "''") & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ") AND (DS_APLICACAO = 'PDV')"
                ' A client-side cursor makes RecordCount return the real row count, which the next
                ' line relies on. The cursor is read-only because nothing is written here.
                .Open(ls_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                ls_sql = String.Empty

                ' When no record exists, nothing is rebound and the grid keeps whatever it showed
                ' before. On the first load that means zero rows and the "no record" message.
                If .RecordCount > 0 Then
                    Dim dataGridForm As New SaveDataGridView

                    'pega do banco o conteúdo campo imagem e joga para um cxDados
                    Dim cxDados As Byte() = .Fields("IM_CONFIGURACAO").Value
                    Dim ms As System.IO.MemoryStream = New System.IO.MemoryStream(cxDados, 0, cxDados.Length)

                    Dim serializer As XmlSerializer = New XmlSerializer(GetType(List(Of Grid_DataGridView)))

                    'le o xml gravado pelo método Salvar_Grid
                    grids = serializer.Deserialize(ms)

                    'Criação do Objeto do Grid com base no nome do Formulário
                    Dim obtipo As Type = Type.GetType(System.Reflection.Assembly.GetEntryAssembly.GetName.Name.Replace(" ", "_") & "." & frm_Nome)
                    Formulario = Activator.CreateInstance(obtipo)
                    Ds_Faturamento = New DataSet
                    If Trim(NomeComponente) = "" Then
                        'Certifica-se que existe ao menos uma Coluna configurada no DataGrid.
                        Dim Colunas = From tg As Grid_DataGridView In grids
                                      Select tg

                        'Recupera o Objeto Control e faz a chamada de um Find para alocar a Memória
                        Campo = Formulario.Controls.Find(Colunas(0).Name, True)
                        Ds_Faturamento.Tables.Add(ConvertToDataTable(Colunas(0).Columns))
                        Me.Tag = Colunas(0).Name
                    Else
                        'Aloca o Campo na Memória para as Colunas que foram solicitados pelo nome do Componente.
                        Dim Colunas = From tg As Grid_DataGridView In grids
                                      Where tg.Name = NomeComponente
                                      Select tg

                        'Recupera o Objeto Control e faz a chamada de um Find para alocar a Memória
                        Campo = Formulario.Controls.Find(Colunas(0).Name, True)
                        Ds_Faturamento.Tables.Add(ConvertToDataTable(Colunas(0).Columns))
                        ' Remembers which grid is being edited. Salvar_Grid filters grids by this
                        ' value.
                        Me.Tag = Colunas(0).Name
                    End If
                    Bs_Faturamento.DataSource = Ds_Faturamento
                    ' The DataMember must match the table name that ConvertToDataTable assigns.
                    Bs_Faturamento.DataMember = Ds_Faturamento.Tables("TBL_CONFIGURACOES_GRID_PESQUISAS").TableName
                    ' Sorting by header text reorders the rows relative to the Columns list.
                    ' Salvar_Grid therefore matches rows by name, not by position.
                    Bs_Faturamento.Sort = "HeaderText"
                    nav_Bar_Faturamento.BindingSource = Bs_Faturamento
                    dgv_Pesquisa.DataSource = Bs_Faturamento

                    ms.Close()
                    ms = Nothing
                End If
                .Close()
            End With

            rsConfig = Nothing

            ' RowCount is zero when there is no configuration record or when the selected grid has
            ' no columns.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(013) & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            Else

                Me.dgv_Pesquisa.Focus()

            End If

            Call Loading_Fim()
            ls_sql = String.Empty
            st_Pesquisa.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a table with Name, HeaderText, DataPropertyName and Visible columns and adds one row
    ''' per column setting, in list order. An empty list gives a table with that schema and no rows.
    ''' </summary>
    Public Function ConvertToDataTable(ByVal list As List(Of Column_DataGridView)) As DataTable
        Dim table As New DataTable("TBL_CONFIGURACOES_GRID_PESQUISAS")
        Dim _Name As New DataColumn("Name")
        _Name.DataType = Type.[GetType]("System.String")

        Dim _HeaderText As New DataColumn("HeaderText")
        _HeaderText.DataType = Type.[GetType]("System.String")

        Dim _DataPropertyName As New DataColumn("DataPropertyName")
        _DataPropertyName.DataType = Type.[GetType]("System.String")

        Dim _Visible As New DataColumn("Visible")
        _Visible.DataType = Type.[GetType]("System.Boolean")

        table.Columns.Add(_Name)
        table.Columns.Add(_HeaderText)
        table.Columns.Add(_DataPropertyName)
        table.Columns.Add(_Visible)

        For Each item In list
            Dim row As DataRow = table.NewRow()
            row("Name") = item.Name
            row("HeaderText") = item.HeaderText
            row("DataPropertyName") = item.DataPropertyName
            row("Visible") = item.Visible
            table.Rows.Add(row)
        Next
        Return table
    End Function

    Private Sub Alinha_Header()
        'Neste ponto esta sendo desabilitado a inclusão automática de colunas e também o alinhamento do seu título (header).
        Try
            ' Needs at least one column defined in the designer, or Columns(0) raises. Turning off
            ' AutoGenerateColumns keeps the grid to its designer columns, which are bound by
            ' DataPropertyName; Salvar_Grid reads the Name_Coluna and Visible cells from these.
            Me.dgv_Pesquisa.Columns(0).HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Me.dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Usuarios_Configuracao_Grid_Pesquisas_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Cd_InfoTab and Cd_Sair are configurable key codes, and e.Shift = 0 requires Shift to
            ' be released. The non-short-circuit And evaluates both sides.
            If e.KeyCode = Cd_InfoTab And e.Shift = 0 Then
                'Mostra Tabelas e Campos do Banco de Dados.
                e.Handled = False
                Call Informacao_Tabelas(Me, "TBL_CONFIGURACOES_GRID_PESQUISAS", "")
                Exit Sub
            ElseIf e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                   "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Usuarios_Configuracao_Grid_Pesquisas_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Enter is passed to Enter_Tab to move to the next field, and Escape closes the form.
            Select Case Asc(e.KeyChar)
                'If Enter then SendKeys send Tab.
                Case Keys.Enter
                    Call Enter_Tab(Me, e)
                Case Keys.Escape
                    Me.Close()
                    Exit Sub
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Usuarios_Configuracao_Grid_Pesquisas_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' Columns must stop auto-generating before Pesquisar binds the data source, or the binding
        ' would add a column for each table field.
        Call Alinha_Header()
        Call Pesquisar()
    End Sub

    Private Sub frm_Usuarios_Configuracao_Grid_Pesquisas_Shown(sender As Object, e As System.EventArgs) Handles Me.Shown
        Try
            ' Images, tooltips and saved form settings are applied in Shown, after Load has
            ' already run the first search.
            Call Carrega_Imagens()
            Call Dicas_BarraMenu(Me, Me.nav_Bar_Faturamento)
            Call Dicas_BarraMenu(Me, Me.bar_Menu)
            Call Carrega_Configuracoes_Formulario(Me)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                             "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Comando 0 copies each row's Visible checkbox into grids, 1 makes every column visible, and 2
    ''' hides every column. The column loop runs only when an edit is pending. The record is
    ''' rewritten in every case, and only Comando 0 closes the form.
    ''' </summary>
    Private Sub Salvar_Grid(Comando As Long)

        Try
            ' Commits the checkbox being edited to the bound row, so that HasChanges can see it.
            dgv_Pesquisa.EndEdit()
            Bs_Faturamento.EndEdit()
            If dgv_Pesquisa.IsCurrentCellDirty = True Or Ds_Faturamento.HasChanges Then

                dgv_Pesquisa.EndEdit()
                Ds_Faturamento.Tables("TBL_CONFIGURACOES_GRID_PESQUISAS").GetChanges()

                Dim Col As Integer = 0
                Dim Y As Integer = 0
                ' Selects the grid remembered in Me.Tag by Pesquisar, so grids has to be loaded
                ' before this runs.
                Dim Colunas = From tg As Grid_DataGridView In grids
                              Where tg.Name = Me.Tag
                              Order By "HeaderText"
                              Select tg

                Col = 0
                ' Uses the grid's row count for both loops, which works because the bound table
                ' has one row per entry in Columns. Each row is compared against every column;
                ' with 5 columns that is 25 comparisons, 5 of which match.
                For Col = 0 To dgv_Pesquisa.RowCount - 1
                    For Y = 0 To (dgv_Pesquisa.RowCount - 1)
                        ' Rows are sorted by HeaderText, so their order differs from Columns and
                        ' each row is matched by name instead, using the Name held in the hidden
                        ' Name_Coluna cell.
                        If Colunas(0).Columns(Y).Name = dgv_Pesquisa.Rows(Col).Cells("Name_Coluna").Value Then
                            If Comando = 0 Then
                                Colunas(0).Columns(Y).Visible = dgv_Pesquisa.Rows(Col).Cells("Visible").Value
                            End If
                            If Comando = 1 Then
                                Colunas(0).Columns(Y).Visible = True
                            End If
                            If Comando = 2 Then
                                Colunas(0).Columns(Y).Visible = False
                            End If
                        End If
                    Next
                Next
            End If

            frm_Principal.st_Status.Text = "Aguarde... Buscando Configurações da Colunas."
            Application.DoEvents()
            Dim rs As New ADODB.Recordset
            Dim ls_sql As String = ""
            With rs
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Same filter as Pesquisar, but opened with a pessimistic lock because this record
                ' is updated.
                ls_sql = "SELECT * FROM DBO.TBL_CONFIGURACOES_GRID_PESQUISAS WHERE (DS_FORM_PESQUISA = '" & Replace(frm_Nome, "'", "''") & "') AND (CD_CODUSUARIO = " & Codigo_Usuario & ") AND (DS_APLICACAO = 'PDV')"

                .Open(ls_sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                ls_sql = String.Empty
                ' Only an existing record is updated. If none exists, nothing is inserted and the
                ' changes are lost.
                If .RecordCount > 0 Then
                    Dim dataGridForm As New SaveDataGridView

                    ' Serializes the whole grids list, including the grids that were not edited,
                    ' into the byte array stored in the image field.
                    Dim cxDados As Byte() = dataGridForm.Salvar_Grid(grids).ToArray()
                    .Fields("CD_CODUSUARIO").Value = Codigo_Usuario
                    ' Stores the form name taken from the instance created in Pesquisar. If
                    ' Pesquisar found no record, Formulario is Nothing and this line raises into
                    ' the Catch block.
                    .Fields("DS_FORM_PESQUISA").Value = Formulario.Name
                    .Fields("IM_CONFIGURACAO").Value = cxDados
                    .Update()
                End If
                .Close()
            End With
            rs = Nothing

            ' Only a plain save shows the message and closes the form. Commands 1 and 2 leave it
            ' open, and their button handlers call Pesquisar to reload.
            If Comando = 0 Then
                MsgBox("DADOS ATUALIZADOS COM SUCESSO!" & vbCrLf & _
                       "A JANELA DE PESQUISA ATUAL SERÁ FECHADA PARA ATUALIZAÇÃO DAS COLUNAS.", _
                       MsgBoxStyle.Information, My.Application.Info.Title)
                ' Sets the shared txt_DescCampo to a marker value and queues an Escape keystroke.
                ' Because the keystroke is processed later, it goes to whichever window is active
                ' after this form closes.
                txt_DescCampo = "X_CONFIGUROU"
                System.Windows.Forms.SendKeys.Send("{ESC}")
                Me.Close()
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                  "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try

    End Sub

    Private Sub btn_Salvar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Salvar.Click
        Call Salvar_Grid(0)
    End Sub

    Private Sub btn_Pesquisar_Click(sender As System.Object, e As System.EventArgs) Handles btn_Pesquisar.Click
        Call Pesquisar()
    End Sub

    Private Sub btn_Sair_Click(sender As System.Object, e As System.EventArgs) Handles btn_Sair.Click
        Try
            ' Sends the key configured as Cd_Sair, so the button goes through the same KeyDown
            ' path that closes the form.
            System.Windows.Forms.SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                           "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    Private Sub btn_Todos_Click(sender As System.Object, e As System.EventArgs) Handles btn_Todos.Click
        Try
            ' Applies "all visible" to the stored configuration, then rereads it so the grid shows
            ' the new flags.
            Call Salvar_Grid(1)
            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                           "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    Private Sub btn_Nenhum_Click(sender As System.Object, e As System.EventArgs) Handles btn_Nenhum.Click
        Try
            ' Applies "none visible" to the stored configuration, then rereads it so the grid
            ' shows the new flags.
            Call Salvar_Grid(2)
            Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & _
                           "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
            Exit Sub
        End Try
    End Sub

    'Criticar Campos apenas Numéricos
    Private Sub Grid_Numeros(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs)
        ' Replaces the typed character with the character whose code NumerosP returns for the
        ' original key code.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

End Class
