' Turns the quote loaded on the form into a sales invoice. It first checks the form and several
' database guards, then copies the quote's items and services into the per-user staging table
' TMP_IMPORTAR_LANCAMENTOS. Inside a transaction it adds the invoice header and walks the staging
' rows, writing item and service lines with their CME and tax rates. Quote totals, observations,
' installments and linked service-order statuses follow, all keyed on the header's new
' CD_LANCAMENTO. The staging copy runs before the transaction starts, the header must exist before
' any line, and NR_FORMA_FATURAMENTO_ORCAMENTO decides whether services go on this invoice.
Imports System.Data.SqlClient
Imports ADODB

Partial Public Class frm_Orcamentos
    Inherits System.Windows.Forms.Form
#Region "Methods"

    ''' <summary>
    ''' Takes no arguments and returns nothing. All input comes from the form's controls, form-level
    ''' flags and the Variaveis globals, and the result is database rows plus the invoice form
    ''' opened at the end. Exits taken before the transaction begins leave no invoice rows. After it
    ''' begins, the failure exits cancel it and the success path finalizes it.
    ''' </summary>
    Private Sub Gera_Nota_Venda()

        ' Any exception lands in the Catch at the end, which cancels the transaction and reports
        ' the message through Trata_Erros with this method's name.
        Try

            Dim Sql As String = ""
            Dim Obs As String = ""
            Dim Obs_Item As String = ""

            Dim Nr_Cupom As String
            Dim Dt_Movimento As String
            Dim Nat_Operacao As String

            ' With no loaded quote there is no invoice. The total comparison converts the text to
            ' a number, so a zero total stops here with no message, while text that cannot be
            ' converted raises an exception and ends in the Catch.
            If IsNumeric(Me.lbl_Cod.Text) = False Then Exit Sub
            If Me.ed_VlTotal.Text <= 0 Then Exit Sub

            ' A missing vendor or client only puts an error marker on the field, and the method
            ' does not stop yet. The marker check below stops on these markers together with any
            ' left by the fields' own validators. The vendor code must be numeric because it is
            ' later pasted unquoted into the line INSERTs as the fallback vendor.
            If Not IsNumeric(Me.txt_Vendedor.Text) Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Vendedor, "Para Gerar Pedido o Código do Vendedor é Obrigatório.")
            End If

            If Not IsNumeric(Me.txt_Cliente.Text) Then
                Procedures.Provider_Erro(frm_Principal.ErrorProvider, Me.txt_Cliente, "Para Gerar Pedido o Código do Cliente é Obrigatório.")
            End If

            ' When Verifica_ErrorProvider reports markers on the form, the user is told, focus
            ' goes to a marked field through Seta_Foco_Erro, and nothing is written.
            If Funcoes.Verifica_ErrorProvider(Me, frm_Principal.ErrorProvider) = True Then
                MsgBox("Existem Campos que ainda não Foram Validados. Favor Corrigir!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Procedures.Seta_Foco_Erro(frm_Principal.ErrorProvider, Me)
                Exit Sub
            End If

            Dim CdNaturezaSimplesRemessa As String = String.Empty
            Dim DsNaturezaSimplesRemessa As String = String.Empty
            ' A quote type with a numeric CD_NATUREZA_SIMPLES_REMESSA switches every line to that
            ' code and description as its CME, with all tax rates set to zero, whatever the tax
            ' grade says. A non-numeric quote type leaves both strings empty, which keeps that
            ' override off.
            If IsNumeric(Me.txt_Tipo_Orcamento.Text) Then
                CdNaturezaSimplesRemessa = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_NATUREZA_SIMPLES_REMESSA", "SEL_TIPO_ORCAMENTO", "CD_TIPO_ORCAMENTO = " & Me.txt_Tipo_Orcamento.Text, "", "", False)
                DsNaturezaSimplesRemessa = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_NATUREZA_SIMPLES_REMESSA", "SEL_TIPO_ORCAMENTO", "CD_TIPO_ORCAMENTO = " & Me.txt_Tipo_Orcamento.Text, "", "", False)
            End If

            ' Tax rates are kept as strings starting at "0". Each one is later passed through CDbl
            ' and has its comma replaced by a dot before it is pasted into SQL. With a
            ' comma-decimal culture, "12,5" becomes 12.5, prints back as "12,5" and is written as
            ' 12.5.
            Dim AliquotaICMS As String = 0
            Dim Aliquota_IPI As String = 0
            Dim Dt_Vencimento_OS = ""
            Dim Al_ICMS_S As String = 0
            Dim RD_ICMS As String = 0
            Dim MVA_ICMS As String = 0
            Dim X_Entidade_Produtor_Rural As Boolean = False

            'VERIFICAR SE UF DO DESTINATÁRIO OU REMETENTE É DIFERENTE DO EMITENTE
            Dim Ds_UF = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_UF", "SEL_CLIENTES", "CD_ENTIDADE = " & Me.txt_Cliente.Text, "", "", False)
            ' The company's UF is read from the main form's status bar text and compared with the
            ' client's DS_UF, found by the lookup above, to choose between the _DUF and _FUF CME
            ' columns of the product register. The comparison is exact string equality, so both
            ' texts must match character for character.
            Dim Ds_UF_Empresa As String = frm_Principal.st_UF.Text
            Dim Cd_CME As String = ""
            Dim Ds_CME As String = ""
            Dim Al_ICMS_Aliq As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Buscando Cupom Vinculado."
            System.Windows.Forms.Application.DoEvents()

            Dim Nr_Cupom_Fiscal = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_CUPOM_FISCAL", "TBL_PDV", "CD_DAV = " & Me.lbl_Cod.Text, "", "", False)
            ' A numeric NR_CUPOM_FISCAL on a TBL_PDV row whose CD_DAV is this quote is treated as
            ' a receipt already linked. No invoice is generated, and the receipt number is shown.
            If IsNumeric(Nr_Cupom_Fiscal) Then
                MsgBox("JÁ EXISTE UM CUPOM VINCULADO PARA O ORÇAMENTO ATUAL!" & vbNewLine & _
                       "Cupom Nr.: " & Nr_Cupom_Fiscal, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            'VERIFICAR SE CLIENTE ESTÁ CADASTRADO
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe NF Emitida para o Orçamento Atual."
            System.Windows.Forms.Application.DoEvents()

            ' The client code must exist in TBL_ENTIDADES. A count of zero stops here before
            ' anything is written.
            If Funcoes.Busca_Count("TBL_ENTIDADES", "CD_ENTIDADE = " & Me.txt_Cliente.Text) <= 0 Then
                MsgBox("Cliente Atual não está Cadastrado no Sistema!" & vbNewLine & _
                       "Verifique o Cadastro de Cliente [Menu / Faturamento / Cadastros / Clientes].", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            'VERIFICAR SE JÁ EXISTE NOTA PARA O ORÇAMENTO
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe NF Emitida para o Orçamento Atual."
            System.Windows.Forms.Application.DoEvents()

            ' The existing-invoice code is fetched here but tested only after the status check.
            ' When both apply, the user sees the status message rather than the invoice number.
            Dim Cd_Lancamento = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_LANCAMENTO", "TBL_NOTAS_FATURAMENTO", "CD_ORCAMENTO = " & Me.lbl_Cod.Text, "", "", False)
            If IsNumeric(Me.txt_Status_Situacao.Text) Then
                'VERIFICAR SE STATUS ATUAL DO ORÇAMENTO PERMITE GERAR NF
                frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe NF Emitida para o Orçamento Atual."
                System.Windows.Forms.Application.DoEvents()

                Dim Ds_X_Permitir_Gerar_NF As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_PERMITIR_GERAR_NF", "TBL_STATUS_ORDEM_SERVICO", "CD_STATUS = " & txt_Status_Situacao.Text, "", "", False)
                ' A blank X_PERMITIR_GERAR_NF is turned into False, so a status blocks invoicing
                ' unless its flag converts to True. Only a quote whose status field is numeric
                ' goes through this check at all.
                If Trim(Ds_X_Permitir_Gerar_NF) = "" Then Ds_X_Permitir_Gerar_NF = False
                If Not CBool(Ds_X_Permitir_Gerar_NF) Then
                    MsgBox("Situação Atual do Orçamento não Permite Gerar Nota Fiscal!", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    Exit Sub
                End If
            End If

            If IsNumeric(Cd_Lancamento) Then
                MsgBox("Orçamento já Faturado no Lançamento de Venda Nr: " & Cd_Lancamento, MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Exit Sub
            End If

            ' When Get_Lancamento_Vencido returns True for the due date and
            ' X_Atualizar_Orcamento_Vencido is set,
            ' Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto runs before the
            ' items are copied. Whatever it changes in the quote's items is therefore what the
            ' staging copy below reads.
            If Funcoes.Get_Lancamento_Vencido(txt_DtVencimento.Text, Me, True, X_Atualizar_Orcamento_Vencido) Then
                If X_Atualizar_Orcamento_Vencido Then
                    Atualizar_Valor_Unitario_Com_Base_Valor_Unitario_Venda_Cad_Produto(False, False)
                End If
            End If

            ' GERAR A NOTA DE VENDA DAS MERCADORIAS
            If MsgBox("Confirma Gerar Nota Fiscal do Orçamento Nr: " & lbl_Cod.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = MsgBoxResult.No Then
                ' DefaultButton2 makes No the default answer, so pressing Enter on the prompt ends
                ' here with nothing written.
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando Forma de Faturamento."
            System.Windows.Forms.Application.DoEvents()

            ' The branch setting is read into a Long, so a blank or non-numeric value throws and
            ' ends in the Catch. With 0, services are written on this same invoice and the quote's
            ' installments are copied. With 1, services go through Gera_Nota_Venda_Servicos after
            ' the loop. Any other value writes neither service lines nor installments here.
            Dim Nr_Forma_Faturamento As Long = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_FORMA_FATURAMENTO_ORCAMENTO", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            System.Windows.Forms.Application.DoEvents()

            ' The staging table is shared by all users and keyed by CD_USUARIO, so only this
            ' user's leftovers are removed before the new copy. Without this step, rows from an
            ' earlier run would be invoiced again, because the loop reads every staging row of
            ' this user.
            Sql = "DELETE FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Variaveis.Codigo_Usuario
            CnBanco.Execute(Sql)

            frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
            System.Windows.Forms.Application.DoEvents()

            Dim X_Tipo_Saida = False
            ' Every quote item is copied with both CD_LANCAMENTO and CD_IMPORTACAO holding the
            ' quote code. X_Tipo_Saida records that at least one item exists, which later selects
            ' the product series instead of the service series.
            If Funcoes.Busca_Count("TBL_ORCAMENTOS_ITENS", "CD_ORCAMENTO = " & Me.lbl_Cod.Text) > 0 Then
                'GREVANDO ITENS
                CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                              "(CD_LANCAMENTO, " & _
                              " CD_ITEM, " & _
                              " CD_LOTE, " & _
                              " CD_VENDEDOR, " & _
                              " CD_MATERIAL, " & _
                              " CD_USUARIO, " & _
                              " CD_CME, " & _
                              " DS_CME, " & _
                              " CD_TABELA_PRECO, " & _
                              " VL_DESCONTO, " & _
                              " PR_DESCONTO, " & _
                              " NR_QUANTIDADE, " & _
                              " VL_UNITARIO, " & _
                              " VL_TOTAL, " & _
                              " DS_MATERIAL, " & _
                              " DS_UNIDADE, " & _
                              " CD_IMPORTACAO, " & _
                              " AL_ICMS, " & _
                              " AL_IPI, " & _
                              " DS_OBS, " & _
                              " CD_ALMOXARIFADO, " & _
                              " X_PROMOCAO, " & _
                              " CD_NOME_PROMOCAO, " & _
                              " DT_INICIO_PROMOCAO, " & _
                              " DT_FIM_PROMOCAO, " & _
                              " PR_COMISSAO)" & _
                              "SELECT                                " & lbl_Cod.Text & ", " & _
                                     "CD_ITEM, " & _
                                     "CD_LOTE, " & _
                                     "CD_VENDEDOR, " & _
                                     "CD_MATERIAL, " & Variaveis.Codigo_Usuario & ", " & _
                                     "CD_CME, " & _
                                     "DS_CME, " & _
                                     "CD_TABELA_PRECO, " & _
                                     "VL_DESCONTO, " & _
                                     "PR_DESCONTO, " & _
                                     "NR_QUANTIDADE, " & _
                                     "VL_UNITARIO, " & _
                                     "VL_TOTAL, " & _
                                     "DS_MATERIAL, " & _
                                     "DS_UNIDADE, " & _
                                     "CD_ORCAMENTO, " & _
                                     " AL_ICMS, " & _
                                     " AL_IPI, " & _
                                     " DS_OBS, " & _
                                     " CD_ALMOXARIFADO, " & _
                                     " X_PROMOCAO, " & _
                                     " CD_NOME_PROMOCAO, " & _
                                     " DT_INICIO_PROMOCAO, " & _
                                     " DT_FIM_PROMOCAO, " & _
                                     " PR_COMISSAO " & _
                                "FROM DBO.SEL_ORCAMENTOS_ITENS WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
                X_Tipo_Saida = True
            End If

            frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
            System.Windows.Forms.Application.DoEvents()

            ' Services land in the same staging table. CD_SERVICO goes into CD_MATERIAL,
            ' DS_SERVICO into DS_MATERIAL, and X_SERVICO is set to 1, which is what the loop below
            ' uses to tell a service row from an item row. No ICMS, IPI, lot or promotion columns
            ' are copied for services.
            If Funcoes.Busca_Count("TBL_ORCAMENTOS_SERVICOS", "CD_ORCAMENTO = " & Me.lbl_Cod.Text) > 0 Then
                'GRAVANDO SERVIÇOS
                CnBanco.Execute("INSERT INTO DBO.TMP_IMPORTAR_LANCAMENTOS " & _
                                    "(CD_LANCAMENTO, " & _
                                    " CD_IMPORTACAO, " & _
                                    " CD_ITEM, " & _
                                    " CD_VENDEDOR, " & _
                                    " CD_MATERIAL, " & _
                                    " CD_USUARIO, " & _
                                    " CD_CME, " & _
                                    " DS_CME, " & _
                                    " NR_QUANTIDADE, " & _
                                    " VL_UNITARIO, " & _
                                    " VL_TOTAL, " & _
                                    " DS_MATERIAL, " & _
                                    " DS_UNIDADE, " & _
                                    " AL_ISS, " & _
                                    " DS_OBS, " & _
                                    " X_SERVICO, " & _
                                    " VL_DESCONTO)" & _
                                    "SELECT                                " & lbl_Cod.Text & ", " & _
                                           "CD_ORCAMENTO, " & _
                                           "CD_ITEM, " & _
                                           "CD_VENDEDOR, " & _
                                           "CD_SERVICO, " & Variaveis.Codigo_Usuario & ", " & _
                                           "CD_CME, " & _
                                           "DS_CME, " & _
                                           "NR_QUANTIDADE, " & _
                                           "VL_UNITARIO, " & _
                                           "VL_TOTAL, " & _
                                           "DS_SERVICO, " & _
                                           " DS_UNIDADE, " & _
                                           "AL_ISS, " & _
                                           "DS_OBS, " & _
                                           "1, " & _
                                           "VL_DESCONTO " & _
                                    "FROM DBO.SEL_ORCAMENTOS_SERVICOS WHERE CD_ORCAMENTO = " & lbl_Cod.Text)
            End If

            'ATUALIZANDO NÚMERO DO FCI.
            Funcoes.Atualizar_Numero_FCI(Me)

            ' VERIFICANDO SE NO CADASTRO DO CLIENTE EXISTE SERIE PADRÃO PARA NF
            frm_Principal.st_Status.Text = "Aguarde... Buscando Série NF/NF-e."
            System.Windows.Forms.Application.DoEvents()

            ' Quotes with at least one item use CD_SERIE_PADRAO_NF. Quotes with only services use
            ' CD_SERIE_PADRAO_NFS. Both come from the branch's quote configuration row.
            Dim Cd_Serie As String = ""
            If X_Tipo_Saida = True Then
                'NOTAS DE PRODUTOS - MERCADORIAS - PROCESSADOS E REMESSA DE BENS DO ATIVO
                Cd_Serie = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_SERIE_PADRAO_NF", "TBL_CONFIGURACOES_ORCAMENTOS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial, "", "", False)
            Else
                ' NOTAS DE SERVIÇOS
                Cd_Serie = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_SERIE_PADRAO_NFS", "TBL_CONFIGURACOES_ORCAMENTOS", "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial, "", "", False)
            End If
            ' Without a numeric series the method stops before the transaction begins, so the only
            ' rows written are this user's staging rows.
            If Not IsNumeric(Cd_Serie) Then
                MsgBox("Nota Fiscal não pode ser Gerada!" & vbNewLine & _
                       "Não Existe Nenhuma Série para NF/NF-e Cadastrado. Verifique as Configurações de Orçamento." & vbNewLine & _
                       "[Menu / Faturamento / Orçamentos - Dav / Configurações]", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Loading_Fim()
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Verificando se Atualiza Data Saída NF."
            System.Windows.Forms.Application.DoEvents()

            ' The flag is converted to Boolean straight from the lookup text. When it is True,
            ' Dt_Saida and Hr_Saida take two values read from the server. When it is False, both
            ' strings stay empty and the header stores Null in DT_SAIDA and HR_SAIDA.
            Dim X_Data_Hora_Saida_NF As Boolean = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "X_DATA_HORA_SAIDA_NF", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Variaveis.Codigo_Filial & " AND CD_EMPRESA = " & Variaveis.Codigo_Empresa, "", "", False)
            Dim Dt_Saida As String = ""
            Dim Hr_Saida As String = ""
            If X_Data_Hora_Saida_NF Then
                Dt_Saida = Funcoes.Busca_DataHora_Servidor(1)
                Hr_Saida = Funcoes.Busca_DataHora_Servidor(3)
            End If

            Procedures.Verifica_Importa_Obs_Item(Me, 0)

            ' ajustando nr.itens de acordo com a grade tributária
            Ajusta_NrItens()

            ' INICIAR GERAÇÃO DE DADOS DA NOTA FISCAL
            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados da Nota Fiscal."
            System.Windows.Forms.Application.DoEvents()

            Dim Obs_Grade_Tributaria As String = ""
            ' From here on the work runs inside a transaction. If Transacao_Iniciar returns False
            ' the method just returns. The item-loop failures, a failing Gera_Nota_Venda_Servicos
            ' and the Catch all call Transacao_Cancelar.
            If Not Procedures.Transacao_Iniciar(Me) Then Exit Sub

            ' One server timestamp serves as both DT_CADASTRO and DT_ATUALIZACAO, so the new
            ' header shows equal creation and update values. DT_EMISSAO comes from
            ' Variaveis.Dt_Servidor_Login instead.
            Dim Dt_Atualizado As String = Funcoes.Busca_DataHora_Servidor(4)
            Dim Cd_NotaVenda As String = ""

            Dim Nr_IE_ST = Funcoes.Get_IE_ST_Entidade(Me.txt_Cliente.Text, Variaveis.Codigo_Empresa, Me.ed_Filial.Text, Me)
            ' NR_IND_PRES is converted to Integer, so a blank configuration value throws here and
            ' the Catch cancels the transaction before any header exists.
            Dim Nr_Ind_Pres As Integer = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "NR_IND_PRES", "TBL_NOTAS_FATURAMENTO_CONFIGURACOES", "CD_EMPRESA = " & Variaveis.Codigo_Empresa & " AND CD_FILIAL = " & Variaveis.Codigo_Filial, "", "", False)

            Dim Recordset As ADODB.Recordset
            Recordset = New ADODB.Recordset
            With Recordset
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                Sql = "SELECT * FROM DBO.TBL_NOTAS_FATURAMENTO WHERE (CD_LANCAMENTO = 0)"
                ' Opening with CD_LANCAMENTO = 0 gives a Recordset over the header columns, which
                ' AddNew then uses to build the new row. Only the added row is edited, so whatever
                ' that filter matches is left as it is. The client cursor with a pessimistic lock
                ' is what lets Update write the row back.
                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockPessimistic)

                Sql = String.Empty
                .AddNew()

                .Fields("CD_USUARIO").Value = Variaveis.Codigo_Usuario
                .Fields("CD_USUARIOAT").Value = Variaveis.Codigo_Usuario
                .Fields("CD_EMPRESA").Value = Variaveis.Codigo_Empresa
                .Fields("CD_FILIAL").Value = Variaveis.Codigo_Filial
                .Fields("CD_CLIENTE").Value = txt_Cliente.Text
                .Fields("CD_STATUS").Value = 1
                .Fields("CD_ORCAMENTO").Value = Me.lbl_Cod.Text
                .Fields("CD_CARTEIRA").Value = Me.txt_Carteira.Text
                .Fields("CD_FORMA_PAGAMENTO").Value = Me.txt_FrPagto.Text
                .Fields("CD_FRETE").Value = Me.txt_Frete.Text
                .Fields("CD_VENDEDOR").Value = Me.txt_Vendedor.Text
                .Fields("CD_SERIE_NF").Value = Cd_Serie
                .Fields("CD_ORIGEM_DADOS").Value = 18
                ' Null is written explicitly when there is no exit date or time, so these columns
                ' never receive an empty string.
                If Trim(Dt_Saida) <> "" Then .Fields("DT_SAIDA").Value = Dt_Saida Else .Fields("DT_SAIDA").Value = DBNull.Value
                If Trim(Hr_Saida) <> "" Then .Fields("HR_SAIDA").Value = Hr_Saida Else .Fields("HR_SAIDA").Value = DBNull.Value
                If Trim(Ds_Especie_NFE) <> "" Then .Fields("DS_ESPECIE").Value = Ds_Especie_NFE
                If Trim(Ds_Marca_NFE) <> "" Then .Fields("DS_MARCA").Value = Ds_Marca_NFE

                'transportador
                If IsNumeric(Me.txt_Transportador.Text) Then
                    ' Optional codes on the form are stored only when numeric: transporter,
                    ' referring vendor and the buyer label. Anything else becomes Null instead of
                    ' a failed conversion.
                    .Fields("CD_TRANSPORTADOR").Value = Me.txt_Transportador.Text
                Else
                    .Fields("CD_TRANSPORTADOR").Value = DBNull.Value
                End If

                'Vendedor indicador
                If IsNumeric(Me.txt_Vendedor_Indicador_Venda.Text) Then
                    .Fields("CD_VENDEDOR_INDICADOR").Value = Me.txt_Vendedor_Indicador_Venda.Text
                Else
                    .Fields("CD_VENDEDOR_INDICADOR").Value = DBNull.Value
                End If

                'PESSOA AUTORIZADA A RETIRAR DESTINADO AO CONSUMIDOR OU DESTINADO A EMPRESA(PESSOA JURIDICA)
                If IsNumeric(Me.lbl_Pessoa_Compradora.Text) Then
                    .Fields("CD_ENTIDADE_AUTORIZADA").Value = Me.lbl_Pessoa_Compradora.Text
                Else
                    .Fields("CD_ENTIDADE_AUTORIZADA").Value = DBNull.Value
                End If

                .Fields("DT_EMISSAO").Value = Variaveis.Dt_Servidor_Login
                .Fields("DT_CADASTRO").Value = Dt_Atualizado
                .Fields("DT_ATUALIZACAO").Value = Dt_Atualizado

                If Trim(Dt_Vencimento_OS) <> "" Then .Fields("NR_ORDEM_COMPRA").Value = Dt_Vencimento_OS Else .Fields("NR_ORDEM_COMPRA").Value = DBNull.Value

                ' Single quotes in the form's observation are dropped, not doubled, so the stored
                ' text differs from what was typed whenever it contains them.
                .Fields("DS_OBS").Value = Replace(Me.txt_OBS.Text, "'", "")
                .Fields("NR_IE_ST").Value = Nr_IE_ST
                If IsNumeric(txt_Tabela_Preco.Text) Then .Fields("CD_TABELA_PRECO").Value = txt_Tabela_Preco.Text

                .Fields("CD_TRANSPORTADOR_REDESPACHO").Value = IIf(IsNumeric(Cd_Transportador_Redespacho), Cd_Transportador_Redespacho, DBNull.Value)
                ' Volumes and weights go through CDbl, so an empty field throws here, before
                ' Update runs, and the Catch cancels the transaction.
                .Fields("NR_QUANTIDADE").Value = CDbl(txt_NrVolumes.Text)
                .Fields("NR_PESO_LIQUIDO").Value = CDbl(txt_NrPeso_Liquido.Text)
                .Fields("NR_PESO_BRUTO").Value = CDbl(txt_NrPeso_Bruto.Text)
                .Fields("NR_IND_PRES").Value = Nr_Ind_Pres

                .Update()

                ' The new row's CD_LANCAMENTO is read back after Update and becomes the invoice
                ' code that every line, installment, total and observation below is keyed on. If
                ' it does not come back numeric, all line work is skipped, but the service-order
                ' updates and the transaction finish still run.
                Cd_NotaVenda = CStr(.Fields("CD_LANCAMENTO").Value)

                .Close()
            End With
            Recordset = Nothing

            ' GERAR ITENS DA NOTA DE VENDA DAS MERCADORIAS
            Dim Codigo_Importacao = ""
            If IsNumeric(Cd_NotaVenda) Then

                ' Atualiza_Desconto_Financeiro receives the new invoice code, the client and the
                ' X_Deduzir_Desconto_Financeiro flag, and runs before any line is written.
                Atualiza_Desconto_Financeiro(Me, X_Deduzir_Desconto_Financeiro, txt_Cliente.Text, Cd_NotaVenda)

                Dim RsItens As ADODB.Recordset
                RsItens = New ADODB.Recordset

                Dim RsCme As ADODB.Recordset
                ' RsCme is configured once and reopened for each row whose staging CME is not
                ' numeric. It is always closed before the next open.
                RsCme = New ADODB.Recordset
                With RsCme
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient
                End With

                With RsItens
                    .ActiveConnection = CnBanco
                    .CursorLocation = CursorLocationEnum.adUseClient

                    ' This user's staging rows are read in CD_IMPORTACAO, CD_ITEM order. The
                    ' quote-level updates further down run whenever CD_IMPORTACAO differs from the
                    ' last one seen, and this ordering keeps them to once per quote. Here every
                    ' row carries the same quote code, so they run on the first row only.
                    Sql = "SELECT CD_LANCAMENTO, CD_ITEM, CD_IMPORTACAO, CD_TIPO_DOCUMENTO, DS_MATERIAL, CD_MATERIAL, X_SERVICO, ISNULL(DS_OBS, '') AS DS_OBS FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE (CD_USUARIO = " & Variaveis.Codigo_Usuario & ") ORDER BY CD_IMPORTACAO, CD_ITEM"
                    Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, RsItens, Sql)

                    Sql = String.Empty
                    If .RecordCount > 0 Then
                        ' Items and services are numbered separately from 1 in the order read.
                        ' With setting 0, rows item, service, item become items 1 and 2 and
                        ' service 1 on the invoice. Cd_Item_Merc advances right after each item
                        ' insert, so Cd_Item_Merc - 1 names the item just written.
                        Dim Cd_Item = 1
                        Dim Cd_Item_Servico = 1
                        Dim Cd_Item_Merc = 1
                        .MoveFirst()
                        Do While .EOF = False

                            ' For an item row, the CME copied from the quote item wins. The
                            ' product register supplies one only when that value is not numeric.
                            If RsItens.Fields("X_SERVICO").Value = False Then

                                ' The staging row is looked up again by material, quote, item and
                                ' user to read its CME columns, which the RsItens query does not
                                ' select.
                                Cd_CME = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & RsItens.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & RsItens.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Variaveis.Codigo_Usuario, "", "", False)
                                Ds_CME = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & RsItens.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & RsItens.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Variaveis.Codigo_Usuario, "", "", False)

                                If Not IsNumeric(Cd_CME) Then

                                    With RsCme
                                        If .State = 1 Then .Close()
                                        Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & RsItens.Fields("CD_MATERIAL").Value & ")"
                                        Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, RsCme, Sql)

                                        Sql = String.Empty
                                        ' Equal UFs read the _DUF columns and different ones the
                                        ' _FUF columns, and a Null column yields an empty string.
                                        ' For example, client "SP" with company "SP" reads
                                        ' CD_CME_DUF, while client "RJ" with company "SP" reads
                                        ' CD_CME_FUF.
                                        If Ds_UF = Ds_UF_Empresa Then
                                            If Not IsDBNull(.Fields("CD_CME_DUF").Value) Then Cd_CME = .Fields("CD_CME_DUF").Value Else Cd_CME = ""
                                            If Not IsDBNull(.Fields("DS_CME_DUF").Value) Then Ds_CME = .Fields("DS_CME_DUF").Value Else Ds_CME = ""
                                        Else
                                            If Not IsDBNull(.Fields("CD_CME_FUF").Value) Then Cd_CME = .Fields("CD_CME_FUF").Value Else Cd_CME = ""
                                            If Not IsDBNull(.Fields("DS_CME_FUF").Value) Then Ds_CME = .Fields("DS_CME_FUF").Value Else Ds_CME = ""
                                        End If

                                        .Close()
                                    End With ' RsCme

                                End If

                                ' An item still without a numeric CME stops the whole invoice. The
                                ' transaction is cancelled first, and then the product is named in
                                ' the message. This check runs before the simple-remittance
                                ' override, so even a quote type with its own nature needs a CME
                                ' on every item.
                                If Not IsNumeric(Cd_CME) Then

                                    Call Procedures.Transacao_Cancelar(Me)

                                    MsgBox("Natureza do Estoque do Produto: " & .Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Produtos!" & vbNewLine & "Favor Verificar Configurações [Menu / Estoque / Cadastros / Produtos].", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                    .Close()
                                    RsItens = Nothing

                                    Exit Sub
                                End If
                            End If

                            ' Service rows need a CME only when Nr_Forma_Faturamento is 0, because
                            ' only then are they written on this invoice. The lookup and the
                            ' register fallback mirror the item path, but the error names the
                            ' service register.
                            If Nr_Forma_Faturamento = 0 Then

                                If RsItens.Fields("X_SERVICO").Value = True Then

                                    Cd_CME = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "CD_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & RsItens.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & RsItens.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Variaveis.Codigo_Usuario, "", "", False)
                                    Ds_CME = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "DS_CME", "TMP_IMPORTAR_LANCAMENTOS", "CD_MATERIAL = " & RsItens.Fields("CD_MATERIAL").Value & " AND CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & RsItens.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Variaveis.Codigo_Usuario, "", "", False)

                                    If Not IsNumeric(Cd_CME) Then
                                        With RsCme
                                            If .State = 1 Then .Close()
                                            Sql = "SELECT CD_CME_DUF, CD_CME_FUF, DS_CME_DUF, DS_CME_FUF FROM DBO.SEL_MATERIAIS WHERE (CD_MATERIAL = " & RsItens.Fields("CD_MATERIAL").Value & ")"
                                            Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, RsCme, Sql)

                                            Sql = String.Empty
                                            If Ds_UF = Ds_UF_Empresa Then
                                                If Not IsDBNull(.Fields("CD_CME_DUF").Value) Then Cd_CME = .Fields("CD_CME_DUF").Value Else Cd_CME = ""
                                                If Not IsDBNull(.Fields("DS_CME_DUF").Value) Then Ds_CME = .Fields("DS_CME_DUF").Value Else Ds_CME = ""
                                            Else
                                                If Not IsDBNull(.Fields("CD_CME_FUF").Value) Then Cd_CME = .Fields("CD_CME_FUF").Value Else Cd_CME = ""
                                                If Not IsDBNull(.Fields("DS_CME_FUF").Value) Then Ds_CME = .Fields("DS_CME_FUF").Value Else Ds_CME = ""
                                            End If

                                            .Close()
                                        End With ' RsCme
                                    End If

                                    If Not IsNumeric(Cd_CME) Then
                                        Call Procedures.Transacao_Cancelar(Me)
                                        MsgBox("Natureza do Estoque do Serviço: " & .Fields("DS_MATERIAL").Value & " não está Configurado no Cadastro de Serviços!" & vbNewLine & "Favor Verificar Configurações [Menu / Estoque / Cadastros / Serviços].", MsgBoxStyle.Exclamation, My.Application.Info.Title)

                                        .Close()
                                        RsItens = Nothing
                                        Exit Sub
                                    End If
                                End If
                            End If

                            ' AliquotaICMS starts from the staging row's AL_ICMS. The INSS, IRRF
                            ' and CSLL rates are form-level fields, so they are reset to "0,00"
                            ' for every row and nothing from the previous row carries over.
                            ' Because the staging copy puts the quote code in CD_IMPORTACAO, the
                            ' Else branch runs only when that column is not numeric.
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then
                                AliquotaICMS = Funcoes.Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod.Name, "", "AL_ICMS", "TMP_IMPORTAR_LANCAMENTOS", "CD_IMPORTACAO = " & .Fields("CD_IMPORTACAO").Value & " AND CD_ITEM = " & RsItens.Fields("CD_ITEM").Value & " AND CD_USUARIO = " & Variaveis.Codigo_Usuario, "", "", False)
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            Else
                                AliquotaICMS = "0,00"
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                            End If

                            ' PIS and COFINS are reset to 0 for each row. Below, they are replaced
                            ' only by grade rates greater than zero.
                            Al_PIS = 0
                            Al_COFINS = 0

                            If RsItens.Fields("X_SERVICO").Value = False Then
                                'PROCURANDO A CME NA GRADE TRIBUTÁRIA
                                Dim Ds_Tabela_Grade As DataSet
                                ' For an item, the tax grade is queried with the client, the
                                ' material and the client's UF. Only the first row of the first
                                ' table is used. A numeric CD_CME_SAIDA replaces the CME found
                                ' above, and the reduction, margin, ICMS and ST rates are taken as
                                ' given.
                                Ds_Tabela_Grade = Funcoes.Get_Grade_Tributaria(Me, "", Me.txt_Cliente.Text, RsItens.Fields("CD_MATERIAL").Value, Ds_UF, False, 0, 0)
                                If Ds_Tabela_Grade.Tables.Count > 0 Then
                                    If Ds_Tabela_Grade.Tables(0).Rows.Count > 0 Then

                                        If IsNumeric(Ds_Tabela_Grade.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString) Then
                                            Cd_CME = Ds_Tabela_Grade.Tables(0).Rows(0).Item("CD_CME_SAIDA").ToString
                                            Ds_CME = Ds_Tabela_Grade.Tables(0).Rows(0).Item("DS_CME_SAIDA").ToString
                                        End If

                                        RD_ICMS = Ds_Tabela_Grade.Tables(0).Rows(0).Item("NR_PERCENTUAL_RED_ICMS").ToString
                                        MVA_ICMS = Ds_Tabela_Grade.Tables(0).Rows(0).Item("NR_MARGEM_SITUACAO_TRIBUTARIA").ToString
                                        AliquotaICMS = Ds_Tabela_Grade.Tables(0).Rows(0).Item("AL_ICMS").ToString
                                        Al_ICMS_S = Ds_Tabela_Grade.Tables(0).Rows(0).Item("AL_ICMS_SUBST").ToString
                                        If CDbl(Ds_Tabela_Grade.Tables(0).Rows(0).Item("AL_PIS").ToString) > 0 Then Al_PIS = Ds_Tabela_Grade.Tables(0).Rows(0).Item("AL_PIS").ToString
                                        If CDbl(Ds_Tabela_Grade.Tables(0).Rows(0).Item("AL_COFINS").ToString) > 0 Then Al_COFINS = Ds_Tabela_Grade.Tables(0).Rows(0).Item("AL_COFINS").ToString


                                        ' Each distinct grade observation is appended once to
                                        ' Obs_Grade_Tributaria, joined with ", ". For example,
                                        ' observations "A", "B", "A" on three items give "A, B".
                                        ' The test is a substring search, so an observation
                                        ' already contained in the collected text is also skipped.
                                        If Trim(Ds_Tabela_Grade.Tables(0).Rows(0).Item("DS_OBSERVACOES").ToString) <> "" Then
                                            If Obs_Grade_Tributaria.ToString.IndexOf(Ds_Tabela_Grade.Tables(0).Rows(0).Item("DS_OBSERVACOES").ToString) < 0 Then
                                                If Trim(Obs_Grade_Tributaria) = "" Then
                                                    Obs_Grade_Tributaria = Ds_Tabela_Grade.Tables(0).Rows(0).Item("DS_OBSERVACOES").ToString
                                                Else
                                                    Obs_Grade_Tributaria = Obs_Grade_Tributaria & ", " & Ds_Tabela_Grade.Tables(0).Rows(0).Item("DS_OBSERVACOES").ToString
                                                End If
                                            End If
                                        End If
                                    Else
                                        'ATUALIZANDO FORA DO ESTADO 
                                        RD_ICMS = Validar_Reducao(RsItens.Fields("CD_MATERIAL").Value, RD_ICMS)
                                    End If
                                Else
                                    'ATUALIZANDO FORA DO ESTADO 
                                    RD_ICMS = Validar_Reducao(RsItens.Fields("CD_MATERIAL").Value, RD_ICMS)
                                End If

                            End If


                            ' Simple remittance overrides the CME chosen above for every row, item
                            ' or service. It also sets every rate to "0,00", so the item INSERT
                            ' writes zeros whatever the grade or staging held.
                            If IsNumeric(CdNaturezaSimplesRemessa) Then
                                Cd_CME = CdNaturezaSimplesRemessa
                                Ds_CME = DsNaturezaSimplesRemessa
                                'IMPOSTOS NA GRADE FALSA ESPECIFICANDO CODIGO CFOP  14/04/2010
                                AliquotaICMS = "0,00"
                                Aliquota_INSS = "0,00"
                                Aliquota_IRRF = "0,00"
                                Aliquota_CSLL = "0,00"
                                RD_ICMS = "0,00"
                                MVA_ICMS = "0,00"
                                Al_ICMS_S = "0,00"
                                Al_PIS = "0,00"
                                Al_COFINS = "0,00"
                            End If

                            ' X_SERVICO picks the target table. Items always go to
                            ' TBL_NOTAS_FATURAMENTO_ITENS, while services go to
                            ' TBL_NOTAS_FATURAMENTO_SERVICOS only with setting 0. Under other
                            ' settings a service row writes no line but still reaches the
                            ' quote-level updates below.
                            If RsItens.Fields("X_SERVICO").Value = False Then

                                ' GRAVA OS PRODUTOS
                                frm_Principal.st_Status.Text = "Aguarde... Gravando Itens."
                                System.Windows.Forms.Application.DoEvents()

                                ' Each item line is copied from this user's staging row with the
                                ' same CD_ITEM and renumbered as Cd_Item_Merc. The vendor is the
                                ' row's own when greater than zero; otherwise the form's vendor is
                                ' pasted unquoted. Tax values come from the variables above with
                                ' dots as decimal separators, and the staging DS_OBS goes into
                                ' DS_INFO_ADICIONAL_NFE.
                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS " & _
                                           "(CD_LANCAMENTO, " & _
                                           "         CD_ITEM, " & _
                                           "    CD_VENDEDOR, " & _
                                           "           CD_MATERIAL, " & _
                                           "    CD_USUARIO, " & _
                                           "       CD_USUARIOAT, " & _
                                           "           CD_CME, " & _
                                           "       DS_CME, " & _
                                           "           CD_ENTIDADE_VENDA_ORDEM, " & _
                                           "    CD_TIPO_EMBALAGEM, " & _
                                           "      CD_TABELA_PRECO, " & _
                                           "        CD_LOTE, " & _
                                           "   CD_ALMOXARIFADO, " & _
                                           "    NR_QUANTIDADE, " & _
                                           "    AL_ICMS, " & _
                                           "             AL_PIS, " & _
                                           "              AL_COFINS, " & _
                                           "     Al_ICMS_SUBST, " & _
                                           "                  AL_MARGEM_SUBST, " & _
                                           "          PR_REDUCAO, " & _
                                           "      AL_IPI, " & _
                                           "     VL_UNITARIO, " & _
                                           "    VL_TOTAL, " & _
                                           "           VL_DESCONTO_ITEM, " & _
                                           "    PR_DESCONTO, " & _
                                           "     DS_MATERIAL, " & _
                                           "       DS_UNIDADE, " & _
                                           "       X_PROMOCAO, " & _
                                           "    CD_NOME_PROMOCAO, " & _
                                           "    DT_INICIO_PROMOCAO, " & _
                                           "    DT_FIM_PROMOCAO, " & _
                                           "                NR_FICHA_IMPORTACAO, " & _
                                           "       DS_INFO_ADICIONAL_NFE, " & _
                                           "       DT_ATUALIZACAO, " & _
                                           "         PR_COMISSAO)" & _
                                           "SELECT " & _
                                                   Cd_NotaVenda & ", " & _
                                                   Cd_Item_Merc & ", " & _
                                                  "CASE WHEN CD_VENDEDOR > 0 THEN CD_VENDEDOR ELSE " & txt_Vendedor.Text & " END, " & _
                                                  "CD_MATERIAL, " & Variaveis.Codigo_Usuario & ", " & Variaveis.Codigo_Usuario & ", " & Cd_CME & ", " & "'" & Replace(Ds_CME, "'", "''") & "', " & _
                                                  "CD_ENTIDADE_VENDA_ORDEM, " & _
                                                  "CD_TIPO_EMBALAGEM, " & _
                                                  "CD_TABELA_PRECO, " & _
                                                  "CD_LOTE, " & _
                                                  "CD_ALMOXARIFADO, " & _
                                                  "NR_QUANTIDADE, " & _
                                                  "" & Replace(CDbl(AliquotaICMS), ",", ".") & ", " & Replace(CDbl(Al_PIS), ",", ".") & " , " & Replace(CDbl(Al_COFINS), ",", ".") & " , " & Replace(CDbl(Al_ICMS_S), ",", ".") & ", " & Replace(CDbl(MVA_ICMS), ",", ".") & ", " & Replace(CDbl(RD_ICMS), ",", ".") & ", " & _
                                                  "AL_IPI, " & _
                                                  "VL_UNITARIO, " & _
                                                  "VL_TOTAL, " & _
                                                  "VL_DESCONTO,      PR_DESCONTO, " & _
                                                  "DS_MATERIAL, " & _
                                                  "DS_UNIDADE, " & _
                                                  "X_PROMOCAO, " & _
                                                  "CD_NOME_PROMOCAO, " & _
                                                  "DT_INICIO_PROMOCAO, " & _
                                                  "DT_FIM_PROMOCAO, " & _
                                                  "NR_FICHA_IMPORTACAO, " & _
                                                  "DS_OBS, " & _
                                                   "GETDATE(), " & _
                                                   "PR_COMISSAO " & _
                                           "FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Variaveis.Codigo_Usuario & " AND CD_ITEM = " & RsItens.Fields("CD_ITEM").Value)
                                ' Gerar Lei da Transparencia para Itens
                                Call Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_NotaVenda), "TBL_NOTAS_FATURAMENTO_ITENS", "")
                                ' The tax-rule calculation and the transparency-law record run
                                ' after the INSERT, because both take the invoice code and item
                                ' number of a row that must already exist. The counter moves on
                                ' only afterwards.
                                Call Funcoes.Regra_Calculo_Impostos(Me, Cd_NotaVenda, Cd_Item_Merc, 1)
                                Call Procedures.Lei_Transparencia_Itens(Me, "", Cd_NotaVenda, Cd_Item_Merc)
                                Cd_Item_Merc += 1
                            Else
                                ' Get_Aliquota_Impostos runs before the INSERT because the IRRF,
                                ' INSS and CSLL values pasted into the statement are the
                                ' form-level fields that were reset to "0,00" for this row.
                                ' VL_TOTAL is written twice, as the line total and as VL_BASE_ISS.
                                If Nr_Forma_Faturamento = 0 Then
                                    ' PREENCHENDO ALÍQUOTAS DOS IMPOSTOS
                                    Call Get_Aliquota_Impostos(Cd_CME, RsItens.Fields("CD_MATERIAL").Value)

                                    ' GRAVA OS SERVIÇOS
                                    frm_Principal.st_Status.Text = "Aguarde... Gravando Serviços."
                                    System.Windows.Forms.Application.DoEvents()

                                    CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS " & _
                                                        "(CD_LANCAMENTO, " & _
                                                        "         CD_ITEM, " & _
                                                        "    CD_VENDEDOR, " & _
                                                        "           CD_SERVICO, " & _
                                                        "    CD_USUARIO, " & _
                                                        "       CD_USUARIOAT, " & _
                                                        "           CD_CME, " & _
                                                        "       DS_CME, " & _
                                                        "    NR_QUANTIDADE, " & _
                                                        "    VL_UNITARIO, " & _
                                                        "    VL_TOTAL, " & _
                                                        "           VL_BASE_ISS, " & _
                                                        "    AL_ISS, " & _
                                                        "     AL_IRRF, " & _
                                                        "        AL_INSS, " & _
                                                        "           AL_CSLL, " & _
                                                        "       DS_SERVICO, " & _
                                                        "    DS_UNIDADE, " & _
                                                        "       DS_INFO_ADICIONAL_NFE, " & _
                                                        "       DT_ATUALIZACAO, " & _
                                                        "       VL_DESCONTO_ITEM)" & _
                                                        "SELECT " & _
                                                               Cd_NotaVenda & ", " & _
                                                               Cd_Item_Servico & ", " & _
                                                              "CASE WHEN CD_VENDEDOR > 0 THEN CD_VENDEDOR ELSE " & txt_Vendedor.Text & " END, " & _
                                                              "CD_MATERIAL, " & Variaveis.Codigo_Usuario & ", " & Variaveis.Codigo_Usuario & ", " & Cd_CME & ", " & "'" & Replace(Ds_CME, "'", "''") & "', " & _
                                                              "NR_QUANTIDADE, " & _
                                                              "VL_UNITARIO, " & _
                                                              "VL_TOTAL, " & _
                                                              "VL_TOTAL, " & _
                                                              "AL_ISS, " & _
                                                              "" & Replace(CDbl(Aliquota_IRRF), ",", ".") & ", " & _
                                                              "" & Replace(CDbl(Aliquota_INSS), ",", ".") & ", " & _
                                                              "" & Replace(CDbl(Aliquota_CSLL), ",", ".") & ", " & _
                                                              "DS_MATERIAL, " & _
                                                              "DS_UNIDADE, " & _
                                                              "DS_OBS, " & _
                                                              "GETDATE()     , " & _
                                                       "VL_DESCONTO     " & _
                                                       "FROM DBO.TMP_IMPORTAR_LANCAMENTOS WHERE CD_USUARIO = " & Variaveis.Codigo_Usuario & " AND CD_ITEM = " & .Fields("CD_ITEM").Value & "")

                                    ' Gerar Lei da Transparencia para Serviços
                                    Call Procedures.Lei_Transparencia_Servicos(Me, "", Cd_NotaVenda, Cd_Item_Servico)
                                    Cd_Item_Servico += 1
                                End If
                            End If

                            ' ATUALIZANDO STATUS DO PEDIDO
                            If IsNumeric(.Fields("CD_IMPORTACAO").Value) Then
                                ' Quote-level updates run once per quote code. The quote's status
                                ' becomes 2, and the form's discount, other expenses and freight
                                ' are each added to the header's existing value, but only when
                                ' greater than zero. With a discount field of "15,50", the
                                ' statement adds 15.5.
                                If Codigo_Importacao <> .Fields("CD_IMPORTACAO").Value.ToString Then
                                    Codigo_Importacao = CStr(.Fields("CD_IMPORTACAO").Value)

                                    ' ATUALIZANDO STATUS DO PEDIDO
                                    frm_Principal.st_Status.Text = "Atualizando Status do Pedido."
                                    System.Windows.Forms.Application.DoEvents()

                                    CnBanco.Execute("UPDATE DBO.TBL_ORCAMENTOS SET CD_STATUS = 2 WHERE CD_ORCAMENTO = " & Codigo_Importacao)

                                    ' Gerar Lei da Transparencia
                                    Call Procedures.GravarMD5(String.Format("CD_ORCAMENTO = {0}", Codigo_Importacao), "TBL_ORCAMENTOS", "")

                                    If CDbl(txt_VlDesconto.Text) > 0 Then
                                        ' ATUALIZANDO DESCONTO
                                        frm_Principal.st_Status.Text = "Atualizando Valor do Desconto."
                                        System.Windows.Forms.Application.DoEvents()

                                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET VL_DESCONTO = VL_DESCONTO + " & Replace(CDbl(txt_VlDesconto.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & Cd_NotaVenda)

                                        ' Gerar Lei da Transparencia
                                        Call Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_NotaVenda), "TBL_NOTAS_FATURAMENTO", "")
                                    End If

                                    If CDbl(txt_VlOutras.Text) > 0 Then
                                        ' ATUALIZANDO OUTRAS DESPESAS ACESSÓRIAS
                                        frm_Principal.st_Status.Text = "Atualizando Valor de Outras."
                                        System.Windows.Forms.Application.DoEvents()

                                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET VL_OUTRAS = VL_OUTRAS + " & Replace(CDbl(txt_VlOutras.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & Cd_NotaVenda)

                                        ' Gerar Lei da Transparencia
                                        Call Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_NotaVenda), "TBL_NOTAS_FATURAMENTO", "")

                                    End If

                                    If CDbl(txt_VlFrete_NF.Text) > 0 Then
                                        ' ATUALIZANDO FRETE
                                        frm_Principal.st_Status.Text = "Atualizando Valor do Frete."
                                        System.Windows.Forms.Application.DoEvents()

                                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET VL_FRETE = VL_FRETE + " & Replace(CDbl(txt_VlFrete_NF.Text), ",", ".") & " WHERE CD_LANCAMENTO = " & Cd_NotaVenda)

                                        ' Gerar Lei da Transparencia
                                        Call Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_NotaVenda), "TBL_NOTAS_FATURAMENTO", "")

                                    End If

                                    ' ATUALIZANDO OBSERVAÇÃO
                                    Dim Obs_Nota = "Importado Orçamento Nr. " & Codigo_Importacao & " "
                                    ' The header observation gains "Importado Orçamento Nr. " plus
                                    ' the quote code, followed by the Carteira, FrPagto and
                                    ' Vendedor labels when their X_OBS_ flags are set. For
                                    ' example, quote 123 with only the vendor flag gives
                                    ' "Importado Orçamento Nr. 123 Vendedor: " followed by the
                                    ' label and a space.
                                    If X_OBS_Carteira_NF Then
                                        Obs_Nota = Obs_Nota & "Carteira: " & Me.lbl_Carteira.Text & " "
                                    End If
                                    If X_OBS_FrPagto_NF Then
                                        Obs_Nota = Obs_Nota & "Forma de Pagamento: " & Me.lbl_FrPagto.Text & " "
                                    End If
                                    If X_OBS_Vendedor_NF Then
                                        Obs_Nota = Obs_Nota & "Vendedor: " & Me.lbl_Vendedor.Text & " "
                                    End If

                                    frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                    System.Windows.Forms.Application.DoEvents()

                                    ' The text is appended to DS_OBS with single quotes doubled
                                    ' and a space on each side, so it follows the form's
                                    ' observation already stored on the header.
                                    CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = DS_OBS + ' " & Replace(Obs_Nota, "'", "''") & " ' WHERE CD_LANCAMENTO = " & Cd_NotaVenda)

                                    ' Gerar Lei da Transparencia
                                    Call Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_NotaVenda), "TBL_NOTAS_FATURAMENTO", "")
                                End If
                            End If

                            'INCLUIR REGRAS DE OBSERVAÇÃO NA NF
                            If RsItens.Fields("X_SERVICO").Value = False Then
                                ' Rule-based observations apply only to items, and only when
                                ' X_Regra_OBS_Gerar_NF is set; Cd_Item_Merc - 1 is the item
                                ' inserted for this row. The rule text is appended only when the
                                ' staging DS_OBS does not already contain it.
                                If X_Regra_OBS_Gerar_NF = True Then
                                    Obs_Item = Funcoes.Get_Regra_OBS_NF_Item(Cd_NotaVenda, Cd_Item_Merc - 1, "", 1)
                                    If Trim(Obs_Item) <> "" Then
                                        If RsItens.Fields("DS_OBS").Value.ToString.IndexOf(Obs_Item) < 0 Then
                                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                                            System.Windows.Forms.Application.DoEvents()

                                            ' The CASE writes the rule text alone when the column
                                            ' is Null, because appending to Null with + would
                                            ' leave Null in SQL Server. Otherwise the text is
                                            ' added after a space.
                                            CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO_ITENS SET DS_INFO_ADICIONAL_NFE = CASE WHEN DS_INFO_ADICIONAL_NFE IS NULL THEN '" & Replace(Obs_Item, "'", "''") & "' ELSE DS_INFO_ADICIONAL_NFE + ' " & Replace(Obs_Item, "'", "''") & "' END " & _
                                                                        "WHERE CD_LANCAMENTO = " & Cd_NotaVenda & " AND CD_ITEM = " & Cd_Item_Merc - 1)

                                            Call Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0} AND CD_ITEM = {1}", Cd_NotaVenda, Cd_Item_Merc - 1), "TBL_NOTAS_FATURAMENTO_ITENS", "")
                                        End If
                                    End If
                                End If
                            End If

                            ' DoEvents keeps the window repainting between rows of a long quote.
                            System.Windows.Forms.Application.DoEvents()
                            .MoveNext()
                        Loop
                    End If

                    ' The collected grade observations are added to the header once, after all
                    ' lines, so each one appears a single time however many items shared it.
                    If Trim(Obs_Grade_Tributaria) <> "" Then
                        frm_Principal.st_Status.Text = "Aguarde... Atualizando Observações."
                        System.Windows.Forms.Application.DoEvents()

                        CnBanco.Execute("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET DS_OBS = DS_OBS + ' " & Replace(Obs_Grade_Tributaria, "'", "''") & "' WHERE CD_LANCAMENTO = " & Cd_NotaVenda)

                        ' Gerar Lei da Transparencia
                        Call Procedures.GravarMD5(String.Format("CD_LANCAMENTO = {0}", Cd_NotaVenda), "TBL_NOTAS_FATURAMENTO", "")
                    End If

                    .Close()
                End With ' RsItens
                RsItens = Nothing
                RsCme = Nothing

                ' Installments are copied only with setting 0 and only when the loop saw a numeric
                ' quote code. With setting 1 or any other value, no installments are written here.
                If Nr_Forma_Faturamento = 0 Then
                    ' GERAR PARCELAS DA NOTA DE VENDA DAS MERCADORIAS POR ORÇAMENTO
                    If IsNumeric(Codigo_Importacao) Then

                        ' criar recordset para conversão das datas de vencimento
                        Dim Rs_Sql As ADODB.Recordset
                        Rs_Sql = New ADODB.Recordset

                        frm_Principal.st_Status.Text = "Aguarde... Gerando Parcelas."
                        System.Windows.Forms.Application.DoEvents()

                        With Rs_Sql
                            .ActiveConnection = CnBanco
                            .CursorLocation = CursorLocationEnum.adUseClient
                        End With

                        Sql = "SELECT * FROM DBO.TBL_ORCAMENTOS_PARCELAS WHERE (CD_ORCAMENTO = " & Codigo_Importacao & ")"
                        Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Rs_Sql, Sql)
                        Sql = String.Empty
                        If Rs_Sql.RecordCount > 0 Then
                            Rs_Sql.MoveFirst()
                            Do While Rs_Sql.EOF = False
                                ' Each quote installment becomes an invoice installment with the
                                ' same number. The due date is written as yyyy-MM-dd text for the
                                ' server to convert, and the value's comma becomes a dot, so
                                ' 250,75 is written as 250.75.
                                CnBanco.Execute("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_PARCELAS " & _
                                                    "(    CD_LANCAMENTO, " & _
                                                    "          CD_USUARIO, " & _
                                                    "             CD_USUARIOAT, " & _
                                                    "       DT_ATUALIZACAO, " & _
                                                    " NR_PARCELA, " & _
                                                    "                     DT_VENCIMENTO, " & _
                                                    "VL_PARCELA)" & _
                                                    "VALUES " & _
                                                    "(" & Cd_NotaVenda & ", " & Variaveis.Codigo_Usuario & ", " & Variaveis.Codigo_Usuario & ", GETDATE(), " & Rs_Sql.Fields("NR_PARCELA").Value & ", " & _
                                                    "CONVERT(DATETIME, '" & Format(CDate(Rs_Sql.Fields("DT_VENCIMENTO").Value), "yyyy-MM-dd") & "', 102), " & Replace(CStr(Rs_Sql.Fields("VL_PARCELA").Value), ",", ".") & ")")

                                System.Windows.Forms.Application.DoEvents()
                                Rs_Sql.MoveNext()
                            Loop
                        End If
                        Rs_Sql.Close()

                        ' LIMPAR CONEXÃO COM O BANCO DE DADOS
                        Rs_Sql = Nothing
                    End If
                End If
            End If

            Dim rsOrdem As ADODB.Recordset
            rsOrdem = New ADODB.Recordset

            ' Verifica se existe Ordem de Serviço vinculado.
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Ordem de Serviço Vinculado."
            System.Windows.Forms.Application.DoEvents()

            With rsOrdem
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Two links to service orders are followed: first every order whose CD_ORCAMENTO
                ' is this quote, then the order named in the quote's own CD_ORDEM_SERVICO. Each
                ' order found gets status 2 and a transparency record, and an order linked both
                ' ways is simply updated twice.
                Sql = "SELECT CD_ORDEM, CD_ORCAMENTO FROM DBO.TBL_ORDEM_SERVICO WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ")"
                Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rsOrdem, Sql)

                Sql = String.Empty
                If .RecordCount > 0 Then
                    Do While .EOF = False
                        If IsNumeric(.Fields("CD_ORCAMENTO").Value) Then
                            frm_Principal.st_Status.Text = "Aguarde... Atualizando Status da Ordem de Serviço [" & .Fields("CD_ORDEM").Value & "] Vinculada."
                            System.Windows.Forms.Application.DoEvents()

                            CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & .Fields("CD_ORDEM").Value)

                            ' Gerar Lei da Transparencia
                            Call Procedures.GravarMD5(String.Format("CD_ORDEM = {0}", rsOrdem.Fields("CD_ORDEM").Value), "TBL_ORDEM_SERVICO", "")
                        End If
                        .MoveNext()
                    Loop
                End If
            End With

            ' Verifica se existe Ordem de Serviço Vinculado ao Orçamento.
            frm_Principal.st_Status.Text = "Aguarde... Verificando se Existe Ordem de Serviço Vinculado."
            System.Windows.Forms.Application.DoEvents()

            ' The same Recordset is closed before it is reopened on the quote row, since an open
            ' ADO Recordset cannot be opened again with new SQL.
            If rsOrdem.State = 1 Then rsOrdem.Close()
            Sql = "SELECT CD_ORDEM_SERVICO, CD_ORCAMENTO FROM DBO.TBL_ORCAMENTOS WHERE (CD_ORCAMENTO = " & lbl_Cod.Text & ")"
            Procedures.Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, rsOrdem, Sql)

            Sql = String.Empty
            If rsOrdem.RecordCount > 0 AndAlso IsNumeric(rsOrdem.Fields("CD_ORDEM_SERVICO").Value) Then

                frm_Principal.st_Status.Text = "Aguarde... Atualizando Status da Ordem de Serviço [" & rsOrdem.Fields("CD_ORDEM_SERVICO").Value & "] Vinculada."
                System.Windows.Forms.Application.DoEvents()

                CnBanco.Execute("UPDATE DBO.TBL_ORDEM_SERVICO SET CD_STATUS = 2 WHERE CD_ORDEM = " & rsOrdem.Fields("CD_ORDEM_SERVICO").Value)

                ' Gerar Lei da Transparencia
                Call Procedures.GravarMD5(String.Format("CD_ORDEM = {0}", rsOrdem.Fields("CD_ORDEM_SERVICO").Value), "TBL_ORDEM_SERVICO", "")
            End If
            rsOrdem.Close()
            rsOrdem = Nothing

            ' gerar nota para serviços se o ORÇAMENTO tiver itens cadastrados como serviços
            Dim Msg = "LANÇAMENTO DE VENDA GERADO COM SUCESSO!"
            ' With setting 1, the services invoice is generated inside the same transaction. If
            ' that generation fails, the transaction is cancelled and the method ends.
            If Nr_Forma_Faturamento = 1 Then

                If Not Gera_Nota_Venda_Servicos() Then
                    Call Procedures.Transacao_Cancelar(Me)
                    Loading_Fim()
                    Exit Sub
                Else
                    ' A False from Transacao_Finalizar ends the method here with no message of its
                    ' own.
                    If Not Procedures.Transacao_Finalizar(Me) Then Exit Sub

                    frm_Principal.st_Status.Text = "Aguarde... Verificando se Itens Lançamento NF Nr.: " & Cd_NotaVenda & "."
                    System.Windows.Forms.Application.DoEvents()

                    ' After the commit, a products header with no item lines is deleted outside
                    ' the transaction; this happens when the quote had only services.
                    ' Variaveis.Codigo_Pesquisado, as left after Gera_Nota_Venda_Servicos, is then
                    ' reported and replaces Cd_NotaVenda for the rest of the method. When both
                    ' invoices exist, the message lists both, for example "500 e 501".
                    If Funcoes.Busca_Count("TBL_NOTAS_FATURAMENTO_ITENS", "CD_LANCAMENTO = " & Cd_NotaVenda) <= 0 Then
                        frm_Principal.st_Status.Text = "Aguarde... Excluindo Lançamento NF Nr.: " & Cd_NotaVenda & "."
                        System.Windows.Forms.Application.DoEvents()

                        CnBanco.Execute("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = " & Cd_NotaVenda)
                        If CDbl(Variaveis.Codigo_Pesquisado) > 0 Then
                            Msg = Msg & vbNewLine & "Código de Lançamento Número: " & CStr(Variaveis.Codigo_Pesquisado)
                            Cd_NotaVenda = CStr(Variaveis.Codigo_Pesquisado)
                        End If
                    Else
                        If CDbl(Variaveis.Codigo_Pesquisado) > 0 Then
                            Msg = Msg & vbNewLine & "Códigos de Lançamento Números: " & Cd_NotaVenda & " e " & CStr(Variaveis.Codigo_Pesquisado)
                        Else
                            Msg = Msg & vbNewLine & "Código de Lançamento Número: " & Cd_NotaVenda
                        End If
                    End If
                End If

            Else
                ' For setting 0 or any value other than 1, the transaction is finalized here and
                ' only the one invoice code is reported.
                If Not Procedures.Transacao_Finalizar(Me) Then Exit Sub

                Msg = Msg & vbNewLine & "Código de Lançamento Número: " & Cd_NotaVenda
            End If

            ' GERAR LOG DE AUDITORIA
            Call Procedures.Gravar_Log_Manual(CLng(Me.lbl_Cod.Text), "TBL_ORCAMENTOS", "", "GEROU NOTA FATURAMENTO - FUNCAO: " & System.Reflection.MethodBase.GetCurrentMethod.Name, "", Me)

            'ATUALIZANDO RATEIOS
            frm_Principal.st_Status.Text = "Aguarde... Atualizando Rateios."
            System.Windows.Forms.Application.DoEvents()

            ' Stored procedures recalculate cost apportionment and then invoice totals, after the
            ' commit, on the final invoice code.
            CnBanco.Execute("EXEC SP_RATEIO_CUSTO_NOTAS_FATURAMENTO " & Cd_NotaVenda)
            CnBanco.Execute("EXEC SP_TOTAL_NOTAS_FATURAMENTO " & Cd_NotaVenda)

            ' Fast billing skips the success box, but the invoice form is still opened below.
            If Not X_Faturamento_Rapido Then MsgBox(Msg, MsgBoxStyle.Information, My.Application.Info.Title)

            ' Codigo_Pesquisado holds the quote code only while Localizar reloads this quote with
            ' its new status. It is then overwritten with the invoice code that the invoice form
            ' loads, so these assignments must stay around those calls in this order.
            Variaveis.Codigo_Pesquisado = Me.lbl_Cod.Text ' salvando número do orçamento para pesquisar
            Call Localizar() ' localizando orçamento atual com o intuito de atualizar status

            Call Funcoes.Verifica_Regra_Impostos(Me, Cd_NotaVenda, 1)

            Variaveis.Codigo_Pesquisado = CLng(Cd_NotaVenda)
            Cd_NotaVenda = String.Empty
            Codigo_Importacao = String.Empty
            ' The existing invoice form is disposed so the next reference creates a fresh
            ' instance, which loads with frm_Nome and Codigo_Pesquisado as just set. The "_RAPIDO"
            ' variant of frm_Nome marks fast billing.
            If Variaveis.Codigo_Pesquisado > 0 Then
                If Not X_Faturamento_Rapido Then
                    Variaveis.frm_Nome = "CHAMOU_CADASTRO"
                Else
                    Variaveis.frm_Nome = "CHAMOU_CADASTRO_RAPIDO"
                End If

                If Not frm_Notas_Faturamento.IsDisposed Then frm_Notas_Faturamento.Dispose()

                Call CentraMDIFilho(frm_Principal, frm_Notas_Faturamento, 0)
            End If

        Catch ex As Exception
            ' The cancel is wrapped in its own Try so that any error it raises is ignored and the
            ' original message still reaches Trata_Erros. The Catch cancels even for errors raised
            ' before the transaction began.
            Try
                Call Procedures.Transacao_Cancelar(Me)
            Catch
            End Try
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name, Nothing)
        End Try
    End Sub

#End Region
End Class
