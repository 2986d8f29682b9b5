' Hands the chosen row of a shared lookup grid back to whichever screen opened it, then closes the
' lookup. Selecionar reads the key in Variaveis.frm_Chamou, which must be set before this runs,
' and a Select Case on that key picks the destination. The destination is either the shared
' Variaveis.Codigo_Pesquisado or a code text box and name label on one form, reached through its
' VB default instance. Most form-targeted branches then call Provider_Erro on the filled text box
' and queue a Tab keystroke, and a few defer to Multi_Selecao when several rows are selected. The
' lookup closes when routing succeeds and stays open if an exception is caught.
Partial Public Class frm_PesqPadrao
    Inherits System.Windows.Forms.Form

#Region "Procedimentos"

    ''' <summary>
    ''' Reads the current row of dgv_Pesquisa and routes its values by the caller key. It returns
    ''' nothing; every result is a side effect on a shared variable or on another form's controls.
    ''' Most branches read the CD_CODIGO and DS_NOME columns by name, which throws a caught
    ''' exception if the grid has no column with that name. Some branches read column index 0
    ''' instead, which depends on column order rather than on the header.
    ''' </summary>
    Private Sub Selecionar()
        ' Close sits inside the Try, so a failure in any branch skips it and the lookup stays
        ' open. Values already written to the target form before the failure are not rolled back.
        ' For example, if the label assignment fails, the text box keeps its new code.
        Try
            ' On an empty grid this returns before the status text changes and before Close, so a
            ' select on an empty result does nothing visible. RowCount counts rows, not the
            ' current row, so a grid with rows but no current cell passes this check and fails
            ' later on CurrentRow, inside the Try.
            If dgv_Pesquisa.RowCount <= 0 Then Exit Sub
            ' The status message is set before routing. On success the form closes, so this method
            ' never resets the message. After a caught exception the message is still shown while
            ' the error is reported.
            st_Pesquisa.Text = "Aguarde... Selecionando Dados."

            ' The first Case whose string equals the key wins. There is no Case Else, so a key
            ' that matches nothing writes nothing and still reaches Me.Close. This method never
            ' resets frm_Chamou, so the value left by an earlier lookup decides the route unless
            ' the caller sets it again.
            Select Case Variaveis.frm_Chamou
                ' An empty key matches this empty branch, so nothing is passed back and the form
                ' simply closes.
                Case ""

                ' Code-only branch: the result goes into Variaveis.Codigo_Pesquisado and no
                ' control on any form is touched. No label is filled, Provider_Erro is not called
                ' and no Tab is sent.
                Case "frm_Materiais_Ficha_Tecnica_Tabela_Consumo_Tabela_Consumo"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                ' Reads Cells(0), the first column by position, instead of CD_CODIGO by name. If
                ' the query feeding the grid puts another column first, this branch stores that
                ' column's value, while the branches that read by name are unaffected by column
                ' order.
                Case "frm_Status_Ordem_Servico_Status_Situacao_OS"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells(0).Value

                ' Most later branches follow this pattern: the code goes into the txt_ box, the
                ' description goes into the matching lbl_, Provider_Erro runs for the txt_ box
                ' with the main form's ErrorProvider, and a Tab is queued. Cell Value is an Object
                ' converted to String on assignment, so a DBNull cell raises an exception that is
                ' caught below.
                Case "frm_Ordem_Servico_Status_Situacao_OS"
                    'Status/Situação
                    frm_Ordem_Servico.txt_Status_Situacao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    ' The label takes DS_NOME from the same CurrentRow as the code, so the code
                    ' and the description shown on the caller always come from one record.
                    frm_Ordem_Servico.lbl_Status_Situacao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    ' Provider_Erro runs only after both the text box and the label are filled. It
                    ' receives the text box just set and an empty message.
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Status_Situacao, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' SendKeys.Send queues the Tab for whatever window has focus when the keystroke is
                ' processed. Me.Close runs right after the Select, so the keystroke is handled
                ' while this lookup is closing, and where focus lands depends on which form
                ' becomes active next.
                Case "frm_Orcamentos_Balcao_Status_Situacao_Orcamento"
                    'Status/Situação
                    frm_Orcamentos_Balcao.txt_Status_Situacao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos_Balcao.lbl_Status_Situacao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Status_Situacao, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This is the same routing as the Balcao branch above, but it targets
                ' frm_Orcamentos. Nothing here is generic, so each new caller needs its own Case
                ' naming its own controls.
                Case "frm_Orcamentos_Status_Situacao_Orcamento"
                    'Status/Situação
                    frm_Orcamentos.txt_Status_Situacao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos.lbl_Status_Situacao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Status_Situacao, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' frm_Ordem_Servico is reached by several keys, such as Status_Situacao_OS,
                ' Tipo_Atendimento, Obras, FrPagto, Marca, Modelo, Moeda and Carteira. The caller
                ' chooses which txt_/lbl_ pair gets filled only through the key it sets.
                Case "frm_Ordem_Servico_Tipo_Atendimento"
                    'Tipo de Atendimnto 
                    frm_Ordem_Servico.txt_Tipo_Atendimento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico.lbl_Tipo_Atendimento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Tipo_Atendimento, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This code-only branch reads by position, Cells(0), like the Status_Situacao_OS
                ' branch above.
                Case "frm_Contabil_Historicos_Historicos"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells(0).Value

                ' This key and the next differ only by _Baixa in the middle, and they go to two
                ' different forms. This one fills frm_Financeiro_Baixa_Titulos_Baixa and the next
                ' fills frm_Financeiro_Baixa_Titulos, so a caller that sets the wrong one fills
                ' the other form.
                Case "frm_Financeiro_Baixa_Titulos_Baixa_Historicos"
                    'Historicos em Baixa de Títulos
                    frm_Financeiro_Baixa_Titulos_Baixa.txt_Historico.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Financeiro_Baixa_Titulos_Baixa.lbl_Historico.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    ' Provider_Erro is called on the same txt_Historico that was just filled, so
                    ' the control passed here must match the assignment two lines above.
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos_Baixa.txt_Historico, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This branch has no multi-selection check, unlike the FrPagto, Grupos and
                ' Carteira branches for the same form.
                Case "frm_Financeiro_Baixa_Titulos_Historicos"
                    'Historicos em Baixa de Títulos
                    frm_Financeiro_Baixa_Titulos.txt_Historico.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Financeiro_Baixa_Titulos.lbl_Historico.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_Historico, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This branch and the following code-only keys read CD_CODIGO by name, so they do
                ' not depend on where that column sits in the grid.
                Case "frm_Departamentos_Departamentos"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Grade_Tributaria_Grade_Tributaria"
                    'GRADE_Tributaria
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Financeiro_Portador_Portador"
                    'Portadores de Cheques Recebidos 
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Financeiro_Cheques_Linhas_Linha"
                    'Linha de Produção em Cheques 
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                ' A FrPagto key that stores only the code, unlike the other FrPagto keys, which
                ' fill controls on a form.
                Case "frm_Forma_Pagamento_FrPagto"
                    'Forma_de_Pagamento em Forma Pagto 
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                ' Among the FrPagto keys that fill a form, each writes txt_FrPagto and lbl_FrPagto
                ' on its own form. The exception is frm_Clientes_FrPagto, whose controls are
                ' txt_Forma_Pagamento and lbl_Forma_Pagamento.
                Case "frm_Financeiro_Baixa_Titulos_Baixa_FrPagto"
                    'Forma de Pagamento em Baixa de Títulos
                    frm_Financeiro_Baixa_Titulos_Baixa.txt_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Financeiro_Baixa_Titulos_Baixa.lbl_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos_Baixa.txt_FrPagto, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This branch fills, validates and tabs the same way as the labelled branches
                ' around it.
                Case "frm_Orcamentos_Balcao_FrPagto"
                    frm_Orcamentos_Balcao.txt_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos_Balcao.lbl_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_FrPagto, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This writes the code into txt_FrPagto on frm_Notas_Faturamento. That form also
                ' has separate keys for Frete, Mensagem_SPED, Mensagem, Status, Moeda and
                ' Carteira.
                Case "frm_Notas_Faturamento_FrPagto"
                    'Forma de Pagamento em Notas_de_Saida_A Vista
                    frm_Notas_Faturamento.txt_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Notas_Faturamento.lbl_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_FrPagto, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Orcamentos_FrPagto"
                    'Forma de Pagamento em Orçamentos
                    frm_Orcamentos.txt_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos.lbl_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_FrPagto, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' frm_Outras_Notas has its own set of keys, parallel to those of
                ' frm_Notas_Faturamento: FrPagto, Frete, Mensagem_SPED, Mensagem and Carteira.
                Case "frm_Outras_Notas_FrPagto"
                    'Forma de Pagamento em Outras Notas
                    frm_Outras_Notas.txt_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Outras_Notas.lbl_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas.txt_FrPagto, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This fills frm_Outras_Notas_Itens, not frm_Outras_Notas. The target form is
                ' fixed by the key, not by which form is active.
                Case "frm_Outras_Notas_Itens_Obras"
                    'OBRA em Outras Notas 
                    frm_Outras_Notas_Itens.txt_Obra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Outras_Notas_Itens.lbl_Obra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas_Itens.txt_Obra, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' Obras keys exist for frm_Orcamentos, frm_Orcamentos_Balcao, frm_Ordem_Servico,
                ' frm_Outras_Notas_Itens and frm_Notas_Faturamento_Itens. Each writes that form's
                ' txt_Obra and lbl_Obra.
                Case "frm_Orcamentos_Obras"
                    'OBRA em ORÇAMENTOS
                    frm_Orcamentos.txt_Obra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos.lbl_Obra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Obra, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Orcamentos_Balcao_Obras"
                    'OBRA em ORÇAMENTOS BALCÃO
                    frm_Orcamentos_Balcao.txt_Obra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos_Balcao.lbl_Obra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Obra, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Obras"
                    'OBRA em ORDEM DE SERVIÇO
                    frm_Ordem_Servico.txt_Obra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico.lbl_Obra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Obra, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' For frm_Clientes the FrPagto key fills txt_Forma_Pagamento and
                ' lbl_Forma_Pagamento, so renaming these controls breaks only this branch.
                Case "frm_Clientes_FrPagto"
                    'Forma de Pagamento em Clientes 
                    frm_Clientes.txt_Forma_Pagamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Clientes.lbl_Forma_Pagamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Forma_Pagamento, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_FrPagto"
                    'Forma de Pagamento na Ordem Servico 
                    frm_Ordem_Servico.txt_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico.lbl_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_FrPagto, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Pre_Venda_FrPagto"
                    'Forma de Pagamento em Pré-Venda
                    frm_Pre_Venda.txt_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Pre_Venda.lbl_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Pre_Venda.txt_FrPagto, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' With more than one selected row, Multi_Selecao takes over and none of the
                ' single-row writes, Provider_Erro or the Tab run. Me.Close still runs after it
                ' returns.
                Case "frm_Financeiro_Baixa_Titulos_FrPagto"
                    ' SelectedRows counts only fully selected rows. In a cell-selection mode it
                    ' stays at zero, and the single-row path below is taken.
                    If dgv_Pesquisa.SelectedRows.Count > 1 Then
                        'Seleciona Multilplos Registros
                        Call Multi_Selecao()
                    Else

                        ' With one or no selected row, CurrentRow is used. That is the row holding
                        ' the current cell, which need not be a selected row.
                        frm_Financeiro_Baixa_Titulos.txt_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                        frm_Financeiro_Baixa_Titulos.lbl_FrPagto.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_FrPagto, "")
                        'Tabulando
                        SendKeys.Send("{TAB}")

                    End If

                ' This code-only branch reads Cells(0) by position.
                Case "frm_Laudo_Analise_Caracteristicas_Caracteristicas"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells(0).Value

                Case "frm_Frete_Frete"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells(0).Value

                ' Frete keys fill txt_Frete and lbl_Frete on frm_NFCe_Transmitir,
                ' frm_Orcamentos_Balcao, frm_Clientes, frm_Orcamentos, frm_Notas_Faturamento and
                ' frm_Outras_Notas.
                Case "frm_NFCe_Transmitir_Frete"
                    'Frete
                    frm_NFCe_Transmitir.txt_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_NFCe_Transmitir.lbl_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_NFCe_Transmitir.txt_Frete, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Orcamentos_Balcao_Frete"
                    'Frete
                    frm_Orcamentos_Balcao.txt_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos_Balcao.lbl_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Frete, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This branch fills and validates like its neighbours but sends no Tab, so this
                ' lookup does not move focus on frm_Orcamentos_Balcao.
                Case "frm_Orcamentos_Balcao_Tipo_Embalagem"
                    frm_Orcamentos_Balcao.txt_Tipo_Embalagem.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos_Balcao.lbl_Tipo_Embalagem.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Tipo_Embalagem, "")

                ' This writes the Frete pair on frm_Clientes.
                Case "frm_Clientes_Frete"
                    'Frete
                    frm_Clientes.txt_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Clientes.lbl_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Frete, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Orcamentos_Frete"
                    'Frete
                    frm_Orcamentos.txt_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos.lbl_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Frete, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Notas_Faturamento_Frete"
                    'Frete
                    frm_Notas_Faturamento.txt_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Notas_Faturamento.lbl_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_Frete, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Outras_Notas_Frete"
                    'Frete 
                    frm_Outras_Notas.txt_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Outras_Notas.lbl_Frete.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas.txt_Frete, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Frete"
                    frm_Ordem_Servico.txt_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico.lbl_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Carteira, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This code-only branch reads Cells(0) by position.
                Case "frm_Entidades_Tipos_Tipos"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells(0).Value

                ' frm_Clientes is reached by several keys, each filling a different txt_/lbl_
                ' pair. Successive lookups on the same client form therefore do not overwrite one
                ' another's fields.
                Case "frm_Clientes_Tipos"
                    'Tipos em Clientes
                    frm_Clientes.txt_Tipo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Clientes.lbl_Tipo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Tipo, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Clientes_Grupos"
                    frm_Clientes.txt_Grupo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Clientes.lbl_Grupo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Grupo, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This code-only branch reads CD_CODIGO by name, while the neighbouring
                ' Classificacao maintenance key reads Cells(0).
                Case "frm_Entidades_Grupos_Grupos"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                ' Multi-selection case: more than one fully selected row goes to Multi_Selecao.
                ' Otherwise the current row fills txt_Grupo and lbl_Grupo on
                ' frm_Financeiro_Baixa_Titulos.
                Case "frm_Financeiro_Baixa_Titulos_Grupos"
                    If dgv_Pesquisa.SelectedRows.Count > 1 Then
                        'Seleciona Multilplos Registros
                        Call Multi_Selecao()
                    Else

                        frm_Financeiro_Baixa_Titulos.txt_Grupo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                        frm_Financeiro_Baixa_Titulos.lbl_Grupo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_Grupo, "")
                        'Tabulando
                        SendKeys.Send("{TAB}")

                    End If

                ' This code-only branch reads Cells(0) by position.
                Case "frm_Entidades_Classificacao_Classificacao"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells(0).Value

                Case "frm_Clientes_Classificacao"
                    'CLASSIFICACAO 
                    frm_Clientes.txt_Classificacao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Clientes.lbl_Classificacao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Classificacao, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Materiais_Marca_Marca"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                ' Marca and Modelo keys exist for frm_Ordem_Servico, frm_Ordem_Servico_Produtos
                ' and frm_Ordem_Servico_Equipamentos. Each fills that form's txt_ and lbl_ pair of
                ' the same name.
                Case "frm_Ordem_Servico_Marca"
                    'Marca 
                    frm_Ordem_Servico.txt_Marca.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico.lbl_Marca.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Marca, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Produtos_Marca"
                    'Marca 
                    frm_Ordem_Servico_Produtos.txt_Marca.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico_Produtos.lbl_Marca.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Produtos.txt_Marca, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This code-only branch and those down to the Modelo maintenance key each read
                ' CD_CODIGO by name.
                Case "frm_Formularios_Modulos_Modulos"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Materiais_Classificacao_Classificacao"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Materiais_Formas_Formas"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Materiais_Formas_Dispositivo_Peso_Dispositivo_Peso"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Funcao_Funcao"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Materiais_Genero_Genero"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Materiais_Medidas_Medidas"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Materiais_Modelo_Modelo"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Ordem_Servico_Modelo"
                    'Modelo 
                    frm_Ordem_Servico.txt_Modelo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico.lbl_Modelo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Modelo, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Produtos_Modelo"
                    'Modelo 
                    frm_Ordem_Servico_Produtos.txt_Modelo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico_Produtos.lbl_Modelo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Produtos.txt_Modelo, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This branch and the next read Cells(0), so they store the first grid column
                ' whatever its header is.
                Case "frm_Materiais_SitTributaria_IPI_IPI"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells(0).Value

                Case "frm_Materiais_SitTributaria_PIS_COFINS_PIS_COFINS"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells(0).Value

                Case "frm_Materiais_Tipos_Tipos"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Mensagem_Mensagem"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                ' The SPED message key replaces txt_OBSSped with the code, while the Mensagem keys
                ' below append the description to txt_OBS.
                Case "frm_Notas_Faturamento_Mensagem_SPED"
                    'Mensagem no SPED 
                    frm_Notas_Faturamento.txt_OBSSped.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Notas_Faturamento.lbl_OBSSped.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_OBSSped, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Outras_Notas_Mensagem_SPED"
                    'Mensagem no SPED 
                    frm_Outras_Notas.txt_OBSSped.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Outras_Notas.lbl_OBSSped.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas.txt_OBSSped, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This key has an empty branch, so the row is not passed back and the form just
                ' closes.
                Case "frm_PesqCME_Mensagens_Mensagem"

                ' Multi-selection case: more than one fully selected row goes to Multi_Selecao.
                ' Otherwise one DS_NOME value is added to txt_OBS. No code or label is written
                ' here.
                Case "frm_Notas_Faturamento_Mensagem"
                    'Mensagem
                    If Me.dgv_Pesquisa.SelectedRows.Count > 1 Then
                        'Seleciona Multilplos Registros
                        Call Multi_Selecao()
                    Else

                        ' Trim makes a box that holds only spaces count as empty. For example, "
                        ' " is replaced by the selected DS_NOME, and no leading blank line is
                        ' added.
                        If Trim(frm_Notas_Faturamento.txt_OBS.Text) = "" Then
                            frm_Notas_Faturamento.txt_OBS.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                        Else
                            ' With existing text, the description goes on a new line. For example,
                            ' "Linha A" plus DS_NOME "Linha B" gives "Linha A" & vbCrLf & "Linha
                            ' B". Repeating the same lookup adds the same line again.
                            frm_Notas_Faturamento.txt_OBS.Text = frm_Notas_Faturamento.txt_OBS.Text & vbCrLf & Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                        End If

                        'Observação
                        Call Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_OBS, "")
                        'Tabulando
                        SendKeys.Send("{TAB}")


                    End If

                ' This branch mirrors frm_Notas_Faturamento_Mensagem, but targets
                ' frm_Outras_Notas.txt_OBS.
                Case "frm_Outras_Notas_Mensagem"
                    'Mensagem
                    If Me.dgv_Pesquisa.SelectedRows.Count > 1 Then
                        'Seleciona Multilplos Registros
                        Call Multi_Selecao()
                    Else

                        If Trim(frm_Outras_Notas.txt_OBS.Text) = "" Then
                            'Observação
                            frm_Outras_Notas.txt_OBS.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                        Else
                            ' Appending keeps earlier text. Each single-row selection adds one
                            ' line, so clearing the box is left to the caller form.
                            frm_Outras_Notas.txt_OBS.Text = frm_Outras_Notas.txt_OBS.Text & vbCrLf & Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                        End If

                        ' Provider_Erro and the Tab run only on the single-row path, after the
                        ' text is set or appended.
                        Call Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas.txt_OBS, "")
                        'Tabulando
                        SendKeys.Send("{TAB}")

                    End If

                Case "frm_Origem_Origem"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                ' This fills txt_Origem and lbl_Origem on frm_Clientes.
                Case "frm_Clientes_Origem"
                    'Origem em Clientes
                    frm_Clientes.txt_Origem.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Clientes.lbl_Origem.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Origem, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_PDV_Impressoras_Modelo_Impressoras_Modelo"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Rotas_Rotas"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Regiao_Regiao"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Clientes_Regiao"
                    'Região 
                    frm_Clientes.txt_Regiao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Clientes.lbl_Regiao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Regiao, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Status_Status"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                ' The code goes into ed_Status rather than a txt_ control, so Provider_Erro here
                ' must name ed_Status too.
                Case "frm_Notas_Faturamento_Status"
                    'Status
                    frm_Notas_Faturamento.ed_Status.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Notas_Faturamento.lbl_Status.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.ed_Status, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Tipo_Embalagem_Tipo_Embalagem"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Financeiro_Moedas_Moeda"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                ' Moeda keys fill txt_Moeda and lbl_Moeda on frm_Notas_Faturamento,
                ' frm_Orcamentos, frm_Ordem_Servico, frm_Financeiro_Baixa_Titulos_Baixa and
                ' frm_Financeiro_Baixa_Titulos.
                Case "frm_Notas_Faturamento_Moeda"
                    'Moeda 
                    frm_Notas_Faturamento.txt_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Notas_Faturamento.lbl_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_Moeda, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Orcamentos_Moeda"
                    'Moeda 
                    frm_Orcamentos.txt_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos.lbl_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Moeda, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Moeda"
                    'Moeda 
                    frm_Ordem_Servico.txt_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico.lbl_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Moeda, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Financeiro_Baixa_Titulos_Baixa_Moeda"
                    'Moeda
                    frm_Financeiro_Baixa_Titulos_Baixa.txt_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Financeiro_Baixa_Titulos_Baixa.lbl_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos_Baixa.txt_Moeda, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This key fills the same controls on frm_Financeiro_Baixa_Titulos_Baixa as the
                ' Baixa_Moeda key above, so either key gives the same result.
                Case "frm_Financeiro_Baixa_Titulos_Contas_AReceber_Moeda"
                    'Moeda
                    frm_Financeiro_Baixa_Titulos_Baixa.txt_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Financeiro_Baixa_Titulos_Baixa.lbl_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos_Baixa.txt_Moeda, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This key also fills frm_Financeiro_Baixa_Titulos_Baixa, making it the third key
                ' that routes to the same txt_Moeda and lbl_Moeda pair.
                Case "frm_Financeiro_Baixa_Titulos_Contas_APagar_Moeda"
                    'Moeda
                    frm_Financeiro_Baixa_Titulos_Baixa.txt_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Financeiro_Baixa_Titulos_Baixa.lbl_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos_Baixa.txt_Moeda, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This key alone targets frm_Financeiro_Baixa_Titulos rather than its _Baixa
                ' counterpart.
                Case "frm_Financeiro_Baixa_Titulos_Moeda"
                    'Moeda
                    frm_Financeiro_Baixa_Titulos.txt_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Financeiro_Baixa_Titulos.lbl_Moeda.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_Moeda, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Carteira_Carteira"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                ' Carteira keys fill txt_Carteira and lbl_Carteira on whichever form the key
                ' names. There are nine such form-targeted keys in this Select, plus the code-only
                ' frm_Carteira_Carteira.
                Case "frm_Orcamentos_Balcao_Carteira"
                    'Carteira 
                    frm_Orcamentos_Balcao.txt_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos_Balcao.lbl_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Carteira, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This fills frm_Notas_Faturamento_Parcelas, a different form from
                ' frm_Notas_Faturamento, which has its own Carteira key below.
                Case "frm_Notas_Faturamento_Parcelas_Carteira"
                    'Carteira 
                    frm_Notas_Faturamento_Parcelas.txt_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Notas_Faturamento_Parcelas.lbl_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento_Parcelas.txt_Carteira, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Financeiro_Cheques_Recebidos_Carteira"
                    'Carteira 
                    frm_Financeiro_Cheques_Recebidos.txt_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Financeiro_Cheques_Recebidos.lbl_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Cheques_Recebidos.txt_Carteira, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Notas_Faturamento_Carteira"
                    'Carteira 
                    frm_Notas_Faturamento.txt_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Notas_Faturamento.lbl_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento.txt_Carteira, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")


                Case "frm_Orcamentos_Carteira"
                    'Carteira 
                    frm_Orcamentos.txt_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos.lbl_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Carteira, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Outras_Notas_Carteira"
                    'Carteira 
                    frm_Outras_Notas.txt_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Outras_Notas.lbl_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Outras_Notas.txt_Carteira, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Clientes_Carteira"
                    'Carteira 
                    frm_Clientes.txt_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Clientes.lbl_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Carteira, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Carteira"
                    'Carteira 
                    frm_Ordem_Servico.txt_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico.lbl_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico.txt_Carteira, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Pre_Venda_Carteira"
                    'Carteira em Pre Venda
                    frm_Pre_Venda.txt_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Pre_Venda.lbl_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Pre_Venda.txt_Carteira, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")


                ' Multi-selection case: more than one fully selected row goes to Multi_Selecao.
                ' Otherwise the current row fills the Carteira pair on
                ' frm_Financeiro_Baixa_Titulos. This makes it the fourth branch with this split,
                ' after FrPagto, Grupos and the two Mensagem keys.
                Case "frm_Financeiro_Baixa_Titulos_Carteira"
                    'Informar carteira para transferencia
                    If dgv_Pesquisa.SelectedRows.Count > 1 Then
                        'Seleciona Multilplos Registros
                        Call Multi_Selecao()
                    Else

                        frm_Financeiro_Baixa_Titulos.txt_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                        frm_Financeiro_Baixa_Titulos.lbl_Carteira.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                        Call Provider_Erro(frm_Principal.ErrorProvider, frm_Financeiro_Baixa_Titulos.txt_Carteira, "")
                        'Tabulando
                        SendKeys.Send("{TAB}")

                    End If

                ' This code-only branch reads CD_CODIGO by name.
                Case "frm_Filial_Configuracoes_Importar_Folha_Pagamento"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                Case "frm_Usuarios_Usuarios"
                    'Pegando Resposta
                    Variaveis.Codigo_Pesquisado = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value

                ' Contatos keys fill txt_Departamento, txt_Tipo and txt_Classificacao on
                ' frm_Contatos, each with the matching lbl_.
                Case "frm_Contatos_Departamentos"

                    frm_Contatos.txt_Departamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Contatos.lbl_Departamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Contatos.txt_Departamento, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")


                Case "frm_Contatos_Tipos"
                    'Tipo de Contato
                    frm_Contatos.txt_Tipo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Contatos.lbl_Tipo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Contatos.txt_Tipo, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Contatos_Classificacao"
                    'Classificação do Contato
                    frm_Contatos.txt_Classificacao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Contatos.lbl_Classificacao.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Contatos.txt_Classificacao, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This fills frm_Notas_Faturamento_Itens, separate from the frm_Notas_Faturamento
                ' keys above.
                Case "frm_Notas_Faturamento_Itens_Obras"
                    'OBRA em Itens da Nota Fiscal de Saida
                    frm_Notas_Faturamento_Itens.txt_Obra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Notas_Faturamento_Itens.lbl_Obra.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Notas_Faturamento_Itens.txt_Obra, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' Tipo_Orcamento keys exist for frm_Orcamentos and frm_Orcamentos_Balcao. Each
                ' fills its own txt_Tipo_Orcamento and lbl_Tipo_Orcamento.
                Case "frm_Orcamentos_Tipo_Orcamento"
                    'Tipo de Orçamento
                    frm_Orcamentos.txt_Tipo_Orcamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos.lbl_Tipo_Orcamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos.txt_Tipo_Orcamento, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")


                Case "frm_Orcamentos_Balcao_Tipo_Orcamento"
                    'Tipo de Orçamento
                    frm_Orcamentos_Balcao.txt_Tipo_Orcamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos_Balcao.lbl_Tipo_Orcamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Balcao.txt_Tipo_Orcamento, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' Departamento keys fill frm_Orcamentos_Itens, frm_Ordem_Servico_Produtos and
                ' frm_Ordem_Servico_Servicos, plus frm_Contatos above.
                Case "frm_Orcamentos_Itens_Departamento"
                    'DEPARTAMENTO em Itens do Orçamento
                    frm_Orcamentos_Itens.txt_Departamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Orcamentos_Itens.lbl_Departamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Orcamentos_Itens.txt_Departamento, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Produtos_Departamento"
                    'DEPARTAMENTO
                    frm_Ordem_Servico_Produtos.txt_Departamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico_Produtos.lbl_Departamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Produtos.txt_Departamento, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                Case "frm_Ordem_Servico_Servicos_Departamento"
                    'DEPARTAMENTO
                    frm_Ordem_Servico_Servicos.txt_Departamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico_Servicos.lbl_Departamento.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Servicos.txt_Departamento, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This fills the Marca pair on frm_Ordem_Servico_Equipamentos, the third form with
                ' its own Marca key.
                Case "frm_Ordem_Servico_Equipamentos_Marca"
                    'Marca 
                    frm_Ordem_Servico_Equipamentos.txt_Marca.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico_Equipamentos.lbl_Marca.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Equipamentos.txt_Marca, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")

                ' This is the last Case. Any key below it in spelling or order that matches
                ' nothing falls through to Close with no value written.
                Case "frm_Ordem_Servico_Equipamentos_Modelo"
                    'Modelo 
                    frm_Ordem_Servico_Equipamentos.txt_Modelo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("CD_CODIGO").Value
                    frm_Ordem_Servico_Equipamentos.lbl_Modelo.Text = Me.dgv_Pesquisa.CurrentRow.Cells("DS_NOME").Value
                    Call Provider_Erro(frm_Principal.ErrorProvider, frm_Ordem_Servico_Equipamentos.txt_Modelo, "")
                    'Tabulando
                    SendKeys.Send("{TAB}")


            End Select

            ' Reached after every matched or unmatched key, including the multi-selection paths.
            ' Only the empty-grid exit and a caught exception keep the window open.
            Me.Close()

        Catch ex As Exception

            ' Reports the exception message, the name of the running method from reflection and
            ' this form's name. Close is skipped, so the lookup and its grid stay available.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try
    End Sub

#End Region


End Class
