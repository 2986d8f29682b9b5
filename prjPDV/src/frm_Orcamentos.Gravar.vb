' Validates the quote form, asks for any needed authorisation, then writes the quote header to
' TBL_ORCAMENTOS through the form's shared ADO recordset TbOrcamentos. Most failed checks only set
' a message on the main form's ErrorProvider and carry on, and one gate near the end stops the
' save if any message remains. Some checks instead exit at once, either when an authorisation is
' refused or when the called check returns False. A numeric lbl_Cod means an existing quote is
' being edited, and a non-numeric one means a new row is added. After the update the quote is
' reloaded, the authoriser is stamped if there is one, and GravarMD5 runs last.
Imports System.Data.Common
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports Mivorio.Empresarial.Entities.Enumeradores
Imports nMivorio.SATCFe
Imports nMivorio.SATCFe.Enumeradores
Imports nMivorio.SATCFe.Entidades.SAT

Partial Public Class frm_Orcamentos
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' Salvar / Alterar
   ''' </summary>
   Private Sub Gravar(ByVal Comando As Byte)
      ' Holds the SELECT used to open an empty recordset for inserts and is cleared again after
      ' each open.
      Dim s_SQL As String

      Try
         ' Returns at once when the save button is disabled, so a call from any path respects the
         ' same state as the button.
         If Not btn_Salvar.Enabled Then Exit Sub
         ' The authorisation is this save's alone: a save that stops, the next save or the next quote asks again.
         Cd_Usuario_Autorizou = ""

         'Tab não tem Tratamento de Evento
         SendKeys.Send("{TAB}")

         ' Formats the fields before any check reads them, so the validations and the CDbl
         ' conversions below see the formatted text.
         Formata_Campos()

         frm_Principal.st_Status.Text = "Aguarde... Validando Campos Obrigatórios."
         ' Lets the status bar repaint before the slower checks run.
         Application.DoEvents()

         ' These checks do not stop the save here; the messages pile up and are judged together at
         ' the ErrorProvider gate further down.
         If Trim(txt_Cliente_Digitado.Text) = "" Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente_Digitado, "Nome do Cliente é Obrigatório.")
         End If

         If Not IsNumeric(ed_Filial.Text) Then
            Call Provider_Erro(frm_Principal.ErrorProvider, ed_Filial, "Código da Filial é Obrigatório.")
         End If

         If Not IsNumeric(txt_Carteira.Text) Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
         End If

         If Not IsNumeric(txt_Vendedor.Text) Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
         End If

         If Not IsNumeric(txt_FrPagto.Text) Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento é Obrigatório.")
         End If

         If Not IsNumeric(txt_PrEntrega.Text) Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_PrEntrega, "Código do Prazo de Entrega é Obrigatório.")
         End If

         If Not IsDate(txt_DtEmissao.Text) Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtEmissao, "A Data de Emissão é Obrigatório.")
         End If

         ' The text is compared as a number, so 100 passes and 100.5 is flagged.
         If txt_PrDesconto.Text > 100 Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_PrDesconto, "Percentual de Desconto não pode ser Maior que 100%.")
         End If

         ' Both checks run before the link between payment form and portfolio is tested.
         Verificar_Itens_Autorizados_Fr_Pgto()
         Verificar_Itens_Autorizados_Carteira()

         If Not Get_Forma_Pagamento_Vinculada_Carteira(txt_Carteira.Text, txt_FrPagto.Text) Then
            Call Provider_Erro(frm_Principal.ErrorProvider, txt_FrPagto, "Código da Forma de Pagamento Não Vinculado à Carteira")
         End If

         If IsDate(txt_DtEmissao.Text) Then
            ' This check has no ErrorProvider message; a False result ends the save silently here.
            If Not Verifica_Dias_Alterar_Dados(Me, txt_DtEmissao.Text) Then Exit Sub
         End If

         ' Only compared when both dates parse; a blank due date is handled by the optional check
         ' under X_Validar_Vencimento.
         If IsDate(txt_DtEmissao.Text) And IsDate(txt_DtVencimento.Text) Then
            If CDate(txt_DtEmissao.Text) > CDate(txt_DtVencimento.Text) Then
               Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento não pode ser Menor que a Data de Emissão.")
            End If
         End If

         If X_Gerar_Codigo_Nome_Obs_NF Then
            ' The tag is added only when "Cliente: <code> - " is not already in the notes, so
            ' repeated saves don't duplicate it. With notes "Urgente", code 15 and trade name
            ' "Loja X", the notes become "Urgente Cliente: 15 - Loja X".
            If Not txt_OBS.Text.IndexOf("Cliente: " & txt_Cliente.Text & " - ") >= 0 Then
               If Trim(txt_OBS.Text) = "" Then
                  txt_OBS.Text = "Cliente: " & txt_Cliente.Text & " - " & lbl_Cliente_Fantasia.Text
               Else
                  txt_OBS.Text = txt_OBS.Text & " Cliente: " & txt_Cliente.Text & " - " & lbl_Cliente_Fantasia.Text
               End If
            End If
         End If

         If X_Validar_Vencimento Then
            If Not IsDate(txt_DtVencimento.Text) Then
               Call Provider_Erro(frm_Principal.ErrorProvider, txt_DtVencimento, "A Data de Vencimento é Obrigatório.")
            End If
         End If

         If X_Obrigar_Situacao Then
            If Not IsNumeric(txt_Status_Situacao.Text) Then
               Call Provider_Erro(frm_Principal.ErrorProvider, txt_Status_Situacao, "Código da Situação é Obrigatório.")
            End If
         End If

         If X_Exibir_Pendecia_Financeira_Orcamentos Then
            ' The filter passed selects the client's receivable titles with a positive balance.
            Call Get_Pendencias_Cliente(txt_FrPagto.Text, "DT_VENCIMENTO", "SEL_FINANCEIRO_TITULOS_ARECEBER_PESQUISA", txt_Cliente.Text, "CD_CLIENTE = " & txt_Cliente.Text & " AND VL_SALDO > 0", True, True)
         End If

         ' The credit limit is tested only when a situation code is filled in and that situation's
         ' X_VALIDA_LIMITE_CREDITO flag is set.
         If IsNumeric(txt_Status_Situacao.Text) Then
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Valida Limite de Crédito."
            Application.DoEvents()
            If Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_VALIDA_LIMITE_CREDITO", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & txt_Status_Situacao.Text, "", "", False) Then
               If IsNumeric(txt_Cliente.Text) Then
                  ' A failed limit check offers an authorisation. A No, or an authorisation that
                  ' is not granted, reaches the Exit Sub below, and nothing is saved.
                  If Not Verifica_Limite_Credito(True, txt_FrPagto.Text, txt_Cliente.Text, ed_VlTotal.Text, "TBL_ORCAMENTOS") Then

                     If MsgBox("DESEJA AUTORIZAR CRÉDITO/VENDA?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbYes Then
                        frm_Chamou = Me.Name
                        Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
                        ' The authoriser is kept so it can be written to the quote after the main
                        ' update. The jump to Grava skips the Exit Sub that follows.
                        If X_Autorizou_Credito Then Cd_Usuario_Autorizou = Cod_Usuario_Autorizou_Desconto
                        If X_Autorizou_Credito Then GoTo Grava
                     End If

                     Exit Sub

                  End If
               End If
            End If
         End If

Grava:
         ' The discount value may not exceed the product total, checked only when there is a
         ' product total.
         If ed_VlProdutos.Text > 0 Then
            If CDbl(txt_VlDesconto.Text) > CDbl(ed_VlProdutos.Text) Then
               Call Provider_Erro(frm_Principal.ErrorProvider, txt_VlDesconto, "Valor do Desconto não pode ser Maior que o Valor Total.")
            End If
         End If

         If X_Bloquear_Lcto_Dias_Venda_Vencido Then
            Dim x_Nao_Cadastrado_Cli_Prospect As Boolean = False
            ' When the check returns True, a further authorisation is asked for; refusing it stops
            ' the save. When it returns False, the save goes on only if
            ' x_Nao_Cadastrado_Cli_Prospect came back True.
            If Bloqueia_Ultima_Venda_Entidade(Me, txt_Cliente.Text, Nr_Dias_Verificar_Ultima_Venda, x_Nao_Cadastrado_Cli_Prospect) Then
               frm_Chamou = Me.Name & "_Compra_Vencida"
               Centra_Pesquisa_Sem_Maximizar(frm_Autoriza_Credito)
               If X_Autorizou_Credito Then
                  Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
               Else
                  Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Venda para o Cliente NÃO AUTORIZADA!.")
                  Exit Sub
               End If
            Else
               If Not x_Nao_Cadastrado_Cli_Prospect Then
                  Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Venda para o Cliente NÃO AUTORIZADA!.")
                  Exit Sub
               End If
            End If
         End If

         If IsNumeric(txt_Cliente.Text) And IsNumeric(txt_FrPagto.Text) Then
            ' A False result sets a blocking message for the client; a True result clears any
            ' earlier one.
            If Not Get_Cliente_Bloqueado(Me, CLng(txt_FrPagto.Text), CLng(txt_Cliente.Text)) Then
               Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "Orçamento Bloqueado para esse Cliente nas Vendas a Prazo.")
            Else
               Provider_Erro(frm_Principal.ErrorProvider, txt_Cliente, "")
            End If
         End If

         ' When the salesperson's discount is not allowed, both discount fields are zeroed and
         ' reformatted, and the save stops, so the user must save again.
         If Not Verifica_Desconto_Vendedor(txt_FrPagto.Text, txt_Vendedor.Text, txt_PrDesconto, 0) Then
            txt_PrDesconto.Text = 0
            txt_VlDesconto.Text = 0
            Formata_Campos()
            Exit Sub
         End If

         ' Runs only when editing, since a numeric lbl_Cod marks an existing quote.
         If IsNumeric(lbl_Cod.Text) Then
            Verifica_Entidade_Lancamento(TbOrcamentos, "CD_ENTIDADE", txt_Cliente, Me)
         End If

         ' A missing quote type is an error only when X_Obrigatorio_Informar_Tipo_Orcamento is
         ' set; otherwise any old message is cleared.
         If Not IsNumeric(txt_Tipo_Orcamento.Text) Then
            If X_Obrigatorio_Informar_Tipo_Orcamento Then
               Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Orcamento, "Código do Tipo Orçamento é Obrigatório.")
            Else
               Provider_Erro(frm_Principal.ErrorProvider, txt_Tipo_Orcamento, "")
            End If
         End If

         If X_Obrigar_Indicador_Venda Then
            If Not IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
               Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "Código do Vendedor Indicador é Obrigatório.")
            Else
               Provider_Erro(frm_Principal.ErrorProvider, txt_Vendedor_Indicador_Venda, "")
            End If
         End If

         ' This is the single gate for every message set above. If any remain, the save stops and
         ' focus moves to the first field in error.
         If Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) Then
            MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", vbExclamation, My.Application.Info.Title)
            Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
            Exit Sub
         End If

         '-> 24/11/2015 - É preciso verificar a forma de pagamento atual e verificar se foi alterada
         '                Se diferente, atualizar a Tabela de Preco do Produto de acordo com a Forma Pagto.
         If IsNumeric(lbl_Cod.Text) Then
            If X_Atualizar_Valores_Tabela_Preco Then
               ' This reads the stored payment form before the field assignments below overwrite
               ' it, so it must stay ahead of them. When the payment form changed, prices are
               ' reloaded and both discounts are reset to zero.
               If IsNumeric(TbOrcamentos.Fields("CD_FORMA_PAGAMENTO").Value) Then
                  If TbOrcamentos.Fields("CD_FORMA_PAGAMENTO").Value <> txt_FrPagto.Text Then
                     Atualizar_Valores_Tabela_Preco(Me.Name, True, "")
                     txt_VlDesconto.Text = 0
                     txt_PrDesconto.Text = 0
                  End If
               End If
            End If
         End If

         ' Both checks end the save without a message from this method when they return False.
         If Not Verifica_Desconto_Promocao(lbl_Cod.Text, 0, txt_VlDesconto) Then Exit Sub
         If Not Get_Entidade_Autorizada(Me, txt_Cliente.Text, lbl_Pessoa_Compradora.Text) Then Exit Sub

         frm_Principal.st_Status.Text = "Aguarde... Iniciando Gravação."
         Application.DoEvents()

         ' From here on, any exception lands in the Catch, which cancels the pending row edits.
         Loading_Inicia()

MontaSQL:
         s_SQL = ""
         With TbOrcamentos

            ' The filter CD_ORCAMENTO = 0 opens an empty updatable recordset with the table's
            ' columns, ready for AddNew.
            If .State = ObjectStateEnum.adStateClosed Then
               s_SQL = "SELECT * FROM DBO.TBL_ORCAMENTOS WHERE (CD_ORCAMENTO = 0)"
               .Open(s_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
               s_SQL = String.Empty
            Else
               ' When editing, the open recordset is reused as it stands, so it must already be on
               ' the quote being edited.
               If Not IsNumeric(lbl_Cod.Text) Then
                  .Close()
                  s_SQL = "SELECT * FROM DBO.TBL_ORCAMENTOS WHERE (CD_ORCAMENTO = 0)"
                  .Open(s_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                  s_SQL = String.Empty
               End If
            End If

            ' Creator and data origin are set only on insert; CD_USUARIOAT below is overwritten on
            ' every save.
            If Not IsNumeric(lbl_Cod.Text) Then
               .AddNew()
               .Fields("CD_USUARIO").Value = Codigo_Usuario
               .Fields("CD_ORIGEM_DADOS").Value = 0
            End If
            .Fields("CD_USUARIOAT").Value = Codigo_Usuario
            .Fields("CD_STATUS").Value = ed_Status.Text
            .Fields("CD_EMPRESA").Value = Codigo_Empresa
            ' Optional codes and dates are written as NULL whenever the text box doesn't hold a
            ' valid number or date.
            If IsNumeric(txt_Cliente.Text) Then
               .Fields("CD_ENTIDADE").Value = txt_Cliente.Text
            Else
               .Fields("CD_ENTIDADE").Value = DBNull.Value
            End If
            If IsNumeric(txt_Status_Situacao.Text) Then
               .Fields("CD_STATUS_SITUACAO").Value = txt_Status_Situacao.Text
            Else
               .Fields("CD_STATUS_SITUACAO").Value = DBNull.Value
            End If
            If IsNumeric(txt_Veiculo.Text) Then
               .Fields("CD_VEICULO").Value = txt_Veiculo.Text
            Else
               .Fields("CD_VEICULO").Value = DBNull.Value
            End If
            If IsNumeric(txt_Vendedor_Indicador_Venda.Text) Then
               .Fields("CD_VENDEDOR_INDICADOR").Value = txt_Vendedor_Indicador_Venda.Text
            Else
               .Fields("CD_VENDEDOR_INDICADOR").Value = DBNull.Value
            End If
            If IsNumeric(txt_Obra.Text) Then
               .Fields("CD_OBRA").Value = txt_Obra.Text
            Else
               .Fields("CD_OBRA").Value = DBNull.Value
            End If
            If IsNumeric(txt_Moeda.Text) Then
               .Fields("CD_MOEDA").Value = txt_Moeda.Text
            Else
               .Fields("CD_MOEDA").Value = DBNull.Value
            End If
            If IsNumeric(lbl_Pessoa_Compradora.Text) Then
               .Fields("CD_ENTIDADE_AUTORIZADA").Value = lbl_Pessoa_Compradora.Text
            Else
               .Fields("CD_ENTIDADE_AUTORIZADA").Value = DBNull.Value
            End If
            .Fields("DS_ENTIDADE_DIGITADA").Value = txt_Cliente_Digitado.Text
            ' These codes are written without a check here; the earlier validations are what
            ' guarantee they are numeric.
            .Fields("CD_FILIAL").Value = ed_Filial.Text
            .Fields("CD_CARTEIRA").Value = txt_Carteira.Text
            .Fields("CD_VENDEDOR").Value = txt_Vendedor.Text
            .Fields("CD_FORMA_PAGAMENTO").Value = txt_FrPagto.Text
            .Fields("CD_PRAZO_ENTREGA").Value = txt_PrEntrega.Text
            If IsNumeric(txt_Transportador.Text) Then
               .Fields("CD_TRANSPORTADOR").Value = txt_Transportador.Text
            Else
               .Fields("CD_TRANSPORTADOR").Value = DBNull.Value
            End If
            .Fields("CD_FRETE").Value = txt_Frete.Text
            .Fields("DT_EMISSAO").Value = txt_DtEmissao.Text
            If IsDate(txt_DtEntrega.Text) Then
               .Fields("DT_ENTREGA").Value = txt_DtEntrega.Text
            Else
               .Fields("DT_ENTREGA").Value = DBNull.Value
            End If
            If IsDate(txt_DtVencimento.Text) Then
               .Fields("DT_VENCIMENTO").Value = txt_DtVencimento.Text
            Else
               .Fields("DT_VENCIMENTO").Value = DBNull.Value
            End If
            If IsDate(txt_DtRetorno.Text) Then
               .Fields("DT_RETORNO").Value = txt_DtRetorno.Text
            Else
               .Fields("DT_RETORNO").Value = DBNull.Value
            End If
            .Fields("DS_IMPOSTOS").Value = txt_Impostos.Text
            .Fields("DS_VALIDADE").Value = txt_Validade.Text
            .Fields("DS_CABECALHO").Value = txt_Cabecalho.Text
            .Fields("DS_OBS").Value = txt_OBS.Text
            ' CDbl throws on empty or non-numeric text, which aborts the save through the Catch.
            .Fields("VL_FRETE").Value = CDbl(txt_VlFrete_NF.Text)
            .Fields("VL_DESCONTO").Value = CDbl(txt_VlDesconto.Text)
            .Fields("PR_DESCONTO").Value = CDbl(txt_PrDesconto.Text)
            .Fields("VL_OUTRAS").Value = CDbl(txt_VlOutras.Text)
            If Trim(txt_Atencao.Text) <> "" Then
               .Fields("DS_ATENCAO").Value = txt_Atencao.Text
            Else
               .Fields("DS_ATENCAO").Value = DBNull.Value
            End If
            If Trim(txt_Email.Text) <> "" Then
               .Fields("DS_EMAIL").Value = txt_Email.Text
            Else
               .Fields("DS_EMAIL").Value = DBNull.Value
            End If
            If IsNumeric(txt_Contato.Text) Then
               .Fields("CD_CONTATO").Value = txt_Contato.Text
            Else
               .Fields("CD_CONTATO").Value = DBNull.Value
            End If
            If IsNumeric(txt_Tipo_Orcamento.Text) Then
               .Fields("CD_TIPO_ORCAMENTO").Value = txt_Tipo_Orcamento.Text
            Else
               .Fields("CD_TIPO_ORCAMENTO").Value = DBNull.Value
            End If
            .Fields("NR_QUANTIDADE").Value = CDbl(txt_NrVolumes.Text)
            .Fields("NR_PESO_LIQUIDO").Value = CDbl(txt_NrPeso_Liquido.Text)
            .Fields("NR_PESO_BRUTO").Value = CDbl(txt_NrPeso_Bruto.Text)

            .Fields("VL_COTACAO").Value = CDbl(txt_VlCotacao.Text)
            If Trim(lbl_PrDesconto_Cascata.Text) <> "" Then
               .Fields("DS_DESCONTO_CASCATA").Value = lbl_PrDesconto_Cascata.Text
            Else
               .Fields("DS_DESCONTO_CASCATA").Value = DBNull.Value
            End If
            If IsNumeric(txt_Tabela_Preco.Text) Then
               .Fields("CD_TABELA_PRECO").Value = txt_Tabela_Preco.Text
            Else
               .Fields("CD_TABELA_PRECO").Value = DBNull.Value
            End If
            ' The update timestamp comes from the server's clock rather than the workstation's.
            .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
            ' Update writes either the new row or the edited current row.
            .Update()
         End With

         frm_Principal.st_Status.Text = "Gravação Concluída com Sucesso."

         If Not IsNumeric(lbl_Cod.Text) Then
            ' The new quote's code is read back from the recordset after Update and copied to both
            ' code fields, which marks the form as editing from now on.
            lbl_Cod.Text = TbOrcamentos.Fields("CD_ORCAMENTO").Value
            txt_Codigo.Text = lbl_Cod.Text
         End If

         ' The tax rules are checked against the saved quote's code, so this must follow the
         ' Update.
         Verifica_Regra_Impostos(Me, TbOrcamentos.Fields("CD_ORCAMENTO").Value, 5) 'verifica Regra de Impostos

         Codigo_Pesquisado = lbl_Cod.Text
         ' The quote is reloaded from the database so the form shows what was stored.
         Localizar()

         '-> 05/02/2016
         If IsNumeric(Cd_Usuario_Autorizou) Then
            ' Runs only when an authorisation was granted during this save. The authoriser and the
            ' server time are written in a separate parameterised UPDATE on the quote just saved.
            Dim cmd_Autorizacao As New ADODB.Command
            cmd_Autorizacao.ActiveConnection = CnBanco
            cmd_Autorizacao.CommandText = "UPDATE DBO.TBL_ORCAMENTOS SET CD_USUARIO_AUTORIZOU = ?, DT_AUTORIZACAO = GETDATE() WHERE CD_ORCAMENTO = ?"
            ' Both values are converted with CLng, so the authoriser code and the quote code must
            ' fit in a 64-bit integer.
            cmd_Autorizacao.Parameters.Append(cmd_Autorizacao.CreateParameter("CD_USUARIO_AUTORIZOU", DataTypeEnum.adBigInt, ParameterDirectionEnum.adParamInput, 0, CLng(Cd_Usuario_Autorizou)))
            cmd_Autorizacao.Parameters.Append(cmd_Autorizacao.CreateParameter("CD_ORCAMENTO", DataTypeEnum.adBigInt, ParameterDirectionEnum.adParamInput, 0, CLng(lbl_Cod.Text)))
            cmd_Autorizacao.Execute()
            ' The quote is read again so that it names its authoriser.
            Codigo_Pesquisado = lbl_Cod.Text
            Localizar()
         End If

         ' Runs after every write to the row, including the authorisation stamp, and is limited to
         ' this quote by its code.
         Call GravarMD5(String.Format("CD_ORCAMENTO = {0}", lbl_Cod.Text), "TBL_ORCAMENTOS", "")

         frm_Principal.st_Status.Text = "Pronto."
      Catch ex As Exception
         ' Pending changes are cancelled only when the recordset is open and positioned on a row.
         If TbOrcamentos.State = ObjectStateEnum.adStateOpen AndAlso Not TbOrcamentos.EOF Then
            TbOrcamentos.CancelUpdate()
         End If
         ' The error text is suffixed with this method's name and handed to Trata_Erros with the
         ' form's name.
         Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
      End Try
   End Sub

End Class
