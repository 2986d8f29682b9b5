' Partial form code for the counter quote screen that prints the quote in several report layouts
' or as a DAV (Documento Auxiliar de Venda), puts a saved quote into edit mode after a series of
' gates, cancels edits and deletes quotes. Printing saves an unsaved quote first through Gravar(0)
' and reads the new code back from lbl_Cod. The user is stopped if the save gives no numeric code.
' Editing, cancelling and deleting all start from the code in lbl_Cod and hand it to Localizar
' through the shared Codigo_Pesquisado. Each path ends by setting the button state through
' Controla_Botoes or Novo, and any exception is passed to Trata_Erros with the method name.
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Design
Imports prj_PDV.Funcoes

Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Drawing.Printing

Partial Public Class frm_Orcamentos_Balcao
    Inherits System.Windows.Forms.Form

#Region "VARIAVEIS"
#End Region

#Region "CONTROLES"
#End Region

#Region "FUNCOES"
    ''' <summary>
    ''' Turns a text box value into a literal that is safe to paste into a SQL filter: a value that
    ''' parses as a Long comes back as its plain digits, and anything else comes back as the keyword
    ''' NULL. For example "42" gives "42", " 7 " gives "7" because surrounding blanks are accepted,
    ''' and "", "abc", "12.5" or a number too big for a Long all give "NULL". A filter such as
    ''' CD_CLIENTE = NULL matches no row under standard SQL null comparison.
    ''' </summary>
    Private Function Codigo_Sql(Valor As String) As String
        Dim Numero As Long
        If Long.TryParse(Valor, Numero) Then
            Return CStr(Numero)
        End If
        Return "NULL"
    End Function

    ''' <summary>
    ''' Comando selects the layout: 0, 1, 2 and 4 are quote models, 5 is the packing list (romaneio)
    ''' and 6 is the commission preview. Any other value still logs and opens the print settings
    ''' form, but no report is opened.
    ''' </summary>
    Private Sub Relatorio(Comando As Long)
        Try
            ' A quote without a numeric code has not been saved yet, so it is saved before
            ' printing; the report filter needs the code.
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)

                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If btn_Editar.Enabled = False Then
                    Gravar(0)
                Else
                    ' First credit gate: the client has open receivable titles with a balance
                    ' above zero. Declining, or not getting authorization, exits without printing.
                    ' An authorization jumps to the limit check, so that check still applies.
                    If Funcoes.Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & Codigo_Sql(txt_Cliente.Text) & " AND VL_SALDO > 0", True, True) = True Then
                        If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            frm_Chamou = Me.Name
                            Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                            ' X_Autorizou_Credito is read after the authorization form call
                            ' returns; only True lets the flow continue.
                            If X_Autorizou_Credito = True Then
                                GoTo VerificaLimite
                            End If
                        End If
                        Exit Sub
                    End If

VerificaLimite:
                    ' Second credit gate: the quote total in ed_VlTotalNF is checked against the
                    ' client's credit limit. A False result needs the same authorization, and
                    ' success jumps past to SemCredito.
                    If Funcoes.Verifica_Limite_Credito(True,
                                                       txt_FrPagto.Text,
                                                       txt_Cliente.Text,
                                                       ed_VlTotalNF.Text,
                                                       "TBL_ORCAMENTOS") = False Then
                        If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                            frm_Chamou = Me.Name
                            Call Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                            If X_Autorizou_Credito = True Then
                                GoTo SemCredito
                            End If
                        End If
                        Exit Sub
                    End If
                End If
            End If

SemCredito:
            ' With the X_PDV setting on, every layout except the commission preview (6) is
            ' refused, and the user is pointed to the PAF-ECF module.
            Select Case Comando

                Case 0, 1, 2, 4, 5 'Orçamento, 5-Romaneio Orçamento

                    If X_PDV = True Then
                        MsgBox("MÓDULO BLOQUEADO DE ACORDO COM A PERSONALIZAÇÃO!" & vbNewLine & vbNewLine &
                                "UTILIZE O MÓDULO PAF-ECF PARA EMISSÃO DE ORÇAMENTOS!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                        Exit Sub
                    End If

            End Select

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            ' Case 6 below overwrites this caller name with the _Comissao suffix just before its
            ' report call.
            frm_Chamou = Me.Name

            ' CLng is safe to call here because every path that reaches this line has confirmed
            ' lbl_Cod is numeric.
            Call Gravar_Log_Manual(CLng(lbl_Cod.Text), "TBL_ORCAMENTOS", "", "GEROU RELATORIO - FUNCAO: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Me)

            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' Crystal record-selection formula that limits the report to the current quote. For
            ' example, code 1523 gives {SEL_ORCAMENTOS.CD_ORCAMENTO} = 1523.
            Ds_Formula_Relatorio = "{SEL_ORCAMENTOS.CD_ORCAMENTO} = " & lbl_Cod.Text

            Me.Tag = "frm_Orcamentos_Balcao_DAV"

            Select Case Comando

                Case 0 'Orçamento Gerencial
                    ' Each case ends the method right after its report call, so no case runs into
                    ' the next.
                    Call Centra_Relatorio("rel_Orcamento.lay", "DADOS DO ORÇAMENTOS.", "Relatório de Orçamento de Vendas", False, 0) : Exit Sub

                Case 1 'Orçamento Gerencial
                    Call Centra_Relatorio("rel_Orcamento_Mod2.lay", "DADOS DO ORÇAMENTOS.", "Relatório de Orçamento de Vendas Modelo 2", False, 0) : Exit Sub

                Case 2 'Orçamento Gerencial
                    Call Centra_Relatorio("rel_Orcamento_Mod3.lay", "DADOS DO ORÇAMENTOS.", "Relatório de Orçamento de Vendas Modelo 3", False, 0) : Exit Sub

                Case 4 'Orçamento Gerencial
                    Call Centra_Relatorio("rel_Orcamento_Mod4.lay", "DADOS DO ORÇAMENTOS.", "Relatório de Orçamento de Vendas Modelo 4", False, 0) : Exit Sub

                Case 5 'Romaneio Orçamento
                    Call Centra_Relatorio("rel_Orcamento_Romaneio.lay", "ROMANEIO - ORÇAMENTOS.", "Relatório Romaneio de Orçamento", False, 0) : Exit Sub

                Case 6 'Comissões do Orçamento
                    frm_Chamou = Me.Name & "_Comissao"
                    Call Centra_Relatorio("rel_Orcamento_Comissoes.lay", "ROMANEIO - ORÇAMENTOS.", "Relatório Pré-Visualização de Comissões do Orçamento", False, 0) : Exit Sub

            End Select

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                  "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the DAV. It saves the same way as Relatorio, but it has no credit checks and no X_PDV
    ''' block. It logs before showing the status text and sets the caller name after the print
    ''' settings form, with the _DAV suffix.
    ''' </summary>
    Private Sub Relatorio_DAV()
        Try
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)

                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If btn_Editar.Enabled = False Then
                    Gravar(0)
                End If
            End If

            Call Gravar_Log_Manual(CLng(lbl_Cod.Text), "TBL_ORCAMENTOS", "", "GEROU RELATORIO - FUNCAO: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Me)

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            frm_Chamou = Me.Name & "_DAV"

            Ds_Formula_Relatorio = "{SEL_ORCAMENTOS.CD_ORCAMENTO} = " & lbl_Cod.Text

            Call Centra_Relatorio("rel_DAV.lay", "DAV.", "DAV - Documento Auxiliar de Venda", False, 0)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                  "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alterar()
        Try
            ' Reloads the stored record before checking anything, so the gates below see saved
            ' data rather than pending screen edits.
            Codigo_Pesquisado = lbl_Cod.Text

            Call Localizar()

            ' Localizar leaves btn_Editar disabled when the record cannot be edited, and in that
            ' case nothing else is checked.
            If btn_Editar.Enabled = False Then
                Exit Sub
            End If

            If Funcoes.Get_Lancamento_Vencido(txt_DtVencimento.Text, Me, True, False) = True Then
                Exit Sub
            End If

            ' Status 6 marks a merged quote, which is read straight from the table and blocks
            ' editing. The code from lbl_Cod is inserted into the query as it stands.
            If Funcoes.retornarValorConsulta(Of Integer)($"SELECT CD_STATUS FROM TBL_ORCAMENTOS WHERE CD_ORCAMENTO = {lbl_Cod.Text}", 0, False) = 6 Then
                MsgBox("Orçamento Mesclado. IMPOSSÍVEL FAZER ALTERAÇÕES.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            'Inicio Ver Permissao Usuario Status Situacao
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Utiliza Permissões Situação."
            Application.DoEvents()

            ' Users with no rows in TBL_USUARIOS_STATUS_SITUACOES are not restricted by situation.
            ' Only users with at least one row must have a row for the current situation; a quote
            ' without a situation (the quotes' settings name none) is restricted by none, as below.
            If IsNumeric(txt_Status_Situacao.Text) AndAlso Funcoes.Busca_Count("TBL_USUARIOS_STATUS_SITUACOES", "CD_CODUSUARIO = " & Codigo_Usuario) > 0 Then

                frm_Principal.st_Status.Text = "Aguarde... Verificando Permissões Situação."
                Application.DoEvents()

                If Funcoes.Busca_Count("TBL_USUARIOS_STATUS_SITUACOES", "CD_STATUS = " & Codigo_Sql(txt_Status_Situacao.Text) & " AND CD_CODUSUARIO = " & Codigo_Usuario) <= 0 Then
                    MsgBox("Usuário sem Permissão Alterar Orçamento de Acordo com a Situação Atual.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

            End If
            'Fim Ver Permissao Usuario Status Situacao

            If IsNumeric(txt_Status_Situacao.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Validação Situação Permite Editar Dados."
                Application.DoEvents()

                If CBool(Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_PERMITE_ALTERAR_DADOS", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & Codigo_Sql(txt_Status_Situacao.Text), "", "", False)) = False Then
                    MsgBox("Situação do Lançamento não Permite Editar/Alterar Dados!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            'Se é um documento ECF/OSD/RF gerado através do sistema, ele não pode ser alterado.
            If Funcoes.Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) = True Then
                Exit Sub
            End If

            If Funcoes.Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) = True Then
                Exit Sub
            End If

            ' Status 2 means the quote has been invoiced. The linked documents are checked in a
            ' fixed order: order, sales note, production order, service order, then fiscal
            ' receipt. The first one found is reported with its number and stops the edit.
            If ed_Status.Text = 2 Then 'Orçamento Faturado
                Dim CodPedido As String = ""

                'Verifica se existe pedido Lançado
                CodPedido = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_PEDIDO", "TBL_PEDIDOS", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)

                If IsNumeric(CodPedido) Then
                    MsgBox("Existe Pedido Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine &
                           "Pedido Nr.: " & CodPedido, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                'Verifica se existe Nota Fiscal Lançado
                CodPedido = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_LANCAMENTO", "TBL_NOTAS_FATURAMENTO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)

                If IsNumeric(CodPedido) Then
                    MsgBox("Existe Nota de Venda Vinculada ao Orçamento Atual! Impossível Alterar." & vbNewLine &
                        "Lançamento de Venda Nr.: " & CodPedido, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                'Verifica se Existe Ordem de Produção Vinculada
                CodPedido = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_ENTRADA", "TBL_ORDEM_PRODUCAO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)

                If IsNumeric(CodPedido) Then
                    MsgBox("Existe Ordem de Produção Vinculada ao Orçamento Atual! Impossível Alterar." & vbNewLine &
                        "Ordem de Produção Nr.: " & CodPedido, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                'Verifica se Existe Ordem de Serviço Vinculado
                CodPedido = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_ORDEM", "TBL_ORDEM_SERVICO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)

                If IsNumeric(CodPedido) Then
                    MsgBox("Existe Ordem de Serviço Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine &
                        "Ordem de Serviço Nr.: " & CodPedido, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                'Verifica se existe Cupom Gerado
                CodPedido = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)

                If IsNumeric(CodPedido) Then
                    MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine &
                        "Cupom Fiscal Nr.: " & CodPedido, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

            End If

            'Verifica a quantidade de dias que o usuário atual pode Alterar
            If Verifica_Dias_Alterar_Dados(Me, lbl_DtCadastro.Text) = False Then
                Exit Sub
            End If

            ' All gates passed; button state 3 puts the form into edit mode.
            Call Controla_Botoes(3)

            If txt_Cliente.Enabled = True Then
                txt_Cliente.Focus()
            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                  "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Cancelar()
        Try
            ' A saved quote is reloaded from the database, which throws away the pending edits. A
            ' quote that was never saved has nothing to reload, so the form goes through Type_Cast
            ' and button state 1 instead.
            If IsNumeric(lbl_Cod.Text) = True Then 'Cancela Alteração
                Codigo_Pesquisado = lbl_Cod.Text

                Call Localizar()
            Else
                Call Type_Cast(Me)
                Call Controla_Botoes(1)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                  "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes a saved quote after confirmation, or discards an unsaved one. Either way, the form
    ''' then goes through Novo(2).
    ''' </summary>
    Private Sub Excluir()
        Dim Ex_CD_NF As String
        Dim Ex_CD_PDV As String

        Try
            ' Any call made while btn_Excluir is disabled does nothing, so the button state set
            ' elsewhere controls whether deletion can happen.
            If btn_Excluir.Enabled = False Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Excluindo Dados."
            Application.DoEvents()

            If IsNumeric(lbl_Cod.Text) = True Then

                ' vbDefaultButton2 makes No the default answer, so pressing Enter does not delete.
                If MsgBox("Confirma Exclusão do Orçamento : " & lbl_Cod.Text & "?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If

                'Verifica se existe Nota Fiscal de Venda vinculada ao Orçamento
                Ex_CD_NF = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_LANCAMENTO", "TBL_NOTAS_FATURAMENTO", "CD_ORCAMENTO = " & lbl_Cod.Text, "", "", False)

                If IsNumeric(Ex_CD_NF) Then
                    MsgBox("Existe Nota Fiscal de Venda Vinculada ao Orçamento Atual!" & vbNewLine &
                           "Impossível Excluir." & vbNewLine &
                           "Lançamento de Venda Vinculado: " & Ex_CD_NF, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                'Verifica se existe cupom gerado
                Ex_CD_PDV = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & lbl_Cod.Text, "", "", False)

                If IsNumeric(Ex_CD_PDV) Then
                    MsgBox("Existe Cupom Fiscal Vinculado ao Orçamento Atual! Impossível Alterar." & vbNewLine &
                        "Cupom Fiscal Nr.: " & Ex_CD_PDV, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If

                Call Loading_Inicia()

                ' Child rows keyed by CD_ORCAMENTO are removed first, namely installments, items
                ' and services, and the header row in TBL_ORCAMENTOS is removed last.
                Call Deleta_RegTabela("DBO.TBL_ORCAMENTOS_PARCELAS", "CD_ORCAMENTO", CLng(lbl_Cod.Text))
                Call Deleta_RegTabela("DBO.TBL_ORCAMENTOS_ITENS", "CD_ORCAMENTO", CLng(lbl_Cod.Text))
                Call Deleta_RegTabela("DBO.TBL_ORCAMENTOS_SERVICOS", "CD_ORCAMENTO", CLng(lbl_Cod.Text))
                Call Deleta_Dados("TBL_ORCAMENTOS", "(CD_ORCAMENTO = " & lbl_Cod.Text & ")")

            Else
                ' The quote has no numeric code because it was never saved, so only the typed data
                ' is discarded after confirmation.
                If MsgBox("Cancelar Cadastro?", vbQuestion + vbYesNo + vbDefaultButton2, My.Application.Info.Title) = vbNo Then
                    Exit Sub
                End If
            End If

            ' Both the deleted and the discarded paths end here with the form reset for a new
            ' entry.
            Call Novo(2)

            If txt_Cliente.Enabled = True Then
                txt_Cliente.Focus()
            End If

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine &
                  "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#End Region

End Class
