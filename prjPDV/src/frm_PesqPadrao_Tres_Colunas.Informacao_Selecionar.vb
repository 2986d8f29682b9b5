' Backs a three-column lookup form's information button, row colouring and selection, each keyed
' by the caller name in frm_Chamou. The information button maps the caller to a table name and a
' SEL_ name and passes both, with this form, to Informacao_Tabelas. Cell formatting colours rows
' whose X_PERMITE_VENDER is False, but only for almoxarifado callers. Selecionar either writes the
' current row's code and description into the caller's text box and label, or stores a numeric
' code in Codigo_Pesquisado. It then closes the form. Errors go to Trata_Erros with the method
' name, except in cell formatting, where they are dropped.
Imports System.Drawing.Imaging
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Design.Enums
Partial Public Class frm_PesqPadrao_Tres_Colunas
    Inherits System.Windows.Forms.Form

#Region "Botão Informação"
    ''' <summary>
    ''' One Case lists every caller that opens this lookup on the same table, so several forms share
    ''' one table pair. A caller that is not listed falls through the Select, and the button does
    ''' nothing.
    ''' </summary>
    Private Sub btn_Informacao_Click(sender As Object, e As EventArgs) Handles btn_Informacao.Click
        Try
            Select Case Variaveis.frm_Chamou
                Case "frm_NFCe_Configuracoes"
                    Informacao_Tabelas(Me, "TBL_NFCE_CONFIGURACOES", "SEL_NFCE_CONFIGURACOES")
                Case "frm_Financeiro_Cheques_Emitidos_Movimentacao_Linha", "frm_Financeiro_Cheques_Recebidos_Movimentacao_Linha"
                    Informacao_Tabelas(Me, "TBL_FINANCEIRO_CHEQUES_LINHAS", "SEL_FINANCEIRO_CHEQUES_LINHAS")
                ' Unit lookups from materials, services, lots, notes, requisitions and supplier
                ' items all use the same TBL_MATERIAIS_UNIDADE pair.
                Case "frm_Materiais_Unidade_Unidade", "frm_Outras_Notas_Itens_Unidade", "frm_Servicos_Unidade", "frm_Materiais_Unidade", "frm_Lotes_Unidade", "frm_NotaFiscal_Entrada_Itens_Unidade",
                     "frm_Requisicao_Itens_Unidade", "frm_Materiais_Fornecedor_Unidade"
                    Informacao_Tabelas(Me, "TBL_MATERIAIS_UNIDADE", "SEL_MATERIAIS_UNIDADE")
                Case "frm_Atividade_Federal_Atividade_Federal", "frm_Clientes_Atividade_Federal", "frm_Vendedor_Atividade_Federal", "frm_Fornecedor_Atividade_Federal", "frm_Transportador_Atividade_Federal"
                    Informacao_Tabelas(Me, "TBL_ATIVIDADE_FEDERAL", "SEL_ATIVIDADE_FEDERAL")
                Case "frm_Formularios_Formularios"
                    Informacao_Tabelas(Me, "TBL_FORMULARIOS", "SEL_FORMULARIOS")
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
                    Informacao_Tabelas(Me, "TBL_ENDERECO_ESTADOS", "SEL_ENDERECO_ESTADOS")
                Case "frm_Pais_Pais", "frm_Estados_Pais", "frm_Ordem_Servico_Pais_Origem", "frm_Ordem_Servico_Pais_Destino", "frm_Ordem_Servico_Pais_Origem_Carga", "frm_Ordem_Servico_Pais_Destino_Carga"
                    Informacao_Tabelas(Me, "TBL_ENDERECO_PAIS", "SEL_ENDERECO_PAIS")
                Case "frm_Email_Configuracao_Email_Configuracao", "frm_Usuarios_Email_Configuracao"
                    Informacao_Tabelas(Me, "TBL_CONFIGURACOES_EMAIL", "SEL_CONFIGURACOES_EMAIL")
                Case "frm_CTe_Configuracoes"
                    Informacao_Tabelas(Me, "TBL_NFSE_CONFIGURACOES", "SEL_NFSE_CONFIGURACOES")
                Case "frm_NFe_Configuracoes"
                    Informacao_Tabelas(Me, "TBL_NFE_CONFIGURACOES", "SEL_NFE_CONFIGURACOES")
                Case "frm_Contratos_Gestao_Indices_Indices", "frm_Contratos_Gestao_Indices"     'FORM FILHO
                    Informacao_Tabelas(Me, "TBL_CONTRATOS_GESTAO_INDICES", "SEL_CONTRATOS_GESTAO_INDICES")
                ' This list holds the same 27 names as the list in dgv_Pesquisa_CellFormatting. A
                ' new almoxarifado caller has to be added to both, or the information button and
                ' the row colouring will cover different callers.
                Case "frm_Materiais_Almoxarifado",
                    "frm_Pedidos_Configuracoes_Almoxarifado",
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
                    "frm_Pedidos_Balcao_Almoxarifado",
                    "frm_Vendedor_Almoxarifado",
                    "frm_Materiais_Ordem_Producao_Tabela_Producao_Itens_Almoxarifado"
                    Informacao_Tabelas(Me, "TBL_MATERIAIS_ALMOXARIFADO", "SEL_MATERIAIS_ALMOXARIFADO")
            End Select
        Catch ex As Exception
            ' Reflection supplies the handler name (btn_Informacao_Click) for the message, and the
            ' form's Name tells Trata_Erros where the error came from.
            Trata_Erros(ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name, Nothing)
        End Try
    End Sub
#End Region
#Region "DataGridView Pesquisa - CellFormatting"
    ''' <summary>
    ''' Runs for each cell being formatted, so a row's back colour is set again from every one of
    ''' its cells. Any exception is discarded by the empty Catch, so formatting of the next cells
    ''' still goes ahead.
    ''' </summary>
    Private Sub dgv_Pesquisa_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles dgv_Pesquisa.CellFormatting
        Try
            Select Case Variaveis.frm_Chamou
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
                    ' Stops before the row lookup below when the grid has no rows.
                    If dgv_Pesquisa.RowCount <= 0 Then Exit Sub
                    ' A row whose X_PERMITE_VENDER is False takes the colour held in Cor as its
                    ' default back colour, and rows with True keep the grid's normal style. The
                    ' cell is read by column name, so the data bound for these callers has to
                    ' include X_PERMITE_VENDER.
                    If dgv_Pesquisa.Rows(e.RowIndex).Cells("X_PERMITE_VENDER").Value = False Then
                        dgv_Pesquisa.Rows(e.RowIndex).DefaultCellStyle.BackColor = Cor
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Column headers are centred and the grid keeps only its designer columns
    ''' (DS_CAMPO_HUM, DS_CAMPO_DOIS, DS_CAMPO_TRES).
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            ' Only columns that exist at this moment get a centred header.
            For Each Coluna As DataGridViewColumn In dgv_Pesquisa.Columns
                Coluna.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            Next
            ' With auto-generation off, a later DataSource assignment binds to the existing
            ' columns instead of adding a column for each data field.
            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Hands the current row back to the caller named in frm_Chamou: code (DS_CAMPO_HUM) and
    ''' description (DS_CAMPO_DOIS) to its text box and label; callers without a field here
    ''' (the registration forms) read the code from Codigo_Pesquisado.
    ''' </summary>
    Private Sub Selecionar()
        Try
            ' With no current row, for example an empty grid, the method returns without closing
            ' the form and without touching the caller.
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub

            ' Concatenating with an empty string turns a Nothing cell into "", so Codigo and
            ' Descricao never hold Nothing.
            Dim Codigo As String = dgv_Pesquisa.CurrentRow.Cells("DS_CAMPO_HUM").Value & ""
            Dim Descricao As String = dgv_Pesquisa.CurrentRow.Cells("DS_CAMPO_DOIS").Value & ""
            Dim Campo As TextBox = Nothing
            Dim Rotulo As Label = Nothing

            ' Only the eight named callers have their text box and label filled directly. Campo
            ' and Rotulo are always assigned together, and the Rotulo use below relies on that.
            Select Case frm_Chamou
                Case "frm_Outras_Notas_Itens_Almoxarifado"
                    Campo = frm_Outras_Notas_Itens.txt_Almoxarifado : Rotulo = frm_Outras_Notas_Itens.lbl_Almoxarifado
                Case "frm_Orcamentos_Itens_Almoxarifado"
                    Campo = frm_Orcamentos_Itens.txt_Almoxarifado : Rotulo = frm_Orcamentos_Itens.lbl_Almoxarifado
                Case "frm_Notas_Faturamento_Itens_Almoxarifado"
                    Campo = frm_Notas_Faturamento_Itens.txt_Almoxarifado : Rotulo = frm_Notas_Faturamento_Itens.lbl_Almoxarifado
                Case "frm_Ordem_Servico_Pais_Origem"
                    Campo = frm_Ordem_Servico.txt_Pais_De_Orgiem : Rotulo = frm_Ordem_Servico.lbl_Pais_De_Orgiem
                Case "frm_Ordem_Servico_Pais_Destino"
                    Campo = frm_Ordem_Servico.txt_Pais_De_Destino : Rotulo = frm_Ordem_Servico.lbl_Pais_De_Destino
                Case "frm_Ordem_Servico_Pais_Origem_Carga"
                    Campo = frm_Ordem_Servico.txt_Pais_Origem_Carga : Rotulo = frm_Ordem_Servico.lbl_Pais_Origem_Carga
                Case "frm_Ordem_Servico_Pais_Destino_Carga"
                    Campo = frm_Ordem_Servico.txt_Pais_Destino_Carga : Rotulo = frm_Ordem_Servico.lbl_Pais_Destino_Carga
                Case "frm_Clientes_Atividade_Federal"
                    Campo = frm_Clientes.txt_Atividade : Rotulo = frm_Clientes.lbl_Atividade
                Case Else
                    ' For example, code "007" stores 7. A non-numeric code such as "ABC" leaves
                    ' Codigo_Pesquisado at whatever value it held before, so the caller cannot
                    ' tell an old value from a fresh pick by this field alone.
                    If IsNumeric(Codigo) Then Codigo_Pesquisado = CLng(Codigo)
            End Select

            ' Campo is Nothing only on the Case Else path, where the code has gone to
            ' Codigo_Pesquisado instead of a field.
            If Campo IsNot Nothing Then
                Campo.Text = Codigo
                Rotulo.Text = Descricao
                ' Provider_Erro is given an empty message for the field, now that it holds a
                ' picked code.
                Provider_Erro(frm_Principal.ErrorProvider, Campo, "")
                ' SendKeys.Send returns without waiting, so the queued Tab is handled after the
                ' Close below. Usually the caller form receives it, which moves focus on from the
                ' field just filled.
                SendKeys.Send("{TAB}")
            End If

            ' The form closes in every case that reaches here, including a non-numeric code that
            ' set nothing.
            Me.Close()
        Catch ex As Exception
            ' If the failure happened before Close, the form stays open and the error goes to
            ' Trata_Erros with this method's name.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
