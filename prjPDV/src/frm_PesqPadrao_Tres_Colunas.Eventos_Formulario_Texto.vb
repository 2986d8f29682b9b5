' Event handlers for a three-column search form. The text box picks up a hint for the field being
' searched, chosen from the caller's name in frm_Chamou and the column index in cmb_Campos. Typed
' characters are filtered per column. Enter runs Pesquisar, and changing the method reruns it when
' there is text. Closing clears frm_Chamou and frm_Nome. Most handlers send errors, with the
' message and handler name, to Trata_Erros; the LostFocus and Load handlers have no Try.
Imports BIBLIOTECA.Biblioteca
Partial Public Class frm_PesqPadrao_Tres_Colunas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ComFocus runs first, then the hint is written. If frm_Chamou matches none of the listed
    ''' names, or the column index has no case (for example -1 when nothing is selected), no label
    ''' is changed and the previous text stays.
    ''' </summary>
    Private Sub txt_Texto_GotFocus(sender As Object, e As EventArgs) Handles txt_Texto.GotFocus
        Try
            Call ComFocus(Me.txt_Texto, "", 0)
            Select Case frm_Chamou
                ' Every caller in this warehouse list gets the same three hints on st_Pesquisa, so
                ' adding a caller that searches warehouses only means adding its name here.
                Case "frm_Materiais_Almoxarifado", "frm_Pedidos_Configuracoes_Almoxarifado",
                     "frm_Pedidos_Balcao_Almoxarifado", "frm_Pedidos_Rapido_Almoxarifado", "frm_Importar_NFe_Almoxarifado",
                     "frm_Importar_NFe_Almoxarifado", "frm_Importar_NFe_Almoxarifado", "frm_Importar_CTe_Almoxarifado",
                        "frm_Materiais_Ficha_Tecnica_Almoxarifado", "frm_Importar_NFe_NotaFiscal_Entrada_Almoxarifado",
                        "frm_Importar_NFe_Outras_Notas_Almoxarifado", "frm_Materiais_Almoxarifado_Transferencias_Almoxarifado_Saida",
                        "frm_Materiais_Almoxarifado_Transferencias_Almoxarifado_Entrada", "frm_Consulta_Estoque_Almoxarifado",
                        "frm_Rel_Materiais_Almoxarifado", "frm_Materiais_Contagem_Estoque_Itens_Almoxarifado", "frm_Filial_Almoxarifado",
                        "frm_Fracionamento_Saida_Almoxarifado", "frm_Fracionamento_Entrada_Almoxarifado", "frm_Ordem_Producao_Produto_Produzido_Almoxarifado",
                        "frm_Ordem_Producao_Consumo_Almoxarifado", "frm_Pedidos_Itens_Almoxarifado", "frm_Orcamentos_Itens_Almoxarifado",
                        "frm_Requisicao_Itens_Almoxarifado", "frm_Outras_Notas_Itens_Almoxarifado", "frm_NotaFiscal_Entrada_Itens_Almoxarifado",
                        "frm_Notas_Faturamento_Itens_Almoxarifado", "frm_Vendedor_Almoxarifado", "frm_Materiais_Ordem_Producao_Tabela_Producao_Itens_Almoxarifado"

                    ' Index 0 gives the code hint, 1 the name and 2 the notes. For example,
                    ' choosing the second column shows "Nome do Almoxarifado.".
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            st_Pesquisa.Text = "Código do Almoxarifado."
                        Case 1
                            st_Pesquisa.Text = "Nome do Almoxarifado."
                        Case 2
                            st_Pesquisa.Text = "Observações"
                    End Select
                ' This branch and several below write to sta_Info instead of st_Pesquisa, so which
                ' label shows the hint depends on the caller.
                Case "frm_NFCe_Configuracoes"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            sta_Info.Text = "Código da Configuração."
                        Case 1
                            sta_Info.Text = "Nome da Filial."
                    End Select
                ' The issued-cheque and received-cheque movement callers share the same two line
                ' hints. A third column selection leaves st_Pesquisa unchanged.
                Case "frm_Financeiro_Cheques_Emitidos_Movimentacao_Linha", "frm_Financeiro_Cheques_Recebidos_Movimentacao_Linha"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            st_Pesquisa.Text = "Código da Linha."
                        Case 1
                            st_Pesquisa.Text = "Nome da Linha."
                    End Select
                ' Unit lookups from materials, services, lots, notes, requisitions and suppliers
                ' all share these two hints.
                Case "frm_Materiais_Unidade_Unidade", "frm_Outras_Notas_Itens_Unidade", "frm_Servicos_Unidade", "frm_Materiais_Unidade",
                     "frm_Lotes_Unidade", "frm_NotaFiscal_Entrada_Itens_Unidade", "frm_Requisicao_Itens_Unidade", "frm_Materiais_Fornecedor_Unidade"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            st_Pesquisa.Text = "Código da Unidade."
                        Case 1
                            st_Pesquisa.Text = "Nome da Unidade."
                    End Select
                ' Only the activity group has a third hint, for CNAE, at index 2.
                Case "frm_Atividade_Federal_Atividade_Federal", "frm_Clientes_Atividade_Federal", "frm_Vendedor_Atividade_Federal",
                     "frm_Fornecedor_Atividade_Federal", "frm_Transportador_Atividade_Federal"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            st_Pesquisa.Text = "Código da Atividade."
                        Case 1
                            st_Pesquisa.Text = "Nome da Atividade."
                        Case 2
                            st_Pesquisa.Text = "CNAE."
                    End Select
                Case "frm_Formularios_Formularios"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            st_Pesquisa.Text = "Código do Formulario."
                        Case 1
                            st_Pesquisa.Text = "Nome da Tela."
                        Case 2
                            st_Pesquisa.Text = "Nome do Formulario."
                    End Select
                ' The state callers cover tax grids, vehicles, cities and reports, and all map
                ' index 2 to the UF abbreviation.
                Case "frm_Estados_Estados", "frm_Rel_Fiscal_Estados", "frm_Transportador_Veiculos_Estados", "frm_Transportador_Veiculos_Reboque_Estados",
                     "frm_Transportador_Veiculos_Reboque_Extra_Estados", "frm_Cidades_Estados", "frm_Grade_Tributaria_Itens_Estados",
                     "frm_Materiais_Indice_Margem_Lucro_Estados", "frm_Filial_Substituto_Tributario_Estados", "frm_Materiais_Margem_ST_Estados_Estados",
                     "frm_Rel_Cadastros_UF_Estados", "frm_NotaFiscal_Entrada_Documento_Arrecadacao_Estados"

                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            st_Pesquisa.Text = "Código do Estado."
                        Case 1
                            st_Pesquisa.Text = "Nome do Estado."
                        Case 2
                            st_Pesquisa.Text = "Sigla UF."
                    End Select
                ' The country callers only define indices 0 and 1 on sta_Info. Selecting the third
                ' column keeps whatever sta_Info already showed.
                Case "frm_Pais_Pais", "frm_Estados_Pais", "frm_Ordem_Servico_Pais_Origem",
                     "frm_Ordem_Servico_Pais_Destino", "frm_Ordem_Servico_Pais_Origem_Carga",
                     "frm_Ordem_Servico_Pais_Destino_Carga"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            sta_Info.Text = "Código do País."
                        Case 1
                            sta_Info.Text = "Nome do País."
                    End Select
                ' The e-mail configuration callers use all three indices, with index 2 describing
                ' the SMTP data, on sta_Info.
                Case "frm_Email_Configuracao_Email_Configuracao", "frm_Usuarios_Email_Configuracao"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            sta_Info.Text = "Código da Configuração de Email."
                        Case 1
                            sta_Info.Text = "Nome da Configuração."
                        Case 2
                            sta_Info.Text = "Dados do SMTP."
                    End Select
                ' NFSe, NFe and CTe configurations each have their own branch with identical texts
                ' on sta_Info. A change to one hint has to be repeated in the other two.
                Case "frm_NFSe_Configuracoes"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            sta_Info.Text = "Código da Configuração."
                        Case 1
                            sta_Info.Text = "Nome da Filial."
                    End Select
                Case "frm_NFe_Configuracoes"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            sta_Info.Text = "Código da Configuração."
                        Case 1
                            sta_Info.Text = "Nome da Filial."
                    End Select
                Case "frm_CTe_Configuracoes"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            sta_Info.Text = "Código da Configuração."
                        Case 1
                            sta_Info.Text = "Nome da Filial."
                    End Select
                ' Unlike the other configuration callers, Compras writes to st_Pesquisa and has a
                ' third column, the branch name, at index 2.
                Case "frm_Compras_Configuracoes"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            st_Pesquisa.Text = "Código da Configuração."
                        Case 1
                            st_Pesquisa.Text = "Nome da Empresa."
                        Case 2
                            st_Pesquisa.Text = "Nome da Filial."
                    End Select

                ' Both index callers use three hints, with the index type at index 2.
                Case "frm_Contratos_Gestao_Indices_Indices", "frm_Contratos_Gestao_Indices"
                    Select Case cmb_Campos.SelectedIndex
                        Case 0
                            st_Pesquisa.Text = "Código do Indíce."
                        Case 1
                            st_Pesquisa.Text = "Nome do Indíce."
                        Case 2
                            st_Pesquisa.Text = "Tipo de Indíce."
                    End Select
            End Select
        Catch ex As Exception
            ' The handler name from reflection is appended so the report shows which event failed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clearing frm_Chamou means a later opening that does not set it again falls through every
    ''' branch of the focus handler and shows no hint.
    ''' </summary>
    Private Sub frm_PesqPadrao_Tres_Colunas_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Key 13 (Enter) is only marked handled here; the search itself is started by
    ''' txt_Texto_KeyDown. Key 27 (Esc) closes the form, which runs the FormClosed clearing.
    ''' </summary>
    Private Sub frm_PesqPadrao_Tres_Colunas_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Select Case Asc(e.KeyChar)
                Case Is = 13        ' ENTER
                    e.Handled = True
                Case Is = 27        'ESC 
                    Me.Close()
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' This uses KeyDown with Keys.Enter, so the search runs before any KeyPress handling of the
    ''' same key.
    ''' </summary>
    Private Sub txt_Texto_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Texto.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' The filter follows the selected column. Index 0 sends the character code through Numeros and
    ''' index 1 sends the character through Letras. Index 2 and any other index leave typing
    ''' unfiltered.
    ''' </summary>
    Private Sub txt_Texto_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Texto.KeyPress
        Try
            Select Case cmb_Campos.SelectedIndex
                Case 0
                    ' Typing "7" passes 55 to Numeros, and the returned number is turned back into
                    ' a character. A result that Convert.ToChar cannot accept throws and is
                    ' reported through Trata_Erros.
                    e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
                Case 1
                    e.KeyChar = Letras(e.KeyChar)
                Case 2
            End Select
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Trimming means text made only of spaces does not start a search when the method changes.
    ''' </summary>
    Private Sub cmb_Metodo_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Metodo.SelectedIndexChanged
        Try
            If Trim(Me.txt_Texto.Text) <> "" Then Call Pesquisar()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Column 0 disables the method choice, and every other column enables it.
    ''' </summary>
    Private Sub cmb_Campos_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_Campos.SelectedIndexChanged
        Try
            Select Case Me.cmb_Campos.SelectedIndex
                Case 0
                    Me.cmb_Metodo.Enabled = False
                Case Else
                    Me.cmb_Metodo.Enabled = True
            End Select
            ' The old text is cleared because it was typed under the previous column's filter.
            ' Focus then raises the GotFocus handler when focus was elsewhere, such as on this
            ' combo, so the hint follows the new column.
            Me.txt_Texto.Text = "" : Me.txt_Texto.Focus()
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' SemFocus is called with 1, paired with the ComFocus call on GotFocus, without error
    ''' handling.
    ''' </summary>
    Private Sub txt_Texto_LostFocus(sender As Object, e As EventArgs) Handles txt_Texto.LostFocus
        Call SemFocus(Me.txt_Texto, 1)
    End Sub

    ''' <summary>
    ''' Alinha_Header runs once on load, and any exception from it is not caught here.
    ''' </summary>
    Private Sub frm_PesqPadrao_Tres_Colunas_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Call Alinha_Header()
    End Sub

End Class
