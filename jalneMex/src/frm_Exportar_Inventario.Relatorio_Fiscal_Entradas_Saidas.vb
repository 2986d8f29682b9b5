' Builds a pipe-delimited text export of fiscal entries and exits for a date range, optionally
' narrowed to one branch and a list of companies. It first copies rows from six reporting views
' into TMP_REL_FISCAL under the current user's code, tagging each row with an origin code and an
' operation code. It then reads the staged rows back one document at a time, writing a header
' line, one line per item and a totals line for each document. The document totals feed running
' grand totals, which are written as the last line. Staging must finish before the read-back
' starts, and this method clears the user's staged rows only at the start of its next run.
Imports ADODB
Imports System.IO
Imports nMivorio.Tools.Funcoes
Imports nMivorio.Tools.SemVariaveis
Imports CrystalDecisions.CrystalReports.Engine
Imports System.Runtime.InteropServices.Marshal
Imports nMivorio.Tools.Procedures
Imports jalneMex.Variaveis
Imports nMivorio.Tools.Conexao
Imports nMivorio.Tools

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Start time of the current run, set when the export begins and subtracted from the finish
    ''' time to get the elapsed seconds shown in the TreeView.
    ''' </summary>
    Private Dv_Data_Inicial As DateTime

    ''' <summary>
    ''' Runs the whole export synchronously on the UI thread: it builds filters from the form's text
    ''' boxes, stages data, writes the file and then reports the elapsed time. Any exception closes
    ''' the file and the loading indicator and is passed to Trata_Erros.
    ''' </summary>
    Public Sub Relatorio_Fiscal_Entradas_Saidas()
        ' Declared without a value so it stays Nothing until the file is created; the Catch block
        ' tests this before closing.
        Dim Txt As StreamWriter
        Try

            'Status do Processo.
            Procedures.Loading_Inicia()

            Dv_Data_Inicial = Now
            ' Static keeps the value between calls, but it is always overwritten with Now before
            ' it is read, so no value carries over into a result.
            Static Dt_Data_Final As Date = Nothing

            ' Replaced at the end by the finish time minus Dv_Data_Inicial; the empty value is
            ' never displayed.
            Dim span As TimeSpan = New TimeSpan
            Progress_Bar.Minimum = 0
            Progress_Bar.Value = 0

            Dim Ds_Cabecalho As String = String.Empty
            Dim Ds_Sql_Consulta As String = String.Empty
            Dim Ds_Linha As String = String.Empty
            Dim Ds_Sql As String = String.Empty
            Dim Ds_Sql_ENt As String = String.Empty
            Dim Ds_Sql_PDV As String = String.Empty
            ' Per-document accumulators. They are reset before each document's items are read and
            ' written out as that document's type-3 line.
            Dim Ns_Total_Produtos_NF As Decimal = 0
            Dim Ns_Quantidade_NF As Decimal = 0
            Dim Ns_Desconto_NF As Decimal = 0
            Dim Ns_ICMS_NF As Decimal = 0
            Dim Ns_ICMS_Trib_NF As Decimal = 0
            Dim Ns_PIS_NF As Decimal = 0
            Dim Ns_COFINS_NF As Decimal = 0
            Dim Ns_ISS_NF As Decimal = 0
            Dim Ns_Frete_NF As Decimal = 0
            Dim Ns_IPI_NF As Decimal = 0
            Dim Ns_Funrural_NF As Decimal = 0
            Dim Ns_Royalty_NF As Decimal = 0

            ' Grand totals added up from each document's totals and written as the final type-9
            ' line. ICMS, ICMS ST, PIS, COFINS and ISS have no grand total.
            Dim Ns_Total_Produtos_Geral As Decimal = 0
            Dim Ns_Quantidade_Geral As Decimal = 0
            Dim Ns_Desconto_Geral As Decimal = 0
            Dim Ns_Frete_Geral As Decimal = 0
            Dim Ns_IPI_Geral As Decimal = 0
            Dim Ns_Funrural_Geral As Decimal = 0
            Dim Ns_Royalty_Geral As Decimal = 0
            Dim Ns_Total_Geral As Decimal = 0
            Dim Ns_Total_Nota_NF As Decimal = 0

            ' Three filters share the same base conditions. Ds_Sql is for purchases and other
            ' entries and filters on DT_ENTRADA. Ds_Sql_ENt is for billing, service and other-exit
            ' notes, and Ds_Sql_PDV is for PDV sales; both filter on DT_EMISSAO.
            Ds_Sql = "(CD_LANCAMENTO > 0) AND (X_EXIBIR_REL_FISCAL = 1) AND (CD_STATUS = 2)"
            Ds_Sql_ENt = "  (CD_LANCAMENTO > 0) AND (X_EXIBIR_REL_FISCAL = 1) AND (CD_STATUS = 2)"
            Ds_Sql_PDV = "  (CD_LANCAMENTO > 0) AND (X_EXIBIR_REL_FISCAL = 1) AND (CD_STATUS = 2)"

            ' Dates are parsed with CDate under the current culture and reformatted as yyyy-MM-dd,
            ' so the server reads them the same way whatever the workstation locale. BETWEEN
            ' includes both end dates. Text that cannot be parsed throws before any SQL runs.
            Ds_Sql += " AND (DT_ENTRADA BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            Ds_Sql_ENt += "     AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            Ds_Sql_PDV += "     AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            ' The branch filter is optional. CLng turns input such as " 007 " into 7, and rejects
            ' non-numeric text with an exception before the staging table is touched.
            If Trim(txt_Filial.Text) <> "" Then
                Dim Ds_Filial As String = CLng(Trim(txt_Filial.Text)).ToString()
                Ds_Sql += " AND (CD_FILIAL = " & Ds_Filial & ")"
                Ds_Sql_ENt += "     AND (CD_FILIAL = " & Ds_Filial & ")"
                Ds_Sql_PDV += " AND (CD_FILIAL = " & Ds_Filial & ")"
            End If
            If Trim(txt_Empresa.Text) <> "" Then
                ' Semicolon-separated company codes become one OR chain. For example, "1; 5" gives
                ' "1 OR CD_EMPRESA = 5", and the next line wraps it as "(CD_EMPRESA = 1 OR
                ' CD_EMPRESA = 5)" so the OR cannot escape the surrounding ANDs. An empty piece,
                ' as from a trailing ";", makes CLng throw.
                Dim Ds_Empresas As String = String.Join(" OR CD_EMPRESA = ", txt_Empresa.Text.Split(";"c).Select(Function(Cd_Empresa) CLng(Trim(Cd_Empresa)).ToString()))
                Ds_Sql += " AND (CD_EMPRESA = " & Ds_Empresas & ")"
                Ds_Sql_ENt += "     AND (CD_EMPRESA = " & Ds_Empresas & ")"
                Ds_Sql_PDV += "     AND (CD_EMPRESA = " & Ds_Empresas & ")"
            End If

            ' Removes only this user's earlier staged rows, so repeated runs do not duplicate
            ' documents and other users' rows are left alone. It runs after the filters are built,
            ' so a bad filter input leaves the previous data in place.
            CnBanco.Execute("DELETE FROM DBO.TMP_REL_FISCAL WHERE (CD_USUARIO = " & Codigo_Usuario & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Notas de Faturamento."
            ' Lets the status label repaint before the long blocking Execute call that follows.
            Application.DoEvents()

            ' Billing notes, origin 'NFV', operation 2. The client code is stored as CD_ENTIDADE,
            ' the exit date as DT_ENTREGA, and the document number fills both NR_DOCUMENTO and
            ' NR_CUPOM_FISCAL.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL(CD_USUARIO,           DS_ORIGEM, CD_LOTE, DS_OBS, DS_OBS_ITEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, " & _
                        "        VL_DESCONTO_ITEM, AL_ICMS, VL_IPI, AL_MARGEM_SUBST, NR_SERIE_NF, CD_TIPO_EMBALAGEM) SELECT 				    " & Codigo_Usuario & " , 'NFV' ,     CD_LOTE, DS_OBS, DS_OBS_ITEM, 2,           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_FORNECEDOR_MATERIAL, CD_CLIENTE,  CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, " & _
                               "	       DT_EMISSAO, DT_SAIDA,   NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL, " & _
                                "	       VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " & _
                                "	     VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM, AL_ICMS, VL_IPI, AL_MARGEM_SUBST, NR_SERIE_NF, CD_TIPO_EMBALAGEM FROM DBO.SRE_REL_FATURAMENTO WHERE (" & Ds_Sql_ENt & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Notas de Serviços."
            Application.DoEvents()

            ' Service notes, origin 'NFS'. Service code and description go into the material
            ' columns, and the line total goes into VL_TOTAL_SERVICOS instead of
            ' VL_TOTAL_PRODUTOS. ICMS, ICMS ST, freight, insurance, other charges and IPI are
            ' stored as 0, while the withheld-tax columns are copied.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL(CD_USUARIO,           DS_ORIGEM, DS_OBS, DS_OBS_ITEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_SERVICOS, VL_TOTAL_NF, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_INSS, VL_ISS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RETENCOES, VL_DESCONTO, " & _
                        "        VL_DESCONTO_ITEM,  VL_IPI, VL_CSLL, VL_IRRF, NR_SERIE_NF, VL_INSS_RETIDO, VL_CSLL_RETIDO, VL_PIS_RETIDO, VL_COFINS_RETIDO, VL_IRRF_RETIDO, VL_ISS_RETIDO) SELECT 				    " & Codigo_Usuario & " , 'NFS',      DS_OBS, DS_OBS_ITEM, 2,           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_SERVICO,  DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE,  CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_SERVICO,  DS_UNIDADE, DS_CFOP, DS_NATUREZA, 	      DT_EMISSAO, DT_SAIDA,   NR_DOCUMENTO, NR_DOCUMENTO,    NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL, 	      VL_TOTAL_NF, 0,       0,                    VL_PIS, VL_COFINS, VL_INSS, VL_ISS, 0,        0,         0,         VL_DESCONTO_RETENCOES, VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM,  0,      VL_CSLL, VL_IRRF, NR_SERIE_NF, VL_INSS_RETIDO, VL_CSLL_RETIDO, VL_PIS_RETIDO, VL_COFINS_RETIDO, VL_IRRF_RETIDO, VL_ISS_RETIDO FROM DBO.SRE_REL_FATURAMENTO_SERVICOS WHERE (" & Ds_Sql_ENt & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Outras Notas de Saídas."
            Application.DoEvents()

            ' Other exit notes, origin 'OUS', operation 2. The coupon number is stored as 0, and
            ' the view's VL_TOTAL fills VL_TOTAL_NF.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL(CD_USUARIO,           DS_ORIGEM, CD_LOTE, DS_OBS, DS_OBS_ITEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, " & _
                        "        VL_DESCONTO_ITEM, AL_ICMS, VL_IPI, AL_MARGEM_SUBST, NR_SERIE_NF, CD_TIPO_EMBALAGEM) SELECT                     " & Codigo_Usuario & " , 'OUS',      CD_LOTE, DS_OBS, DS_OBS_ITEM, 2,           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, 	       DT_EMISSAO, DT_SAIDA,   NR_DOCUMENTO, 0,               NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL,    VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " & _
                                "	     VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM, AL_ICMS, VL_IPI, AL_MARGEM_SUBST, NR_SERIE_NF, CD_TIPO_EMBALAGEM FROM DBO.SRE_REL_OUTRAS_SAIDAS WHERE (" & Ds_Sql_ENt & ")")


            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Vendas PDV/ECF."
            Application.DoEvents()

            ' PDV/ECF sales, origin 'PDV'. The coupon number serves as both the document and the
            ' coupon number, the coupon date fills DT_ENTREGA, the plate is blank, and freight,
            ' insurance and other charges are 0.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL(CD_USUARIO,           DS_ORIGEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA,      NR_DOCUMENTO,    NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, " & _
                               " VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_DESCONTO_ITEM, AL_ICMS, AL_MARGEM_SUBST) SELECT 				    " & Codigo_Usuario & " , 'PDV',      2,           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_CLIENTE,  CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, 	     DT_EMISSAO, DT_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_QUANTIDADE, '',       VL_UNITARIO, VL_TOTAL, 	     VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST,        Vl_PIS, VL_COFINS, 0,         0,         0,         VL_DESCONTO, VL_DESCONTO_ITEM, AL_ICMS, AL_MARGEM_SUBST FROM DBO.SRE_REL_FATURAMENTO_PDV WHERE (" & Replace(Ds_Sql_PDV, "CD_ENTIDADE", "CD_CLIENTE") & ")")

            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Outras Notas de Entradas."
            Application.DoEvents()

            ' Other entry notes, origin 'ENO', operation 1, filtered by entry date. This origin
            ' and purchases are the only ones that carry VL_FUNRURAL, and this one also carries
            ' VL_ROYALTIE.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL(CD_USUARIO,           DS_ORIGEM, CD_LOTE, DS_OBS, DS_OBS_ITEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS,  VL_DESCONTO, " & _
                        "        VL_DESCONTO_ITEM, VL_FUNRURAL, AL_ICMS, AL_MARGEM_SUBST, NR_SERIE_NF, VL_ROYALTIE, VL_IPI, CD_TIPO_EMBALAGEM) SELECT                     " & Codigo_Usuario & " , 'ENO',      CD_LOTE, DS_OBS, DS_OBS_ITEM, 1,           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_VENDEDOR, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA, 	       DT_EMISSAO, DT_SAIDA,   NR_DOCUMENTO, 0,               NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL,    VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, " & _
                                "	     VL_PIS, VL_COFINS, VL_FRETE, VL_SEGURO, VL_OUTRAS,  VL_DESCONTO_RATEADO, VL_DESCONTO_ITEM, VL_FUNRURAL, AL_ICMS, AL_MARGEM_SUBST, NR_SERIE_NF, VL_ROYALTIE, VL_IPI, CD_TIPO_EMBALAGEM FROM DBO.SRE_REL_OUTRAS_ENTRADAS WHERE (" & Ds_Sql & ")")


            frm_Principal.st_Status.Text = "Aguarde... Gerando Dados Compras Notas de Entradas."
            Application.DoEvents()

            ' Purchase notes, origin 'ENC', operation 1. DT_ENTRADA fills both date columns, so
            ' the emission date in the output for purchases is the entry date. Freight comes from
            ' VL_FRETENF.
            CnBanco.Execute("INSERT INTO DBO.TMP_REL_FISCAL(CD_USUARIO,          DS_ORIGEM, CD_LOTE, DS_OBS, DS_OBS_ITEM, CD_OPERACAO, CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA_OPERACAO, DT_EMISSAO, DT_ENTREGA, NR_DOCUMENTO, NR_CUPOM_FISCAL, NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL_NF, VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBSTITUICAO, VL_PIS, VL_COFINS, VL_FRETE,  " & _
                        " VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_DESCONTO_ITEM, VL_FUNRURAL, AL_ICMS, AL_MARGEM_SUBST, NR_SERIE_NF, VL_IPI, VL_DESPESAS_ACESSORIAS) SELECT     				" & Codigo_Usuario & " ,'ENC',      CD_LOTE, DS_OBS, DS_OBS_ITEM, 1,           CD_NCM, CD_EX, CD_LANCAMENTO, CD_ITEM, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DS_SUBGRUPO, DS_GRUPO, CD_CME, CD_ENTIDADE, CD_TRANSPORTADOR, CD_CARTEIRA, CD_FORMA_PAGAMENTO, DS_MATERIAL, DS_UNIDADE, DS_CFOP, DS_NATUREZA,          DT_ENTRADA, DT_ENTRADA, NR_DOCUMENTO, 0,               NR_QUANTIDADE, NR_PLACA, VL_UNITARIO, VL_TOTAL_PRODUTOS, VL_TOTAL,    VL_BASE_ICMS, VL_BASE_ICMS_SUBST, VL_ICMS, VL_ICMS_SUBST, 	" & _
                                  "   VL_PIS, VL_COFINS, VL_FRETENF, VL_SEGURO, VL_OUTRAS, VL_DESCONTO, VL_DESCONTO_ITEM, VL_FUNRURAL, AL_ICMS, AL_MARGEM_SUBST, NR_SERIE_NF, VL_IPI, VL_DESPESAS_ACESSORIAS FROM DBO.SRE_REL_COMPRAS WHERE (" & Ds_Sql & ")")

            ' The server's date and time make each file name unique. Slashes are replaced because
            ' Windows would read them as folder separators.
            Dim _Str_Arquivo_Auxiliar As String = Busca_DataHora_Servidor(1)
            _Str_Arquivo_Auxiliar = Replace(_Str_Arquivo_Auxiliar, "/", "_")

            ' The name uses Variaveis.Dt_Inicial and Dt_Final, not the text boxes the filters were
            ' built from, plus the timestamp.
            Ds_Nome_Arquivo = Ds_Caminho_Padrao & "Relatorio_Fiscal_Entradas_Saidas__" & Variaveis.Dt_Inicial & "--" & Variaveis.Dt_Final & "___" & _Str_Arquivo_Auxiliar & ".txt"

            ' CreateText would overwrite anyway; deleting first makes the replacement explicit
            ' when the same name already exists.
            If IO.File.Exists(Ds_Nome_Arquivo) = True Then
                File.Delete(Ds_Nome_Arquivo)
            End If

            Txt = IO.File.CreateText(Ds_Nome_Arquivo)

            Dim Rst_Rel As New ADODB.Recordset
            With Rst_Rel
                .ActiveConnection = Variaveis.CnBanco
                ' 3 is adUseClient, the same as the totals recordset. A client cursor is what
                ' makes RecordCount return the real row count used for the empty check and the
                ' progress bar maximum.
                .CursorLocation = 3
            End With

            Dim Rst_Rel_Totais As New ADODB.Recordset
            With Rst_Rel_Totais
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With Rst_Rel
                ' One row per document, where a document is its origin, launch and number: each
                ' origin's launches are counted apart, so a receipt and an other note may share both.
                Ds_Sql_Consulta = " SELECT NR_DOCUMENTO, CD_LANCAMENTO, DS_ORIGEM FROM TMP_REL_FISCAL WHERE CD_USUARIO = " & Variaveis.Codigo_Usuario & " GROUP BY CD_LANCAMENTO, NR_DOCUMENTO, DS_ORIGEM ORDER BY CD_LANCAMENTO"
                .Open(Ds_Sql_Consulta, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                ' The four type-0 lines describe the column layout of the record types 1, 2, 3 and
                ' 9 that follow, and are written once only when there is at least one document.
                If .RecordCount > 0 Then
                    Progress_Bar.Maximum = .RecordCount
                    Ds_Linha = "|0|1|FILIAL|DOCUMENTO|ORIGEM|DATA_EMISSAO|ENTIDADE|"
                    Ds_Linha += vbNewLine & "|0|2|CODIGO_NCM|CODIGO_MATERIAL|DS_MATERIAL|UNIDADE|VALOR_UNITARIO|QUANTIA|DESCONTO|ICMS|VL_ICMS_ST|VALOR_PIS|VALOR_COFINS|VALOR_ISS|"
                    Ds_Linha += vbNewLine & "|0|3|TOTAL_ICMS|TOTAL_ICMS_ST|TOTAL_PIS|TOTAL_COFINS|TOTAL_ISS|TOTAL_FRETE|TOTAL_IPI|TOTAL_FUNRURAL|TOTAL_ROYALTIE|TOTAL_QUANTIDADE|TOTAL_VALOR_PRODUTOS|TOTAL_DESCONTOS|TOTAL_FINAL_NOTA|"
                    Ds_Linha += vbNewLine & "|0|9|VALOR_TOTAL_PRODUTOS_SERVICOS|QUANTIDADE_TOTAL|DESCONTOS|TOTAL_FRETE|TOTAL_IPI|TOTAL_FUNRURAL|TOTAL_ROYALTIE|TOTAL_FINAL_NOTAS|"
                    Txt.WriteLine(Ds_Linha)
                Else
                    ' With no documents the file is closed with nothing written, so an empty file
                    ' stays on disk, and the method returns without touching the TreeView.
                    .Close()
                    Txt.Close()
                    Procedures.Loading_Fim()
                    MsgBox("Não Foram Encontrados Dados no Período Informado.", MsgBoxStyle.Information, "TalneTix")
                    Exit Sub
                End If
                .MoveFirst()
                While Not .EOF
                    With Rst_Rel_Totais
                        ' The inner join leaves out any staged row whose CD_ENTIDADE has no match
                        ' in TBL_ENTIDADES. Those rows are then missing from both the item lines
                        ' and the totals. A document none of whose rows matches is left out.
                        Ds_Sql_Consulta = " SELECT A.*, DS_ENTIDADE FROM TMP_REL_FISCAL A INNER JOIN TBL_ENTIDADES B ON A.CD_ENTIDADE = B.CD_ENTIDADE " &
                             " WHERE A.CD_USUARIO = " & Variaveis.Codigo_Usuario & " AND A.NR_DOCUMENTO = " & Rst_Rel.Fields("NR_DOCUMENTO").Value & " AND CD_LANCAMENTO = " & Rst_Rel.Fields("CD_LANCAMENTO").Value & " AND A.DS_ORIGEM = ?"
                        ' DS_ORIGEM goes in as a three-character parameter, while the numeric
                        ' document and launch values are concatenated into the text.
                        Dim Cmd As New ADODB.Command
                        Cmd.ActiveConnection = CnBanco
                        Cmd.CommandText = Ds_Sql_Consulta
                        Cmd.Parameters.Append(Cmd.CreateParameter("DS_ORIGEM", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 3, Rst_Rel.Fields("DS_ORIGEM").Value))
                        .Open(Cmd, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        ' When the entity join drops every row of a document, no lines are written
                        ' for it. This branch must close the recordset and advance Rst_Rel itself,
                        ' because Continue While skips the Close and MoveNext at the end of the
                        ' loop body.
                        If .RecordCount = 0 Then
                            .Close()
                            Rst_Rel.MoveNext()
                            Continue While
                        End If

                        'Zera as Variáveis da Nota.
                        Ns_Total_Produtos_NF = 0
                        Ns_Quantidade_NF = 0
                        Ns_Desconto_NF = 0
                        Ns_ICMS_NF = 0
                        Ns_ICMS_Trib_NF = 0
                        Ns_PIS_NF = 0
                        Ns_COFINS_NF = 0
                        Ns_ISS_NF = 0
                        Ns_Frete_NF = 0
                        Ns_IPI_NF = 0
                        Ns_Funrural_NF = 0
                        Ns_Royalty_NF = 0
                        Ns_Total_Nota_NF = 0

                        ' The type-1 header takes branch, document, origin, emission date and
                        ' entity name from the first item row, so all rows of a document are
                        ' expected to share them.
                        .MoveFirst()
                        Ds_Linha = "|1|"
                        Ds_Linha &= .Fields("CD_FILIAL").Value
                        Ds_Linha += "|"
                        Ds_Linha &= .Fields("NR_DOCUMENTO").Value
                        Ds_Linha += "|"
                        Ds_Linha &= .Fields("DS_ORIGEM").Value
                        Ds_Linha += "|"
                        Ds_Linha &= .Fields("DT_EMISSAO").Value
                        Ds_Linha += "|"
                        Ds_Linha &= .Fields("DS_ENTIDADE").Value
                        Ds_Linha += "|"
                        Txt.WriteLine(Ds_Linha)
                        ' One type-2 line per staged item. The same row's values are added into
                        ' the document accumulators before the line is written.
                        While Not .EOF
                            Ds_Linha = "|2|"
                            Ds_Linha &= .Fields("CD_NCM").Value
                            Ds_Linha += "|"
                            Ds_Linha &= .Fields("CD_MATERIAL").Value
                            Ds_Linha += "|"
                            Ds_Linha &= .Fields("DS_MATERIAL").Value
                            Ds_Linha += "|"
                            Ds_Linha &= .Fields("DS_UNIDADE").Value
                            Ds_Linha += "|"
                            Ds_Linha &= .Fields("VL_UNITARIO").Value
                            Ds_Linha += "|"
                            Ds_Linha &= .Fields("NR_QUANTIDADE").Value
                            Ds_Linha += "|"
                            Ds_Linha &= .Fields("VL_DESCONTO").Value
                            Ds_Linha += "|"
                            Ds_Linha &= .Fields("VL_ICMS").Value
                            Ds_Linha += "|"
                            Ds_Linha &= .Fields("VL_ICMS_SUBSTITUICAO").Value
                            Ds_Linha += "|"
                            Ds_Linha &= .Fields("VL_PIS").Value
                            Ds_Linha += "|"
                            Ds_Linha &= .Fields("VL_COFINS").Value
                            Ds_Linha += "|"
                            Ds_Linha &= .Fields("VL_ISS").Value
                            Ds_Linha += "|"

                            ' Goods rows fill VL_TOTAL_PRODUTOS and service rows fill
                            ' VL_TOTAL_SERVICOS, so adding both gives one products-or-services
                            ' total per document.
                            Ns_Total_Produtos_NF += .Fields("VL_TOTAL_PRODUTOS").Value + .Fields("VL_TOTAL_SERVICOS").Value
                            Ns_Quantidade_NF += .Fields("NR_QUANTIDADE").Value
                            Ns_Desconto_NF += .Fields("VL_DESCONTO").Value
                            Ns_ICMS_NF += .Fields("VL_ICMS").Value
                            Ns_ICMS_Trib_NF += .Fields("VL_ICMS_SUBSTITUICAO").Value
                            Ns_PIS_NF += .Fields("VL_PIS").Value
                            Ns_COFINS_NF += .Fields("VL_COFINS").Value
                            Ns_ISS_NF += .Fields("VL_ISS").Value
                            Ns_Frete_NF += .Fields("VL_FRETE").Value
                            Ns_IPI_NF += .Fields("VL_IPI").Value
                            Ns_Funrural_NF += .Fields("VL_FUNRURAL").Value
                            Ns_Royalty_NF += .Fields("VL_ROYALTIE").Value
                            Ns_Total_Nota_NF += .Fields("VL_TOTAL_NF").Value

                            Txt.WriteLine(Ds_Linha)
                            .MoveNext()
                        End While

                        ' The type-3 line follows the order of the |0|3| layout line: taxes,
                        ' freight, IPI, Funrural, royalty, then quantity, products, discounts and
                        ' the note total.
                        Ds_Linha = "|3|"
                        Ds_Linha &= Ns_ICMS_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_ICMS_Trib_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_PIS_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_COFINS_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_ISS_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_Frete_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_IPI_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_Funrural_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_Royalty_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_Quantidade_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_Total_Produtos_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_Desconto_NF
                        Ds_Linha += "|"
                        Ds_Linha &= Ns_Total_Nota_NF
                        Ds_Linha += "|"
                        Txt.WriteLine(Ds_Linha)

                        'Totais Geral.
                        Ns_Total_Produtos_Geral += Ns_Total_Produtos_NF
                        ' Only these eight document totals flow into the grand totals; the
                        ' per-note ICMS, ICMS ST, PIS, COFINS and ISS values end at the type-3
                        ' line.
                        Ns_Quantidade_Geral += Ns_Quantidade_NF
                        Ns_Desconto_Geral += Ns_Desconto_NF
                        Ns_Frete_Geral += Ns_Frete_NF
                        Ns_IPI_Geral += Ns_IPI_NF
                        Ns_Funrural_Geral += Ns_Funrural_NF
                        Ns_Royalty_Geral += Ns_Royalty_NF
                        Ns_Total_Geral += Ns_Total_Nota_NF
                    End With
                    ' Closed after each document so the same recordset object can be opened again
                    ' with the next document's command.
                    Rst_Rel_Totais.Close()
                    .MoveNext()
                End While
                ' Final type-9 line, matching the |0|9| layout order, written once after all
                ' documents.
                Ds_Linha = "|9|"
                Ds_Linha &= Ns_Total_Produtos_Geral
                Ds_Linha += "|"
                Ds_Linha &= Ns_Quantidade_Geral
                Ds_Linha += "|"
                Ds_Linha &= Ns_Desconto_Geral
                Ds_Linha += "|"
                Ds_Linha &= Ns_Frete_Geral
                Ds_Linha += "|"
                Ds_Linha &= Ns_IPI_Geral
                Ds_Linha += "|"
                Ds_Linha &= Ns_Funrural_Geral
                Ds_Linha += "|"
                Ds_Linha &= Ns_Royalty_Geral
                Ds_Linha += "|"
                Ds_Linha &= Ns_Total_Geral
                Txt.WriteLine(Ds_Linha)
            End With
            Rst_Rel.Close()

            Dt_Data_Final = Now
            ' Elapsed time from the start of the run. For example, 2.5 seconds is shown as
            ' 2.500000 with the current culture's decimal separator.
            span = Dt_Data_Final.Subtract(Dv_Data_Inicial)

            Procedures.Loading_Fim()
            MsgBox("Processo Concluído Com Sucesso.", MsgBoxStyle.Information, "TalneTix")

            ' The summary is appended to whatever the TreeView already holds; the empty node
            ' separates this run from the next.
            TreeView.Nodes.Add("Informações da Geração do Arquivo")
            TreeView.Nodes.Add("Arquivo Gerado: " & Variaveis.Ds_Nome_Arquivo & "")
            TreeView.Nodes.Add("Tempo decorrido: " & span.TotalSeconds.ToString("0.000000") & " segundos")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            TreeView.Nodes.Add("")

            ' The file is closed only after the message and TreeView updates, so its contents are
            ' complete on disk only from this point.
            Txt.Close()

        Catch ex As Exception
            ' Closes the file if it had been created, then clears the loading indicator so the
            ' form is not left in a busy state.
            If Txt IsNot Nothing Then Txt.Close()
            Procedures.Loading_Fim()
            ' The error message is reported together with this method's name and the form's name.
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class
