' Sets up a shared three-column search form when it first appears, and routes its buttons and grid
' input to the search and selection routines. The form adapts itself to the form that opened it,
' found in frm_Chamou: the window title, the headers of the DS_CAMPO_DOIS and DS_CAMPO_TRES grid
' columns and the entries of cmb_Campos all depend on it. After that setup it restores the saved
' field and method choices. Field choices only line up once cmb_Campos has been filled. Three of
' the handlers report exceptions through Trata_Erros, adding the handler's own name.
Imports nMivorio.Tools.Functions
Imports nMivorio.Configuracoes.AcessoBanco
Partial Public Class frm_PesqPadrao_Tres_Colunas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shown is raised once per form instance, the first time it is displayed. The column added in
    ''' the Almoxarifado branch is therefore created once. The general loading steps run first, and
    ''' the caller-specific changes come after them.
    ''' </summary>
    Private Sub frm_PesqPadrao_Tres_Colunas_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        Try
            Carrega_Imagens()

            Procedures.Dicas_BarraMenu(Me, Nav_Bar)

            ' The caller-specific header texts below are set after this call, so they take
            ' precedence if it touches the same grid properties.
            Carrega_Configuracoes_Formulario(Me)

            ' With no caller recorded, frm_Nome becomes the key for the Select. If neither value
            ' matches a Case, the grid keeps its existing headers and this handler adds nothing to
            ' cmb_Campos.
            If frm_Chamou = "" Then
                frm_Chamou = frm_Nome
            End If

            ' Strings are matched exactly, and callers listed on one Case share one setup.
            ' Columns(name) returns Nothing for an unknown name, so a grid without DS_CAMPO_DOIS
            ' or DS_CAMPO_TRES raises a NullReferenceException here, which the Catch reports.
            Select Case frm_Chamou

                Case "frm_NFCe_Configuracoes"
                    Me.Text = "Pesquisa Configuração NFCe"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Filial"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Ambiente"
                    ' Items are appended to whatever cmb_Campos already holds. The index restored
                    ' after the Select counts across both, so the number and order of these Add
                    ' calls fix which Codigo_Campo values are valid.
                    Me.cmb_Campos.Items.Add("FILIAL")

                Case "frm_Contratos_Gestao_Indices_Indices",
                     "frm_Contratos_Gestao_Indices"
                    Me.Text = "Pesquisa Indíces para Contratos"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Indíce"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Tipo"
                    Me.cmb_Campos.Items.Add("INDÍCE")

                Case "frm_Email_Configuracao_Email_Configuracao",
                     "frm_Usuarios_Email_Configuracao"
                    Me.Text = "Pesquisa Configuração Email"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Configuração"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "SMTP"
                    Me.cmb_Campos.Items.Add("CONFIGURAÇÃO")
                    ' The two items sit at consecutive positions, CONFIGURAÇÃO first and then
                    ' SMTP, so a saved index picks between them by that order.
                    Me.cmb_Campos.Items.Add("SMTP")

                Case "frm_Compras_Configuracoes"
                    Me.Text = "Pesquisa Configuração de Copmras"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Empresa"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Filial"
                    Me.cmb_Campos.Items.Add("EMPRESA")
                    ' Empresa and Filial each get a search entry, in the same order as their grid
                    ' columns.
                    Me.cmb_Campos.Items.Add("FILIAL")

                Case "frm_NFSe_Configuracoes"
                    Me.Text = "Pesquisa Configuração NFSe"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Filial"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Ambiente"
                    Me.cmb_Campos.Items.Add("FILIAL")

                Case "frm_NFe_Configuracoes"
                    Me.Text = "Pesquisa Configuração NFe"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Filial"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Ambiente"
                    Me.cmb_Campos.Items.Add("FILIAL")

                Case "frm_CTe_Configuracoes"
                    Me.Text = "Pesquisa Configuração CTe"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Filial"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Ambiente"
                    Me.cmb_Campos.Items.Add("FILIAL")

                ' Six callers share the country setup; only the name field is searchable, not the
                ' Bacen column.
                Case "frm_Pais_Pais",
                     "frm_Estados_Pais",
                     "frm_Ordem_Servico_Pais_Origem",
                     "frm_Ordem_Servico_Pais_Destino",
                     "frm_Ordem_Servico_Pais_Origem_Carga",
                     "frm_Ordem_Servico_Pais_Destino_Carga"
                    Me.Text = "Pesquisa País"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "País"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Bacen"
                    Me.cmb_Campos.Items.Add("PAIS")

                Case "frm_Estados_Estados",
                     "frm_Rel_Fiscal_Estados",
                     "frm_Transportador_Veiculos_Estados",
                     "frm_Transportador_Veiculos_Reboque_Estados",
                     "frm_Transportador_Veiculos_Reboque_Extra_Estados",
                     "frm_Cidades_Estados",
                     "frm_Grade_Tributaria_Itens_Estados",
                     "frm_Materiais_Indice_Margem_Lucro_Estados",
                     "frm_Filial_Substituto_Tributario_Estados",
                     "frm_Materiais_Margem_ST_Estados_Estados",
                     "frm_Rel_Cadastros_UF_Estados",
                     "frm_NotaFiscal_Entrada_Documento_Arrecadacao_Estados"
                    Me.Text = "Pesquisa Estados/UF"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Estado"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Sigla"
                    ' ESTADO and UF match the Estado and Sigla columns in order.
                    Me.cmb_Campos.Items.Add("ESTADO")
                    Me.cmb_Campos.Items.Add("UF")

                Case "frm_Financeiro_Cheques_Emitidos_Movimentacao_Linha",
                     "frm_Financeiro_Cheques_Recebidos_Movimentacao_Linha"
                    Me.Text = "Pesquisa Linhas de Cheque"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Linha de Cheque"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Grupo"
                    ' Only the line is searchable here; the Grupo column has no entry.
                    Me.cmb_Campos.Items.Add("LINHA")

                Case "frm_Materiais_Unidade_Unidade",
                     "frm_Outras_Notas_Itens_Unidade",
                     "frm_Servicos_Unidade",
                     "frm_Materiais_Unidade",
                     "frm_Lotes_Unidade",
                     "frm_NotaFiscal_Entrada_Itens_Unidade",
                     "frm_Requisicao_Itens_Unidade",
                     "frm_Materiais_Fornecedor_Unidade"
                    Me.Text = "Pesquisa Unidades"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Unidade"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Abreviatura"
                    Me.cmb_Campos.Items.Add("UNIDADE")

                Case "frm_Atividade_Federal_Atividade_Federal",
                     "frm_Clientes_Atividade_Federal",
                     "frm_Vendedor_Atividade_Federal",
                     "frm_Fornecedor_Atividade_Federal",
                     "frm_Transportador_Atividade_Federal"
                    Me.Text = "Pesquisa Atividade Federal"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Atividade"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "CNAE"
                    Me.cmb_Campos.Items.Add("ATIVIDADE")
                    ' Both visible fields, activity and CNAE, can be searched.
                    Me.cmb_Campos.Items.Add("CNAE")

                Case "frm_Formularios_Formularios"
                    Me.Text = "Pesquisa Formulários"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Tela"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Formulário"
                    Me.cmb_Campos.Items.Add("TELA")
                    Me.cmb_Campos.Items.Add("FORMULÁRIO")

                Case "frm_Materiais_Almoxarifado",
                     "frm_Pedidos_Configuracoes_Almoxarifado",
                     "frm_Pedidos_Balcao_Almoxarifado",
                     "frm_Pedidos_Rapido_Almoxarifado",
                     "frm_Importar_NFe_Almoxarifado",
                     "frm_Importar_CTe_Almoxarifado",
                     "frm_Materiais_Ficha_Tecnica_Almoxarifado",
                     "frm_Importar_NFe_NotaFiscal_Entrada_Almoxarifado",
                     "frm_Importar_NFe_Outras_Notas_Almoxarifado",
                     "frm_Materiais_Almoxarifado_Transferencias_Almoxarifado_Saida",
                     "frm_Materiais_Almoxarifado_Transferencias_Almoxarifado_Entrada",
                     "frm_Consulta_Estoque_Almoxarifado",
                     "frm_Rel_Materiais_Almoxarifado",
                     "frm_Materiais_Contagem_Estoque_Itens_Almoxarifado",
                     "frm_Filial_Almoxarifado",
                     "frm_Fracionamento_Saida_Almoxarifado",
                     "frm_Fracionamento_Entrada_Almoxarifado",
                     "frm_Ordem_Producao_Produto_Produzido_Almoxarifado",
                     "frm_Ordem_Producao_Consumo_Almoxarifado",
                     "frm_Pedidos_Itens_Almoxarifado",
                     "frm_Orcamentos_Itens_Almoxarifado",
                     "frm_Requisicao_Itens_Almoxarifado",
                     "frm_Outras_Notas_Itens_Almoxarifado",
                     "frm_NotaFiscal_Entrada_Itens_Almoxarifado",
                     "frm_Notas_Faturamento_Itens_Almoxarifado",
                     "frm_Vendedor_Almoxarifado",
                     "frm_Materiais_Ordem_Producao_Tabela_Producao_Itens_Almoxarifado"
                    Me.Text = "Pesquisa Almoxarifados"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_DOIS").HeaderText = "Almoxarifado"
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").HeaderText = "Observação"
                    ' OBSERVAÇÃO is added before DESCRIÇÃO, the reverse of the column order, so a
                    ' restored index of 0 selects the observation field whenever these are the
                    ' only items.
                    Me.cmb_Campos.Items.Add("OBSERVAÇÃO")
                    Me.cmb_Campos.Items.Add("DESCRIÇÃO")

                    ' Widens the observation column, which here holds free text rather than a
                    ' short code.
                    Me.dgv_Pesquisa.Columns("DS_CAMPO_TRES").Width = 150

                    ' This column is created in code, only for warehouse callers, and kept hidden.
                    ' Because DataPropertyName binds it to X_PERMITE_VENDER in the data source,
                    ' each row carries that value without showing it. The Name lets code reach it
                    ' with Columns("X_PERMITE_VENDER").
                    Dim _X_PERMITE_VENDER As New DataGridViewTextBoxColumn
                    _X_PERMITE_VENDER.HeaderText = "X_PERMITE_VENDER"
                    _X_PERMITE_VENDER.AutoSizeMode = DataGridViewAutoSizeColumnMode.None
                    _X_PERMITE_VENDER.DataPropertyName = "X_PERMITE_VENDER"
                    _X_PERMITE_VENDER.Name = "X_PERMITE_VENDER"
                    _X_PERMITE_VENDER.Width = 40
                    _X_PERMITE_VENDER.Visible = False

                    ' The column is appended after the designer columns, so its index follows
                    ' theirs.
                    Me.dgv_Pesquisa.Columns.Add(_X_PERMITE_VENDER)

            End Select

            ' Valid values run from -1 to Count - 1; anything else throws an
            ' ArgumentOutOfRangeException, which the Catch reports. For example, if cmb_Campos was
            ' empty before the NFCe branch added its single item, Codigo_Campo = 1 fails, and the
            ' method index on the next line is then never restored.
            cmb_Campos.SelectedIndex = Codigo_Campo
            ' CInt throws an InvalidCastException if X_Metodo cannot be converted, and an
            ' out-of-range index fails here the same way as above.
            cmb_Metodo.SelectedIndex = CInt(X_Metodo)

        Catch ex As Exception
            ' GetCurrentMethod names this handler, so the logged message shows which event failed
            ' together with the form's name.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Pesquisar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Pesquisar.Click
        ' There is no Try here, so anything Pesquisar lets escape is not passed to Trata_Erros by
        ' this handler.
        Pesquisar()
    End Sub

    Private Sub btn_MultiSelecao_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_MultiSelecao.Click
        ' This button, a double-click on the grid and Enter in the grid all lead to the same
        ' Selecionar call.
        Selecionar()
    End Sub

    Private Sub btn_Sair_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            ' Close raises the form's closing events, so an exception raised in those events is
            ' caught and reported here.
            Me.Close()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub dgv_Pesquisa_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgv_Pesquisa.DoubleClick
        ' DoubleClick fires for any double-click on the grid, including on headers or empty space,
        ' so Selecionar runs whatever is under the pointer.
        Selecionar()
    End Sub

    Private Sub dgv_Pesquisa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles dgv_Pesquisa.KeyDown
        Try
            ' Keys.Return is the same key code as Keys.Enter, so both the main Enter key and the
            ' keypad Enter key trigger selection.
            If e.KeyCode = Keys.Return Then
                Selecionar()
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
