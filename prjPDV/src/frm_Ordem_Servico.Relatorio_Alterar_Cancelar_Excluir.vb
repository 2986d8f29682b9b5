' Prints, edits, cancels and deletes the service order shown on the form, keyed by the numeric
' code in lbl_Cod. Printing first makes sure the order has been saved, calling Gravar when the
' code is not yet numeric. It then hands the report off by setting the shared frm_Chamou and
' Ds_Formula_Relatorio values before calling Centra_Relatorio. In PDV mode, some reports are
' blocked or depend on the print flags stored on TBL_ORDEM_SERVICO. Deletion stops while invoices,
' orders, requisitions, budgets or production orders reference the order; otherwise it removes the
' child tables before the header row.
Imports ADODB
Imports nMivorio.Configuracoes

Partial Public Class frm_Ordem_Servico
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Comando selects the layout: 0 is the main report, 1 the barcode labels, 2 and 3 alternate
    ''' models, and 4 the romaneio. Any other value still saves the order and opens the print
    ''' settings, but no report is produced.
    ''' </summary>
    Private Sub Relatorio(ByVal Comando As Long)
        Try
            If Not IsNumeric(lbl_Cod.Text) Then
                ' An unsaved record has no numeric code yet, so it is saved first. If the code is
                ' still not numeric afterwards, the save did not produce one and printing stops.
                Call Gravar(0)

                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                ' For users allowed to alter, a disabled edit button makes the form offer a save
                ' before printing. Answering No still goes on to print.
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If
            End If

            'PDV
            If X_PDV Then
                ' In PDV mode only the main layout (Comando 0) is blocked. Labels and the other
                ' models still print.
                Select Case Comando
                    Case 0
                        MsgBox("MÓDULO BLOQUEADO DE ACORDO COM A PERSONALIZAÇÃO!" & vbCrLf & vbCrLf & "UTILIZE O MÓDULO PAF-ECF PARA EMISSÃO DE ORDEM DE SERVIÇO!", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                        Exit Sub
                End Select
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            ' DoEvents lets the status text repaint before the slower report setup runs.
            Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' This selection formula limits the report to this order; for example, code 42 gives
            ' {SEL_ORDEM_SERVICO.CD_ORDEM} = 42. The checks above guarantee the label text is
            ' numeric by this point.
            Ds_Formula_Relatorio = "{SEL_ORDEM_SERVICO.CD_ORDEM} = " & lbl_Cod.Text

            Select Case Comando
                Case 0
                    frm_Chamou = Me.Name
                    Centra_Relatorio("rel_Ordem_Servico.lay", "DADOS DA ORDEM DE SERVIÇO.", "Relatório da Ordem de Serviço", False, 0)
                Case 1
                    ' The _Etiquetas suffix sets the label run apart from the other layouts, which
                    ' all use the plain form name.
                    frm_Chamou = Me.Name & "_Etiquetas"

                    'GERAR O CÓDIGO DE BARRAS DO NÚMERO DO PEDIDO'
                    Dim Vl_CodBarra2 As String = ""
                    ' The 12-digit base is 789 followed by the code padded to nine digits, so
                    ' codes above 999999999 do not fit and leave Vl_CodBarra2 empty. For code 42
                    ' the base is 789000000042, and EAN13_DV appends the thirteenth digit.
                    If CDbl(lbl_Cod.Text) <= 999999999 Then
                        Vl_CodBarra2 = "789" + Format(CDbl(lbl_Cod.Text), "000000000") 'GERAR NÚMERO DO CÓDIGO DE BARRAS'
                        Vl_CodBarra2 += EAN13_DV(Vl_CodBarra2)    'GERAR DÍGITO VERIFICADOR MÓDULO 10 DO CÓDIGO DE BARRAS EAN-13'
                    End If
                    ' The encoded barcode is written to the order row before the label report
                    ' runs. GravarMD5 is then called for that same row, after the update.
                    CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_ORDEM_CODBARRA = '" + EAN13(Vl_CodBarra2) + "' WHERE CD_ORDEM = " & lbl_Cod.Text)
                    GravarMD5(String.Format("CD_ORDEM = {0}", lbl_Cod.Text), "TBL_ORDEM_SERVICO", "")

                    'RELATÓRIO'
                    Centra_Relatorio("rel_Ordem_Servico_Etiquetas.lay", "ETIQUETAS ORDEM DE SERVIÇO.", "Etiquetas Ordem de Serviço", False, 0)
                Case 2
                    frm_Chamou = Me.Name
                    Centra_Relatorio("rel_Ordem_Servico_Mod2.lay", "DADOS DA ORDEM DE SERVIÇO - MODELO 2.", "Relatório da Ordem de Serviço - Modelo 2", False, 0)
                Case 3
                    frm_Chamou = Me.Name
                    Centra_Relatorio("rel_Ordem_Servico_Mod3.lay", "DADOS DA ORDEM DE SERVIÇO - MODELO 3.", "Relatório da Ordem de Serviço - Modelo 3", False, 0)
                Case 4
                    frm_Chamou = Me.Name
                    Centra_Relatorio("rel_Ordem_Servico_Romaneio.lay", "ROMANEIO - ORDEM DE SERVIÇO.", "Relatório Romaneio - Ordem de Serviço", False, 0)
            End Select

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Prints the DAV-OS document. In PDV mode it refuses once either the ECF flag or the
    ''' non-fiscal printing flag is set on the order.
    ''' </summary>
    Private Sub Relatorio_DAV()
        Try
            'VERIFICA SE EXISTE CODIGO VÁLIDO'
            If Not IsNumeric(lbl_Cod.Text) Then
                ' Same save-before-print rule as in Relatorio: printing stops if saving does not
                ' yield a numeric code.
                Call Gravar(0)

                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            ElseIf TbPermissoes.Fields("X_ALTERAR").Value = True Then
                If btn_Editar.Enabled = False Then
                    If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                        Call Gravar(0)
                    End If
                End If
            End If

            'PDV
            If X_PDV Then
                frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                Application.DoEvents()

                'DAV
                If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False) Then
                    MsgBox("DAV-OS Já Impresso Anteriormente Por ECF! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If

                'DAV-OS
                frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE JÁ IMPRIMIU - DAV-OS."
                Application.DoEvents()

                ' The non-fiscal flag is checked separately so the message can say which device
                ' printed the document.
                If Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "X_IMPRIMIU_DAV_NAO_FISCAL", "TBL_ORDEM_SERVICO", "CD_ORDEM = " & lbl_Cod.Text, "", "", False) Then
                    MsgBox("DAV-OS Já Impresso Anteriormente Por I.N.F.! Impossível Alterar.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The _DAV suffix sets this caller apart from the ordinary order reports.
            frm_Chamou = Me.Name & "_DAV"
            Ds_Formula_Relatorio = "{SEL_ORDEM_SERVICO.CD_ORDEM} = " & lbl_Cod.Text

            Centra_Relatorio("rel_DAV_OS.lay", "DAV.", "DAV-OS - Documento Auxiliar de Venda", False, 0)

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Switches the form into edit mode only after the status, fiscal-print, button-state and date
    ''' checks all pass. A failing check exits without changing the buttons.
    ''' </summary>
    Private Sub Alterar()
        Try
            ' Status 2 marks a concluded order. With X_OBS_Transporte set, the user is only warned
            ' and the remaining checks still run.
            If ed_Status.Text = "2" Then
                If Not X_OBS_Transporte Then
                    MsgBox("Não é Possível Alterar uma Ordem de Serviço Concluída/Finalizada.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                Else
                    MsgBox("Ordem de Serviço Concluída/Finalizada!" & vbCrLf & vbCrLf & "APENAS AS OBSERVAÇÕES DE TRANSPORTE PODEM SER ALTERADAS.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                End If
            End If

            'Verifica se Documento Foi Impresso por ECF (Cupom Fiscal ou Não Fiscal)'
            If Verifica_Documento_ImpressoECF_NaoFiscal(Me.Name, lbl_Cod.Text, True) Then
                Exit Sub
            End If

            ' The non-fiscal check runs before this fiscal one. Either call returning True ends
            ' the edit attempt.
            If Verifica_Documento_ImpressoECF_Fiscal(Me.Name, lbl_Cod.Text, True) Then
                Exit Sub
            End If

            If btn_Editar.Enabled = False Then
                Exit Sub
            End If

            ' Verifica_Dias_Alterar_Dados receives the form and the registration date from
            ' lbl_DtCadastro. A False result blocks editing.
            If Verifica_Dias_Alterar_Dados(Me, lbl_DtCadastro.Text) = False Then
                Exit Sub
            End If

            Call Controla_Botoes(3)

            If txt_Codigo.Enabled Then txt_Codigo.Focus()

            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Discards edits. A saved order is reloaded through Localizar; an unsaved one is cleared with
    ''' Type_Cast and the buttons return to state 1.
    ''' </summary>
    Private Sub Cancelar()
        Try
            If IsNumeric(lbl_Cod.Text) Then
                ' Localizar takes no argument, so the code is handed over through
                ' Codigo_Pesquisado beforehand.
                Codigo_Pesquisado = lbl_Cod.Text

                Call Localizar()
            Else
                Call Type_Cast(Me)

                Call Controla_Botoes(1)
            End If
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the current order only when nothing found by the lookups below refers to it. For an
    ''' unsaved form it asks whether to cancel the entry instead. Both confirmed paths end with
    ''' Novo(2).
    ''' </summary>
    Private Sub Excluir()
        Dim Sql As String
        Dim Mensagem As String = ""
        Dim Resposta As String
        ' Det is reused for each lookup query and closed again in Finally, so the early Exit Sub
        ' paths below do not leave it open.
        Dim Det As Recordset = Nothing

        Try
            If btn_Excluir.Enabled = False Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
            Application.DoEvents()

            If IsNumeric(lbl_Cod.Text) Then
                ' vbDefaultButton2 makes No the default button, so pressing Enter does not delete.
                If MsgBox("Confirma Exclusão do Lançamento de Entrada Número : " & lbl_Cod.Text & "?", vbQuestion + vbDefaultButton2 + vbYesNo, My.Application.Info.Title) = vbNo Then Exit Sub

                frm_Principal.st_Status.Text = "Aguarde... Verificando Nota Fiscal Vinculada."
                Application.DoEvents()

                Sql = ""
                Mensagem = ""

                'Nota Fiscal de Faturamento'
                Det = New RecordsetClass          'Inicializa o Objeto para a Rotina
                Det.ActiveConnection = CnBanco    'Conexao para a Query Banco de Dados "Banco" com Ado
                Det.CursorLocation = CursorLocationEnum.adUseClient 'Define a Localizacao do Cursor no Cliente - Servidor - adUseServer

                'NOTAS DO FATURAMENTO'
                With Det
                    ' State 1 is an open recordset. It is closed before each reuse so it can be
                    ' opened again with the next query.
                    If .State = 1 Then .Close()

                    Sql = "SELECT CD_LANCAMENTO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_ORDEM_SERVICO = " & lbl_Cod.Text
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Det, Sql)
                    Sql = String.Empty
                    ' With two or more invoices, only the first two numbers are named, joined by
                    ' "e". With one invoice, that single number is shown.
                    If .RecordCount > 1 Then
                        Mensagem = "IMPOSSÍVEL EXCLUIR!" + vbCrLf + vbCrLf + "Ordem de Serviço já Faturada nos Lançamentos de Venda Números: " & .Fields("CD_LANCAMENTO").Value & " e "
                        .MoveNext()
                        Mensagem = Mensagem & .Fields("CD_LANCAMENTO").Value
                    ElseIf .RecordCount = 1 Then
                        Mensagem = "IMPOSSÍVEL EXCLUIR!" + vbCrLf + vbCrLf + "Ordem de Serviço já Faturada no Lançamento de Venda Número: " & .Fields("CD_LANCAMENTO").Value
                    End If
                End With

                If Trim(Mensagem) <> "" Then
                    MsgBox(Mensagem, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Pedidos Vinculados."
                Application.DoEvents()

                'PEDIDOS CADASTRO'
                With Det
                    If .State = 1 Then .Close()

                    Sql = "SELECT CD_PEDIDO FROM DBO.TBL_PEDIDOS WHERE CD_ORDEM_SERVICO = " & lbl_Cod.Text
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Det, Sql)
                    Sql = String.Empty
                    ' Same two-or-one rule as the invoice lookup, applied to linked sales orders.
                    If .RecordCount > 1 Then
                        Mensagem = "IMPOSSÍVEL EXCLUIR!" + vbCrLf + vbCrLf + "Ordem de Serviço já Vinculada nos Pedidos de Venda Números: " & .Fields("CD_PEDIDO").Value & " e "
                        .MoveNext()
                        Mensagem = Mensagem & .Fields("CD_PEDIDO").Value
                    ElseIf .RecordCount = 1 Then
                        Mensagem = "IMPOSSÍVEL EXCLUIR!" + vbCrLf + vbCrLf + "Ordem de Serviço já Vinculada nos Pedidos de Venda Número: " & .Fields("CD_PEDIDO").Value
                    End If
                End With

                If Trim(Mensagem) <> "" Then
                    MsgBox(Mensagem, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If

                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Requisições Vinculadas."
                Application.DoEvents()

                'REQUISIÇÕES'
                With Det
                    If .State = 1 Then .Close()

                    Sql = "SELECT CD_REQUISICAO FROM DBO.TBL_REQUISICAO WHERE CD_ORDEM_SERVICO = " & lbl_Cod.Text
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Det, Sql)
                    Sql = String.Empty
                    ' Each linked requisition is added to the message on its own line. The message
                    ' is not shown until after the budget lookup.
                    If Not .RecordCount <= 0 Then
                        While .EOF <> True
                            If Trim(Mensagem) = "" Then
                                Mensagem = "IMPOSSÍVEL EXCLUIR!" & vbCrLf & vbCrLf & "Ordem de Serviço já Vinculada nas Requisições Abaixo: " & vbCrLf
                                Mensagem = Mensagem & "Requisição Nr.: " & .Fields("CD_REQUISICAO").Value & vbCrLf
                            Else
                                Mensagem = Mensagem & "Requisição Nr.: " & .Fields("CD_REQUISICAO").Value & vbCrLf
                            End If

                            .MoveNext()
                        End While
                    End If
                End With

                'ORÇAMENTO'
                Resposta = Verifica_Orcamento_Viculado_Ordem_Servico(lbl_Cod.Text)
                ' A non-empty result from Verifica_Orcamento_Viculado_Ordem_Servico is the budget
                ' text appended to the message.
                If Resposta <> "" Then
                    Mensagem = "IMPOSSÍVEL EXCLUIR!" + vbCrLf + vbCrLf + "Ordem de Serviço possui Orçamento vinculado, Código do Orçamento: " + vbCrLf
                    Mensagem += Resposta
                End If

                If Trim(Mensagem) <> "" Then
                    MsgBox(Mensagem, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If

                'VERIFICA SE POSSUI ORDEM DE PRODUÇÃO VINCULADA'
                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existem Ordem de Produção Vinculada."
                Application.DoEvents()

                Resposta = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "CD_ENTRADA", "TBL_ORDEM_PRODUCAO", "CD_ORDEM_SERVICO = " + lbl_Cod.Text, "", "", False)
                ' Busca_Campo_Tabela returns CD_ENTRADA from TBL_ORDEM_PRODUCAO for this order. A
                ' numeric answer means a production order is linked, and its number is shown.
                If IsNumeric(Resposta) Then
                    MsgBox("Existe Ordem de Produção Vinculada a Ordem de Serviço Atual!" + vbCrLf + "Impossível Excluir." + vbCrLf + "Lançamento de Ordem de Produção Nr.: " + Resposta, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    Exit Sub
                End If
                ' The recordset is closed and released before deleting, so Finally finds Nothing
                ' and skips it.
                If Det.State = 1 Then Det.Close()
                Det = Nothing

                frm_Principal.st_Status.Text = "Aguarde... Excluíndo Dados."
                Application.DoEvents()


                Loading_Inicia()

                ' The child tables keyed by CD_ORDEM are cleared first, and the TBL_ORDEM_SERVICO
                ' header row is removed last.
                Deleta_RegTabela("DBO.TBL_ORDEM_SERVICO_EQUIPAMENTOS", "CD_ORDEM", lbl_Cod.Text)
                Deleta_RegTabela("DBO.TBL_ORDEM_SERVICO_ITENS_SERVICO", "CD_ORDEM", lbl_Cod.Text)
                Deleta_RegTabela("DBO.TBL_ORDEM_SERVICO_MATERIA_PRIMA", "CD_ORDEM", lbl_Cod.Text)
                Deleta_RegTabela("DBO.TBL_ORDEM_SERVICO_NUMEROS_SERIE", "CD_ORDEM", lbl_Cod.Text)
                Deleta_RegTabela("DBO.TBL_ORDEM_SERVICO_SERVICOS", "CD_ORDEM", lbl_Cod.Text)
                Deleta_RegTabela("DBO.TBL_ORDEM_SERVICO_ITENS", "CD_ORDEM", lbl_Cod.Text)

                Call Deleta_Dados("TBL_ORDEM_SERVICO", "(CD_ORDEM = " & lbl_Cod.Text & ")")

            Else
                ' With No as the default button, leaving an unsaved entry needs an explicit Yes
                ' before the form is reset.
                If MsgBox("Cancelar Cadastro?", MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2 + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.No Then Exit Sub
            End If

            Call Novo(2)

            If txt_Codigo.Enabled Then txt_Codigo.Focus()

            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        Finally
            If Det IsNot Nothing AndAlso Det.State = 1 Then Det.Close()
        End Try
    End Sub

End Class
