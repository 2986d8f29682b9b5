' Prepares a search form, shows it modally and then decides whether to dispose of it. It first
' resets shared search state and sets the window options. It then scans the form's direct child
' controls to bind the shared grid, filter panel and search-text references and to attach the grid
' handlers, and it rebuilds the toolbar buttons on every BindingNavigator found inside a Panel.
' Next it reads the current user's permission row for the given form name, which sets whether the
' form is kept on close and fills the shared Codigo_Campo and X_Metodo. After ShowDialog returns,
' the form is disposed unless that permission keeps it and the form is not in one of the exempt
' lists. Any exception is passed to Trata_Erros.
Partial Public Module Procedures
    Public Sub Centra_Pesquisa(ByVal Formulario_Abrir As Form, ByVal Nome_Formulario As String, Optional ByVal X_Configurar_Grupo As Boolean = False)
        Dim Objeto As Object
        ' These flags are set while scanning a navigator's items and mark which named buttons
        ' already exist, so those buttons can be removed by key before fresh instances are added.
        Dim X_Botao_Colunas As Boolean = False
        Dim X_Botao_Adicionar As Boolean = False
        Dim X_Botao_Configura As Boolean = False
        Dim X_Botao_Ocultar As Boolean = False
        Dim X_Botao_Configurar_Grupo As Boolean = False

        Try
            ' Clears frm_Chamou and the shared sort clause so that values set by a search form
            ' opened earlier do not carry over into this one.
            frm_Chamou = ""
            Ds_OrderBy = ""
            Formulario_Abrir.ShowInTaskbar = False
            Formulario_Abrir.MinimizeBox = False
            Formulario_Abrir.WindowState = FormWindowState.Maximized
            Formulario_Abrir.AutoScroll = True
            ' KeyPreview lets the form receive key events before the focused control, so
            ' form-level shortcuts work while the grid or text box has focus.
            Formulario_Abrir.KeyPreview = True

            ' Nome_Formulario_MDI takes the passed name, so the later non-blank tests decide
            ' whether the filter-default and hide buttons are added.
            Nome_Formulario_MDI = Nome_Formulario

            ' Only direct children of the form are scanned here, so the grid must sit on the form
            ' itself. Panels are searched one level deeper further down.
            For Each Objeto In Formulario_Abrir.Controls
                If Objeto.Name = "dgv_Pesquisa" Then
                    dgv_Pesquisa = Nothing
                    dgv_Pesquisa = Objeto
                    ' Mono paints no text in a row lower than 18 pixels (the search grids' 16).
                    If dgv_Pesquisa.RowTemplate.Height < 18 Then dgv_Pesquisa.RowTemplate.Height = 18
                    ' Removing each handler before adding it keeps each handler attached once when
                    ' the same grid passes through here again, for example on a form that was kept
                    ' and reopened. In VB, removing a handler that is not attached does nothing.
                    RemoveHandler dgv_Pesquisa.ColumnHeaderMouseClick, New System.Windows.Forms.DataGridViewCellMouseEventHandler(AddressOf dgv_Pesquisa_ColumnHeaderMouseClick)
                    RemoveHandler dgv_Pesquisa.CellFormatting, New System.Windows.Forms.DataGridViewCellFormattingEventHandler(AddressOf dgv_Pesquisa_CellFormatting)
                    AddHandler dgv_Pesquisa.ColumnHeaderMouseClick, New System.Windows.Forms.DataGridViewCellMouseEventHandler(AddressOf dgv_Pesquisa_ColumnHeaderMouseClick)
                    AddHandler dgv_Pesquisa.CellFormatting, New System.Windows.Forms.DataGridViewCellFormattingEventHandler(AddressOf dgv_Pesquisa_CellFormatting)
                    ' Row multi-selection is chosen from the shared frm_Nome, not from
                    ' Nome_Formulario. Mid takes the first eight characters, so "frm_Rel_Vendas"
                    ' gives "frm_Rel_", and every such report form allows multi-select. Other
                    ' forms allow it only when listed below.
                    Select Case Mid(frm_Nome, 1, 8)
                        Case "frm_Rel_"
                            Objeto.MultiSelect = True
                        Case Else
                            Select Case frm_Nome
                                Case "frm_Tabela_Precos_Itens",
                                 "enviar_Email",
                                 "frm_Notas_Faturamento_Danfe",
                                 "frm_Outras_Notas_Danfe",
                                 "frm_Email",
                                 "frm_Email_Copia_Oculta",
                                 "frm_Clientes_Vendedores",
                                 "frm_Financeiro_Baixa_Titulos",
                                 "frm_Historico_Clientes",
                                 "frm_Historico_Fornecedor",
                                 "frm_Importar_Lancamentos",
                                 "frm_Financeiro_Baixa_Titulos_FrPagto",
                                 "frm_Financeiro_Baixa_Titulos_Grupos",
                                 "frm_Notas_Faturamento_Mensagem",
                                 "frm_Outras_Notas_Mensagem",
                                 "frm_Financeiro_Baixa_Titulos_Carteira",
                                 "frm_Materiais_Forma_Pagamento_Autorizada_FrPagto",
                                 "frm_Entidades_Forma_Pagamento_Autorizada_FrPagto",
                                 "frm_Consulta_Estoque",
                                 "frm_Materiais_Manutencao",
                                 "frm_Financeiro_Cheques_Recebidos_Baixas",
                                 "frm_Financeiro_Cheques_Emitidos_Baixas",
                                 "frm_Consulta_Estoque_Simplificado",
                                 "frm_Entidades_Carteiras_Autorizada_Carteira",
                                 "frm_Financeiro_Saldos_Conta_Corrente",
                                 "frm_Tipo_Documentos_CFOP",
                                 "frm_Materiais_Conferencia_Estoque",
                                 "frm_Materiais_Conferencia_Estoque_Marca",
                                 "frm_Ordem_Producao_Impressao_Coletiva",
                                 "frm_Exportar_Outros_Unidade",
                                 "frm_Exportar_Outros_Produtos",
                                 "frm_Exportar_Outros_Grupos",
                                 "frm_Exportar_Outros_SubGrupos",
                                 "frm_Exportar_Outros_Marcas"
                                    Objeto.MultiSelect = True
                                Case Else
                                    Objeto.MultiSelect = False
                            End Select
                    End Select
                End If
                ' The form named "frm_PesqMateriais_Gravar_Itens-" only gets a fresh
                ' btn_Adiciona_Filtro instance, once per scanned control. Its panels and navigator
                ' are left as designed.
                Select Case Formulario_Abrir.Name
                    Case "frm_PesqMateriais_Gravar_Itens-"
                        btn_Adiciona_Filtro = New ToolStripButton
                    Case Else
                        ' TypeName gives the runtime class name, so only plain Panel controls are
                        ' searched. A child named txt_Texto in any panel becomes the shared search
                        ' text box, while the filter panel is bound only by its exact name.
                        If TypeName(Objeto) = "Panel" Then
                            If Objeto.Name = "pnl_Filtros_Pesquisa" Then
                                pnl_Filtros_Pesquisa = Nothing
                                pnl_Filtros_Pesquisa = Objeto
                            End If

                            Dim ds_Item As Object
                            For Each ds_Item In Objeto.Controls
                                If ds_Item.Name = "txt_Texto" Then
                                    txt_Texto_Pesquisa = Nothing
                                    txt_Texto_Pesquisa = ds_Item
                                End If
                                ' For each navigator, five new buttons are created into shared
                                ' fields, replacing any instances from an earlier call. Their
                                ' images are taken from img_Menus by index.
                                If TypeName(ds_Item) = "BindingNavigator" Then
                                    Dim P_Item As Object = ds_Item
                                    btn_Colunas_Grid = New ToolStripButton
                                    btn_Colunas_Grid.Name = "btn_Configura_Coluna_Grid"
                                    btn_Colunas_Grid.ToolTipText = "Configurar Visualização das Colunas"
                                    btn_Colunas_Grid.Image = img_Menus.Images(113)

                                    btn_Configura_Combo_Filtro = New ToolStripButton
                                    btn_Configura_Combo_Filtro.Name = "btn_Configura_Combo_Filtro"
                                    btn_Configura_Combo_Filtro.ToolTipText = "Definir Filtro Atual como Padrão para Pesquisa"
                                    btn_Configura_Combo_Filtro.Image = img_Menus.Images(150)

                                    btn_Ocultar_Pesquisa = New ToolStripButton
                                    btn_Ocultar_Pesquisa.Name = "btn_Ocultar_Pesquisa"
                                    btn_Ocultar_Pesquisa.ToolTipText = "Ocultar/Manter Dados da Pesquisa ao Fechar Janela"
                                    btn_Ocultar_Pesquisa.Image = img_Menus.Images(152)

                                    btn_Adiciona_Filtro = New ToolStripButton
                                    btn_Adiciona_Filtro.Name = "btn_Adiciona_Filtro"
                                    btn_Adiciona_Filtro.ToolTipText = "Filtro Múltiplo"
                                    ' CheckOnClick makes the multiple-filter button a toggle that
                                    ' stays pressed until clicked again.
                                    btn_Adiciona_Filtro.CheckOnClick = True
                                    btn_Adiciona_Filtro.Image = img_Menus.Images(132)

                                    btn_Configura_Coluna_Grid_Grupo = New ToolStripButton
                                    btn_Configura_Coluna_Grid_Grupo.Name = "btn_Configura_Coluna_Grid_Grupo"
                                    btn_Configura_Coluna_Grid_Grupo.ToolTipText = "Habilitar Visualização das Colunas - Por Grupo"
                                    btn_Configura_Coluna_Grid_Grupo.Image = img_Menus.Images(164)

                                    ' RemoveByKey matches on the item's Name, so buttons added by
                                    ' an earlier call on this same form are removed here before
                                    ' new ones are added. Without this, a reopened form would show
                                    ' duplicate buttons.
                                    For i = 0 To ds_Item.Items.Count - 1
                                        If ds_Item.Items(i).Name = "btn_Configura_Coluna_Grid" Then
                                            X_Botao_Colunas = True
                                        End If
                                        If ds_Item.Items(i).Name = "btn_Adiciona_Filtro" Then
                                            X_Botao_Adicionar = True
                                        End If
                                        If ds_Item.Items(i).Name = "btn_Configura_Combo_Filtro" Then
                                            X_Botao_Configura = True
                                        End If
                                        If ds_Item.Items(i).Name = "btn_Ocultar_Pesquisa" Then
                                            X_Botao_Ocultar = True
                                        End If
                                        If ds_Item.Items(i).Name = "btn_Configura_Coluna_Grid_Grupo" Then
                                            X_Botao_Configurar_Grupo = True
                                        End If
                                    Next i
                                    If X_Botao_Colunas = True Then
                                        ds_Item.Items.RemoveByKey("btn_Configura_Coluna_Grid")
                                    End If
                                    If X_Botao_Adicionar = True Then
                                        ds_Item.Items.RemoveByKey("btn_Adiciona_Filtro")
                                    End If
                                    If X_Botao_Configura = True Then
                                        ds_Item.Items.RemoveByKey("btn_Configura_Combo_Filtro")
                                    End If
                                    If X_Botao_Ocultar = True Then
                                        ds_Item.Items.RemoveByKey("btn_Ocultar_Pesquisa")
                                    End If
                                    If X_Botao_Configurar_Grupo = True Then
                                        ds_Item.Items.RemoveByKey("btn_Configura_Coluna_Grid_Grupo")
                                    End If

                                    ' Only the multiple-filter button is added on every pass. The
                                    ' column and group-column buttons are created above but are
                                    ' not added to the navigator here.
                                    ds_Item.Items.Add(btn_Adiciona_Filtro)

                                    ' Called once per navigator found, after the filter button is
                                    ' in place and before the conditional buttons are added.
                                    Configura_Colunas_Pesquisa(Formulario_Abrir)

                                    ' The filter-default button appears only when a non-blank form
                                    ' name was passed in.
                                    If Trim(Nome_Formulario_MDI) <> "" Then
                                        X_Botao_Configura = True

                                        ds_Item.Items.Add(btn_Configura_Combo_Filtro)

                                    End If

                                    ' The four entity forms never get the hide button. They are
                                    ' also forced to close with disposal after the dialog, so the
                                    ' two lists agree.
                                    Select Case Nome_Formulario
                                        Case "frm_Clientes",
                                             "frm_Fornecedor",
                                             "frm_Transportador",
                                             "frm_Vendedor"

                                        Case Else
                                            If Trim(Nome_Formulario_MDI) <> "" Then
                                                X_Botao_Ocultar = True
                                                ds_Item.Items.Add(btn_Ocultar_Pesquisa)
                                            End If
                                    End Select
                                    ' The filter button starts disabled when the grid has no rows.
                                    ' Any exception here, such as when no grid has been bound, is
                                    ' ignored so that toolbar setup still finishes.
                                    Try
                                        If dgv_Pesquisa.RowCount <= 0 Then
                                            btn_Adiciona_Filtro.Enabled = False
                                        End If
                                    Catch
                                    End Try
                                End If
                            Next

                        End If
                End Select
            Next

            Dim CmdRecordset As New ADODB.Recordset
            Dim X_Ocultar As Boolean
            Dim Sql As String

            CmdRecordset.ActiveConnection = CnBanco
            ' A CursorLocation of 3 is ADO's client-side cursor, which makes RecordCount return
            ' the real row count checked below.
            CmdRecordset.CursorLocation = 3

            ' The form name is quoted with its single quotes doubled, so "frm_A'B" is sent as
            ' 'frm_A''B'. The user code is inserted as it stands.
            Sql = "SELECT dbo.TBL_USUARIOS_PERMISSOES.X_OCULTA_PESQUISA, " &
                    "dbo.TBL_USUARIOS_PERMISSOES.X_METODO, dbo.TBL_USUARIOS_PERMISSOES.CD_CAMPO " &
                    "FROM dbo.TBL_USUARIOS_PERMISSOES INNER JOIN " &
                    "dbo.TBL_FORMULARIOS ON dbo.TBL_USUARIOS_PERMISSOES.CD_FORMULARIO = dbo.TBL_FORMULARIOS.CD_FORMULARIO " &
                    "WHERE (dbo.TBL_USUARIOS_PERMISSOES.CD_CODUSUARIO = " & Codigo_Usuario & ") AND " &
                    "(dbo.TBL_FORMULARIOS.DS_NOMEFORM = '" & Replace(Nome_Formulario, "'", "''") & "')"

            CmdRecordset.Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly, -1)

            Sql = String.Empty
            ' Only the first matching row is read. When no row exists, X_Ocultar keeps its default
            ' of False, so the form is disposed, and Codigo_Campo and X_Metodo keep whatever
            ' values they held before.
            If CmdRecordset.RecordCount > 0 Then
                X_Ocultar = CmdRecordset.Fields("X_OCULTA_PESQUISA").Value
                Codigo_Campo = CmdRecordset.Fields("CD_CAMPO").Value
                X_Metodo = CmdRecordset.Fields("X_METODO").Value
            End If
            CmdRecordset.Close()
            CmdRecordset = Nothing

            ' ShowDialog blocks until the user closes the form, so everything below runs only
            ' after the search is finished.
            Formulario_Abrir.ShowDialog()

            Ds_OrderBy = ""
            ' The forms listed here are always disposed, whatever the user's hide permission says.
            Select Case Nome_Formulario
                Case "frm_Clientes",
                     "frm_Fornecedor",
                     "frm_Transportador",
                     "frm_Vendedor"
                    X_Ocultar = False
                Case "frm_Regiao",
                     "frm_Financeiro_Moedas",
                     "frm_Carteira",
                     "frm_Atividade_Federal",
                     "frm_Configuracoes_Importar_Folha_Pagamento",
                     "frm_Importar_Folha_Pagamento",
                     "frm_Usuarios",
                     "frm_Tipo_Embalagem",
                     "frm_Status",
                     "frm_PDV_Impressoras_Modelo",
                     "frm_Origem",
                     "frm_Mensagem",
                     "frm_Materiais_Unidade",
                     "frm_Materiais_Tipos",
                     "frm_Materiais_Modelo",
                     "frm_Materiais_Genero",
                     "frm_Materiais_Formas_Dispositivo_Peso",
                     "frm_Materiais_Formas",
                     "frm_Materiais_Classificacao",
                     "frm_Materiais_Marca",
                     "frm_Formularios_Modulos",
                     "frm_Entidades_Grupos"
                    X_Ocultar = False
            End Select

            ' When hiding is allowed, the form is not disposed, so the caller's instance keeps its
            ' loaded data and controls for the next opening. The key-based button removal above
            ' then prevents duplicate buttons.
            If Not X_Ocultar = True Then
                Formulario_Abrir.Dispose()
            End If
        Catch Ex As Exception
            ' Errors are reported with the message, a line break and the name of this method, and
            ' are not rethrown. If the failure happens before ShowDialog, the form is neither
            ' shown nor disposed here.
            Trata_Erros(Ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, "")
        End Try
    End Sub

End Module
