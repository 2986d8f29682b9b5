' Builds and prints the DANFE for the note shown on the form. It first makes sure the note is
' saved, then clears and refills this user's temporary DANFE tables from the note's database
' views. It then draws the access-key barcode image and picks the caller tag and the layout file
' before handing off to the report routine. The temporary rows, the report formula and the barcode
' file are all keyed by Codigo_Usuario, lbl_Cod.Text or Sessao_ID, so those three values must stay
' the same throughout one run.
Imports System.Management
Imports ADODB
Imports prj_PDV.caixa
Imports Pririro
Imports Mivorio.Empresarial
Imports prj_PDV.nfe
Imports nMivorio_NFe.NFe
Imports nMivorio_NFe
Imports Mivorio.SATCFe.Car
Imports prj_PDV.Funcao

Partial Public Class frm_Outras_Notas
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' X_Simplificado selects the simplified portrait layout; when it is False, the company setting
    ''' X_Gera_Danfe_Paisagem_Retrato chooses between portrait and landscape. Every failure,
    ''' including the CLng conversions below on non-numeric text, falls to the Catch.
    ''' </summary>
    Private Sub Relatorio_Danfe(X_Simplificado As Boolean)
        Try
            ' A non-numeric code means the note has no stored record yet, so the routine tries
            ' Gravar(0). If the code is still not numeric afterwards, the save did not produce one
            ' and nothing is printed.
            If Not IsNumeric(lbl_Cod.Text) Then
                Gravar(0)
                If Not IsNumeric(lbl_Cod.Text) Then
                    Exit Sub
                End If
            Else
                'ANTES DE EMITIR O RELATORIO SE TEM ALGO PARA GRAVAR
                If TbPermissoes.Fields("X_ALTERAR").Value = True Then
                    ' The save prompt appears only for a user with X_ALTERAR permission while
                    ' btn_Editar is disabled. Answering No prints whatever is already stored in
                    ' the database, not what is on screen.
                    If btn_Editar.Enabled = False Then
                        If MsgBox("Salvar Registro?", MsgBoxStyle.Question _
                                      + MsgBoxStyle.YesNo, My.Application.Info.Title) = MsgBoxResult.Yes Then
                            Gravar(0)
                        End If
                    End If
                End If
            End If

            ' Each status text is followed by DoEvents so the status bar repaints between the
            ' long, blocking database calls.
            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Application.DoEvents()

            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            Application.DoEvents()

            'LIMPA TABELA TEMPORARIA
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            'LIMPA TABELA TEMPORARIA DOS PRODUTOS DO NFE
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            ' All five temporary tables are emptied for this user only, before any insert. Without
            ' this, reprinting would duplicate rows, because each table is filled by INSERT ...
            ' SELECT.
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_PARCELAS WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_DEPENDENTES WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            ConexaoBd.CnBanco.Execute("DELETE FROM DBO.TMP_NFE_DANFE_MENSAGENS_PADRAO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            frm_Principal.st_Status.Text = "Aguarde... Verificando Agrotóxicos."
            Application.DoEvents()


            ' Stays empty unless some product is flagged as agrochemical. In that case the empty
            ' string is what gets written into every product row.
            Dim X_Endereco_Entrega_Embalagem As String = ""

            ' The packaging-return address is looked up only when at least one item of this note
            ' has X_AGROTOXICO = 1.
            If Busca_Count("SRE_NFE_OUTRAS_NOTAS_DANFE_PRODUTOS", "CD_LANCAMENTO = " & lbl_Cod.Text & " AND X_AGROTOXICO = 1") > 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Buscando Endereço de Entrega Embalagens."
                Application.DoEvents()

                ' The filial code is converted with the invariant culture so the SQL gets a plain
                ' integer. Non-numeric text in ed_Filial raises an error here, which ends in the
                ' Catch.
                X_Endereco_Entrega_Embalagem = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "DS_ENDERECO_ENTREGA_EMBALAGEM", "TBL_EMPRESAS_FILIAIS_DADOS_ADICIONAIS", "CD_FILIAL = " & CLng(ed_Filial.Text).ToString(System.Globalization.CultureInfo.InvariantCulture) & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)
            End If

            ' The following header insert writes DS_MENSAGEM followed by DS_OBS into DS_OBS, with
            ' a null on either side treated as empty text. It also derives AL_FUNRURAL as a
            ' percentage of the products value, for example 15 of FUNRURAL on 1000 of products
            ' gives (15 / 1000) * 100 = 1.5, and 0 whenever VL_FUNRURAL is not positive.
            frm_Principal.st_Status.Text = "Aguarde... Gerando Danfe."
            Application.DoEvents()

            'INSERE DADOS NA TABELA TEMPORARIA PARA A IMPRESSAO DO RELATORIO
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE" &
                                  "(CD_USUARIO, " &
                                  "         CD_LANCAMENTO, CD_STATUS_NFE_RETORNO, NR_TIPO_NFE, NR_SERIE_DANFE, DS_NUMERACAO_VOLUMES, CD_OPERACAO, IM_LOGOMARCA, CD_CLIENTE, DS_CLIENTE, DS_EMAIL_EMITENTE, NR_DDD_EMITENTE, NR_DOCUMENTO, " &
                                  "           DS_EMITENTE, DS_ENDERECO_EMITENTE, NR_NUMERO_EMITENTE, DS_BAIRRO_EMITENTE, NR_TELEFONE_EMITENTE, DS_CIDADE_EMITENTE, DS_UF_EMITENTE, IM_CODIGO_BARRAS, NR_IE_EMITENTE, NR_IE_SUBSTITUTO_EMITENTE, NR_INSCMUNICIPAL_EMITENTE, NR_CPFCNPJ_EMITENTE, " &
                                  "            DS_ENDERECO_CLIENTE, DS_COMPLEMENTO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_FILIAL, NR_CEP_CLIENTE, NR_NUMERO_CLIENTE, NR_DDD_CLIENTE, NR_TELEFONE_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE, NR_CPFCNPJ_CLIENTE, NR_IE_CLIENTE, " &
                                  "DS_TRANSPORTADOR, DS_ENDERECO_TRANSPORTADOR, DS_BAIRRO_TRANSPORTADOR, NR_NUMERO_TRANSPORTADOR, DS_CIDADE_TRANSPORTADOR, DS_UF_TRANSPORTADOR, NR_CPFCNPJ_TRANSPORTADOR, NR_IE_TRANSPORTADOR, " &
                                  "            DS_OBS, NR_PROTOCOLO_NFE, DT_PROTOCOLO_NFE, CD_FRETE, NR_ANTT, NR_PLACA, DS_UF_PLACA, DS_ESPECIE, DS_MARCA, NR_QUANTIDADE, NR_PESO_BRUTO, NR_PESO_LIQUIDO, " &
                                  "NR_CHAVE_NFE, DT_EMISSAO, DT_SAIDA, HR_SAIDA, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_ROYALTIE, VL_PRODUTOS, VL_SERVICOS, VL_TOTAL, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS, Vl_ICMS_SUBST, Vl_IPI, Vl_ISS, " &
                                  "            DS_HOME_PAGE_EMITENTE, PR_COTA_CAPITAL_FUNRURAL, VL_FUNRURAL, " &
                                  "  AL_FUNRURAL, " &
                                  " NR_PLACA_REBOQUE, NR_PLACA_REBOQUE_EXTRA, NR_ANTT_REBOQUE, NR_ANTT_REBOQUE_EXTRA, DS_UF_PLACA_REBOQUE, DS_UF_PLACA_REBOQUE_EXTRA) " &
                                  "SELECT          " & Codigo_Usuario & " , CD_LANCAMENTO, CD_STATUS_NFE_RETORNO, NR_TIPO_NFE, NR_SERIE_DANFE, DS_NUMERACAO_VOLUMES, CD_OPERACAO, IM_LOGOMARCA, CD_CLIENTE, DS_CLIENTE, DS_EMAIL_EMITENTE, NR_DDD_EMITENTE, ISNULL(NR_DOCUMENTO, 0), DS_EMITENTE, DS_ENDERECO_EMITENTE, NR_NUMERO_EMITENTE, DS_BAIRRO_EMITENTE, NR_TELEFONE_EMITENTE, DS_CIDADE_EMITENTE, DS_UF_EMITENTE, IM_CODIGO_BARRAS, NR_IE_EMITENTE, NR_IE_SUBSTITUTO_EMITENTE, NR_INSCMUNICIPAL_EMITENTE, NR_CPFCNPJ_EMITENTE, DS_ENDERECO_CLIENTE, DS_COMPLEMENTO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_FILIAL, NR_CEP_CLIENTE, NR_NUMERO_CLIENTE, NR_DDD_CLIENTE, NR_TELEFONE_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE, NR_CPFCNPJ_CLIENTE, NR_IE_CLIENTE, DS_TRANSPORTADOR, DS_ENDERECO_TRANSPORTADOR, DS_BAIRRO_TRANSPORTADOR, NR_NUMERO_TRANSPORTADOR, DS_CIDADE_TRANSPORTADOR, " &
                                  "DS_UF_TRANSPORTADOR, NR_CPFCNPJ_TRANSPORTADOR, NR_IE_TRANSPORTADOR, ISNULL(DS_MENSAGEM,'') + ISNULL(DS_OBS,''), NR_PROTOCOLO_NFE, DT_PROTOCOLO_NFE, CD_FRETE, NR_ANTT, NR_PLACA, DS_UF_PLACA, DS_ESPECIE, DS_MARCA, NR_QUANTIDADE, NR_PESO_BRUTO, NR_PESO_LIQUIDO, " &
                                  "NR_CHAVE_NFE, DT_EMISSAO, DT_SAIDA, HR_SAIDA, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_ROYALTIE, VL_PRODUTOS, VL_SERVICOS, VL_TOTAL, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS, Vl_ICMS_SUBST, Vl_IPI, Vl_ISS, DS_HOME_PAGE_EMITENTE, PR_COTA_CAPITAL_FUNRURAL, VL_FUNRURAL, " &
                                  "  CASE WHEN VL_FUNRURAL > 0 THEN ((VL_FUNRURAL / VL_PRODUTOS) * 100) ELSE 0 END, NR_PLACA_REBOQUE, NR_PLACA_REBOQUE_EXTRA, NR_ANTT_REBOQUE, NR_ANTT_REBOQUE_EXTRA, DS_UF_PLACA_REBOQUE, DS_UF_PLACA_REBOQUE_EXTRA " &
                                  "FROM DBO.SRE_NFE_OUTRAS_NOTAS_DANFE WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

            ' These two lookups are chained: first the company that issued this note, then that
            ' company's NR_CODIGO_PRODUTO_NFE setting.
            Dim X_Codigo_Produto_Imprimir_DANFE As Long = 0
            Dim X_Codigo_Produto_EMpresa As Long = 0

            frm_Principal.st_Status.Text = "Aguarde... Buscando Código da Empresa."
            Application.DoEvents()

            X_Codigo_Produto_EMpresa = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "CD_EMPRESA", "SEL_NFE_OUTRAS_NOTAS_CABECALHO", "CD_NOTA = " & lbl_Cod.Text, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Tipo de Código NF-e."
            Application.DoEvents()

            ' The value fetched here is later inserted as the same constant into every product row
            ' of the temporary table.
            X_Codigo_Produto_Imprimir_DANFE = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "NR_CODIGO_PRODUTO_NFE", "TBL_EMPRESAS", "CD_EMPRESA = " & X_Codigo_Produto_EMpresa, "", "", False)

            ' The product insert cuts DS_MATERIAL to its first 120 characters and prints the item
            ' discount plus the apportioned discount as one value. It doubles single quotes in the
            ' address so the SQL literal stays intact.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Produtos - NFe."
            Application.DoEvents()

            'INSERE DADOS NA TABELA TEMPORARIA PARA A IMPRESSAO DO RELATORIO
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_PRODUTOS_SERVICOS" &
                                  "(CD_USUARIO, " &
                                  "        CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_IDENTIFICACAO, CD_MATERIAL_FORNECEDOR, " &
                                  "    NR_CODIGO_PRODUTO_NFE, CD_CME, CD_NCM,     DS_ENDERECO_ENTREGA_EMBALAGEM, " &
                                  "     DS_SITTRIBUTARIA, DS_CFOP, DS_NATUREZA, DS_MATERIAL, " &
                                  "                   DS_UNIDADE, DS_INFO_ADICIONAL_NFE, NR_QUANTIDADE, VL_UNITARIO, VL_ROYALTIE, AL_ROYALTIE, " &
                                  "VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_IPI, AL_ICMS, AL_IPI, VL_DESCONTO_ITEM) " &
                                  "SELECT                      " & Codigo_Usuario & ", CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_IDENTIFICACAO, CD_MATERIAL_FORNECEDOR, " & X_Codigo_Produto_Imprimir_DANFE & ", CD_CME, CD_NCM, '" & Replace(X_Endereco_Entrega_Embalagem, "'", "''") & "', DS_SITTRIBUTARIA, DS_CFOP, DS_NATUREZA, SUBSTRING(DS_MATERIAL, 1, 120), DS_UNIDADE, DS_INFO_ADICIONAL_NFE, NR_QUANTIDADE, VL_UNITARIO, VL_ROYALTIE, AL_ROYALTIE, " &
                                  "VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_IPI, AL_ICMS, AL_IPI, VL_DESCONTO_ITEM + VL_DESCONTO_RATEADO FROM DBO.SRE_NFE_OUTRAS_NOTAS_DANFE_PRODUTOS WHERE (CD_LANCAMENTO = " & lbl_Cod.Text & ")")

            ' Only installments marked X_DETALHAR_PARCELAS_XML_NFE = 1 are copied. The document
            ' number comes from the form: blank text becomes 0, and anything else is converted
            ' with CLng.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Parcelas - NFe."
            Application.DoEvents()

            'INSERE DADOS NA TABELA TEMPORARIA PARA A IMPRESSAO DO RELATORIO
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_PARCELAS" &
                                  "(CD_LANCAMENTO, CD_USUARIO, " &
                                  "           VL_PARCELA, NR_PARCELA, DT_VENCIMENTO, NR_PARCELAS, " &
                                  "   NR_DOCUMENTO) " &
                                  "SELECT                 " & "CD_NOTA,       " & Codigo_Usuario & ", VL_PARCELA, NR_PARCELA, DT_VENCIMENTO, NR_PARCELAS, " &
                                  If(Trim(ed_Documento.Text) = "", "0", CLng(ed_Documento.Text).ToString(System.Globalization.CultureInfo.InvariantCulture)) &
                                  " FROM DBO.SEL_NOTAS_EMITIDAS_PARCELAS WHERE (CD_NOTA =" & lbl_Cod.Text & ") AND (X_DETALHAR_PARCELAS_XML_NFE = 1)")

            ' Dependents are copied as they are, tagged with this note and this user like the
            ' other temporary tables.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Dependentes - NFe."
            Application.DoEvents()

            'INSERE DADOS NA TABELA TEMPORARIA PARA A IMPRESSAO DO RELATORIO
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_DEPENDENTES" &
                                  "(CD_LANCAMENTO, " &
                                  "    CD_USUARIO,         DS_NOME, NR_CPF, DT_NASCIMENTO, CD_ENTIDADE) " &
                                  "SELECT                    " & "CD_NOTA,       " & Codigo_Usuario & ", DS_NOME, NR_CPF, DT_NASCIMENTO, CD_ENTIDADE FROM DBO.SEL_NFE_OUTRAS_NOTAS_DEPENDENTES WHERE (CD_NOTA =" & lbl_Cod.Text & ")")

            ' Standard messages of the note go into their own table, separate from the DS_OBS text
            ' built for the header.
            frm_Principal.st_Status.Text = "Aguarde... Buscando Mensagens."
            Application.DoEvents()


            'INSERE DADOS NA TABELA TEMPORARIA PARA A IMPRESSAO DO RELATORIO
            ConexaoBd.CnBanco.Execute("INSERT INTO DBO.TMP_NFE_DANFE_MENSAGENS_PADRAO" &
                                  "(CD_USUARIO, CD_LANCAMENTO, DS_MENSAGEM) " &
                                  "SELECT                      " & Codigo_Usuario & ", CD_NOTA,       DS_MENSAGEM FROM DBO.TBL_NOTAS_EMITIDAS_MENSAGENS WHERE (CD_NOTA = " & lbl_Cod.Text & ")")

            Dim dr As New nfe

            ' Only the first three characters of the status are compared, so a status such as "100
            ' - ..." counts as 100. The barcode is drawn for status 100 or for any NF-e type other
            ' than 1. For status 101 it is drawn only when X_Permite_Impressao_Danfe_Cancelado is
            ' True; otherwise no image is generated.
            If Mid(Me.ed_Status_NFE.Text, 1, 3) = "100" Or txt_Tipo_NFe.Text <> 1 Then
                ' The image file name carries Sessao_ID, so each session writes its own barcode
                ' file.
                dr.Gera_Codigo_BarraNFE(Me.ed_NFE.Text, My.Application.Info.DirectoryPath & "\NFe\Imagens\Barras_" & Sessao_ID & ".jpeg")
            ElseIf Mid(Me.ed_Status_NFE.Text, 1, 3) = "101" Then
                If X_Permite_Impressao_Danfe_Cancelado = True Then
                    dr.Gera_Codigo_BarraNFE(Me.ed_NFE.Text, My.Application.Info.DirectoryPath & "\NFe\Imagens\Barras_" & Sessao_ID & ".jpeg")
                End If
            End If

            ' The "_Danfe" tag is set for status 2 with a 100 NF-e status, and separately for type
            ' 5 (NFC-e). Every other case gets "_Pre_Danfe".
            If Me.ed_Status.Text = 2 And Mid(Me.ed_Status_NFE.Text, 1, 3) = "100" Then
                frm_Chamou = Me.Name & "_Danfe"
                ' In the status 2 / 100 case, Arquivo_XML_FTP(False) runs unless X_Armazena_XML
                ' holds the exact text "True".
                If X_Armazena_XML <> "True" Then
                    Call Arquivo_XML_FTP(False)
                End If
            ElseIf txt_Tipo_NFe.Text = 5 Then 'DANFE NFC-e
                frm_Chamou = Me.Name & "_Danfe"
            Else
                frm_Chamou = Me.Name & "_Pre_Danfe"
            End If
            ' Runs after frm_Chamou is set and before the report formula is assigned.
            Call Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            ' The selection formula uses the same note code and user code as every insert above.
            ' The report therefore sees only the rows just written for this user.
            Ds_Formula_Relatorio = "{TMP_NFE_DANFE.CD_LANCAMENTO} = " & lbl_Cod.Text & " AND {TMP_NFE_DANFE.CD_USUARIO} = " & Codigo_Usuario

            ' Three layout files are possible: the simplified portrait layout when X_Simplificado
            ' is True, portrait when X_Gera_Danfe_Paisagem_Retrato is 0, and landscape for any
            ' other value.
            If X_Simplificado = False Then
                If X_Gera_Danfe_Paisagem_Retrato = 0 Then
                    Call Centra_Relatorio("rel_DanfeRetrato.lay", "Danfe - Documento Auxiliar de Venda.", "Documento Auxiliar de Venda", False, 0)
                Else
                    Call Centra_Relatorio("rel_DanfePaisagem.lay", "Danfe - Documento Auxiliar de Venda.", "Documento Auxiliar de Venda", False, 0)
                End If

            Else
                Call Centra_Relatorio("rel_DanfeRetratoSimplificado.lay", "Danfe - Documento Auxiliar de Venda.", "Documento Auxiliar de Venda", False, 0)
            End If

        Catch ex As Exception
            ' The error message is passed to Trata_Erros with the name of this method appended.
            ' Temporary rows inserted before the failure stay in place until the next run deletes
            ' them at the start.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub
#Region "Controles do Usuário"
#End Region

End Class
