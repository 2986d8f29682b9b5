Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Repositorio.Materiais
Imports Mivorio.Empresarial.Entities.Materiais
Imports System.IO
Imports prj_PDV.Variaveis
Imports System.Text
Imports Mivorio.Empresarial.Entities

Partial Public Class GeracaoRegistrosPaf
    Private ReadOnly _dadosFilial As Object
    Private _estoquesParciais As List(Of MaterialDadosEstoqueParcial)
    Private ReadOnly _dataFinal As String
    Private ReadOnly _dataInicial As String
    Private ReadOnly _impressoraECF As Mivorio.Empresarial.Entities.PDV.Impressora
    Private ReadOnly _arquivoPAF As StreamWriter
    Private ReadOnly _gerarEstoqueParcial As Boolean
    Private ReadOnly _limparEvidencias As Boolean
    Private ReadOnly _tabelasPAF As New List(Of String)
    Private ReadOnly _gerarRegistrosProdutos As Boolean
    Private ReadOnly _nomeProgramas As New List(Of String)
    Private ReadOnly _repositorioMateriais As New MaterialRepositorio(RepositorioBaseEmpresarial.ObterInstancia)
    Private ReadOnly _caminhoArquivo As String
    Private ReadOnly _versao As String = String.Empty
    Private ReadOnly _davEmitido As Boolean
    Private _integridadeDadosPaf As Boolean = False
    Private _evidenciasECFs As New List(Of Integer)
    Private _evidenciasNotas As New List(Of Integer)
    Private _evidenciasCupom As New List(Of Integer)
    Private _evidenciasEstoque As New List(Of Integer)
    Private _evidenciasReducaoZ As New List(Of Integer)
    Private _evidenciasMateriais As New List(Of Integer)
    Private _evidenciasOrcamento As New List(Of Integer)
    Private _evidenciasItensNotas As New List(Of Integer)
    Private _evidenciaISSReducaoZ As New List(Of Integer)
    Private _evidenciasItensCupom As New List(Of Integer)
    Private _evidenciaICMSReducaoZ As New List(Of Integer)
    Private _evidenciasOutrasNotas As New List(Of Integer)
    Private _evidenciasOrdensServico As New List(Of Integer)
    Private _evidenciasItensOrcamento As New List(Of Integer)
    Private _evidenciasMeiosPagamento As New List(Of DateTime)
    Private _evidenciasDemaisDocumentos As New List(Of Integer)
    Private _evidenciasItensOutrasNotas As New List(Of Integer)
    Private _evidenciasServicosOrcamento As New List(Of Integer)
    Private _evidenciasItensOrcamentoLOG As New List(Of Integer)
    Private _evidenciasItensOrdensServico As New List(Of Integer)
    Private _evidenciasServicosOrdensServico As New List(Of Integer)

    ''' <summary>
    ''' Evidence clearing stays off unless the caller passes True.
    ''' </summary>
    Sub New(dataIncial As String, dataFinal As String, gerarRegistrosProdutos As Boolean, gerarEstoqueParcial As Boolean, Optional limparEvidencias As Boolean = False)
        _dataFinal = dataFinal
        _dataInicial = dataIncial
        _gerarRegistrosProdutos = gerarRegistrosProdutos
        _gerarEstoqueParcial = gerarEstoqueParcial
        _limparEvidencias = limparEvidencias

        _dadosFilial = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(RetornarSqlBuscarDadosFilial())

        ' A printer code of "0" means none is set, so the code held by frm_Principal is used
        ' instead.
        _impressoraECF = New Mivorio.Empresarial.Repositorio.PDV.PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia).ObterImpressora(If(Cd_Impressora = "0", frm_Principal.codigoImpressoraRecuperado, Cd_Impressora))

        ' The file name is the ECF national code, then the last 14 characters of the manufacture
        ' number (the whole value if shorter), then the start date with "/", ":" and spaces
        ' removed. So a "dd/MM/yyyy HH:mm" value contributes only its digits.
        _caminhoArquivo = String.Format("{0}\PafEcf\{1}{2}{3}.txt",
                                        My.Application.Info.DirectoryPath,
                                        Nr_Codigo_Nacional_ECF,
                                        Right(Nr_Fabricacao, 14),
                                        Replace(Replace(Replace(_dataInicial, "/", ""), ":", ""), " ", ""))
        ' This must come after _caminhoArquivo is set, because CriarArquivoPAF reads that path.
        _arquivoPAF = CriarArquivoPAF()

        GerarListaTabelasPaf()
        GerarListaNomeProgrmasPaf()
    End Sub

    ''' <summary>
    ''' This overload leaves product records, partial stock and evidence clearing at False and sets
    ''' only the version and the DAV flag.
    ''' </summary>
    Sub New(versao As String, dataIncial As String, dataFinal As String, davEmitido As Boolean)
        _versao = versao
        _dataFinal = dataFinal
        _dataInicial = dataIncial
        _davEmitido = davEmitido

        _dadosFilial = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(RetornarSqlBuscarDadosFilial())

        _impressoraECF = New Mivorio.Empresarial.Repositorio.PDV.PdvRepositorio(RepositorioBaseEmpresarial.ObterInstancia).ObterImpressora(If(Cd_Impressora = "0", frm_Principal.codigoImpressoraRecuperado, Cd_Impressora))

        _caminhoArquivo = String.Format("{0}\PafEcf\{1}{2}{3}.txt",
                                        My.Application.Info.DirectoryPath,
                                        Nr_Codigo_Nacional_ECF,
                                        Right(Nr_Fabricacao, 14),
                                        Replace(Replace(Replace(_dataInicial, "/", ""), ":", ""), " ", ""))
        _arquivoPAF = CriarArquivoPAF()

        GerarListaTabelasPaf()
        GerarListaNomeProgrmasPaf()
    End Sub

    Private Function VerificarRegistros() As Boolean
        ' When the count is zero, the notice becomes the file's content and False is returned. The
        ' writer stays open here.
        If RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(RetornaSqlPesquisaRegistros()) = 0 Then
            _arquivoPAF.Write("Não há dados disponíveis para geração do arquivo eletrônico solicitado.")
            Return False
        End If
        Return True
    End Function

    Private Function CriarArquivoPAF() As Object
        ' The writer below opens in append mode, so an earlier file with the same name is deleted
        ' first. Otherwise a rerun would add to old content.
        If File.Exists(_caminhoArquivo) Then File.Delete(_caminhoArquivo)
        ' Encoding.UTF8 makes the writer emit a byte order mark at the start of the new empty
        ' file.
        Return New StreamWriter(_caminhoArquivo, True, Encoding.UTF8)
    End Function

    ''' <summary>
    ''' Each constructor calls this once, so the list holds no duplicates.
    ''' </summary>
    Private Sub GerarListaTabelasPaf()
        _tabelasPAF.Add("TBL_PDV")
        _tabelasPAF.Add("TBL_PDV_ITENS")
        _tabelasPAF.Add("TBL_PDV_IMPRESSORAS")
        _tabelasPAF.Add("TBL_MATERIAIS")
        _tabelasPAF.Add("TBL_MATERIAIS_ESTOQUE")
        _tabelasPAF.Add("TBL_ORCAMENTOS")
        _tabelasPAF.Add("TBL_ORCAMENTOS_ITENS")
        _tabelasPAF.Add("TBL_ORCAMENTOS_SERVICOS")
        _tabelasPAF.Add("TBL_ORDEM_SERVICO")
        _tabelasPAF.Add("TBL_ORDEM_SERVICO_ITENS")
        _tabelasPAF.Add("TBL_ORDEM_SERVICO_SERVICOS")
        _tabelasPAF.Add("TBL_PDV_REDUCAO_Z")
        _tabelasPAF.Add("TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS")
        _tabelasPAF.Add("TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN")
        _tabelasPAF.Add("TBL_PDV_MEIO_PAGAMENTO")
        _tabelasPAF.Add("TBL_PDV_DEMAIS_DOCUMENTOS")
        _tabelasPAF.Add("TBL_NOTAS_FATURAMENTO")
        _tabelasPAF.Add("TBL_NOTAS_FATURAMENTO_ITENS")
        _tabelasPAF.Add("TBL_NOTAS_EMITIDAS")
        _tabelasPAF.Add("TBL_NOTAS_EMITIDAS_ITENS")
        _tabelasPAF.Add("TBL_ORCAMENTOS_ITENS_LOG")
        _tabelasPAF.Add("TBL_AUDITORIA_DIARIA")
    End Sub

    Private Sub GerarListaNomeProgrmasPaf()
        _nomeProgramas.Add("PDV")
        _nomeProgramas.Add("Mivorio")
        _nomeProgramas.Add("Empresarial")
        _nomeProgramas.Add("Atualizador")
        _nomeProgramas.Add("SQLServerCEIP")
        _nomeProgramas.Add(".Net SqlClient Data Provider")
    End Sub

    ''' <summary>
    ''' This runs LimparEvidenciasRegistrosPAF without checking _limparEvidencias.
    ''' </summary>
    Public Sub AcionaAtalhoLimparEvidenciasPAF()
        LimparEvidenciasRegistrosPAF()
    End Sub

    ''' <summary>The file written by Gerar / GerarRegistrosMeiosPagamento.</summary>
    Public Function ObterCaminhoArquivoRegistroPaf() As String
        Return _caminhoArquivo
    End Function

    ''' <summary>
    ''' Checks the evidences, then writes every record of the period and closes the file. With no
    ''' data in the period the file holds only the notice. False when an error stopped it.
    ''' </summary>
    Public Function Gerar() As Boolean
        Try
            BuscarEvidenciasPAF()
            If VerificarRegistros() Then
                Gerar_Registros_A2()
                If _gerarRegistrosProdutos Then
                    Gerar_Registros_P2()
                    Gerar_Registros_E2()
                    Gerar_Registros_E3()
                End If
                If _versao = "2.00" Then
                    Gerar_Registros_D2_Versao_200()
                    Gerar_Registros_D3_Versao_200()
                    Gerar_Registros_D4_Versao_200()
                Else
                    Gerar_Registros_D2()
                    Gerar_Registros_D3()
                    Gerar_Registros_D4()
                End If
                Gerar_Registros_R01()
                Gerar_Registros_R02()
                Gerar_Registros_R03()
                Gerar_Registros_R04()
                Gerar_Registros_R05()
                Gerar_Registros_R06()
                Gerar_Registros_R07()
                Gerar_Registros_J1()
                Gerar_Registros_J2()
            End If
            ' A register that failed closed the file (and told why): then nothing was generated.
            Dim Gerado As Boolean = _arquivoPAF.BaseStream IsNot Nothing
            _arquivoPAF.Close()
            frm_Principal.lbl_Produto.Text = ""
            frm_Principal.st_Status.Text = "Pronto."
            Return Gerado
        Catch ex As Exception
            _arquivoPAF.Close()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return False
        End Try
    End Function

    ''' <summary>Only the A2 records (payments by day) of the period, for the payments report of the PAF-NFC-e.</summary>
    Public Function GerarRegistrosMeiosPagamento() As Boolean
        Try
            _evidenciasMeiosPagamento = New List(Of DateTime)
            If VerificarRegistros() Then Gerar_Registros_A2()
            _arquivoPAF.Close()
            Return True
        Catch ex As Exception
            _arquivoPAF.Close()
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Re-stamps the integrity hash (DS_MD5_INTEGRIDADE) of every PAF table, so that no row shows
    ''' as changed outside the program any longer (the shortcut of the PAF screens).
    ''' </summary>
    Private Sub LimparEvidenciasRegistrosPAF()
        For Each Tabela As String In _tabelasPAF
            frm_Principal.st_Status.Text = "Aguarde... Limpando Evidências - " & Tabela & "."
            Application.DoEvents()
            GravarMD5("1 = 1", Tabela, "")
        Next
    End Sub

    ''' <summary>Partial stock: only the materials sold in the period (the E2/E3 records of a partial inventory).</summary>
    Private Sub Get_Estoque_Parcial()
        Dim Codigos As New List(Of String)
        Dim Rs As New ADODB.Recordset
        Rs.Open("SELECT DISTINCT CD_MATERIAL FROM DBO.SEL_PDV_ITENS WHERE CD_IMPRESSORA = " & _impressoraECF.Codigo & " AND " & Periodo("DT_LANCAMENTO"), ConexaoBd.CnBanco)
        While Not Rs.EOF
            Codigos.Add(CStr(Rs.Fields("CD_MATERIAL").Value))
            Rs.MoveNext()
        End While
        Rs.Close()
        _estoquesParciais = If(Codigos.Count = 0, New List(Of Mivorio.Empresarial.Entities.Materiais.MaterialDadosEstoqueParcial), _repositorioMateriais.RetornarDadosEstoqueParcial(Codigo_Usuario, String.Join(";", Codigos)))
    End Sub

    Private Function GerarFiltroEstoqueParcial() As String
        If _estoquesParciais Is Nothing OrElse _estoquesParciais.Count = 0 Then Return "AND 1 = 0"
        Return "AND CD_MATERIAL IN (" & String.Join(", ", _estoquesParciais.Select(Function(x) x.CodigoMaterial)) & ")"
    End Function

    Private Function Periodo(ByVal Campo As String) As String
        Return String.Format("CONVERT(DATE, {0}) BETWEEN CONVERT(DATETIME, '{1}', 102) AND CONVERT(DATETIME, '{2}', 102)",
                             Campo, Format(CDate(_dataInicial), "yyyy-MM-dd"), Format(CDate(_dataFinal), "yyyy-MM-dd"))
    End Function

    ''' <summary>How many sales and Z reductions the printer has in the period.</summary>
    Private Function RetornaSqlPesquisaRegistros() As String
        Return "SELECT (SELECT COUNT(*) FROM DBO.TBL_PDV WHERE CD_IMPRESSORA = " & _impressoraECF.Codigo & " AND " & Periodo("DT_LANCAMENTO") & ") + " &
               "(SELECT COUNT(*) FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = " & _impressoraECF.Codigo & " AND " & Periodo("DT_MOVIMENTO") & ") AS NR_REGISTROS"
    End Function

    ''' <summary>A2: every payment of the printer's receipts in the period (document type 1, fiscal receipt), less the change given.</summary>
    Private Function RetornarSqlPesquisaRegistroPAFA2() As String
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT M.DT_LANCAMENTO, M.DS_FORMA_PAGAMENTO_ECF, 1 AS CD_TIPO_DOCUMENTO, M.VL_LANCAMENTO - ISNULL(M.VL_TROCO, 0) AS VL_TOTAL_CUPOM, P.NR_CPFCNPJ, P.NR_CUPOM_FISCAL ")
        sql.AppendLine("FROM DBO.SEL_PDV_MEIOS_DE_PAGAMENTO M INNER JOIN DBO.TBL_PDV P ON P.CD_PDV = M.CD_LANCAMENTO ")
        sql.AppendLine("WHERE M.CD_IMPRESSORA = " & _impressoraECF.Codigo & " AND " & Periodo("M.DT_LANCAMENTO"))
        sql.AppendLine("ORDER BY M.DT_LANCAMENTO, P.NR_CUPOM_FISCAL")
        Return sql.ToString()
    End Function

    ''' <summary>
    ''' R03: the totals of each Z reduction of the period: "ICMS" and "ISSQN" one row per rate,
    ''' "" the reduction's fixed totals.
    ''' </summary>
    Private Function RetornarSqlPesquisaRegistroPAFR03(ByVal Tributo As String) As String
        Dim sql As New StringBuilder
        Select Case Tributo
            Case "ICMS"
                sql.AppendLine("SELECT Z.NR_CONTADOR_REDUCAO_Z, A.* FROM DBO.TBL_PDV_REDUCAO_Z Z INNER JOIN DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS A ON A.CD_LANCAMENTO = Z.CD_LANCAMENTO ")
            Case "ISSQN"
                sql.AppendLine("SELECT Z.NR_CONTADOR_REDUCAO_Z, A.* FROM DBO.TBL_PDV_REDUCAO_Z Z INNER JOIN DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN A ON A.CD_LANCAMENTO = Z.CD_LANCAMENTO ")
            Case Else
                sql.AppendLine("SELECT Z.* FROM DBO.TBL_PDV_REDUCAO_Z Z ")
        End Select
        sql.AppendLine("WHERE Z.CD_IMPRESSORA = " & _impressoraECF.Codigo & " AND " & Periodo("Z.DT_MOVIMENTO"))
        sql.AppendLine(If(Tributo = "", "ORDER BY Z.NR_CONTADOR_REDUCAO_Z", "ORDER BY Z.NR_CONTADOR_REDUCAO_Z, A.CD_ITEM"))
        Return sql.ToString()
    End Function

    ''' <summary>R04: the fiscal receipts of the printer in the period, with the subtotal before and the total after discount/surcharge, and the buyer (the CPF/CNPJ and name typed on the receipt, else its customer).</summary>
    Private Function RetornarSqlPesquisaRegistroPAFR04() As String
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT CD_PDV, CD_STATUS, ISNULL(NULLIF(DS_ENTIDADE_PDV, ''), DS_ENTIDADE) AS DS_ENTIDADE, DT_CUPOM_FISCAL, NR_CONTADOR_CUPOM_FISCAL, NR_CUPOM_FISCAL, NR_CPFCNPJ, ")
        sql.AppendLine("       CASE WHEN X_INFORMOU_CPFCNPJ_CUPOM THEN NR_CPFCNPJ ELSE NR_CPFCNPJ_ENTIDADE END AS NR_CPFCNPJ_ENTIDADE, ")
        sql.AppendLine("       ISNULL(VL_DESCONTO, 0) AS VL_DESCONTO, ISNULL(VL_ACRESCIMO, 0) AS VL_ACRESCIMO, ")
        sql.AppendLine("       ISNULL(VL_TOTAL_CUPOM, 0) + ISNULL(VL_DESCONTO, 0) - ISNULL(VL_ACRESCIMO, 0) AS SubTotalReal, ISNULL(VL_TOTAL_CUPOM, 0) AS TotalReal ")
        sql.AppendLine("FROM DBO.SEL_PDV ")
        sql.AppendLine("WHERE CD_IMPRESSORA = " & _impressoraECF.Codigo & " AND NR_CUPOM_FISCAL IS NOT NULL AND " & Periodo("DT_LANCAMENTO"))
        sql.AppendLine("ORDER BY NR_CUPOM_FISCAL")
        Return sql.ToString()
    End Function

    ''' <summary>R05: the items of those receipts, with the net value of each item.</summary>
    Private Function RetornarSqlPesquisaRegistroPAFR05() As String
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT I.*, I.VL_LIQUIDO + ISNULL(I.VL_ACRESCIMO_ITEM, 0) AS VALOR_TOTAL_LIQUIDO_ITEM, P.VL_ACRESCIMO, M.CD_TIPO_ITEM, ")
        sql.AppendLine("       ISNULL(" & RetornarSqlIndiceAliquotaReducaoZ("ICMS", "I.AL_ICMS") & ", I.CD_ITEM) AS CD_ITEM_ALIQUOTA_ICMS, ")
        sql.AppendLine("       ISNULL(" & RetornarSqlIndiceAliquotaReducaoZ("ISSQN", "I.AL_ISS") & ", I.CD_ITEM) AS CD_ITEM_ALIQUOTA_ISS ")
        sql.AppendLine("FROM DBO.SEL_PDV_ITENS I INNER JOIN DBO.TBL_PDV P ON P.CD_PDV = I.CD_PDV LEFT JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = I.CD_MATERIAL ")
        sql.AppendLine("WHERE I.CD_IMPRESSORA = " & _impressoraECF.Codigo & " AND I.NR_CUPOM_FISCAL IS NOT NULL AND " & Periodo("I.DT_LANCAMENTO"))
        sql.AppendLine("ORDER BY I.NR_CUPOM_FISCAL, I.CD_ITEM")
        Return sql.ToString()
    End Function

    ''' <summary>The printer's index of the item's rate, as the Z reduction of the item's day recorded it.</summary>
    Private Function RetornarSqlIndiceAliquotaReducaoZ(ByVal Tributo As String, ByVal Aliquota As String) As String
        Return "(SELECT MAX(CAST(A.NR_INDICE_ECF AS INT)) FROM DBO.TBL_PDV_REDUCAO_Z Z INNER JOIN DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_" & Tributo & " A ON A.CD_LANCAMENTO = Z.CD_LANCAMENTO " &
               "WHERE Z.CD_IMPRESSORA = I.CD_IMPRESSORA AND CONVERT(DATE, Z.DT_MOVIMENTO) = CONVERT(DATE, I.DT_LANCAMENTO) AND A.NR_ALIQUOTA = " & Aliquota & ")"
    End Function

    ''' <summary>R06: the other documents the printer issued in the period (non-fiscal, management reports, ...).</summary>
    Private Function RetornarSqlPesquisaRegistroPAFR06() As String
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT D.* FROM DBO.TBL_PDV_DEMAIS_DOCUMENTOS D ")
        sql.AppendLine("WHERE D.NR_SERIE = '" & Replace(_impressoraECF.Serie & "", "'", "''") & "' AND " & Periodo("D.DT_FINAL"))
        sql.AppendLine("ORDER BY D.NR_COO")
        Return sql.ToString()
    End Function

    ''' <summary>R07: the payments of the receipts and of the other documents of the period.</summary>
    Private Function RetornarSqlPesquisaRegistroPAFR07() As String
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT M.*, D.CD_STATUS, NULL AS CO_ORIGEM, 'RV' AS DS_ORIGEM, D.NR_CONTADOR_CUPOM_FISCAL AS NR_CCF, NULL AS NR_GNF ")
        sql.AppendLine("FROM DBO.SEL_PDV_MEIOS_DE_PAGAMENTO M LEFT JOIN DBO.TBL_PDV D ON D.CD_PDV = M.CD_LANCAMENTO ")
        sql.AppendLine("WHERE M.CD_IMPRESSORA = " & _impressoraECF.Codigo & " AND " & Periodo("M.DT_LANCAMENTO"))
        sql.AppendLine("ORDER BY M.NR_DOCUMENTO")
        Return sql.ToString()
    End Function

    ''' <summary>J1: the NFC-e (model 65) the printer issued in the period, one row per note.</summary>
    Private Function RetornarSqlPesquisaRegistroPAFJ1() As String
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT P.CD_PDV AS Codigo, P.DT_CUPOM_FISCAL AS Data_Emissao, P.DS_ENTIDADE AS Ds_Cliente, P.CD_STATUS AS Indicador_Cancelamento, ")
        sql.AppendLine("       CASE WHEN ISNULL(P.VL_DESCONTO, 0) > 0 THEN 'D' ELSE 'A' END AS Indicador_DescontoAcrescimo, 'V' AS Indicador_Tipo_Desconto, 'V' AS Indicador_Tipo_Acrescimo, ")
        sql.AppendLine("       P.NR_CPFCNPJ_ENTIDADE AS NR_CPFCNPJ_Cliente, F.NR_CPFCNPJ AS NR_CPFCNPJ_Emissor, P.NR_CHAVE_NFE AS Nr_Chave_Nota, P.NR_CUPOM_FISCAL AS Nr_Nota, P.NR_SERIE AS Serie_Nota, 65 AS Tipo_Documento, ")
        sql.AppendLine("       ISNULL(P.VL_TOTAL_CUPOM, 0) + ISNULL(P.VL_DESCONTO, 0) - ISNULL(P.VL_ACRESCIMO, 0) AS Valor_Total, ISNULL(P.VL_DESCONTO, 0) AS Valor_Desconto, ISNULL(P.VL_ACRESCIMO, 0) AS Valor_Acrescimo, ")
        sql.AppendLine("       0 AS Valor_Cancelamento_Acrescimo_SubTotal, ISNULL(P.VL_TOTAL_CUPOM, 0) AS Valor_Total_Cupom_Fiscal ")
        sql.AppendLine("FROM DBO.SEL_PDV P CROSS JOIN (" & RetornarSqlBuscarDadosFilial() & ") F ")
        sql.AppendLine("WHERE P.CD_IMPRESSORA = " & _impressoraECF.Codigo & " AND P.NR_CHAVE_NFE IS NOT NULL AND " & Periodo("P.DT_LANCAMENTO"))
        sql.AppendLine("ORDER BY P.NR_CUPOM_FISCAL")
        Return sql.ToString()
    End Function

    ''' <summary>J2: the items of those NFC-e.</summary>
    Private Function RetornarSqlPesquisaRegistroPAFJ2() As String
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT I.CD_PDV AS Codigo, I.AL_ICMS AS Aliquota_ICMS, I.CD_MATERIAL AS Codigo_Produto_Servico, I.DT_CUPOM_FISCAL AS Data_Emissao, I.DS_MATERIAL AS Descricao_Produto_Servico, ")
        sql.AppendLine("       I.DS_UNIDADE AS Ds_Unidade_Medida, F.NR_CPFCNPJ AS NR_CPFCNPJ_Emissor, I.NR_QUANTIDADE, P.NR_CHAVE_NFE AS Nr_Chave, I.CD_ITEM AS Nr_Item, ")
        sql.AppendLine("       NULL AS NumeroSequencialTotalizadorIcms, NULL AS NumeroSequencialTotalizadorIss, ISNULL(IM.NR_CASAS_DECIMAIS_QUANTIDADE, 2) AS Quantidade_Casas_Decimais, ")
        sql.AppendLine("       ISNULL(IM.NR_CASAS_DECIMAIS_VALOR_UNITARIO, 2) AS Quantidade_Casas_Decimais_Valor_Unitario, I.NR_SERIE AS Serie, I.NR_SITTRIBUTARIA_ECF AS Situacao_Tributaria, 65 AS Tipo_Documento, ")
        sql.AppendLine("       ISNULL(I.VL_ACRESCIMO_ITEM, 0) AS Valor_Acrescimo_Item, ISNULL(I.VL_DESCONTO_ITEM, 0) AS Valor_Desconto_Item, I.VL_LIQUIDO + ISNULL(I.VL_ACRESCIMO_ITEM, 0) AS Valor_Total_Liquido, ")
        sql.AppendLine("       I.VL_UNITARIO AS Valor_Unitario, ISNULL(I.X_SERVICO, 0) AS X_SERVICO, I.NR_CUPOM_FISCAL AS numeroNota ")
        sql.AppendLine("FROM DBO.SEL_PDV_ITENS I INNER JOIN DBO.TBL_PDV P ON P.CD_PDV = I.CD_PDV LEFT JOIN DBO.TBL_PDV_IMPRESSORAS IM ON IM.CD_IMPRESSORA = I.CD_IMPRESSORA ")
        sql.AppendLine("     CROSS JOIN (" & RetornarSqlBuscarDadosFilial() & ") F ")
        sql.AppendLine("WHERE I.CD_IMPRESSORA = " & _impressoraECF.Codigo & " AND P.NR_CHAVE_NFE IS NOT NULL AND ISNULL(I.X_CANCELADO, 0) = 0 AND " & Periodo("I.DT_LANCAMENTO"))
        sql.AppendLine("ORDER BY I.NR_CUPOM_FISCAL, I.CD_ITEM")
        Return sql.ToString()
    End Function

End Class
