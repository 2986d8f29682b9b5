' Prepares a SAT CF-e receipt for printing by copying one launch's header, item and installment
' rows into temporary tables keyed by the current user, then opening the matching report layout.
' The module also holds key-press filters for grid cells, links each loaded payment method to its
' linked payment, and cancels a POS launch. Relatorio_DANFE_SATCFe must fill the temporary tables
' before Centra_Relatorio runs, because the report formula it sets reads only those rows. The
' methods share module-level state such as Codigo_Usuario, frm_Chamou, Ds_Formula_Relatorio and
' Variaveis.Lista_Forma_Pagamento, and report failures through Trata_Erros instead of rethrowing.
Imports prj_PDV.Funcoes
Imports Mivorio.Empresarial.DBO

Partial Module Procedures

    ''' <summary>
    ''' Opcoes.Nr_Status_NFe decides sale versus cancellation by its first five characters ("06000"
    ''' or "07000"). Opcoes.Nr_Tipo_NFE = "C" picks the normal layout, and any other value picks the
    ''' ecological one. Any exception in the steps below is passed to Trata_Erros together with this
    ''' method's name.
    ''' </summary>
    Public Sub Relatorio_DANFE_SATCFe(Formulario As Form, Cod_Lancamento As Long, Opcoes As Opcoes_Danfe)
        Try
            frm_Principal.st_Status.Text = "Aguarde... Configurando Relatório."
            Formulario.Cursor = Cursors.WaitCursor

            '--------------------------------------------------------------------------------------------------------------
            'INICIALIZO VARIÁVEIS
            '--------------------------------------------------------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Limpando Tabelas Temporárias."
            ' Only the current user's rows are removed, so other users' staged receipts stay in
            ' place, and each run starts without stale rows for the report to read. DEPENDENTES
            ' and MENSAGENS_PADRAO are cleared here but not refilled by this method.
            RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TMP_SAT_DANFE WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TMP_SAT_DANFE_PRODUTOS_SERVICOS WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TMP_SAT_DANFE_PARCELAS WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TMP_SAT_DANFE_DEPENDENTES WHERE (CD_USUARIO = " & Codigo_Usuario & ")")
            RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TMP_SAT_DANFE_MENSAGENS_PADRAO WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
            '08/07/2020 - CARREGO ENDEREÇO DE ENTREGA DAS EMBALAGENS
            '------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------
            frm_Principal.st_Status.Text = "Aguarde... Verificando Agrotóxicos."
            Dim EnderecoEntregaEmbalagem As String = ""
            ' The packaging address is read only when at least one product row of this launch has
            ' X_AGROTOXICO = 1. Otherwise it stays "", and the item insert below writes an empty
            ' string into DS_ENDERECO_ENTREGA_EMBALAGEM.
            If Busca_Count("SRE_SAT_DANFE_PRODUTOS", "CD_PDV = " & Cod_Lancamento & " AND X_AGROTOXICO = 1") > 0 Then
                frm_Principal.st_Status.Text = "Aguarde... Buscando Endereço de Entrega Embalagens."
                EnderecoEntregaEmbalagem = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "DS_ENDERECO_ENTREGA_EMBALAGEM", "TBL_EMPRESAS_FILIAIS_DADOS_ADICIONAIS", "CD_FILIAL = " & Codigo_Filial & " AND CD_EMPRESA = " & Codigo_Empresa, "", "", False)
            End If
            frm_Principal.st_Status.Text = "Aguarde... Gerando Danfe."
            ' Takes the document typed at the start of the sale, falling back to the one typed at
            ' the end when the first is null or empty. IIf returns Object, which is why CStr is
            ' applied later.
            Dim CPF_Informado = IIf(String.IsNullOrEmpty(Informou_Nr_CNPJ_Inicio_Venda_Cupom), _
                                    Informou_Nr_CNPJ_Termina_Venda_Cupom, _
                                    Informou_Nr_CNPJ_Inicio_Venda_Cupom)

            ' Copies the header of this launch into the temporary table with a fixed CD_OPERACAO
            ' of 1. A null NR_DOCUMENTO becomes 0, and DS_OBS receives DS_MENSAGEM followed by
            ' DS_OBS, with nulls treated as ''. String.Format fills {0} with the typed document,
            ' its quotes doubled, or "000.000.000-00" if none was typed. Example: a stored
            ' customer document of '' plus a typed document X gives X in the temporary row. A
            ' stored non-empty document is kept. Cod_Lancamento is appended after Format, so the
            ' WHERE clause closes outside the formatted string.
            RepositorioBaseEmpresarial _
                .ObterInstancia _
                .Query("INSERT INTO DBO.TMP_SAT_DANFE(" &
                       "CD_USUARIO, " &
                       "         CD_LANCAMENTO, NR_TIPO_NFE, NR_SERIE_DANFE, DS_NUMERACAO_VOLUMES, CD_OPERACAO, NR_ORDEM_COMPRA, IM_LOGOMARCA, CD_CLIENTE, DS_CLIENTE, DS_EMAIL_EMITENTE, NR_DDD_EMITENTE, NR_DOCUMENTO," &
                       "           DS_EMITENTE, DS_ENDERECO_EMITENTE, DS_BAIRRO_EMITENTE, NR_NUMERO_EMITENTE, NR_TELEFONE_EMITENTE, DS_CIDADE_EMITENTE, DS_UF_EMITENTE, NR_IE_EMITENTE, NR_IE_SUBSTITUTO_EMITENTE, NR_INSCMUNICIPAL_EMITENTE, NR_CPFCNPJ_EMITENTE, " &
                       "           DS_ENDERECO_CLIENTE, DS_COMPLEMENTO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_FILIAL, NR_CEP_CLIENTE, NR_NUMERO_CLIENTE, NR_DDD_CLIENTE, NR_TELEFONE_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE, NR_CPFCNPJ_CLIENTE, NR_IE_CLIENTE, " &
                       "           CD_FRETE, NR_ANTT, NR_PLACA, DS_UF_PLACA, " &
                       "           DS_TRANSPORTADOR, DS_ENDERECO_TRANSPORTADOR, DS_BAIRRO_TRANSPORTADOR, NR_NUMERO_TRANSPORTADOR, DS_CIDADE_TRANSPORTADOR, DS_UF_TRANSPORTADOR, NR_CPFCNPJ_TRANSPORTADOR, NR_IE_TRANSPORTADOR, " &
                       "           DS_OBS," &
                       "           NR_PROTOCOLO_NFE, DT_PROTOCOLO_NFE, DS_ESPECIE, DS_MARCA, NR_QUANTIDADE, NR_PESO_BRUTO, NR_PESO_LIQUIDO, NR_CHAVE_NFE, DT_EMISSAO, DT_SAIDA, HR_SAIDA, " &
                       "           VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_PRODUTOS, VL_SERVICOS, VL_TOTAL, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS, Vl_ICMS_SUBST, Vl_IPI, VL_BASE_ISS, Vl_ISS, " &
                       "           NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, DS_HOME_PAGE_EMITENTE, DS_FANTASIA_EMITENTE, DS_LETRA_EMITENTE, DS_CARTEIRA, " &
                       "           VL_TROCO, VL_TOTAL_TRIBUTOS_NF_FEDERAL, VL_TOTAL_TRIBUTOS_NF_ESTADUAL, VL_TOTAL_TRIBUTOS_NF_MUNICIPAL" &
                       ") " &
                       "SELECT                 " & Codigo_Usuario & _
                        String.Format(" , CD_PDV, " & "       NR_TIPO_NFE, NR_SERIE_DANFE, DS_NUMERACAO_VOLUMES, 1,           NR_ORDEM_COMPRA, IM_LOGOMARCA, CD_CLIENTE, DS_CLIENTE, DS_EMAIL_EMITENTE, NR_DDD_EMITENTE, ISNULL(NR_DOCUMENTO, 0), DS_EMITENTE, DS_ENDERECO_EMITENTE, DS_BAIRRO_EMITENTE, NR_NUMERO_EMITENTE, " &
                        "NR_TELEFONE_EMITENTE, DS_CIDADE_EMITENTE, DS_UF_EMITENTE, NR_IE_EMITENTE, NR_IE_SUBSTITUTO_EMITENTE, NR_INSCMUNICIPAL_EMITENTE, NR_CPFCNPJ_EMITENTE, DS_ENDERECO_CLIENTE, DS_COMPLEMENTO_CLIENTE, DS_BAIRRO_CLIENTE, NR_CEP_FILIAL, NR_CEP_CLIENTE, " &
                        "NR_NUMERO_CLIENTE, NR_DDD_CLIENTE, NR_TELEFONE_CLIENTE, DS_CIDADE_CLIENTE, DS_UF_CLIENTE, iif(NR_CPFCNPJ_CLIENTE = '000.000.000-00' OR NR_CPFCNPJ_CLIENTE = '', '{0}' , NR_CPFCNPJ_CLIENTE) As NR_CPFCNPJ_CLIENTE, NR_IE_CLIENTE, CD_FRETE, NR_ANTT, NR_PLACA, DS_UF_PLACA, DS_TRANSPORTADOR, DS_ENDERECO_TRANSPORTADOR, " &
                        "DS_BAIRRO_TRANSPORTADOR, NR_NUMERO_TRANSPORTADOR, DS_CIDADE_TRANSPORTADOR, DS_UF_TRANSPORTADOR, NR_CPFCNPJ_TRANSPORTADOR, NR_IE_TRANSPORTADOR, ISNULL(DS_MENSAGEM,'') + ISNULL(DS_OBS,''), NR_PROTOCOLO_NFE, DT_PROTOCOLO_NFE, DS_ESPECIE, " &
                        "DS_MARCA, NR_QUANTIDADE, NR_PESO_BRUTO, NR_PESO_LIQUIDO, NR_CHAVE_NFE, DT_EMISSAO, DT_SAIDA, HR_SAIDA, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_PRODUTOS, VL_SERVICOS, VL_TOTAL, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS, " &
                        "Vl_ICMS_SUBST, Vl_IPI, VL_BASE_ISS, Vl_ISS, " &
                        "NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, DS_HOME_PAGE_EMITENTE, DS_FANTASIA_EMITENTE, DS_LETRA_EMITENTE, DS_CARTEIRA, " &
                        "VL_TROCO, VL_TOTAL_TRIBUTOS_NF_FEDERAL, VL_TOTAL_TRIBUTOS_NF_ESTADUAL, VL_TOTAL_TRIBUTOS_NF_MUNICIPAL " &
                        "FROM DBO.SRE_SAT_DANFE WHERE (CD_PDV = ", IIf(String.IsNullOrEmpty(CPF_Informado), "000.000.000-00", Replace(CStr(CPF_Informado), "'", "''"))) & Cod_Lancamento & ")"
                       )

            ' Company-level setting, written as the same constant into NR_CODIGO_PRODUTO_NFE of
            ' every item row below.
            Dim CodigoProduto As Long = 0
            frm_Principal.st_Status.Text = "Aguarde... Buscando Tipo de Código NF-e."
            CodigoProduto = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod.Name, "", "NR_CODIGO_PRODUTO_NFE", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False)

            frm_Principal.st_Status.Text = "Aguarde... Buscando Produtos - NFe."
            ' Item rows are copied with DS_MATERIAL cut to its first 120 characters.
            ' VL_DESCONTO_ITEM becomes the item discount plus the apportioned discount; for
            ' example, 1.50 and 0.30 give 1.80. The packaging address goes in as a quoted literal
            ' with its apostrophes doubled.
            RepositorioBaseEmpresarial _
                .ObterInstancia _
                .Query("INSERT INTO DBO.TMP_SAT_DANFE_PRODUTOS_SERVICOS(" &
                       "CD_USUARIO, " &
                       "         CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_IDENTIFICACAO, CD_MATERIAL_FORNECEDOR, " &
                       "             NR_CODIGO_PRODUTO_NFE, CD_CME, CD_NCM, " &
                       "     DS_ENDERECO_ENTREGA_EMBALAGEM, " &
                       "     DS_SITTRIBUTARIA, DS_CFOP, DS_NATUREZA, DS_MATERIAL, " &
                       "                   DS_UNIDADE, DS_INFO_ADICIONAL_NFE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS_SUBST, VL_IPI, AL_ICMS, AL_IPI, NR_ALIQUOTA_TRIBUTOS_NF, " &
                       "   VL_TRIBUTOS_NF, NR_TIPO_OPERACAO, DS_CHASSI, NR_COR, DS_COR, NR_POTENCIA, NR_CILINDRADAS, NR_PESO_LIQUIDO, NR_PESO_BRUTO, NR_SERIE, NR_TIPO_COMBUSTIVEL, NR_MOTOR, NR_CAPACIDADE_TRACAO, NR_DISTANCIA_EIXOS, " &
                       "   NR_ANO_MODELO, NR_ANO_FABRICACAO, NR_TIPO_PINTURA, NR_TIPO_VEICULO, NR_ESPECIE_VEICULO, NR_CONDICAO_CHASSI, NR_CONDICAO_VEICULO, NR_CODIGO_MARCA, " &
                       "   NR_CODIGO_COR, NR_CAPACIDADE_LOTACAO, DS_RESTRICAO, X_VEICULOS_NOVOS_NFE, VL_DESCONTO_ITEM) " &
                       "SELECT " &
                       "        " & Codigo_Usuario & " , CD_PDV,        CD_ITEM, CD_MATERIAL, CD_IDENTIFICACAO, CD_MATERIAL_FORNECEDOR, " & CodigoProduto & ", CD_CME, CD_NCM, '" & Replace(EnderecoEntregaEmbalagem, "'", "''") & "', " &
                       "                DS_SITTRIBUTARIA, DS_CFOP, DS_NATUREZA, SUBSTRING(DS_MATERIAL, 1, 120), DS_UNIDADE, DS_INFO_ADICIONAL_NFE, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_BASE_ICMS_SUBST, Vl_ICMS_SUBST, VL_IPI, " &
                       "                           AL_ICMS, AL_IPI, NR_ALIQUOTA_TRIBUTOS_NF, VL_TRIBUTOS_NF, NR_TIPO_OPERACAO, DS_CHASSI, NR_COR, DS_COR, NR_POTENCIA, NR_CILINDRADAS, NR_PESO_LIQUIDO, NR_PESO_BRUTO, NR_SERIE, NR_TIPO_COMBUSTIVEL, NR_MOTOR, NR_CAPACIDADE_TRACAO, NR_DISTANCIA_EIXOS, " &
                       "                           NR_ANO_MODELO, NR_ANO_FABRICACAO, NR_TIPO_PINTURA, NR_TIPO_VEICULO, NR_ESPECIE_VEICULO, NR_CONDICAO_CHASSI, NR_CONDICAO_VEICULO, NR_CODIGO_MARCA, " &
                       "                        NR_CODIGO_COR, NR_CAPACIDADE_LOTACAO, DS_RESTRICAO, X_VEICULOS_NOVOS_NFE, VL_DESCONTO_ITEM + VL_DESCONTO_RATEADO FROM DBO.SRE_SAT_DANFE_PRODUTOS WHERE (CD_PDV =" & Cod_Lancamento & ")")

            frm_Principal.st_Status.Text = "Aguarde... Buscando Parcelas - NFe."
            ' The column list puts CD_LANCAMENTO before CD_USUARIO, so the SELECT lists CD_PDV
            ' first and the user code second to match.
            RepositorioBaseEmpresarial _
                .ObterInstancia _
                .Query("INSERT INTO DBO.TMP_SAT_DANFE_PARCELAS(CD_LANCAMENTO, CD_USUARIO, VL_PARCELA, NR_PARCELA, DT_VENCIMENTO, NR_PARCELAS, NR_DOCUMENTO) " &
                       "SELECT                                 CD_PDV,    " & Codigo_Usuario & ", VL_PARCELA, NR_PARCELA, DT_VENCIMENTO, NR_PARCELAS, NR_DOCUMENTO FROM DBO.SRE_SAT_DANFE_PARCELAS WHERE (CD_PDV =" & Cod_Lancamento & ")")

            ' Used here only to produce the barcode and QR code images for the receipt.
            Dim NotaFiscal As New nfe

            ' Because Mid takes the first five characters, the "6000" test matches only when the
            ' status is exactly "6000". A longer status such as "6000x" yields "6000x" and fails.
            ' A blank key skips both images.
            If (Mid(Opcoes.Nr_Status_NFe, 1, 5) = "06000" Or Mid(Opcoes.Nr_Status_NFe, 1, 5) = "6000") AndAlso Trim(Opcoes.Nr_Chave_NFE) <> "" Then
                ' The barcode is generated for every printer model except MfeCfe, while the QR
                ' code is always generated. Both calls are given the same image path, and the QR
                ' call runs second.
                If Codigo_Modelo_Impressora <> ModeloImpressora.MfeCfe Then NotaFiscal.Gera_Codigo_Barra_SAT(Opcoes.Nr_Chave_NFE, My.Application.Info.DirectoryPath & "\NFe\Imagens\Barras.jpeg")
                NotaFiscal.Gera_QRCode_SAT(Opcoes.Nr_Chave_NFE, My.Application.Info.DirectoryPath & "\NFe\Imagens\Barras.jpeg")
            End If

            ' frm_Chamou is left alone when the automatic SAT form called this method. Otherwise
            ' it becomes the form name plus a suffix chosen by status and type. The reprint
            ' branches read the previous value of frm_Chamou before overwriting it. A status of
            ' exactly "6000" matches none of the branches here.
            If frm_Chamou <> "frmSATAutomatica" Then
                If Mid(Opcoes.Nr_Status_NFe, 1, 5) = "06000" Then
                    If Opcoes.Nr_Tipo_NFE = "C" Then
                        frm_Chamou = Formulario.Name & "_Danfe_SATCFe_Normal"
                    Else
                        frm_Chamou = Formulario.Name & "_Danfe_SATCFe_Ecologico"
                    End If
                ElseIf Mid(Opcoes.Nr_Status_NFe, 1, 5) = "07000" Then
                    If Opcoes.Nr_Tipo_NFE = "C" Then
                        frm_Chamou = Formulario.Name & "_Danfe_SATCFe_Cancelamento_Normal"
                    Else
                        frm_Chamou = Formulario.Name & "_Danfe_SATCFe_Cancelamento_Ecologico"
                    End If
                ElseIf frm_Chamou = "frm_SATCFe_Gerenciamento_Reimpressao_Cupom_CFeSAT" Then 'REIMPRESSÃO DE VENDA
                    frm_Chamou = Formulario.Name & "_Danfe_SATCFe_Normal"
                ElseIf frm_Chamou = "frm_SATCFe_Gerenciamento_Reimpressao_Cancelamento_CFeSAT" Then
                    frm_Chamou = Formulario.Name & "_Danfe_SATCFe_Cancelamento_Normal"
                End If
            End If

            ' Positions the print settings form before the report is opened.
            Centra_Pesquisa_Sem_Maximizar(frm_Configuracoes_Impressao)
            ' Selection formula for the report, limited to the same launch and user that the
            ' inserts above used. Rows staged by other users, or for other launches, are not
            ' shown.
            Ds_Formula_Relatorio = "{TMP_SAT_DANFE.CD_LANCAMENTO} = " & Cod_Lancamento & " AND {TMP_SAT_DANFE.CD_USUARIO} = " & Codigo_Usuario

            Dim SuffixNomeArquivoLayout As String = ""
            ' Layout files come in two families, and the suffix picks the family. Example: status
            ' "07000...", type "C" and an MfeCfe printer open
            ' rel_Danfe_Cancelamento_Normal_MFE.lay.
            If Codigo_Modelo_Impressora = ModeloImpressora.MfeCfe Then SuffixNomeArquivoLayout = "MFE" Else SuffixNomeArquivoLayout = "SATCFe"

            ' The status-based branches are tried first. The frm_Chamou branches only apply when
            ' the status is neither "06000" nor "07000". They match when the calling form is named
            ' frm_SATCFe_Gerenciamento and a reprint branch above has built one of those two
            ' names. If nothing matches, no report is opened and the method simply restores the
            ' cursor.
            If Mid(Opcoes.Nr_Status_NFe, 1, 5) = "06000" Then
                If Opcoes.Nr_Tipo_NFE = "C" Then
                    Centra_Relatorio(String.Format("rel_Danfe_Normal_{0}.lay", SuffixNomeArquivoLayout), "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT.", "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT", True, 0)
                Else
                    Centra_Relatorio(String.Format("rel_Danfe_Ecologico_{0}.lay", SuffixNomeArquivoLayout), "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT.", "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT", True, 0)
                End If
            ElseIf Mid(Opcoes.Nr_Status_NFe, 1, 5) = "07000" Then
                If Opcoes.Nr_Tipo_NFE = "C" Then
                    Centra_Relatorio(String.Format("rel_Danfe_Cancelamento_Normal_{0}.lay", SuffixNomeArquivoLayout), "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT.", "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT", True, 0)
                Else
                    Centra_Relatorio(String.Format("rel_Danfe_Cancelamento_Ecologico_{0}.lay", SuffixNomeArquivoLayout), "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT.", "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT", True, 0)
                End If
            ElseIf frm_Chamou = "frm_SATCFe_Gerenciamento_Danfe_SATCFe_Normal" Then
                Centra_Relatorio(String.Format("rel_Danfe_Normal_{0}.lay", SuffixNomeArquivoLayout), "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT.", "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT", True, 0)
            ElseIf frm_Chamou = "frm_SATCFe_Gerenciamento_Danfe_SATCFe_Cancelamento_Normal" Then
                Centra_Relatorio(String.Format("rel_Danfe_Cancelamento_Normal_{0}.lay", SuffixNomeArquivoLayout), "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT.", "DANFE SAT CF-e - Sistema de Autenticação e Transmissão de Cupons Fiscais Eletrônicos - SAT", True, 0)
            End If

            Formulario.Cursor = Cursors.Default
        Catch Ex As Exception
            ' Rows already inserted before the failure stay in the temporary tables. The next call
            ' removes them at its start, because it deletes by user first.
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Formulario.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' KeyPress handler for decimal grid cells. The typed character's code is passed to
    ''' NumerosD_Grid, and the character for the code it returns replaces the key delivered to the
    ''' control.
    ''' </summary>
    Public Sub Grid_Numeros_Decimal(sender As Object, e As KeyPressEventArgs)
        e.KeyChar = Convert.ToChar(NumerosD_Grid(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Same as the decimal handler, but the replacement key comes from Numeros.
    ''' </summary>
    Public Sub Grid_Numeros_Integer(sender As Object, e As KeyPressEventArgs)
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Rebuilds the linked-payment data for the payment methods already loaded in
    ''' Variaveis.Lista_Forma_Pagamento, so that list must be filled before this is called.
    ''' </summary>
    Public Sub Carrega_Formas_Pagamento_Lista_Vinculada()
        Try
            Dim ListaPagamentoVinculada As List(Of Object)
            ' Reset to a new empty list; this method does not add anything to it.
            Lista_Forma_Pagamento_Vinculadas = New List(Of Forma_Pagamentos_Vinculadas)()

            frm_Principal.st_Status.Text = "Aguarde... Buscando Formas de Pagamento Vinculadas."
            ' The IN list is built from the code of every loaded payment method. If that list is
            ' empty, the SQL becomes "IN()", the query fails, and the error goes to Trata_Erros.
            ListaPagamentoVinculada = RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Object)(String.Format("SELECT CD_FORMA_PAGAMENTO, CD_FORMA_PAGAMENTO_VINCULADA, DS_FORMA_PAGAMENTO_VINCULADA, ISNULL(DS_FORMA_PAGAMENTO_ECF, '') AS DS_FORMA_PAGAMENTO_ECF FROM DBO.SEL_FINANCEIRO_FORMAS_PAGAMENTO_VINCULADA WHERE CD_FORMA_PAGAMENTO in({0})", String.Join(",", Variaveis.Lista_Forma_Pagamento.Select(Function(x) x.Codigo))))
            ' Each payment method gets the first linked row whose CodigoFormaPagamento equals its
            ' code, or Nothing when none matches. Any further matching rows are ignored.
            Variaveis.Lista_Forma_Pagamento.ForEach(Sub(reg)
                                                        reg.PagamentoVinculado = ListaPagamentoVinculada.Find(Function(f) f.CodigoFormaPagamento = reg.Codigo)
                                                    End Sub)

            frm_Principal.st_Status.Text = "Pronto."
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, frm_Principal.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Marks a POS launch as cancelled, refreshes its MD5 records, and records a non-fiscal
    ''' "CANCELAMENTO CUPOM" document. cancelamentoSemAbrirCupom switches that document's type from
    ''' CFC to CSV.
    ''' </summary>
    Public Sub Cancelar_Lancamento_Cupom_PDV(ByVal Cd_PDV As String,
                                     ByVal Formulario As Form,
                                     Optional cancelamentoSemAbrirCupom As Boolean = False)
        Try
            ' When no numeric cancelling user was set beforehand, the logged-in user is recorded
            ' as the one who cancelled.
            If IsNumeric(Cod_Usuario_Cancelou_Cupom_Fiscal) = False Then Cod_Usuario_Cancelou_Cupom_Fiscal = Codigo_Usuario

            Dim codigoPdv As Long = 0

            'O Status do PDV deve ser Alterado para Cancelado
            Try
                ' A non-numeric Cd_PDV or a failed update is reported by the inner handler, and the
                ' steps below are then skipped.
                codigoPdv = Long.Parse(Cd_PDV)
                ' Status 4 with CD_STATUS_PDV_STANDALONE = -1 marks the launch as cancelled.
                ' CD_USUARIO_CANCELOU receives the user resolved above.
                RepositorioBaseEmpresarial.ObterInstancia.Query("UPDATE DBO.TBL_PDV SET CD_STATUS = 4, CD_STATUS_PDV_STANDALONE = -1, CD_USUARIO_CANCELOU = " & Cod_Usuario_Cancelou_Cupom_Fiscal & " WHERE CD_PDV = " & codigoPdv)

                ' These two MD5 refreshes are keyed on the PDV number shown in the main form's
                ' status bar. The refresh at the end of the method is keyed on codigoPdv.
                GravarMD5("CD_PDV = " & frm_Principal.st_PDV.Text, "TBL_PDV", "")
                GravarMD5("CD_PDV = " & frm_Principal.st_PDV.Text, "TBL_PDV_ITENS", "")
            Catch ex As Exception
                Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Formulario.Name, Nothing)
                Exit Sub
            End Try

            'tentativa de garantir que o valor do CANCELADO ALTERNATIVO A MAIOR esteja OK
            cancelamentoItemDemaisDocumentos = retornarValorConsulta(Of Decimal)($"SELECT VL_TOTAL_CUPOM FROM TBL_PDV WHERE CD_PDV = {codigoPdv}", 0, False)

            ' Fixed arguments for the cancellation document: totalizer "Dinheiro", no customer
            ' document, and a false flag in the cancelling-user argument. Just before this, the
            ' launch total from TBL_PDV was stored in cancelamentoItemDemaisDocumentos, and the
            ' document is written after that.
            Const abreCupomFiscal As String = "CFC"
            Const totalizadorNF As String = "Dinheiro"
            Const clienteCpfCnpj As String = ""
            Const usuarioCancelouCupomFiscal As Boolean = False

            Dim tituloDoc As String = "CANCELAMENTO CUPOM"
            Dim codBarrasDoc As String = ""
            Dim observacao As String = ""
            Dim numeroRefCupAnterio As String = ""

            Dim tipoCupomSemCodigoBarras = abreCupomFiscal ' deixar assim, nao eh muito claro, mas CFC e CSV nao possuem cod de barras

            ' CSV is used when the cancellation happens without a coupon having been opened; every
            ' other call keeps CFC.
            If cancelamentoSemAbrirCupom Then
                tipoCupomSemCodigoBarras = "CSV"
            End If

            ' The document is written with an empty barcode, an empty observation and no reference
            ' to a previous coupon. The arguments are passed by position, so their order must
            ' follow Grava_Demais_Documentos.
            frm_Principal.Grava_Demais_Documentos(tipoCupomSemCodigoBarras, totalizadorNF, observacao, usuarioCancelouCupomFiscal, tituloDoc, codBarrasDoc, numeroRefCupAnterio, clienteCpfCnpj)
            ' Refreshes the TBL_PDV hash again after the document has been recorded, this time by
            ' the parsed launch code.
            GravarMD5("CD_PDV = " & codigoPdv, "TBL_PDV", "")
        Catch ex As Exception
            ' Errors raised after the status update land here. The launch then stays marked
            ' cancelled even if the document was not written.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Formulario.Name, Nothing)
        End Try

    End Sub

End Module
