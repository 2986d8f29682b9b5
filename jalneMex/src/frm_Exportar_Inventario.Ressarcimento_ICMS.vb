' Builds a pipe-delimited ICMS refund text file for the date range, branch and companies typed on
' the form. It first clears and refills the current user's rows in TMP_REL_FISCAL from six sales,
' service, PDV and entry sources. It then reads them back through SRE_TMP_REL_FISCAL one UF at a
' time. For each qualifying sale item it looks up the latest purchase entry of the same material
' and appends that purchase's data and a proportional ICMS substitution value, keeping running
' totals for a closing line. The whole run blocks the UI thread, relying on Application.DoEvents
' and a progress bar, and logs the file name and elapsed time to a TreeView.
Imports System.IO

Partial Public Class frm_Exportar_Inventario
    Inherits Form
    ''' <summary>
    ''' Set at the start of each run and subtracted from the end time to report how long generation
    ''' took.
    ''' </summary>
    Private Dt_Inicio_Ressarcimento As DateTime

    ''' <summary>
    ''' Rotina responsável por exportar o arquivo de RESSARCIMENTO ICMS.
    ''' </summary>
    Public Sub Ressarcimento_ICMS()
        ' Declared outside the Try so the Catch can close the writer; it stays Nothing if the
        ' failure happens before the file is created.
        Dim sr_Arquivo As StreamWriter

        Try

            Loading_Inicia()

            ' Start time for the elapsed-seconds entry written to the TreeView after the file is
            ' finished.
            Dt_Inicio_Ressarcimento = Now

            ' Static keeps its value between calls, but it is reassigned right before use, so an
            ' older value never reaches the output.
            Static Dt_Fim_Ressarcimento As Date

            Dim pr_DataSpan As TimeSpan = Nothing

            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0

            Dim ds_Texto_Totalizador As String = String.Empty
            Dim ds_Texto As String = String.Empty
            Dim ds_Texto_Item As String = String.Empty
            Dim ds_Condicao_PDV As String = String.Empty
            Dim ds_Condicao As String = String.Empty
            Dim ds_Condicao_Compras As String = String.Empty
            ' Assigning Nothing to a Decimal gives 0, and these locals are recreated on every
            ' call, so each run's totals start from zero.
            Dim vl_total_produtos As Decimal = Nothing
            Dim vl_soma_total_produtos As Decimal = Nothing
            Dim vl_soma_total_icms_subst As Decimal = Nothing
            Dim vl_soma_total_restituicao As Decimal = Nothing
            Dim ds_ultima_comp As String = String.Empty
            Dim ds_emissao As String = String.Empty
            Dim vl_soma_icms As Decimal = Nothing

            ' Three filters are built. ds_Condicao filters by DT_ENTRADA and feeds the two entry
            ' sources. ds_Condicao_PDV feeds the invoice, service and other-output sources.
            ' ds_Condicao_Compras feeds the PDV source.
            ds_Condicao = "(CD_LANCAMENTO > 0) AND (X_EXIBIR_REL_FISCAL = 1) AND (CD_STATUS = 2)"
            ds_Condicao_PDV = "  (CD_LANCAMENTO > 0) AND (X_EXIBIR_REL_FISCAL = 1) AND (CD_STATUS = 2)"
            ds_Condicao_Compras = "  (CD_LANCAMENTO > 0) AND (X_EXIBIR_REL_FISCAL = 1) AND (CD_STATUS = 2)"

            ' CDate parses the text box using the current culture, and Format rewrites it as
            ' yyyy-MM-dd for CONVERT style 102. Both bounds are midnight dates, and BETWEEN
            ' includes both ends.
            ds_Condicao += " AND (DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") &
                           "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ds_Condicao_PDV += "     AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") &
                               "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ds_Condicao_Compras += "     AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") &
                               "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

            ' CLng makes the branch code numeric before it is concatenated into SQL. A non-numeric
            ' entry throws and lands in the Catch.
            If Not Trim(txt_Filial.Text) = "" Then
                Dim ds_Filial As String = CLng(txt_Filial.Text).ToString
                ds_Condicao += " AND (CD_FILIAL = " & ds_Filial & ")"
                ds_Condicao_PDV += "     AND (CD_FILIAL = " & ds_Filial & ")"
                ds_Condicao_Compras += " AND (CD_FILIAL = " & ds_Filial & ")"
            End If

            If Not Trim(txt_Empresa.Text) = "" Then
                ' Several companies are separated by semicolons. For example, "1;3" becomes "1 OR
                ' CD_EMPRESA = 3", which gives "(CD_EMPRESA = 1 OR CD_EMPRESA = 3)"; the
                ' parentheses keep the OR inside the AND chain. An empty piece such as a trailing
                ' ";" makes CLng throw.
                Dim ds_Empresas As String = String.Join(" OR CD_EMPRESA = ", Split(txt_Empresa.Text, ";").Select(Function(cd) CLng(cd).ToString))
                ds_Condicao += " AND (CD_EMPRESA = " & ds_Empresas & ")"
                ds_Condicao_PDV += "     AND (CD_EMPRESA = " & ds_Empresas & ")"
                ds_Condicao_Compras += "     AND (CD_EMPRESA = " & ds_Empresas & ")"
            End If

            ' TMP_REL_FISCAL holds rows for every user, keyed by CD_USUARIO. Removing only this
            ' user's rows first keeps reruns from doubling the data.
            CnBanco.Execute("DELETE FROM DBO.TMP_REL_FISCAL WHERE " & _
                            "(CD_USUARIO = " & Codigo_Usuario & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Notas de Faturamento."

            ' Lets the status text repaint before the long blocking Execute that follows.
            Application.DoEvents()

            ' Sales invoices are tagged 'NFV' with CD_OPERACAO 2. NR_DOCUMENTO fills both
            ' NR_DOCUMENTO and NR_CUPOM_FISCAL, which gives these rows a nonzero coupon number
            ' when the document number is nonzero. CD_CLIENTE goes into CD_ENTIDADE and VL_TOTAL
            ' into VL_TOTAL_PRODUTOS.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL" & _
                            "(CD_USUARIO," & _
                            "           DS_ORIGEM, CD_LOTE, DS_OBS, DS_OBS_ITEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, " & _
                            "        VL_DESCONTO_ITEM, AL_ICMS, VL_IPI, AL_MARGEM_SUBST, NR_SERIE_NF, CD_TIPO_EMBALAGEM) " & _
                            "SELECT " & vbTab & vbTab & vbTab & vbTab & "    " & Codigo_Usuario & " , 'NFV' " & _
                            ",     CD_LOTE, DS_OBS, DS_OBS_ITEM, 2," & _
                            "           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE, " & _
                            " CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " & vbTab & " " & _
                            "      DT_EMISSAO, DT_SAIDA,   NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL, " & vbTab & " " & _
                            "      VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " & vbTab & "    " & _
                            " VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM, AL_ICMS, VL_IPI, AL_MARGEM_SUBST, NR_SERIE_NF, CD_TIPO_EMBALAGEM" & _
                            " FROM DBO.SRE_REL_FATURAMENTO" & _
                            " WHERE (" & ds_Condicao_PDV & ")")


            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Notas de Serviços."

            Application.DoEvents()

            ' Service invoices are tagged 'NFS'. Service code and description fill the material
            ' columns, and VL_TOTAL goes into VL_TOTAL_SERVICOS. ICMS, ICMS substitution, freight,
            ' insurance, other costs and IPI are stored as 0.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL" & _
                            "(CD_USUARIO," & _
                            "           DS_ORIGEM, DS_OBS, DS_OBS_ITEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_SERVICOS, VL_TOTAL_NF, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_INSS, VL_ISS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RETENCOES, VL_DESCONTO, " & _
                            "        VL_DESCONTO_ITEM,  VL_IPI, VL_CSLL, VL_IRRF, NR_SERIE_NF, VL_INSS_RETIDO, VL_CSLL_RETIDO, VL_PIS_RETIDO, VL_COFINS_RETIDO, VL_IRRF_RETIDO, VL_ISS_RETIDO) " & _
                            "SELECT " & vbTab & vbTab & vbTab & vbTab & "    " & Codigo_Usuario & " , 'NFS'," & _
                            "      DS_OBS, DS_OBS_ITEM, 2," & _
                            "           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_SERVICO,  DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, " & _
                            " CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_SERVICO,  DS_UNIDADE, DS_CFOP, DS_NATUREZA, " & vbTab & " " & _
                            "     DT_EMISSAO, DT_SAIDA,   NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL, " & vbTab & " " & _
                            "     VL_TOTAL_NF, 0,       0,                    VL_PIS, VL_COFINS, VL_INSS, VL_ISS, 0, " & _
                            "       0,         0,         VL_DESCONTO_RETENCOES, VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM,  0, " & _
                            "     VL_CSLL, VL_IRRF, NR_SERIE_NF, VL_INSS_RETIDO, VL_CSLL_RETIDO, VL_PIS_RETIDO, VL_COFINS_RETIDO, VL_IRRF_RETIDO, VL_ISS_RETIDO" & _
                            " FROM DBO.SRE_REL_FATURAMENTO_SERVICOS" & _
                            " WHERE (" & ds_Condicao_PDV & ")")


            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Outras Notas de Saídas."

            Application.DoEvents()

            ' Other outputs are tagged 'OUS' with NR_CUPOM_FISCAL stored as 0, so the item loop
            ' below never prints them, though their value still enters the grand total.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL" & _
                            "(CD_USUARIO," & _
                            "           DS_ORIGEM, CD_LOTE, DS_OBS, DS_OBS_ITEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, " & _
                            "        VL_DESCONTO_ITEM, AL_ICMS, VL_IPI, AL_MARGEM_SUBST, NR_SERIE_NF, CD_TIPO_EMBALAGEM) " & _
                            "SELECT                     " & Codigo_Usuario & " , 'OUS'," & _
                            "      CD_LOTE, DS_OBS, DS_OBS_ITEM, 2," & _
                            "           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE," & _
                            " CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " & vbTab & " " & _
                            "      DT_EMISSAO, DT_SAIDA,   NR_DOCUMENTO, 0,               NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL,    VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " & vbTab & "    " & _
                            " VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM, AL_ICMS, VL_IPI, AL_MARGEM_SUBST, NR_SERIE_NF, CD_TIPO_EMBALAGEM" & _
                            " FROM DBO.SRE_REL_OUTRAS_SAIDAS" & _
                            " WHERE (" & ds_Condicao_PDV & ")")


            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Vendas PDV/ECF."

            Application.DoEvents()

            ' PDV/ECF sales are tagged 'PDV'. The coupon number fills both NR_DOCUMENTO and
            ' NR_CUPOM_FISCAL, DT_CUPOM_FISCAL fills DT_ENTREGA, and plate, freight, insurance and
            ' other costs are blank or 0.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL" & _
                            "(CD_USUARIO," & _
                            "           DS_ORIGEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, " & _
                            "     NR_DOCUMENTO,    NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, " & _
                            " VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_DESCONTO_ITEM, AL_ICMS, AL_MARGEM_SUBST) " & _
                            "SELECT " & vbTab & vbTab & vbTab & vbTab & "    " & Codigo_Usuario & " , 'PDV'," & _
                            "      2," & _
                            "           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE, " & _
                            " CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " & vbTab & " " & _
                            "    DT_EMISSAO, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_QUANTIDADE, '',       VL_UNITARIO, VL_TOTAL, " & vbTab & " " & _
                            "    VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST,        Vl_PIS, VL_COFINS, 0,  " & _
                            "       0,         0,         VL_DESCONTO, VL_DESCONTO_ITEM, AL_ICMS, AL_MARGEM_SUBST" & _
                            " FROM DBO.SRE_REL_FATURAMENTO_PDV" & _
                            " WHERE (" & Replace(ds_Condicao_Compras, "CD_ENTIDADE", "CD_CLIENTE") & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando DaSdos Outras Notas de Entradas."

            Application.DoEvents()

            ' Other entries are tagged 'ENO' with CD_OPERACAO 1 and NR_CUPOM_FISCAL 0, and are
            ' filtered on DT_ENTRADA through ds_Condicao.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL" & _
                           "(CD_USUARIO," & _
                           "           DS_ORIGEM, CD_LOTE, DS_OBS, DS_OBS_ITEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, " & _
                           " VL_DESCONTO,         VL_DESCONTO_ITEM, VL_FUNRURAL, AL_ICMS, AL_MARGEM_SUBST, NR_SERIE_NF, VL_ROYALTIE, VL_IPI, CD_TIPO_EMBALAGEM) " & _
                           "SELECT                     " & Codigo_Usuario & " , 'ENO'," & _
                           "      CD_LOTE, DS_OBS, DS_OBS_ITEM, 1,           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " & vbTab & " " & _
                           "      DT_EMISSAO, DT_SAIDA,   NR_DOCUMENTO, 0,               NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL,    VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " & vbTab & "    " & _
                           " VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS,  VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM, VL_FUNRURAL, AL_ICMS, AL_MARGEM_SUBST, NR_SERIE_NF, VL_ROYALTIE, VL_IPI, CD_TIPO_EMBALAGEM" & _
                           " FROM DBO.SRE_REL_OUTRAS_ENTRADAS" & _
                           " WHERE (" & ds_Condicao & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Compras Notas de Entradas."

            Application.DoEvents()

            ' Purchase entries are tagged 'ENC' with CD_OPERACAO 1, and DT_ENTRADA fills both
            ' DT_EMISSAO and DT_ENTREGA. Only these rows are searched later as the last purchase
            ' of a material, so the printed purchase date is the entry date.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL" & _
                           "(CD_USUARIO," & _
                           "          DS_ORIGEM, CD_LOTE, DS_OBS, DS_OBS_ITEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, " & _
                           "  VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_DESCONTO_ITEM, VL_FUNRURAL, AL_ICMS, AL_MARGEM_SUBST, NR_SERIE_NF, VL_IPI, VL_DESPESAS_ACESSORIAS) " & _
                           "SELECT     " & vbTab & vbTab & vbTab & vbTab & Codigo_Usuario & " ,'ENC',      CD_LOTE, DS_OBS, DS_OBS_ITEM, 1,           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " & _
                           "         DT_ENTRADA, DT_ENTRADA, NR_DOCUMENTO, 0,               NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL,    VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " & vbTab & "  " & _
                           " VL_PIS, VL_COFINS, VL_FRETENF, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_DESCONTO_ITEM, VL_FUNRURAL, AL_ICMS, AL_MARGEM_SUBST, NR_SERIE_NF, VL_IPI, VL_DESPESAS_ACESSORIAS" & _
                           " FROM DBO.SRE_REL_COMPRAS" & _
                           " WHERE (" & ds_Condicao & ")")


            Application.DoEvents()

            ' Runs after all six inserts and before anything is read back. It receives the user
            ' code and the final date as a yyyyMMdd string.
            CnBanco.Execute("SP_DADOS_ANTERIORES_COMPRAS_NOTAS_ENTRADAS " & Codigo_Usuario & ", '" & Format(CDate(txt_DtFinal.Text), "yyyyMMdd") & "'")

            ' Client-side cursors fill RecordCount, which the code below relies on for the empty
            ' checks and the progress bar maximum.
            Dim rs_Pai As New ADODB.Recordset
            rs_Pai.ActiveConnection = CnBanco
            rs_Pai.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            Dim rs_Filho As New ADODB.Recordset
            rs_Filho.ActiveConnection = CnBanco
            rs_Filho.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            Dim RS As New ADODB.Recordset
            RS.ActiveConnection = CnBanco
            RS.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            Dim RS2 As New ADODB.Recordset
            RS2.ActiveConnection = CnBanco
            RS2.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            Dim rs_OutrasNotas As New ADODB.Recordset
            rs_OutrasNotas.ActiveConnection = CnBanco
            rs_OutrasNotas.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Slashes from the server date/time are replaced with underscores because "/" cannot
            ' appear in a file name.
            Dim ds_hora_entrada_servidor_hm As String = Funcoes.Busca_DataHora_Servidor(1)
            ds_hora_entrada_servidor_hm = Replace(ds_hora_entrada_servidor_hm, "/", "_")

            ' The file name combines the default folder, the period and the server timestamp, so
            ' runs at different times produce separate files.
            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Ressarcimento_ICMS__" & Dt_Inicial & "--" & Dt_Final & "___" & ds_hora_entrada_servidor_hm & ".txt"

            ' Any earlier file with the same name is removed before the writer is created.
            If File.Exists(Ds_Nome_Arquivo) Then File.Delete(Ds_Nome_Arquivo)

            sr_Arquivo = File.CreateText(Ds_Nome_Arquivo)

            ' Lookup of each entry code to its registration date. Find uses it inside the item
            ' loop to date the matched purchase.
            With rs_OutrasNotas
                ds_Texto = "SELECT CD_ENTRADA, DT_CADASTRO FROM SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS GROUP BY CD_ENTRADA, DT_CADASTRO"
                .Open(ds_Texto, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If .RecordCount > 0 Then
                    .MoveFirst()
                End If
            End With

            ' Lookup of each material to its most recent registration date, compared against the
            ' matched purchase's date.
            With RS
                ds_Texto = " SELECT CD_MATERIAL, MAX(DT_CADASTRO) DATA_CADASTRO " & _
                           "FROM SEL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS " & _
                           "GROUP BY CD_MATERIAL"
                .Open(ds_Texto, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If .RecordCount > 0 Then
                    .MoveFirst()
                End If
            End With

            ' The distinct UFs in this user's rows, in order, drive the outer loop and set the
            ' progress bar length.
            With rs_Pai
                ds_Texto = " SELECT DS_UF FROM SRE_TMP_REL_FISCAL" & _
                           " WHERE CD_USUARIO = " & Codigo_Usuario & " GROUP BY DS_UF" & _
                           " ORDER BY DS_UF"

                .Open(ds_Texto, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                If .RecordCount > 0 Then
                    Progress_Bar.Maximum = rs_Pai.RecordCount

                    ' Header lines describe the record types: 1 is a UF heading, 2 is a sale item,
                    ' 3 is purchase fields appended to the same line after the separator, and 9 is
                    ' the totals line.
                    ds_Texto = "|0|1|----UF----|"

                    ds_Texto += vbNewLine & "|0|2|DATA_SAIDA|NOTA_FISCAL-NUMERO_SERIE|CODIGO_PRODUTO|DESC_PRODUTO|QUANTIA|VL_PRODUTOS_SERVICOS|"

                    ds_Texto += vbNewLine & "|0|3|DATA_ULTIMA_COMPRA|NR_FISCAL-NR_SERIE|CNPJ|VL_ULTIMA_COMPRA|ALIQ_DO_IPI|ALIQ_MARGEM_SUBST|VALOR_ICMS|VALOR_ICMS_SUBST|VALOR_RESTITUICAO|"

                    ds_Texto += vbNewLine & "|0|9|VALOR_TOTAL_PRODUTOS_SERVICOS|SOMA_VALOR_ICMS|VALOR_TOTAL_RESSARCIMENTO_ICMS|"

                    sr_Arquivo.WriteLine(ds_Texto)

                Else
                    ' With no UF rows the run stops here. The file already created is left on disk
                    ' with nothing written to it.
                    rs_Pai.Close()
                    sr_Arquivo.Close()
                    rs_OutrasNotas.Close()
                    RS.Close()

                    Loading_Fim()

                    MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "Mivorio Empresarial")

                    Exit Sub
                End If

            End With

            rs_Pai.MoveFirst()

            Do While Not rs_Pai.EOF

                ' Writes a type-1 line that opens this UF's block.
                ds_Texto = "|1| ----" & rs_Pai.Fields("DS_UF").Value & " ----"

                sr_Arquivo.WriteLine(ds_Texto)

                With rs_Filho
                    ' Reads every row of this user in the current UF, both outputs and entries,
                    ' because the totals line needs all of them.
                    ds_Texto = " SELECT * from dbo.SRE_TMP_REL_FISCAL" & _
                               " WHERE CD_USUARIO = " & Codigo_Usuario & " AND DS_UF = '" & rs_Pai.Fields("DS_UF").Value & "'"

                    .Open(ds_Texto, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)


                    If .RecordCount > 0 Then
                        .MoveFirst()

                        Do While Not .EOF
                            ' Product and service values are added, so a row carries whichever of
                            ' the two its source filled. For example, 100 + 0 gives 100 for an
                            ' 'NFV' row.
                            vl_total_produtos = (.Fields("VL_TOTAL_PRODUTOS").Value + .Fields("VL_TOTAL_SERVICOS").Value)

                            ' Summed before the skip test, so skipped rows ('NFS', 'OUS', and any
                            ' row with coupon 0) still count in the type-9 total.
                            vl_soma_total_produtos += vl_total_produtos


                            ' Skipped rows only advance the cursor. 'ENO' and 'ENC' rows were
                            ' stored with coupon 0, so only 'NFV' and 'PDV' rows reach the output
                            ' here.
                            If ((.Fields("DS_ORIGEM").Value.ToString = "NFS" Or .Fields("DS_ORIGEM").Value.ToString = "OUS") Or .Fields("NR_CUPOM_FISCAL").Value = 0) Then
                                .MoveNext()
                            Else
                                ds_Texto_Item = "|2|"
                                ' Dates and numbers concatenated with & use the current culture
                                ' format, so a value like 12.5 is written with the local decimal
                                ' separator.
                                ds_Texto_Item &= .Fields("DT_EMISSAO").Value    'Data da saída da mercadoria.
                                ds_Texto_Item &= "|"

                                ds_Texto_Item &= .Fields("NR_DOCUMENTO").Value & "/" & .Fields("NR_SERIE_NF").Value
                                ds_Texto_Item &= "|"

                                ds_Texto_Item &= .Fields("CD_MATERIAL").Value   'Codigo do Produto
                                ds_Texto_Item &= "|"

                                ds_Texto_Item &= .Fields("DS_MATERIAL").Value   'Descriçao do Produto
                                ds_Texto_Item &= "|"

                                ds_Texto_Item &= .Fields("NR_QUANTIDADE").Value 'Quantidade
                                ds_Texto_Item &= "|"

                                ds_Texto_Item &= vl_total_produtos              'Valor_produtos/Servicos
                                ' After this separator the type-3 purchase fields follow on the
                                ' same line. When no purchase is found, the line ends at the
                                ' separator.
                                ds_Texto_Item &= "|-------|"                      'Separador

                                With RS2
                                    ' Picks the 'ENC' row with the highest CD_LANCAMENTO for this
                                    ' material, across all UFs and dates of this user. With TOP 1,
                                    ' the loop below runs at most once.
                                    ds_Texto = " SELECT TOP 1 CD_LANCAMENTO, CD_MATERIAL, CD_OPERACAO, DS_ORIGEM, DT_EMISSAO, NR_DOCUMENTO, NR_QUANTIDADE, NR_SERIE_NF, NR_CPFCNPJ_ENTIDADE, DS_MATERIAL, VL_UNITARIO, " & _
                                               " VL_IPI, AL_MARGEM_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO " & _
                                               " FROM SRE_TMP_REL_FISCAL " & _
                                               " WHERE DS_ORIGEM = 'ENC' AND CD_USUARIO = " & Codigo_Usuario & " AND " & _
                                               " CD_MATERIAL = " & rs_Filho.Fields("CD_MATERIAL").Value & _
                                               " ORDER BY CD_LANCAMENTO DESC "

                                    .Open(ds_Texto, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                                    If .RecordCount > 0 Then
                                        .MoveFirst()

                                        Do While Not .EOF
                                            ds_Texto_Item &= .Fields("DT_EMISSAO").Value        'Data da ultima compra
                                            ds_Texto_Item &= "|"

                                            ds_Texto_Item &= .Fields("NR_DOCUMENTO").Value & "/" & .Fields("NR_SERIE_NF").Value        'Nota Fiscal-Numero Serie
                                            ds_Texto_Item &= "|"

                                            ds_Texto_Item &= .Fields("NR_CPFCNPJ_ENTIDADE").Value.ToString      'CNPJ/CPF...
                                            ds_Texto_Item &= "|"

                                            ds_Texto_Item &= .Fields("VL_UNITARIO").Value       'Valor dos produtos quando entrada
                                            ds_Texto_Item &= "|"

                                            ds_Texto_Item &= .Fields("VL_IPI").Value            'Aliquota ipi
                                            ds_Texto_Item &= "|"

                                            ds_Texto_Item &= .Fields("AL_MARGEM_SUBST").Value   'Aliquota margem de subst.
                                            ds_Texto_Item &= "|"

                                            ds_Texto_Item &= .Fields("VL_ICMS").Value           'Valor do ICMS
                                            ds_Texto_Item &= "|"

                                            ds_Texto_Item &= .Fields("VL_ICMS_SUBSTITUICAO").Value  'Valor do ICMS Substituição
                                            ds_Texto_Item &= "|"

                                            ' Sums the ICMS of each matched purchase, once per
                                            ' printed item, for the type-9 line.
                                            vl_soma_icms = vl_soma_icms + .Fields("VL_ICMS").Value  'Valor Somado Icms

                                            ' Find searches forward from the current record, so
                                            ' both lookups are rewound before each search. When
                                            ' nothing matches, the recordset ends at EOF and the
                                            ' date stays empty.
                                            rs_OutrasNotas.MoveFirst()
                                            RS.MoveFirst()
                                            ds_emissao = String.Empty
                                            ds_ultima_comp = String.Empty

                                            rs_OutrasNotas.Find("CD_ENTRADA = " & .Fields("CD_LANCAMENTO").Value & "", , , 0)

                                            If Not rs_OutrasNotas.EOF Then ds_emissao = rs_OutrasNotas.Fields("DT_CADASTRO").Value.ToString

                                            RS.Find("CD_MATERIAL = " & .Fields("CD_MATERIAL").Value & "")

                                            If Not RS.EOF Then ds_ultima_comp = RS.Fields("DATA_CADASTRO").Value.ToString

                                            ' The substitution value is counted only for an
                                            ' operation-1 'ENC' entry whose registration date,
                                            ' compared as text, equals the material's latest
                                            ' registration date. Any other case contributes 0.
                                            If .Fields("DS_ORIGEM").Value.ToString <> "ENC" Or .Fields("CD_OPERACAO").Value <> 1 Or (ds_emissao <> ds_ultima_comp) Then
                                                vl_soma_total_icms_subst = 0.00
                                            Else
                                                ' The purchase's ICMS substitution is spread per
                                                ' unit and applied to the quantity sold. For
                                                ' example, 120 ST over 10 units bought, with 3 units
                                                ' sold, gives (120 / 10) * 3 = 36.
                                                vl_soma_total_icms_subst = ((.Fields("VL_ICMS_SUBSTITUICAO").Value / .Fields("NR_QUANTIDADE").Value) * rs_Filho.Fields("NR_QUANTIDADE").Value)
                                            End If


                                            ds_Texto_Item &= vl_soma_total_icms_subst   'Valor Aproveitamento ICMS Subst.
                                            ds_Texto_Item += "|"

                                            ' Adds this item's value to the grand restitution
                                            ' total. vl_soma_total_icms_subst holds only the
                                            ' current item's value.
                                            vl_soma_total_restituicao += vl_soma_total_icms_subst   'TOTALIZANDO O VALOR DA RESTITUIÇÃO

                                            .MoveNext()
                                        Loop
                                    End If
                                End With

                                ' Closed here so the next item can reopen it. The following
                                ' MoveNext acts on rs_Filho because the RS2 With block has ended.
                                ' The line is written afterwards from the text already built.
                                RS2.Close()
                                .MoveNext()
                                sr_Arquivo.WriteLine(ds_Texto_Item)
                            End If
                        Loop
                    End If
                End With

                ' Closed so the next UF can reopen it with a new query.
                rs_Filho.Close()

                ' The progress bar advances once per UF, matching the maximum set from the UF
                ' count.
                Progress_Bar.Value += 1
                rs_Pai.MoveNext()
            Loop

            rs_Pai.Close()

            'ESCREVENDO TOTALIZADORES
            ds_Texto_Item = "|9|" & vl_soma_total_produtos & "|" & vl_soma_icms & "|" & vl_soma_total_restituicao & "|"
            ' The three totals cover every UF: all row values, the ICMS of matched purchases, and
            ' the summed substitution values.
            sr_Arquivo.WriteLine(ds_Texto_Item)
            'TOTALIZADORES.

            sr_Arquivo.Close()

            ' These lookups stay open for the whole item loop and are closed only after the totals
            ' line is written.
            rs_OutrasNotas.Close()
            RS.Close()

            Loading_Fim()

            ' Taken after Loading_Fim, so the elapsed time includes the queries, the stored
            ' procedure and the file writing.
            Dt_Fim_Ressarcimento = Now

            ' Dt_Inicio_Ressarcimento is taken at the start, so the span covers the queries and the file writing.
            pr_DataSpan = Dt_Fim_Ressarcimento.Subtract(Dt_Inicio_Ressarcimento)

            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "Mivorio Empresarial")

            ' Logs the result in the form's TreeView. The elapsed time is shown in seconds with
            ' six decimals.
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Ds_Nome_Arquivo & "")
            TreeView.Nodes.Add("Tempo decorrido: " & pr_DataSpan.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

        Catch ex As Exception
            ' Closing the writer flushes what was written so far and releases the file.
            If sr_Arquivo IsNot Nothing Then sr_Arquivo.Close()
            Loading_Fim()
            ' The error text is passed with the running method's name, found by reflection, and
            ' the form name.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

End Class
