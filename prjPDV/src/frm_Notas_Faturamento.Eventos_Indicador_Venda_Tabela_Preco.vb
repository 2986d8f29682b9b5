' Event handlers for the billing-note form that look up the freight payer, the referring
' salesperson and the price table, and run actions on the loaded note: stock check,
' accounts-receivable reprocessing, linked-contract listing, clearing delivered quantities and
' several prints. Each lookup follows one pattern: build a query from the typed code, open an
' ADODB recordset with a client cursor through Procedures.Abrir_RecordSet, then either fill a
' description label or flag the field through ErrorProvider and cancel validation. Search buttons
' record the calling field in Variaveis.frm_Nome before opening a shared search form, and the key
' held in Variaveis.Cd_Campo_Pesq runs the same search from the textbox. Actions on the note use
' lbl_Cod.Text as its code, report progress in frm_Principal.st_Status, and send any exception to
' Procedures.Trata_Erros with the handler's own method name.
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Linq.Expressions
Imports System.Runtime.InteropServices.ComTypes
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Microsoft.VisualBasic.Devices
Imports nMivorio_NFe.Declaracoes
Imports nMivorio_NFe.Estruturas
Imports nMivorio_NFe.Metodos
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.Design
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Utilitarios
Imports System.ComponentModel.DataAnnotations
Imports System.Globalization.CompareInfo
Imports System.Text.RegularExpressions
Imports Pririro.Fiscal
Imports DirectShowLib
Imports DirectShowLib.SBE
Imports System.Math
Imports System.Security.Cryptography
Imports nMivorio.Configuracoes
Imports jalneMex

Partial Public Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    Private Sub txt_tomador_Frete_Validating(sender As Object, e As CancelEventArgs) Handles txt_tomador_Frete.Validating
        Try
            ' Text equal to Variaveis.txt_DescCampo skips the lookup entirely, leaving the label
            ' and error marker as they were.
            If txt_tomador_Frete.Text = Variaveis.txt_DescCampo Then Exit Sub
            ' Only numeric text reaches the query, because the code is concatenated straight into
            ' the WHERE clause as a number.
            If IsNumeric(txt_tomador_Frete.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tomador do Frete."
                ' DoEvents lets the status bar repaint before the blocking database call.
                Application.DoEvents()

                Dim Cn_Busca As New ADODB.Recordset
                Dim Sql As String = ""

                With Cn_Busca
                    .ActiveConnection = CnBanco
                    ' A client-side cursor is what makes RecordCount return the real row count
                    ' checked below, instead of an unknown count.
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Sql = "SELECT CD_ENTIDADE, DS_ENTIDADE " &
                            "FROM DBO.TBL_ENTIDADES " &
                            "WHERE CD_ENTIDADE = " & txt_tomador_Frete.Text

                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Cn_Busca, Sql)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_tomador_Frete, "Nenhum Registro com este Código")
                        ' Cancelling Validating keeps focus in the textbox until a code that
                        ' exists is typed or the text is no longer numeric.
                        e.Cancel = True
                    Else
                        lbl_tomador_Frete.Text = .Fields("DS_ENTIDADE").Value

                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_tomador_Frete, "")
                    End If

                    .Close()

                    ' The recordset is closed and released on each path, so a new one is created
                    ' on the next validation.
                    Cn_Busca = Nothing
                End With
            Else
                ' Blank or non-numeric text is accepted: the description is cleared and any
                ' earlier error marker removed, without cancelling.
                lbl_tomador_Frete.Text = ""

                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_tomador_Frete, "")
            End If
        Catch ex As Exception
            ' An exception here leaves e.Cancel untouched, so focus is allowed to leave the field
            ' after the error is reported.
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_tomador_Frete_Click(sender As Object, e As EventArgs) Handles btn_tomador_Frete.Click
        Try
            ' The suffixed name tells the shared frm_PesqEntidades which field opened it; the
            ' salesperson search opens the same form with a different suffix.
            Variaveis.frm_Nome = (Me.Name & "_Tomador_Frete")

            Call Procedures.Centra_Pesquisa(frm_PesqEntidades, "frm_Transportador")
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_GotFocus(sender As Object, e As EventArgs) Handles txt_Vendedor_Indicador_Venda.GotFocus
        Call Procedures.ComFocus(txt_Vendedor_Indicador_Venda, "Código do Vendedor que Indicou a Venda.", 0)
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_LostFocus(sender As Object, e As EventArgs) Handles txt_Vendedor_Indicador_Venda.LostFocus
        Call Procedures.SemFocus(txt_Vendedor_Indicador_Venda, 1)
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Vendedor_Indicador_Venda.KeyPress
        ' Each typed character is replaced by the character whose code Funcoes.Numeros returns for
        ' the typed one.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Vendedor_Indicador_Venda.KeyDown
        Try
            ' Pressing the key stored in Variaveis.Cd_Campo_Pesq opens the same search as the
            ' button; the KeyEventArgs is passed on as the button's EventArgs.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Vendedor_Indicador_Venda_Click(sender, e)
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Vendedor_Indicador_Venda_Indicador_Venda_Validating(sender As Object, e As CancelEventArgs) Handles txt_Vendedor_Indicador_Venda.Validating
        Try
            ' Same lookup pattern as the freight payer, but against the salesperson code and
            ' filling lbl_Vendedor_Indicador_Venda.
            If txt_Vendedor_Indicador_Venda.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Vendedor."
                Application.DoEvents()

                Dim Cn_Busca As New ADODB.Recordset
                Dim Sql As String

                With Cn_Busca
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Sql = "SELECT DS_ENTIDADE " &
                          "FROM DBO.TBL_ENTIDADES " &
                          "WHERE CD_ENTIDADE = " & txt_Vendedor_Indicador_Venda.Text

                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Cn_Busca, Sql)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Vendedor_Indicador_Venda.Text = .Fields("DS_ENTIDADE").Value

                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "")
                    End If

                    .Close()

                    Cn_Busca = Nothing
                End With
            Else
                ' Non-numeric text clears only the description label and lets focus leave.
                lbl_Vendedor_Indicador_Venda.Text = ""
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Vendedor_Indicador_Venda_Click(sender As Object, e As EventArgs) Handles btn_Indicador_Venda.Click
        Try
            ' frm_Nome and the window caption are both set before the shared entity search opens,
            ' so the form shows the salesperson title and knows which field to fill.
            Variaveis.frm_Nome = (Me.Name & "_Vendedor_Indicador_Venda")

            frm_PesqEntidades.Text = "Pesquisa Vendedores"

            Call Procedures.Centra_Pesquisa(frm_PesqEntidades, "frm_Vendedor")
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Verificar_Estoque_Click(sender As Object, e As EventArgs) Handles btn_Verificar_Estoque.Click
        Try
            ' Clearing the shared variable first means a value left by an earlier call cannot
            ' suppress the message below.
            Variaveis.txt_DescCampo = ""

            frm_Principal.st_Status.Text = "Aguarde... Verificando Estoque."
            Application.DoEvents()

            Call Verifica_Estoque_Itens_NF()

            ' The "no restrictions" message shows only when Verifica_Estoque_Itens_NF leaves
            ' Variaveis.txt_DescCampo blank.
            If Trim(Variaveis.txt_DescCampo) = "" Then
                MsgBox("Estoque sem Restrições!", vbInformation, My.Application.Info.Title)
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Reprocessar_Contas_AReceber_Click(sender As Object, e As EventArgs) Handles btn_Reprocessar_Contas_AReceber.Click
        Try
            ' Both the note code and the payment-form code must be numeric, since each is used as
            ' a number in later queries.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            If Not IsNumeric(txt_FrPagto.Text) Then Exit Sub

            ' Receivables are only regenerated while the trimmed status text is exactly "2"; any
            ' other value stops here with a warning.
            If Trim(ed_Status.Text) <> "2" Then
                MsgBox("O STATUS ATUAL NÃO PERMITE GERAR CONTAS A RECEBER!" & vbNewLine &
                       "PROCESSO NÃO PODE CONTINUAR.", vbExclamation, My.Application.Info.Title)

                Exit Sub
            End If

            ' A True result from Verifica_Forma_Pagamento blocks the process, so it stops before
            ' any title is read or deleted.
            If Verifica_Forma_Pagamento(txt_FrPagto.Text) Then
                MsgBox("FORMA DE PAGAMENTO NÃO CONFIGURADA PARA GERAR CONTAS A RECEBER!" & vbNewLine &
                       "PROCESSO NÃO PODE CONTINUAR.", vbExclamation, My.Application.Info.Title)

                Exit Sub
            End If

            Dim Cn_Busca As New ADODB.Recordset
            Dim Sql As String = ""

            With Cn_Busca
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                frm_Principal.st_Status.Text = "Aguarde... Verificando Títulos a Receber."
                Application.DoEvents()

                ' Finds the receivable titles already generated for this note; the branches below
                ' choose between regenerating after removal and generating from scratch.
                Sql = "SELECT CD_LANCAMENTO " &
                      "FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER " &
                      "WHERE (CD_NOTA_FATURAMENTO = " & lbl_Cod.Text & ")"

                Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Cn_Busca, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then ' Se Tiver encontrado Titulo Gerado
                    frm_Principal.st_Status.Text = "Aguarde... Verificando Baixa Títulos a Receber."
                    Application.DoEvents()

                    Dim Cn_Bx_Lanc As New ADODB.Recordset

                    With Cn_Bx_Lanc
                        .ActiveConnection = CnBanco
                        .CursorLocation = CursorLocationEnum.adUseClient

                        ' The payments lookup uses the lancamento of the recordset's current row,
                        ' which right after opening is the first title returned.
                        Sql = "SELECT CD_LANCAMENTO " &
                                "FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_BAIXAS " &
                                "WHERE (CD_LANCAMENTO = " & Cn_Busca.Fields("CD_LANCAMENTO").Value & ")"

                        Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Cn_Bx_Lanc, Sql)
                        Sql = String.Empty

                        If .RecordCount = 0 Then ' Se Não encontrou Bxs(Parcial/Total/Cheques de Titulos) Deleta e Gera de Novo.
                            ' Rows keyed by the title's lancamento (agenda entries, receipts,
                            ' installments) are removed before the title rows themselves, which
                            ' are deleted by note code.
                            Call Procedures.Deleta_RegTabela("TBL_AGENDA_COMPROMISSOS", "CD_LANCAMENTO_CR", Cn_Busca.Fields("CD_LANCAMENTO").Value)
                            Call Procedures.Deleta_RegTabela("TBL_FINANCEIRO_RECIBO", "CD_LANCAMENTO_CR", Cn_Busca.Fields("CD_LANCAMENTO").Value)

                            Call Procedures.Deleta_RegTabela("TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO", Cn_Busca.Fields("CD_LANCAMENTO").Value)

                            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER " &
                                                      "WHERE (CD_NOTA_FATURAMENTO = " & lbl_Cod.Text & ")")
                        End If

                        ' Any payment found on the title stops the whole reprocess: both
                        ' recordsets are closed and the handler exits without regenerating
                        ' anything.
                        If .RecordCount > 0 Then
                            MsgBox("Atenção! Titulo já baixado pelo Financeiro! Para Cancelar Cancele a Baixa do Titulo.", vbExclamation, My.Application.Info.Title)

                            frm_Principal.st_Status.Text = "Titulo Já Baixado pelo Financeiro."
                            Application.DoEvents()

                            .Close()
                            Cn_Busca.Close()

                            Exit Sub
                        End If

                        .Close()

                        Cn_Bx_Lanc = Nothing
                    End With

                    ' Installments are generated only when Documento_Verifica_Parcela reports
                    ' zero, so existing installments are reused instead of duplicated.
                    If Documento_Verifica_Parcela() = 0 Then Call Documento_Gera_Parcelas()

                    ' Se Tiver Parcelas e Gerar o Contas a Receber. 
                    '------------------------------------------------------------------------------------------
                    If Busca_Count("TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & lbl_Cod.Text) > 0 Then
                        ' Receivables are regenerated only if the note has at least one
                        ' installment row; the success message depends on Gera_Contas_AReceber
                        ' returning True.
                        If Gera_Contas_AReceber(False) = True Then
                            MsgBox("CONTAS A RECEBER REPROCESSADO COM SUCESSO!", vbInformation, My.Application.Info.Title)
                        End If
                    End If
                Else
                    ' No titles existed yet, so installments and receivables are generated the
                    ' same way as after a removal, with no deletion step.
                    If Documento_Verifica_Parcela() = 0 Then Call Documento_Gera_Parcelas()

                    ' Se Tiver Parcelas e Gerar o Contas a Receber. 
                    '------------------------------------------------------------------------------------------
                    If Busca_Count("TBL_NOTAS_FATURAMENTO_PARCELAS", "CD_LANCAMENTO = " & lbl_Cod.Text) > 0 Then
                        If Gera_Contas_AReceber(False) = True Then
                            MsgBox("CONTAS A RECEBER REPROCESSADO COM SUCESSO!", vbInformation, My.Application.Info.Title)
                        End If
                    End If
                End If

                .Close()

                Cn_Busca = Nothing
            End With
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Complementares_Click(sender As Object, e As EventArgs) Handles btn_Complementares.Click
    End Sub

    Private Sub btn_Imprimir_Romaneio_Click(sender As Object, e As EventArgs) Handles btn_Imprimir_Romaneio.Click
        ' The same Relatorio routine serves both print buttons, picked by the argument: 1 here and
        ' 2 for the serial-number print.
        Call Relatorio(1)
    End Sub

    Private Sub btn_Contratos_Vinculados_Click(sender As Object, e As EventArgs) Handles btn_Contratos_Vinculados.Click
        Try
            ' A non-numeric note code exits without a message, since the code goes straight into
            ' the query.
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Contratos."
            Application.DoEvents()

            Dim Cn_Busca As New ADODB.Recordset
            Dim Sql As String = ""

            Dim Contratos As String = ""

            With Cn_Busca
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' GROUP BY makes each contract code appear once even when several rows of the view
                ' link it to this note.
                Sql = "SELECT CD_CONTRATO " &
                      "FROM DBO.SEL_CONTRATOS_GESTAO_NOTAS_PESQUISA " &
                      "WHERE CD_LANCAMENTO_FATURAMENTO = " & lbl_Cod.Text & " " &
                      "GROUP BY CD_CONTRATO"

                Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Cn_Busca, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    Contratos = ":: CONTRATOS VINCULADOS ::" & vbNewLine & vbNewLine
                    Contratos &= "Contratos Nr.: "

                    While Not .EOF
                        ' Builds a comma-separated list: AbsolutePosition is 1-based, so a
                        ' separator follows every row except the last; for contracts 10, 11 and 12
                        ' the text ends "Contratos Nr.: 10, 11, 12".
                        Contratos &= Cn_Busca.Fields("CD_CONTRATO").Value

                        If .RecordCount <> .AbsolutePosition Then
                            Contratos &= ", "
                        End If

                        .MoveNext()
                    End While
                End If

                .Close()
            End With

            Cn_Busca = Nothing

            ' An empty list string means the query returned no rows, which picks the "no linked
            ' contract" message.
            If Trim(Contratos) <> "" Then
                MsgBox(Contratos, vbInformation, My.Application.Info.Title)
            Else
                MsgBox("Nenhum Contrato Vinculado ao Lançamento Atual!", vbInformation, My.Application.Info.Title)
            End If

            frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_UF_Consumo_Produtos_Click(sender As Object, e As EventArgs) Handles btn_UF_Consumo_Produtos.Click
    End Sub

    Private Sub btn_Limpar_Zerar_Quantidade_Entrega_Click(sender As Object, e As EventArgs) Handles btn_Limpar_Zerar_Quantidade_Entrega.Click
        Try
            ' The caller tag is set before the authorization form opens, and X_Autorizou_Credito
            ' is read right after it returns, so the flow needs that flag to be set by the time
            ' Centra_Pesquisa_Sem_Maximizar comes back.
            Variaveis.frm_Chamou = Me.Name & "_Zerar_Quantidade_Entrega"

            Call Procedures.Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)

            If Not X_Autorizou_Credito Then Exit Sub

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Itens."
            Application.DoEvents()

            Dim Cn_Busca As New ADODB.Recordset
            Dim Sql As String = ""

            With Cn_Busca
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT CD_ID " &
                      "FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS " &
                      "WHERE CD_LANCAMENTO = " & lbl_Cod.Text

                Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Cn_Busca, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    While Not .EOF
                        frm_Principal.st_Status.Text = "Aguarde... Limpando Quantidades Entregues."
                        Application.DoEvents()

                        ' Each item of the note is reset by its own CD_ID, one UPDATE per row in
                        ' the recordset.
                        ConexaoBd.CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET NR_QUANTIDADE_ENTREGUE = 0 " &
                                                    "WHERE CD_ID = " & Cn_Busca.Fields("CD_ID").Value)

                        .MoveNext()
                    End While

                    ' The hash is recorded for the note's item rows only after all quantities are
                    ' zeroed, and only when the note had items.
                    Call Procedures.GravarMD5($"CD_LANCAMENTO = {lbl_Cod.Text}", "TBL_NOTAS_FATURAMENTO_ITENS", "")
                End If

                .Close()

                Cn_Busca = Nothing
            End With

            ' The success message appears whenever authorization was granted, including when the
            ' note had no items to reset.
            MsgBox("PROCEDIMENTO REALIZADO COM SUCESSO!", vbInformation, My.Application.Info.Title)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Vincular_Contratos_Click(sender As Object, e As EventArgs) Handles btn_Vincular_Contratos.Click
    End Sub

    Private Sub btn_Imprimir_Numeros_Serie_Click(sender As Object, e As EventArgs) Handles btn_Imprimir_Numeros_Serie.Click
        Call Relatorio(2)
    End Sub

    Private Sub btn_VisualizarDanfeSimplificado_Click(sender As Object, e As EventArgs) Handles btn_VisualizarDanfeSimplificado.Click
        Try
            If Not IsNumeric(lbl_Cod.Text) Then Exit Sub
            ' The simplified DANFE is skipped when X_Serie_NFSE is set, as well as when no numeric
            ' note code is loaded.
            If X_Serie_NFSE Then Exit Sub

            Call Relatorio_Danfe(True)
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_ImprimirEtiquetaNF_Volumes_Click(sender As Object, e As EventArgs) Handles btn_ImprimirEtiquetaNF_Volumes.Click
        ' Val turns the status text into a number, so volume labels print only when it evaluates
        ' to 2; any other status does nothing and shows no message.
        If Val(ed_Status.Text) = 2 Then
            Call Relatorio_Etiqueta(True)
        End If
    End Sub

    Private Sub txt_Tabela_Preco_GotFocus(sender As Object, e As EventArgs) Handles txt_Tabela_Preco.GotFocus
        Call Procedures.ComFocus(txt_Tabela_Preco, "Código da Tabela de Preços.", 1)
    End Sub

    Private Sub txt_Tabela_Preco_LostFocus(sender As Object, e As EventArgs) Handles txt_Tabela_Preco.LostFocus
        Call Procedures.SemFocus(txt_Tabela_Preco, 1)
    End Sub

    Private Sub txt_Tabela_Preco_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Tabela_Preco.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                Call btn_Tabela_Preco_Click(sender, e)
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub txt_Tabela_Preco_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Tabela_Preco.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Tabela_Preco_Validating(sender As Object, e As CancelEventArgs) Handles txt_Tabela_Preco.Validating
        Try
            ' Same lookup pattern as the other fields, here against the price-table code and
            ' filling lbl_Tabela_Preco.
            If txt_Tabela_Preco.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Tabela_Preco.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Tabela de Preço."
                Application.DoEvents()

                Dim Cn_Busca As New ADODB.Recordset
                Dim Sql As String

                With Cn_Busca
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    Sql = "SELECT DS_TABELA_PRECO " &
                          "FROM DBO.TBL_TABELA_PRECOS " &
                          "WHERE CD_TABELA_PRECO = " & txt_Tabela_Preco.Text

                    Call Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Cn_Busca, Sql)
                    Sql = String.Empty

                    If .RecordCount = 0 Then
                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "Nenhum Registro com este Código.")
                        ' An unknown table code cancels validation so focus stays in the field,
                        ' with the message shown through ErrorProvider.
                        e.Cancel = True
                    Else
                        lbl_Tabela_Preco.Text = .Fields("DS_TABELA_PRECO").Value

                        Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")
                    End If

                    .Close()

                    Cn_Busca = Nothing
                End With
            Else
                lbl_Tabela_Preco.Text = ""

                Call Procedures.Provider_Erro(frm_Principal.ErrorProvider, txt_Tabela_Preco, "")
            End If
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Tabela_Preco_Click(sender As Object, e As EventArgs) Handles btn_Tabela_Preco.Click
        Try
            ' frm_Nome is set to the plain form name, without a field suffix, before the
            ' price-table search opens, since that search form is not shared with the other
            ' fields.
            Variaveis.frm_Nome = Me.Name

            Call Procedures.Centra_Pesquisa(frm_PesqTabela_Preco, "frm_Tabela_Precos")
        Catch ex As Exception
            Call Procedures.Trata_Erros(ex.Message & vbNewLine &
                                        "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
