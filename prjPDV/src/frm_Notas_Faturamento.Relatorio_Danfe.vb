' Builds the DANFE printout for the current billing entry. It copies the entry's header, products,
' services, installments and standard messages from database views into temporary tables keyed by
' the current user, makes the access-key barcode image, and then opens the print settings and the
' report layout over those rows. Relatorio_Danfe runs these steps in a fixed order: save check,
' clearing the user's old rows, filling the tables, the barcode, setting the shared frm_Chamou and
' Ds_Formula_Relatorio values, and launching the layout. Inteiro_Sql turns typed codes into SQL
' integer text or NULL for the queries that take them.
Imports nMivorio.Utilitarios
Imports Pririro.FrenteDeLoja
Imports BemaFiscal
Imports System.Runtime.InteropServices
Imports System.Math
Imports System.Reflection
Imports System.Web
Imports nfe1 = nMivorio.NFE.Wsdl400.nfe
Imports Mivorio.Empresarial.Entidades.Utilitario
Imports Mivorio.SuporteOnline.DadosCliente
Imports Mivorio.Empresarial.RepositorioUtilidades
Imports Mivorio.Empresarial.Modelo.Modelo
Imports System.Xml.Serialization
Imports nMivorio.Configuracoes
Imports Microsoft.VisualBasic.FileIO
Imports SummaryDataGrid
Imports CrystalDecisions.Shared
Imports CrystalDecisions.CrystalReports.Engine
Imports Mivorio.Empresarial.Servicos.ServicoNotaFiscal
Imports Mivorio.Empresarial.Design.ViewModels
Imports Mivorio.Empresarial.Design.Services
Imports nMivorio.Interfaces
Imports nMivorio.Servicos
Imports nMivorio.Produtos
Imports Mivorio.Empresarial.Entidades.Infraestrutura
Imports nMivorio.Negociacao
Imports nMivorio.Utils
Imports Mivorio.Empresarial.Entidades.Enumeradores
Imports nMivorio.Notas
Imports Mivorio.Empresarial.Servicos.ServicoEstoqueMovimento
Imports System.Xml.Serialization.XmlSerializer
Imports Mivorio.Empresarial.Servicos
Imports Mivorio.Empresarial.Servicos.ServicoCliente
Imports Mivorio.Empresarial.Servicos.ServicoFornecedor
Imports Mivorio.Empresarial.Enumeradores

Partial Class frm_Notas_Faturamento
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the temporary DANFE tables for the entry in lbl_Cod and, unless X_Simplificado is
    ''' True, opens the portrait or landscape layout. With X_Simplificado True the tables, barcode,
    ''' frm_Chamou, formula and optional archive step still run; only the layout call is skipped.
    ''' </summary>
    Private Sub Relatorio_Danfe(ByVal X_Simplificado As Boolean)

        Try

            ' A non-numeric code means the entry has no stored key yet, so Gravar(0) is called to
            ' save it. If the code is still not numeric, the method stops, because every query
            ' below concatenates lbl_Cod.Text directly.
            If Not IsNumeric(lbl_Cod.Text) Then

                Gravar(0)

                If Not IsNumeric(lbl_Cod.Text) Then Exit Sub

            Else

                ' Only users with the alter permission, and only while the Edit button is
                ' disabled, are asked whether to save. Answering No prints what is already stored
                ' in the database, because every query below reads the database views, not the
                ' form fields.
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then

                    If btn_Editar.Enabled = False Then

                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then Gravar(0)

                    End If

                End If

            End If

            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            ' DoEvents lets the status bar repaint before the blocking database calls that follow;
            ' the same pattern is repeated before each step.
            System.Windows.Forms.Application.DoEvents()

            Cursor.Current = Cursors.WaitCursor

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            System.Windows.Forms.Application.DoEvents()

            ' The temporary tables are shared, and every row carries CD_USUARIO. Each of these
            ' deletes removes only this user's rows, so printing again does not stack duplicate
            ' rows, and other users' pending prints stay untouched.
            Call ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            Call ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            Call ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_PARCELAS WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            Call ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_DEPENDENTES WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            Call ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_MENSAGENS_PADRAO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            frm_Principal.st_Status.Text = "Aguarde... Verificando Agrotóxicos."
            System.Windows.Forms.Application.DoEvents()

            Dim Ds_Endereco_Entrega_Embalagem = ""

            ' The packaging return address is looked up only if at least one product line of the
            ' entry is flagged X_AGROTOXICO = 1. Otherwise the empty string is written on every
            ' product row below.
            If Busca_Count("SRE_NFE_FATURAMENTO_DANFE_PRODUTOS", "CD_LANCAMENTO = " & lbl_Cod.Text & " AND X_AGROTOXICO = 1") > 0 Then

                frm_Principal.st_Status.Text = "Aguarde... Buscando Endereço de Entrega Embalagens."
                System.Windows.Forms.Application.DoEvents()
                ' The address is read per branch and company. A non-numeric branch in ed_Filial
                ' becomes NULL through Inteiro_Sql, and the comparison then matches no row.
                Ds_Endereco_Entrega_Embalagem = Busca_Campo_Tabela(MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_ENDERECO_ENTREGA_EMBALAGEM", "TBL_EMPRESAS_FILIAIS_DADOS_ADICIONAIS", "CD_FILIAL = " & Inteiro_Sql(ed_Filial.Text) & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)

            End If

            frm_Principal.st_Status.Text = "Aguarde... Gerando Danfe."
            System.Windows.Forms.Application.DoEvents()

            ' The header row is copied with CD_OPERACAO fixed at 1 and a null document number
            ' stored as 0. DS_OBS is DS_MENSAGEM followed by DS_OBS, each null treated as empty:
            ' for example, 'Msg ' and NULL give 'Msg '.
            Call ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE(CD_USUARIO, " & _
                                         "         CD_LANCAMENTO, CD_STATUS_NFE_RETORNO, NR_TIPO_NFE, NR_SERIE_DANFE, DS_NUMERACAO_VOLUMES, CD_OPERACAO, NR_ORDEM_COMPRA, IM_LOGOMARCA, CD_CLIENTE, DS_CLIENTE, DS_EMAIL_EMITENTE, NR_DDD_EMITENTE, NR_DOCUMENTO, " & _
                                         "           DS_EMITENTE, DS_ENDERECO_EMITENTE, DS_BAIRRO_EMITENTE, NR_NUMERO_EMITENTE, NR_TELEFONE_EMITENTE, DS_CIDADE_EMITENTE, DS_UF_EMITENTE, IM_CODIGO_BARRAS, NR_IE_EMITENTE, NR_IE_SUBSTITUTO_EMITENTE, NR_INSCMUNICIPAL_EMITENTE, NR_CPFCNPJ_EMITENTE, " & _
                                         "           DS_ENDERECO_CLIENTE, DS_COMPLEMENTO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_FILIAL, NR_CEP_CLIENTE, NR_NUMERO_CLIENTE, NR_DDD_CLIENTE, NR_TELEFONE_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE, NR_CPFCNPJ_CLIENTE, NR_IE_CLIENTE, " & _
                                         "           CD_FRETE, NR_ANTT, NR_PLACA, DS_UF_PLACA, DS_TRANSPORTADOR, DS_ENDERECO_TRANSPORTADOR, DS_BAIRRO_TRANSPORTADOR, NR_NUMERO_TRANSPORTADOR, DS_CIDADE_TRANSPORTADOR, DS_UF_TRANSPORTADOR, NR_CPFCNPJ_TRANSPORTADOR, NR_IE_TRANSPORTADOR, DS_OBS, " & _
                                         "           NR_PROTOCOLO_NFE, DT_PROTOCOLO_NFE, DS_ESPECIE, DS_MARCA, NR_QUANTIDADE, NR_PESO_BRUTO, NR_PESO_LIQUIDO, NR_CHAVE_NFE, DT_EMISSAO, DT_SAIDA, HR_SAIDA, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_PRODUTOS, VL_SERVICOS, VL_TOTAL, " & _
                                         "           VL_BASE_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS, Vl_ICMS_SUBST, Vl_IPI, VL_BASE_ISS, Vl_ISS, NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, DS_HOME_PAGE_EMITENTE, NR_PLACA_REBOQUE, NR_PLACA_REBOQUE_EXTRA, NR_ANTT_REBOQUE, NR_ANTT_REBOQUE_EXTRA, " & _
                                         "           DS_UF_PLACA_REBOQUE, DS_UF_PLACA_REBOQUE_EXTRA, VL_BASE_IMPOSTO_SELETIVO, VL_IMPOSTO_SELETIVO, VL_BASE_IBS_MUNICIPAL, VL_DIFERIMENTO_IBS_MUNICIPAL, VL_IBS_MUNICIPAL, VL_BASE_IBS_ESTADUAL, VL_DIFERIMENTO_IBS_ESTADUAL, VL_IBS_ESTADUAL, " & _
                                         "           VL_BASE_CBS, VL_DIFERIMENTO_CBS, VL_CBS) " & _
                                         "SELECT 			       " & Codigo_Usuario & " , CD_LANCAMENTO, CD_STATUS_NFE_RETORNO, NR_TIPO_NFE, NR_SERIE_DANFE, DS_NUMERACAO_VOLUMES, 1, " & _
                                         "           NR_ORDEM_COMPRA, IM_LOGOMARCA, CD_CLIENTE, DS_CLIENTE, DS_EMAIL_EMITENTE, NR_DDD_EMITENTE, ISNULL(NR_DOCUMENTO, 0), DS_EMITENTE, DS_ENDERECO_EMITENTE, DS_BAIRRO_EMITENTE, NR_NUMERO_EMITENTE, NR_TELEFONE_EMITENTE, DS_CIDADE_EMITENTE, DS_UF_EMITENTE, IM_CODIGO_BARRAS, NR_IE_EMITENTE, " & _
                                         "		     NR_IE_SUBSTITUTO_EMITENTE, NR_INSCMUNICIPAL_EMITENTE, NR_CPFCNPJ_EMITENTE, DS_ENDERECO_CLIENTE, DS_COMPLEMENTO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_FILIAL, NR_CEP_CLIENTE, NR_NUMERO_CLIENTE, NR_DDD_CLIENTE, NR_TELEFONE_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE, NR_CPFCNPJ_CLIENTE, NR_IE_CLIENTE, CD_FRETE, " & _
                                         "		     NR_ANTT, NR_PLACA, DS_UF_PLACA, DS_TRANSPORTADOR, DS_ENDERECO_TRANSPORTADOR, DS_BAIRRO_TRANSPORTADOR, NR_NUMERO_TRANSPORTADOR, DS_CIDADE_TRANSPORTADOR, DS_UF_TRANSPORTADOR, " & _
                                         "		     NR_CPFCNPJ_TRANSPORTADOR, NR_IE_TRANSPORTADOR, ISNULL(DS_MENSAGEM,'') + ISNULL(DS_OBS,''), NR_PROTOCOLO_NFE, DT_PROTOCOLO_NFE, DS_ESPECIE, DS_MARCA, NR_QUANTIDADE, NR_PESO_BRUTO, NR_PESO_LIQUIDO, NR_CHAVE_NFE, DT_EMISSAO, DT_SAIDA, HR_SAIDA, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_PRODUTOS, VL_SERVICOS, VL_TOTAL, " & _
                                         "             VL_BASE_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS, Vl_ICMS_SUBST, Vl_IPI, VL_BASE_ISS, Vl_ISS, NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, DS_HOME_PAGE_EMITENTE, NR_PLACA_REBOQUE, NR_PLACA_REBOQUE_EXTRA, NR_ANTT_REBOQUE, NR_ANTT_REBOQUE_EXTRA, " & _
                                         "             DS_UF_PLACA_REBOQUE, DS_UF_PLACA_REBOQUE_EXTRA, VL_BASE_IMPOSTO_SELETIVO, VL_IMPOSTO_SELETIVO, VL_BASE_IBS_MUNICIPAL, VL_DIFERIMENTO_IBS_MUNICIPAL, VL_IBS_MUNICIPAL, VL_BASE_IBS_ESTADUAL, VL_DIFERIMENTO_IBS_ESTADUAL, VL_IBS_ESTADUAL, " & _
                                         "             VL_BASE_CBS, VL_DIFERIMENTO_CBS, VL_CBS " & _
                                         "FROM DBO.SRE_NFE_FATURAMENTO_DANFE WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

            Dim X_Tipo As Long = 0
            Dim X_Empresa As Long = 0

            frm_Principal.st_Status.Text = "Aguarde... Buscando Código da Empresa."
            System.Windows.Forms.Application.DoEvents()
            ' The company code is read from the header view first, because the TBL_EMPRESAS lookup
            ' on the next step filters by it.
            X_Empresa = Busca_Campo_Tabela(MethodInfo.GetCurrentMethod.Name, Name, "CD_EMPRESA", "SEL_NFE_FATURAMENTO_CABECALHO", "CD_LANCAMENTO = " & lbl_Cod.Text, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Tipo de Código NF-e."
            System.Windows.Forms.Application.DoEvents()
            ' The company's NR_CODIGO_PRODUTO_NFE setting is written as the same constant into
            ' every product row below.
            X_Tipo = Busca_Campo_Tabela(MethodInfo.GetCurrentMethod.Name, Name, "NR_CODIGO_PRODUTO_NFE", "TBL_EMPRESAS", "CD_EMPRESA = " & X_Empresa, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Produtos - NFe."
            System.Windows.Forms.Application.DoEvents()
            ' The description is cut to its first 120 characters, and single quotes in the address
            ' are doubled so the literal stays valid: D'Ajuda becomes D''Ajuda. The item discount
            ' stored is the item's own discount plus its apportioned share, e.g. 5.00 + 1.25 =
            ' 6.25.
            Call ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS(CD_USUARIO, " & _
                                           "         CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_IDENTIFICACAO, CD_MATERIAL_FORNECEDOR, " & _
                                           "         NR_CODIGO_PRODUTO_NFE, CD_CME, CD_NCM, " & _
                                           "         DS_ENDERECO_ENTREGA_EMBALAGEM, " & _
                                           "         DS_SITTRIBUTARIA, DS_CFOP, DS_NATUREZA, DS_MATERIAL, " & _
                                           "         DS_UNIDADE, DS_INFO_ADICIONAL_NFE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS_SUBST, VL_IPI, AL_ICMS, AL_IPI, NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, " & _
                                           "         NR_TIPO_OPERACAO, DS_CHASSI, NR_COR, DS_COR, NR_POTENCIA, NR_CILINDRADAS, NR_PESO_LIQUIDO, NR_PESO_BRUTO, NR_SERIE, NR_TIPO_COMBUSTIVEL, NR_MOTOR, NR_CAPACIDADE_TRACAO, NR_DISTANCIA_EIXOS, NR_ANO_MODELO, " & _
                                           "         NR_ANO_FABRICACAO, NR_TIPO_PINTURA, NR_TIPO_VEICULO, NR_ESPECIE_VEICULO, NR_CONDICAO_CHASSI, NR_CONDICAO_VEICULO, NR_CODIGO_MARCA, NR_CODIGO_COR, NR_CAPACIDADE_LOTACAO, DS_RESTRICAO, X_VEICULOS_NOVOS_NFE, VL_DESCONTO_ITEM) " & _
                                           "SELECT 				                     " & Codigo_Usuario & " , CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_IDENTIFICACAO, CD_MATERIAL_FORNECEDOR, " & X_Tipo & ", CD_CME, CD_NCM, '" & Replace(Ds_Endereco_Entrega_Embalagem, "'", "''") & "', " & _
                                           "		DS_SITTRIBUTARIA, DS_CFOP, DS_NATUREZA, SUBSTRING(DS_MATERIAL, 1, 120), DS_UNIDADE, DS_INFO_ADICIONAL_NFE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS_SUBST, VL_IPI, AL_ICMS, AL_IPI, NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, " & _
                                           "		NR_TIPO_OPERACAO, DS_CHASSI, NR_COR, DS_COR, NR_POTENCIA, NR_CILINDRADAS, NR_PESO_LIQUIDO, NR_PESO_BRUTO, NR_SERIE, NR_TIPO_COMBUSTIVEL, NR_MOTOR, NR_CAPACIDADE_TRACAO, NR_DISTANCIA_EIXOS, NR_ANO_MODELO, " & _
                                           "		NR_ANO_FABRICACAO, NR_TIPO_PINTURA, NR_TIPO_VEICULO, NR_ESPECIE_VEICULO, NR_CONDICAO_CHASSI, NR_CONDICAO_VEICULO, NR_CODIGO_MARCA, NR_CODIGO_COR, NR_CAPACIDADE_LOTACAO, DS_RESTRICAO, X_VEICULOS_NOVOS_NFE, VL_DESCONTO_ITEM + VL_DESCONTO_RATEADO " & _
                                           "FROM DBO.SRE_NFE_FATURAMENTO_DANFE_PRODUTOS WHERE (CD_LANCAMENTO =" & lbl_Cod.Text & ")")

            frm_Principal.st_Status.Text = "Aguarde... Buscando Serviços - NFe."
            System.Windows.Forms.Application.DoEvents()
            ' Services go into the same table as products. CD_SERVICO fills CD_MATERIAL, and the
            ' packaging address is always empty. Tax and vehicle columns are left out, while the
            ' 120-character cut and the discount sum match the product insert.
            Call ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS(CD_USUARIO, " & _
                                           "         CD_LANCAMENTO, CD_MATERIAL, CD_CME, CD_NCM, DS_SITTRIBUTARIA, DS_CFOP, DS_NATUREZA, DS_MATERIAL, " & _
                                           "                  DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, DS_ENDERECO_ENTREGA_EMBALAGEM, DS_INFO_ADICIONAL_NFE, VL_DESCONTO_ITEM) " & _
                                           "SELECT 				                     " & Codigo_Usuario & " , CD_LANCAMENTO, CD_SERVICO,  CD_CME, CD_NCM, DS_SITTRIBUTARIA, DS_CFOP, DS_NATUREZA, SUBSTRING(DS_SERVICO, 1, 120), DS_UNIDADE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, '', " & _
                                           "         DS_INFO_ADICIONAL_NFE, VL_DESCONTO_ITEM + VL_DESCONTO_RATEADO " & _
                                           "FROM DBO.SRE_NFE_FATURAMENTO_DANFE_SERVICOS WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

            frm_Principal.st_Status.Text = "Aguarde... Buscando Parcelas - NFe."
            System.Windows.Forms.Application.DoEvents()
            ' Only installments flagged X_DETALHAR_PARCELAS_XML_NFE = 1 are copied. NR_DOCUMENTO
            ' comes from the on-screen ed_Documento: blank gives 0, ' 123 ' gives 123, and '12A'
            ' gives NULL through Inteiro_Sql.
            Call ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_PARCELAS(CD_LANCAMENTO, " & _
                                           "    CD_USUARIO, " & _
                                           "        VL_PARCELA, NR_PARCELA, DT_VENCIMENTO, NR_PARCELAS, " & _
                                           "    NR_DOCUMENTO) " & _
                                           "SELECT " & _
                                           "                CD_LANCAMENTO, " & Codigo_Usuario & ", VL_PARCELA, NR_PARCELA, DT_VENCIMENTO, NR_PARCELAS, " & _
                                                               IIf(Trim(ed_Documento.Text) = "", "0", Inteiro_Sql(ed_Documento.Text)) & _
                                           " FROM DBO.SEL_NOTAS_FATURAMENTO_PARCELAS WHERE (CD_LANCAMENTO =" & lbl_Cod.Text & ") AND (X_DETALHAR_PARCELAS_XML_NFE = 1)")

            frm_Principal.st_Status.Text = "Aguarde... Buscando Mensagens."
            System.Windows.Forms.Application.DoEvents()
            ' The standard messages attached to the entry are copied unchanged, one row per
            ' message.
            Call ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_MENSAGENS_PADRAO(CD_USUARIO, " & _
                                           "        CD_LANCAMENTO, DS_MENSAGEM) " & _
                                           "SELECT 				                    " & Codigo_Usuario & ", CD_LANCAMENTO, DS_MENSAGEM FROM DBO.TBL_NOTAS_FATURAMENTO_MENSAGENS WHERE (CD_LANCAMENTO =" & lbl_Cod.Text & ")")

            Dim objNfe As New nfe

            ' The first three characters of the status text hold the return code: '100 -
            ' Autorizado' gives '100'. A barcode image is made for code 100, or for any NF-e type
            ' other than 1 whatever the status. The file name carries Sessao_ID, so separate
            ' sessions write separate images.
            If Mid(ed_Status_NFE.Text, 1, 3) = "100" Or txt_Tipo_NFe.Text <> 1 Then

                objNfe.Gera_Codigo_BarraNFE(ed_NFE.Text, My.Application.Info.DirectoryPath & "\NFe\Imagens\Barras_" & Sessao_ID & ".jpeg")

            ElseIf Mid(ed_Status_NFE.Text, 1, 3) = "101" Then

                ' For a cancelled note (code 101), the image is made only when
                ' X_Permite_Impressao_Danfe_Cancelado is set. Any other code with type 1 produces
                ' no new image.
                If X_Permite_Impressao_Danfe_Cancelado = True Then objNfe.Gera_Codigo_BarraNFE(ed_NFE.Text, My.Application.Info.DirectoryPath & "\NFe\Imagens\Barras_" & Sessao_ID & ".jpeg")

            End If

            ' The branches are checked in order. Status 2 with code 100 is tagged _Danfe and also
            ' calls Arquivo_XML_FTP(False) unless X_Armazena_XML is exactly the string "True".
            ' Otherwise type 5 is tagged _Danfe, and every remaining case is tagged _Pre_Danfe.
            If ed_Status.Text = 2 And Mid(ed_Status_NFE.Text, 1, 3) = "100" Then
                frm_Chamou = Me.Name & "_Danfe"
                If X_Armazena_XML <> "True" Then

                    Arquivo_XML_FTP(False)

                End If
            ElseIf txt_Tipo_NFe.Text = 5 Then

                frm_Chamou = Me.Name & "_Danfe"

            Else

                frm_Chamou = Me.Name & "_Pre_Danfe"

            End If

            ' frm_Chamou has been set in every branch above before this settings form is shown.
            ' Ds_Formula_Relatorio is only assigned after it.
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)

            ' The selection formula uses the same two keys written into the temporary tables, so
            ' the report shows only this entry's rows for this user. For entry 57 and user 3 it
            ' reads {TMP_NFE_DANFE.CD_LANCAMENTO} = 57 AND {TMP_NFE_DANFE.CD_USUARIO} = 3.
            Ds_Formula_Relatorio = "{TMP_NFE_DANFE.CD_LANCAMENTO} = " & lbl_Cod.Text & " AND {TMP_NFE_DANFE.CD_USUARIO} = " & Codigo_Usuario

            If X_Envio_Email_Automatico = True Then

                ' The client's e-mail is read by the code in txt_Cliente and trimmed. A
                ' non-numeric code becomes NULL and matches no entity row.
                Dim email_cliente = Trim(Busca_Campo_Tabela(MethodInfo.GetCurrentMethod.Name, Me.Name, "DS_EMAIL", "TBL_ENTIDADES", "CD_ENTIDADE = " & Inteiro_Sql(txt_Cliente.Text), "", "", False))

                If email_cliente <> "" Then

                    frm_Principal.st_Status.Text = "Aguarde... Enviado E-mail para o Cliente com os dados da NF-e."
                    System.Windows.Forms.Application.DoEvents()

                End If
            End If

            If X_Simplificado = False Then

                ' A setting of 0 selects the portrait layout; any other value selects landscape.
                If X_Gera_Danfe_Paisagem_Retrato = 0 Then

                    Centra_Relatorio("rel_DanfeRetrato.lay", "Danfe - Documento Auxiliar de Venda.", "Documento Auxiliar de Venda", True, 0)

                Else

                    Centra_Relatorio("rel_DanfePaisagem.lay", "Danfe - Documento Auxiliar de Venda.", "Documento Auxiliar de Venda", True, 0)

                End If

            End If

            ' The archive step takes the entry code and runs after the layout step, whether or not
            ' a layout was opened.
            If X_Gera_PDF_DANFE_Tabela_Auxiliar = True Then ArmazenaDANFE_TabelaAuxiliar(lbl_Cod.Text, "")

            Cursor.Current = Cursors.Default

            ' The print is over: the next search of this start names its own caller.
            frm_Chamou = ""

        Catch ex As Exception

            ' Any failure stops the remaining steps and is reported with the method name.
            ' Temporary rows already inserted stay in place until this user's next run deletes
            ' them.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodInfo.GetCurrentMethod.Name, Me.Name, Nothing)

        End Try

    End Sub

    ''' <summary>
    ''' Turns typed text into an SQL integer literal for concatenated queries. Surrounding spaces
    ''' are trimmed, and a value that does not parse as a Long yields the literal NULL, so the query
    ''' stays valid but matches nothing by equality.
    ''' </summary>
    Private Shared Function Inteiro_Sql(ByVal Texto As String) As String
        Dim Valor As Long
        ' The number is written with the invariant culture, so the literal never picks up local
        ' grouping separators. Examples: ' 42 ' gives 42, '-5' gives -5, and '1.000', '4a' or an
        ' empty string give NULL.
        If Long.TryParse(Trim(Texto), Valor) Then Return Valor.ToString(System.Globalization.CultureInfo.InvariantCulture)
        Return "NULL"
    End Function

End Class
