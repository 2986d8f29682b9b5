Imports System.Threading.Tasks

Namespace Global.Mivorio.Empresarial.Entities

''' <summary>
''' The Z reductions of a fiscal printer in TBL_PDV_REDUCAO_Z. ProcessarReducoes records the last
''' reduction the printer holds, read through Pririro's ImpressoraFiscal (model 1) or the vendor DLL of
''' model 10; the other models' DLLs give it in layouts no caller reads, and nothing is recorded for them. ChamarProcessamentoParalelo sends the reductions of the date range that are
''' not yet transmitted, one by one, through frm_Principal.EnviarReducaoZFisco, and returns at once.
''' It stands in the namespace frm_Principal imports for it, beside the entity of the same name in
''' Mivorio.Empresarial.Entities.PDV.
''' </summary>
Public Class ReducaoZ

    Private ReadOnly _codigoImpressora As Integer
    Private ReadOnly _modeloImpressora As Integer
    Private ReadOnly _reducaoPendente As Boolean
    Private ReadOnly _dataInicial As String
    Private ReadOnly _dataFinal As String

    ''' <param name="reducaoPendente">True right after the reduction was issued: it is recorded once;
    ''' False records it again over the row already there (a copy of the day's movement).</param>
    Public Sub New(codigoImpressora As Integer, modeloImpressora As Integer, reducaoPendente As Boolean)
        _codigoImpressora = codigoImpressora
        _modeloImpressora = modeloImpressora
        _reducaoPendente = reducaoPendente
    End Sub

    ''' <param name="dataInicial">yyyyMMdd, as FormatarDataUniversal gives it.</param>
    Public Sub New(codigoImpressora As Integer, modeloImpressora As Integer, dataInicial As String, dataFinal As String)
        _codigoImpressora = codigoImpressora
        _modeloImpressora = modeloImpressora
        _dataInicial = dataInicial
        _dataFinal = dataFinal
    End Sub

    Public Sub ProcessarReducoes()
        Dim campos As List(Of KeyValuePair(Of String, Object))
        Select Case _modeloImpressora
            Case prj_PDV.Variaveis.CdModeloECFPririro_MP2100
                If prj_PDV.Variaveis.ImpressoraECF Is Nothing Then Exit Sub
                campos = CamposImpressoraFiscal()
            Case prj_PDV.Variaveis.CdModeloECFPririroUSB
                campos = CamposPririroUsb()
            Case Else
                Exit Sub
        End Select

        Dim lancamento As Integer = Global.Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(
            "SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = ? AND NR_CONTADOR_REDUCAO_Z = ?", _codigoImpressora, campos.Single(Function(c) c.Key = "NR_CONTADOR_REDUCAO_Z").Value)
        If lancamento > 0 AndAlso _reducaoPendente Then Exit Sub

        Dim valores As List(Of Object) = campos.Select(Function(c) c.Value).ToList()
        Dim nomes() As String = campos.Select(Function(c) c.Key).ToArray()
        Dim colunas As String = String.Join(", ", nomes)

        Dim sql As String
        If lancamento > 0 Then
            sql = "UPDATE DBO.TBL_PDV_REDUCAO_Z SET " & String.Join(", ", nomes.Select(Function(c) c & " = ?")) &
                  ", CD_USUARIOAT = ?, DT_ATUALIZACAO = ? WHERE CD_LANCAMENTO = ?"
            valores.AddRange({prj_PDV.Variaveis.Codigo_Usuario, Now, lancamento})
        Else
            sql = "INSERT INTO DBO.TBL_PDV_REDUCAO_Z (" & colunas & ", CD_EMPRESA, CD_FILIAL, CD_IMPRESSORA, NR_SERIE, X_TRANSMITIDA, CD_USUARIO, DT_CADASTRO) " &
                  "VALUES (" & String.Join(", ", nomes.Select(Function(c) "?")) & ", ?, ?, ?, ?, 0, ?, ?)"
            valores.AddRange({prj_PDV.Variaveis.Codigo_Empresa, prj_PDV.Variaveis.Codigo_Filial, _codigoImpressora, prj_PDV.Variaveis.Nr_Fabricacao_ECF, prj_PDV.Variaveis.Codigo_Usuario, Now})
        End If

        Executar(sql, valores.ToArray())

        ' The reduction's rates, one row per rate the printer totals, under the printer's index.
        lancamento = Global.Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(
            "SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = ? AND NR_CONTADOR_REDUCAO_Z = ?", _codigoImpressora, campos.Single(Function(c) c.Key = "NR_CONTADOR_REDUCAO_Z").Value)
        Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ICMS WHERE CD_LANCAMENTO = ?", lancamento)
        Executar("DELETE FROM DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_ISSQN WHERE CD_LANCAMENTO = ?", lancamento)
        Dim item As Integer = 0
        For Each aliquota In _aliquotas
            item += 1
            Executar("INSERT INTO DBO.TBL_PDV_REDUCAO_Z_ALIQUOTAS_" & If(aliquota.Iss, "ISSQN", "ICMS") & " (CD_LANCAMENTO, CD_ITEM, NR_INDICE_ECF, NR_ALIQUOTA, " &
                     If(aliquota.Iss, "VL_BASE_CALCULO, VL_ISSQN", "VL_BASE_ICMS, VL_ICMS") & ", NR_SERIE, CD_USUARIO, DT_CADASTRO) VALUES (?, ?, ?, ?, ?, ?, ?, ?, ?)",
                     lancamento, item, Format(aliquota.Indice, "00"), aliquota.Valor, aliquota.Base, Math.Round(aliquota.Base * aliquota.Valor / 100, 2),
                     prj_PDV.Variaveis.Nr_Fabricacao_ECF, prj_PDV.Variaveis.Codigo_Usuario, Now)
        Next
    End Sub

    ' A rate of the reduction: the printer's index, ISS or ICMS, the rate and the day's total at it.
    Private Structure AliquotaReducao
        Public Indice As Integer, Iss As Boolean, Valor As Decimal, Base As Decimal
    End Structure
    Private ReadOnly _aliquotas As New List(Of AliquotaReducao)

    Private Shared Sub Executar(sql As String, ParamArray valores() As Object)
        Dim cmd As New ADODB.Command
        cmd.ActiveConnection = prj_PDV.ConexaoBd.CnBanco
        cmd.CommandText = sql
        For Each valor In valores
            cmd.Parameters.Append(cmd.CreateParameter("", Tipo(valor), ADODB.ParameterDirectionEnum.adParamInput, 0, valor))
        Next
        cmd.Execute()
    End Sub

    ' The last reduction as PririroFiscal's ImpressoraFiscal reads it (model 1).
    Private Function CamposImpressoraFiscal() As List(Of KeyValuePair(Of String, Object))
        Dim dados = prj_PDV.Variaveis.ImpressoraECF.Informacao.DadosUltimaReducao
        For Each aliquota As Pririro.Fiscal.ECF.Informacoes.Aliquota In dados.TotalizadoresTributados
            ' The table's unprogrammed places read as 0 %.
            If aliquota.Valor = 0 AndAlso aliquota.ValorAcumulado = 0 Then Continue For
            _aliquotas.Add(New AliquotaReducao With {.Indice = aliquota.Indice, .Iss = aliquota.Tipo = Pririro.Fiscal.ECF.Informacoes.Aliquota.TipoAliquota.ISS,
                                                     .Valor = aliquota.Valor, .Base = aliquota.ValorAcumulado})
        Next
        Dim colunas() As String = {"DT_MOVIMENTO", "DT_REDUCAO_Z", "HR_REDUCAO_Z", "NR_CONTADOR_REDUCAO_Z", "NR_CONTADOR_REINICIO",
                                   "NR_CONTADOR_ORDEM_OPERACAO", "NR_DOCUMENTO_INICIAL", "NR_DOCUMENTO_FINAL", "NR_CONTADOR_CUPOM_FISCAL",
                                   "NR_CONTADOR_CUPOM_NAO_FISCAL", "NR_CONTADOR_RELATORIO_GERENCIAL", "NR_CONTADOR_FITA_DETALHE",
                                   "VL_TOTAL_BRUTO", "VL_TOTAL_GERAL", "VL_VENDA_LIQUIDA",
                                   "VL_ICMS_ACRESCIMO", "VL_ICMS_CANCELADO", "VL_ICMS_DESCONTO", "VL_ICMS_ISENTO", "VL_ICMS_NAO_INCIDENCIA", "VL_ICMS_SUBSTITUICAO_TRIBUTARIA",
                                   "VL_ISSQN_ACRESCIMO", "VL_ISSQN_CANCELADO", "VL_ISSQN_DESCONTO", "VL_ISSQN_ISENTO", "VL_ISSQN_NAO_ICIDENCIA", "VL_ISSQN_SUBSTITUICAO_TRIBUTARIA"}
        Dim valores() As Object = {
            dados.DataMovimento, prj_PDV.Funcoes.Busca_DataHora_Servidor(1), prj_PDV.Variaveis.ImpressoraECF.Informacao.DataHoraUltimaReducao, dados.NumeroReducoes, dados.ContadorReinicioOperacao,
            dados.NumeroCupomReducao, dados.CupomInicial, dados.CupomFinal, dados.NumeroCuponsEmitidos,
            dados.NumeroOperacoesNaoFiscais, dados.NumeroRelatoriosGerenciais, dados.NumeroImpressoesFitaDetalhe,
            dados.VendaBruta, dados.GrandeTotal, dados.VendaBruta - dados.CancelamentoTotal - dados.DescontoTotal,
            dados.AcrescimoICMS, dados.CancelamentoICMS, dados.DescontoICMS, dados.IsencaoICMS, dados.NaoIncidenciaICMS, dados.SubstituicaoICMS,
            dados.AcrescimoISSQN, dados.CancelamentoISSQN, dados.DescontoISSQN, dados.IsencaoISSQN, dados.NaoIncidenciaISSQN, dados.SubstituicaoISSQN}
        Return colunas.Select(Function(c, i) New KeyValuePair(Of String, Object)(c, valores(i))).ToList()
    End Function

    ' The last reduction as the vendor DLL gives it (model 10), in the layouts the program reads
    ' elsewhere: the comma list of Pririro_FI_DadosUltimaReducaoMFD (field 3 the reduction's COO,
    ' field 36 the movement date ddMMyy, as Atualiza_Numero_RZ_Cupom reads them; the counters and
    ' totals between them in cents, as the stand-in in stubs/vendor-dlls lays them out), the CRO in
    ' field 3 of Pririro_FI_DadosUltimaReducaoCV0909's list (AjustarCROArquivo), the reduction
    ' counter and the reduction's time.
    Private Function CamposPririroUsb() As List(Of KeyValuePair(Of String, Object))
        Dim dados As String = Space(1279), cv0909 As String = Space(1279), reducoes As String = Space(4)
        Dim data As String = Space(6), hora As String = Space(6)
        prj_PDV.Pririro_ECF.Pririro_FI_DadosUltimaReducaoMFD(dados)
        prj_PDV.Pririro_ECF.Pririro_FI_DadosUltimaReducaoCV0909(cv0909)
        prj_PDV.Pririro_ECF.Pririro_FI_NumeroReducoes(reducoes)
        prj_PDV.Pririro_ECF.Pririro_FI_DataHoraReducao(data, hora)
        Dim campos() As String = Split(dados, ",")
        Dim valor = Function(i As Integer) CDec(Val(campos(i))) / 100
        For i = 14 To 29
            If Len(Trim(campos(i))) > 4 Then _aliquotas.Add(New AliquotaReducao With {.Indice = i - 13, .Valor = CDec(Val(Left(campos(i), 4))) / 100, .Base = CDec(Val(Mid(campos(i), 5))) / 100})
        Next
        Return New List(Of KeyValuePair(Of String, Object)) From {
            New KeyValuePair(Of String, Object)("DT_MOVIMENTO", Date.ParseExact(Trim(campos(36)), "ddMMyy", Globalization.CultureInfo.InvariantCulture)),
            New KeyValuePair(Of String, Object)("DT_REDUCAO_Z", prj_PDV.Funcoes.Busca_DataHora_Servidor(1)),
            New KeyValuePair(Of String, Object)("HR_REDUCAO_Z", Date.ParseExact(data & hora, "ddMMyyHHmmss", Globalization.CultureInfo.InvariantCulture)),
            New KeyValuePair(Of String, Object)("NR_CONTADOR_REDUCAO_Z", CInt(reducoes)),
            New KeyValuePair(Of String, Object)("NR_CONTADOR_REINICIO", CInt(Split(cv0909, ",")(3))),
            New KeyValuePair(Of String, Object)("NR_CONTADOR_ORDEM_OPERACAO", CInt(campos(3))),
            New KeyValuePair(Of String, Object)("NR_DOCUMENTO_FINAL", CInt(campos(3))),
            New KeyValuePair(Of String, Object)("NR_CONTADOR_CUPOM_FISCAL", CInt(campos(4))),
            New KeyValuePair(Of String, Object)("VL_TOTAL_GERAL", valor(6)),
            New KeyValuePair(Of String, Object)("VL_TOTAL_BRUTO", valor(7)),
            New KeyValuePair(Of String, Object)("VL_ICMS_SUBSTITUICAO_TRIBUTARIA", valor(8)),
            New KeyValuePair(Of String, Object)("VL_ICMS_ISENTO", valor(9)),
            New KeyValuePair(Of String, Object)("VL_ICMS_NAO_INCIDENCIA", valor(10)),
            New KeyValuePair(Of String, Object)("VL_ICMS_DESCONTO", valor(11)),
            New KeyValuePair(Of String, Object)("VL_ICMS_ACRESCIMO", valor(12)),
            New KeyValuePair(Of String, Object)("VL_ICMS_CANCELADO", valor(13)),
            New KeyValuePair(Of String, Object)("VL_VENDA_LIQUIDA", valor(7) - valor(13) - valor(11))}
    End Function

    Private Shared Function Tipo(valor As Object) As ADODB.DataTypeEnum
        If TypeOf valor Is Date Then Return ADODB.DataTypeEnum.adDate
        If TypeOf valor Is Decimal Then Return ADODB.DataTypeEnum.adNumeric
        If TypeOf valor Is String Then Return ADODB.DataTypeEnum.adVarWChar
        Return ADODB.DataTypeEnum.adInteger
    End Function

    Public Sub ChamarProcessamentoParalelo()
        Dim lancamentos = Global.Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarTodosPorQuery(Of Integer)(
            "SELECT CD_LANCAMENTO FROM DBO.TBL_PDV_REDUCAO_Z WHERE CD_IMPRESSORA = ? AND X_TRANSMITIDA = 0 AND DT_CADASTRO >= ? AND DT_CADASTRO < ? ORDER BY CD_LANCAMENTO",
            _codigoImpressora, Date.ParseExact(_dataInicial, "yyyyMMdd", Nothing), Date.ParseExact(_dataFinal, "yyyyMMdd", Nothing).AddDays(1))

        Dim principal = prj_PDV.My.MyProject.Forms.frm_Principal
        Task.Run(Sub()
                     For Each lancamento In lancamentos
                         principal.Invoke(Sub() principal.EnviarReducaoZFisco(False, lancamento))
                     Next
                 End Sub)
    End Sub

End Class

End Namespace
