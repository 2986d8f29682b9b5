' Turns ledger integration entries into database work and exports them. It builds grouped
' cost-center SQL for a given view and routes each entry's origin module to the matching
' cost-center view through inserirDadosLctoGer. It exports the daily entries of one entry code as
' an XML file and can post that file to a SOAP service, then stores the returned key on the entry
' row. It also looks up account plans in the Firebird PLANOESPEC table and in the local chart of
' accounts. All methods share the class-level connection CnBanco, the status label, the log file
' name and the timing fields.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.Data.Common
Imports Mivorio.Universal
Imports Mivorio.IntegracaoTributario.CentroCusto
Imports System.Collections.Generic
Imports Mivorio.Empresarial.Repositorio.Empresa
Imports nMivorio.ServicosBancarios
Imports nMivorio.IntegradorAccera
Partial Public Class Mivorio_Tributario

#Region "Atributos"
#End Region

#Region "Metodos Privados"

  ''' <summary>
  ''' Builds, but does not run, a query over NomeView that sums cost and percentage per cost center,
  ''' date and account for one entry. The entry code, installment numbers and account are written
  ''' straight into the SQL text.
  ''' </summary>
  Private Function CarregarSqlCentroCusto(integrar As nMivorio.IntegracaoContabil.IntegracaoCtb, LancamentoCredito As Boolean,
                                          NomeView As String) As String
    ' When the Contains check matches origin 9, the entry code is first mapped through
    ' RetornarCodigoLancamentoBaixa. Otherwise CodigoLancamento is used as it is.
    Dim condicao As String = String.Format("{0}.CD_LANCAMENTO = {1}", NomeView, If(Contains(integrar.DadosDoLancamento.Cd_Origem.ToString, {9}), RetornarCodigoLancamentoBaixa(CInt(integrar.CodigoLancamento)), integrar.CodigoLancamento))
    Dim query As New StringBuilder
    Dim codigoContaContabil As String

    ' For origins 5 and 6 the filter is narrowed to a single installment and installment item, so
    ' only that part of the entry is distributed.
    If Contains(integrar.DadosDoLancamento.Cd_Origem.ToString, {5, 6}) Then
      condicao = String.Format("{0} And NR_PARCELA = {1} And CD_ITEM_PARCELA = {2}", condicao, integrar.DadosDoLancamento.Nr_Parcela, integrar.DadosDoLancamento.Cd_Item_Parcela)
    End If

    ' IIf evaluates both ToString calls and then keeps the credit or debit account. The text is
    ' then parsed by ToLong with a fallback of 0. Unless
    ' X_DistribuirCentroCustoPlanoContasGerencial is set, rows with a null account also match.
    ' Example: credit True and ContaCtbCred 1234 give "And (V.CD_CONTA_CTB = 1234 OR
    ' V.CD_CONTA_CTB IS NULL)".
    codigoContaContabil = CStr(IIf(LancamentoCredito, integrar.ContaCtbCred.ToString(), integrar.ContaCtbDeb.ToString()))

    'Adicionado clausula where OR para distribuir centro de custo do lançamento que não possuem conta contábil.
    condicao = String.Format("{0} And ({1}.CD_CONTA_CTB = {2} {3})", condicao, NomeView, ToLong(codigoContaContabil, 0), If(Variaveis.X_DistribuirCentroCustoPlanoContasGerencial, "", $"OR {NomeView}.CD_CONTA_CTB IS NULL"))

    query.AppendLine($"SELECT {NomeView}.CD_CENTRO_CUSTO as CodigoCentroCusto, ")
    ' Only the purchase entry invoice view uses DT_ENTRADA, and every other view uses
    ' DT_LANCAMENTO. The same choice is repeated in the GROUP BY, so both places must change
    ' together.
    query.AppendLine($"       {If(NomeView = "SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CENTRO_CUSTO", "DT_ENTRADA", "DT_LANCAMENTO")} as DataEntrada, ")
    query.AppendLine("       SUM(VL_CUSTO) as ValorCusto, ")
    query.AppendLine("       SUM(NR_PERCENTUAL) AS Percentual ")
    query.AppendLine($"       ,{NomeView}.CD_CONTA_CTB as CodigoContaCTB ")

    query.AppendLine($" FROM {NomeView} ")

    ' The billing view gets extra left joins: service rows (X_SERVICO = 1) join the service table,
    ' and item rows (X_SERVICO = 0) join the item table, each followed by its material.
    If NomeView = "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS" Then
      query.AppendLine("LEFT JOIN TBL_NOTAS_FATURAMENTO_SERVICOS ON TBL_NOTAS_FATURAMENTO_SERVICOS.CD_LANCAMENTO = SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS.CD_LANCAMENTO AND")
      query.AppendLine("                                            TBL_NOTAS_FATURAMENTO_SERVICOS.CD_ITEM = SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS.CD_ITEM_NF AND")
      query.AppendLine(StrDup(11, vbTab) & "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS.X_SERVICO = 1")
      query.AppendLine("LEFT JOIN TBL_MATERIAIS as SERVICOS ON SERVICOS.CD_MATERIAL = TBL_NOTAS_FATURAMENTO_SERVICOS.CD_SERVICO")
      query.AppendLine("LEFT JOIN TBL_NOTAS_FATURAMENTO_ITENS ON TBL_NOTAS_FATURAMENTO_ITENS.CD_LANCAMENTO = SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS.CD_LANCAMENTO AND")
      query.AppendLine("                                         TBL_NOTAS_FATURAMENTO_ITENS.CD_ITEM = SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS.CD_ITEM_NF AND")
      query.AppendLine(StrDup(10, vbTab) & "     SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS.X_SERVICO = 0")
      query.AppendLine("LEFT JOIN TBL_MATERIAIS as MATERIAIS ON MATERIAIS.CD_MATERIAL = TBL_NOTAS_FATURAMENTO_ITENS.CD_MATERIAL")
    End If

    query.AppendLine($"WHERE {condicao}")
    query.AppendLine($" GROUP BY {NomeView}.CD_CENTRO_CUSTO, ")
    query.AppendLine($"       {If(NomeView = "SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CENTRO_CUSTO", "DT_ENTRADA", "DT_LANCAMENTO")}")
    query.AppendLine($"       ,{NomeView}.CD_CONTA_CTB")
    ' Column 3 is the summed ValorCusto, so cost centers come back in ascending order of cost.
    query.AppendLine(" ORDER BY 3 ")

    Return query.ToString()
  End Function

  ''' <summary>
  ''' Selects the cost-center view that matches the entry's origin module and passes it to
  ''' inserirDadosLctoGer. The checks are separate Ifs on one value, so at most one matches. An
  ''' origin that is not listed does nothing.
  ''' </summary>
  Public Sub DesdobrarCentroDeCusto(integrar As nMivorio.IntegracaoContabil.IntegracaoCtb)

    Dim ModuloOrigemLancamento As nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento

    ModuloOrigemLancamento = integrar.OrigemDoLancamento.Origem
    ' The log name comes from the time of day with its colons removed, e.g. 14:05:09 gives
    ' "Log_Desdobrar_Centro_Custos_140509_.txt". It is stored in a shared field that the logging
    ' methods read.
    Ds_Nome_Arquivo_Log = "Log_Desdobrar_Centro_Custos_" & Replace(TimeString, ":", "") & "_.txt"
    ' Movimentações Bancárias
    If ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.MovimentacoesBancarias Then
      inserirDadosLctoGer(integrar, "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_TRANSFERENCIAS_CENTRO_CUSTOS")
    End If
    ' Lançamentos Diários - Saídas
    If ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.LancamentoDiario Then
      inserirDadosLctoGer(integrar, "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_SAIDAS_CENTRO_CUSTOS")
    End If
    ' Contas a Pagar
    If ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.ContasPagar Then
      inserirDadosLctoGer(integrar, "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_CENTRO_CUSTOS")
    End If
    ' Contas a Pagar Baixas
    If ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.ContasPagarBaixa Then
      inserirDadosLctoGer(integrar, "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_APAGAR_BAIXAS_CENTRO_CUSTOS")
    End If
    ' Contas a Receber
    If ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.ContasReceber Then
      inserirDadosLctoGer(integrar, "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_CENTRO_CUSTOS")
    End If
    ' Contas a Receber Baixas
    If ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.ContasReceberBaixa_Monetaria Or
  ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.ContasReceberBaixa_Estimada Then
      inserirDadosLctoGer(integrar, "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_CONTAS_ARECEBER_BAIXAS_CENTRO_CUSTOS")
    End If
    ' Lançamentos Diários - Entradas
    If ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.LancamentoDiarioEntrada Then
      inserirDadosLctoGer(integrar, "SEL_EXPORTAR_MIVORIO_CONTABILIDADE_LANCAMENTOS_DIARIOS_ENTRADAS_CENTRO_CUSTOS")
    End If
    ' Requisições de Entrada
    If ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.MOVIMENTACAO_ESTOQUE Then
      inserirDadosLctoGer(integrar, "SEL_EXPORTAR_MIVORIO_REQUISICAO_CENTRO_CUSTOS")
    End If
    ' Notas de Faturamento - Nota Fiscal de Saída  
    If ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.NotaFiscalSaida Then
      inserirDadosLctoGer(integrar, "SEL_EXPORTAR_MIVORIO_NOTAS_FATURAMENTO_CENTRO_CUSTOS")
    End If
    ' Notas Fiscais Emitidas - NFE / NFSE
    If ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.NFeEmitida OrElse
       ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.NFSeEmitida Then
      inserirDadosLctoGer(integrar, "SEL_EXPORTAR_MIVORIO_NOTAS_EMITIDAS_CENTRO_CUSTO")
    End If
    ' Nota Fiscal de Entrada - Nota Fiscal
    If ModuloOrigemLancamento = nMivorio.IntegracaoContabil.Contabilidade.OrigemDoLancamento.Compras_NotaFiscalEntrada Then
      inserirDadosLctoGer(integrar, "SEL_EXPORTAR_MIVORIO_COMPRAS_NOTAFISCAL_ENTRADA_CENTRO_CUSTO")
    End If

  End Sub

  ''' <summary>
  ''' This overload takes a list of entries, but its body is empty, so calling it has no effect.
  ''' </summary>
  Public Sub LctoCtb_Lancamentos_Diarios(Integracao As List(Of nMivorio.IntegracaoContabil.IntegracaoCtb))

  End Sub


  ''' <summary>
  ''' Writes every row of the entry code with origin 2 or 3 to lctoctb.xml. When
  ''' X_Integracao_WebService is set, it sends the file to the service and, if the reply is OK,
  ''' saves the returned key. X_Exportacao_Unica only controls whether a success message box is
  ''' shown.
  ''' </summary>
  Public Sub LctoCtb_Lancamentos_Diarios(Codigo_Lancamento As Integer, X_Exportacao_Unica As Boolean, X_Integracao_WebService As Boolean)

    ' The writer is created before the Try, so a failure to create the file escapes this method.
    ' It overwrites the same fixed file in the WsMivorio folder on every call.
    Dim Gerar_Arquivo As XmlTextWriter = New XmlTextWriter(My.Application.Info.DirectoryPath & "\WsMivorio\lctoctb.xml", Encoding.UTF8)
    Dim Resultado_WebService As String = ""
    Libera_Memoria()

    ' The start time is kept in a shared field so the error handler can log how long the run took.
    t_inicioArquivo = Now
    Dim Tabela_Lancamentos As ADODB.Recordset = Nothing

    Try

      Dim docLancamentos As XmlDocument = New XmlDocument

      Dim Cmd As String = ""

      Dim Numero_Item As Long = 0
      Dim Ds_ChaveOrigem As String = ""

      Variaveis.st_Status.Text = "Aguarde... Gerando Lançamento Contábil."
      Application.DoEvents()

      ' The document is a root MIVORIOEMPRESARIAL with ID and VERSAO attributes, an EMITENTE block
      ' holding the company code, and then one LANCAMENTO_CONTABIL element per row.
      Gerar_Arquivo.WriteStartDocument()
      Gerar_Arquivo.WriteStartElement("MIVORIOEMPRESARIAL")
      Gerar_Arquivo.WriteAttributeString("ID", "INTEGRACAO")
      Gerar_Arquivo.WriteAttributeString("VERSAO", "1.0")

      Gerar_Arquivo.WriteStartElement("EMITENTE")

      Gerar_Arquivo.WriteElementString("CODIGOEMPRESA", CType(Codigo_Empresa_Mivorio_Tributario, String))

      Gerar_Arquivo.WriteEndElement()

      Variaveis.st_Status.Text = "Aguarde... Pesquisando Lançamentos Diários"
      Application.DoEvents()

      Tabela_Lancamentos = New ADODB.Recordset
      With Tabela_Lancamentos
        .ActiveConnection = CnBanco
        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
      End With

      ' Only origins 2 and 3 are read, which are the two cases the Select Case below handles.
      Cmd = "SELECT * FROM DBO.SEL_EXPORTAR_WEBSERVICE_CONTABIL_LANCAMENTOS_CTB " &
            "WHERE (CD_ORIGEM = 2 Or CD_ORIGEM = 3) And (CD_LANCAMENTO = " & CStr(Codigo_Lancamento) & ")"

      ' The client-side cursor, set above, is what makes RecordCount return a real count here.
      Tabela_Lancamentos.Open(Cmd, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
      Cmd = String.Empty

      If Tabela_Lancamentos.RecordCount > 0 Then

        Tabela_Lancamentos.MoveFirst()

        Variaveis.st_Status.Text = "Aguarde... Gerando Lançamentos Diários"
        Application.DoEvents()

        While Not Tabela_Lancamentos.EOF

          ' The origin picks the key prefix, e.g. entry 57 with origin 3 becomes "QEMP_LDE_57" and
          ' with origin 2 becomes "QEMP_LDS_57".
          Select Case Tabela_Lancamentos("CD_ORIGEM").Value
            Case 2
              Ds_ChaveOrigem = "QEMP_LDS_" & Tabela_Lancamentos("CD_LANCAMENTO").Value
            Case 3
              Ds_ChaveOrigem = "QEMP_LDE_" & Tabela_Lancamentos("CD_LANCAMENTO").Value
          End Select

          ' Items are numbered from 1 in recordset order, and this number fills the ITEM
          ' attribute.
          Numero_Item = Numero_Item + 1
          Gerar_Arquivo.WriteStartElement("LANCAMENTO_CONTABIL")
          Gerar_Arquivo.WriteAttributeString("ITEM", CType(Numero_Item, String))

          Gerar_Arquivo.WriteStartElement("LANCAMENTO")
          Gerar_Arquivo.WriteElementString("CODIGOEMPRESA", CType(Codigo_Empresa_Mivorio_Tributario, String))
          Gerar_Arquivo.WriteElementString("CODIGOESTAB", CType(Tabela_Lancamentos("CD_FILIAL_MIVORIO").Value, String))
          Gerar_Arquivo.WriteElementString("CHAVEORIGEM", Ds_ChaveOrigem)
          Gerar_Arquivo.WriteElementString("DATALCTOCTB", CType(Tabela_Lancamentos("DT_LANCAMENTO").Value, String))
          Gerar_Arquivo.WriteElementString("NUMERODCTO", CType(Tabela_Lancamentos("NR_DOCUMENTO").Value, String))
          Gerar_Arquivo.WriteElementString("CONTACTBDEB", CType(Tabela_Lancamentos("CD_CONTA_DEBITO").Value, String))
          Gerar_Arquivo.WriteElementString("CONTACTBCRED", CType(Tabela_Lancamentos("CD_CONTA_CREDITO").Value, String))
          Gerar_Arquivo.WriteElementString("CODIGOHISTCTB", CType(Tabela_Lancamentos("CD_HISTORICO").Value, String))
          ' The complement text is cut to its first 299 characters.
          Gerar_Arquivo.WriteElementString("COMPLHIST", Mid(CType(Tabela_Lancamentos("DS_COMPLEMENTO").Value, String), 1, 299))
          ' Decimals are forced to a dot whatever the locale. Example: 1234.5 formats as "1234,50"
          ' under a comma locale and becomes "1234.50". The "0.00" pattern adds no group
          ' separators.
          Gerar_Arquivo.WriteElementString("VALORLCTOCTB", Replace(Format(CDbl(Tabela_Lancamentos("VL_LANCAMENTO").Value), "0.00"), ",", "."))
          ' The date-and-time element reuses the same DT_LANCAMENTO value as DATALCTOCTB.
          Gerar_Arquivo.WriteElementString("DATAHORALCTOCTB", CType(Tabela_Lancamentos("DT_LANCAMENTO").Value, String))
          Gerar_Arquivo.WriteEndElement()

          Gerar_Arquivo.WriteEndElement()

          Tabela_Lancamentos.MoveNext()

        End While

      End If

      Tabela_Lancamentos.Close()

      Numero_Item = 0
      Tabela_Lancamentos = Nothing

      ' Closing the root and then the writer flushes the file, so the complete document is on disk
      ' before it is read back below.
      Gerar_Arquivo.WriteEndElement()
      Gerar_Arquivo.Close()

      If X_Integracao_WebService Then

        Dim Xml_Ws As String = ""
        ' The file just written is read back and parsed, and its root element is what gets sent to
        ' the service.
        Dim Arquivo_Ws As StreamReader = File.OpenText(My.Application.Info.DirectoryPath & "\WsMivorio\lctoctb.xml")

        Xml_Ws = Arquivo_Ws.ReadToEnd()
        Arquivo_Ws.Close()

        Dim xmlDoc As New XmlDocument

        xmlDoc.LoadXml(Xml_Ws)
        Dim xmlNode As XmlNode = xmlDoc.DocumentElement

        Dim ws As New nMivorioTributario.ValidationSoapHeader
        ' The token travels in the SOAP header object that is attached to the client.
        ws.DevToken = CodTkWs

        Dim objWsCli As New nMivorioTributario.Integracao_Mivorio_Tributario
        objWsCli.ValidationSoapHeaderValue = ws
        objWsCli.Url = Ds_Endereco_WebService

        st_Status.Text = "Aguarde... Web Service."
        Application.DoEvents()

        Resultado_WebService = objWsCli.Lancamentos_Contabeis(xmlNode)

        ' Success depends only on the reply starting with "OK". The key is taken as 20 characters
        ' starting at position 20 of the reply.
        If Mid(Resultado_WebService, 1, 2) = "OK" Then

          If X_Exportacao_Unica Then
            MsgBox("Dados do WebService Validados com Sucesso. Chave Lançamento Contábil" & Mid(Resultado_WebService, 20, 20), MsgBoxStyle.Information + MsgBoxStyle.OkOnly, My.Application.Info.Title)
          End If

          st_Status.Text = "Aguarde... Gravando Chave"

          Dim Cmd_Chave As New ADODB.Command
          With Cmd_Chave
            .ActiveConnection = CnBanco
            .CommandType = ADODB.CommandTypeEnum.adCmdText
            .CommandText = "UPDATE DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS " &
                           "SET CD_CHAVE_MIVORIO_TRIBUTARIO = ?, CD_STATUS_INTEGRACAO_MIVORIO = 2 " &
                           "WHERE CD_LANCAMENTO = ?"
            ' The same 20-character slice is saved as the key, and the integration status is set
            ' to 2 for this entry code.
            .Parameters.Append(.CreateParameter("CD_CHAVE_MIVORIO_TRIBUTARIO", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 20, Mid(Resultado_WebService, 20, 20)))
            .Parameters.Append(.CreateParameter("CD_LANCAMENTO", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 0, Codigo_Lancamento))
            .Execute()
          End With

        Else
          ' When the reply is not OK, the entry row is left unchanged and the reply text is passed
          ' to Trata_Erros.
          Trata_Erros("Falha no WebService de Lançamentos Contabeis LD.!" & vbNewLine & Resultado_WebService, "frm_Integracao_WS_Mivorio_Tributario")
        End If
      End If

      st_Status.Text = "Pronto."
      Application.DoEvents()

    Catch ex As Exception

      ' Cleanup is done on a best-effort basis: each close has its own empty Catch, so a failed
      ' close does not hide the original error.
      Try
        Gerar_Arquivo.Close()
        Gerar_Arquivo = Nothing
      Catch ex2 As Exception

      End Try

      Try
        If Tabela_Lancamentos IsNot Nothing AndAlso Tabela_Lancamentos.State = ADODB.ObjectStateEnum.adStateOpen Then
          Tabela_Lancamentos.Close()
        End If
      Catch ex3 As Exception

      End Try

      ' Without the web service the error goes to the export log with timings. With the web
      ' service it goes to Trata_Erros together with any reply already received.
      If Not X_Integracao_WebService Then
        t_fimArquivo = Now
        t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
        ' Both figures measure the whole run, e.g. 90 seconds shows as "1.500000 minutos e
        ' 90.000000 segundos".
        Dim s_TempoDecorrido As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") + " minutos e " + t_diferencaArquivo.TotalSeconds.ToString("0.000000") + " segundos"

        Gravar_Log_Exportacao(False, Ds_Nome_Arquivo_Log, frm_Integracao_Mivorio_Tributario.TreeView, ex.Message,
                              System.Reflection.MethodBase.GetCurrentMethod().Name, "Inicio " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & s_TempoDecorrido,
                              False)
      Else
        Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento " & System.Reflection.MethodBase.GetCurrentMethod().Name & vbNewLine & "Retorno WebService: " & Resultado_WebService, "frm_Integracao_WS_Mivorio_Tributario")
      End If

    End Try

  End Sub

  ''' <summary>
  ''' Reports whether PLANOESPEC holds the company and account pair. On any error it reports through
  ''' Trata_Erros and returns False.
  ''' </summary>
  Private Shared Function ExistePlanoEspecificoCadastrado(CodigoEmpresaMivorio As Integer, CodigoConta As Long) As Boolean
    Dim existePlano As Boolean = False
    Try
      Dim comandoSql As String = String.Format("SELECT CONTACTB FROM PLANOESPEC WHERE CODIGOEMPRESA = {0} And CONTACTB = {1}", CodigoEmpresaMivorio, CodigoConta)
      Dim _daPlanoContasEspecifico As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(comandoSql)
      Dim ds As DataSet = New DataSet
      _daPlanoContasEspecifico.FillSchema(ds, SchemaType.Source, "PLANOESPEC")
      _daPlanoContasEspecifico.Fill(ds, "PLANOESPEC")
      existePlano = (ds.Tables("PLANOESPEC").Rows.Count > 0)
    Catch ex As Exception
      ' The line number comes from the top frame of the exception's own trace.
      Dim st As StackTrace = New StackTrace(ex, True)
      Trata_Erros($"{ex.Message}{vbNewLine}Natureza do Evento {Reflection.MethodBase.GetCurrentMethod().Name}{vbNewLine}Linha: {st.GetFrame(0).GetFileLineNumber().ToString()}",
                        GetType(Mivorio_Tributario).Name)
    End Try

    Return existePlano
  End Function

  ''' <summary>
  ''' Returns Nothing for entity types other than Cliente and Fornecedor. Returns a plan with no
  ''' fields set when the account is not found. The lookup filters on Codigo_Empresa while the plan
  ''' stores CodigoEmpresaMivorio.
  ''' </summary>
  Private Function InicializarPlanoEspecifico(CodigoEmpresaMivorio As Integer, CodigoConta As Long, TipoEntidade As nMivorio.IntegracaoContabil.Contabilidade.TipoDeEntidade) As nMivorio.IntegracaoContabil.Contabilidade.PlanoEspecCtaCtb
    Dim rs As New ADODB.Recordset
    Dim Comando As String = String.Empty
    Dim plano As nMivorio.IntegracaoContabil.Contabilidade.PlanoEspecCtaCtb = Nothing
    Dim condicao As String = String.Empty
    Try
      Select Case TipoEntidade
        Case nMivorio.IntegracaoContabil.Contabilidade.TipoDeEntidade.Cliente
          plano = New nMivorio.IntegracaoContabil.Contabilidade.PlanoEspecCtaCtbCliente
        Case nMivorio.IntegracaoContabil.Contabilidade.TipoDeEntidade.Fornecedor
          plano = New nMivorio.IntegracaoContabil.Contabilidade.PlanoEspecCtaCtbFornecedor
      End Select

      With rs
        .ActiveConnection = CnBanco
        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
      End With

      ' The same filter is reused by the UPDATE below, so the abbreviation is written to exactly
      ' the row that was read.
      condicao = String.Format(" WHERE CD_EMPRESA = {0} And CD_CONTA = {1}", Codigo_Empresa, CodigoConta)

      Comando = String.Format("SELECT CD_CONTA, DS_CLASSIFICACAO, CONVERT(VARCHAR(50), DS_CONTA) AS DS_CONTA, DS_ABREVIACAO FROM DBO.SEL_CONTABIL_PLANO_CONTAS {0}", condicao)

      rs.Open(Comando, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
      Comando = String.Empty

      ' Only the first row is read, and if no row is found the plan is returned as created.
      If rs.RecordCount > 0 Then
        plano.CodigoEmpresa = CodigoEmpresaMivorio
        plano.ContaCTB = CType(rs("CD_CONTA").Value, Long)
        plano.ClassifConta = CType(rs("DS_CLASSIFICACAO").Value, String)
        plano.DescrConta = CType(rs("DS_CONTA").Value, String)
        ' The server time is formatted to minutes and then parsed back, which drops the seconds.
        plano.DatahoraCadast = Convert.ToDateTime(Busca_DataHora_Servidor(4).ToString("dd.MM.yyyy HH:mm"))

        ' When no abbreviation is stored, one is derived from the description, which CONVERT
        ' limits to 50 characters. It is saved with the update date and user, so later lookups
        ' read the stored value.
        If IsDBNull(rs("DS_ABREVIACAO").Value) Then
          plano.ApelidoConta = plano.ObterAbriviacaoConta(CStr(rs("DS_CONTA").Value))
          CnBanco.Execute("UPDATE TBL_CONTABIL_PLANO_CONTAS SET DS_ABREVIACAO = '" & Replace(plano.ApelidoConta, "'", "''") & "', " &
                          "DT_ATUALIZACAO = GETDATE(), CD_USUARIOAT = " & Codigo_Usuario &
                          condicao)
        Else
          plano.ApelidoConta = CType(rs("DS_ABREVIACAO").Value, String)

        End If
      End If
    Catch ex As Exception
      ' The first trace is replaced right away by the exception's trace, and that trace supplies
      ' the reported line.
      Dim st As New StackTrace(True)
      st = New StackTrace(ex, True)
      Trata_Erros($"{ex.Message}{vbNewLine}Natureza do Evento: {Reflection.MethodBase.GetCurrentMethod().Name}{vbNewLine}Linha: {st.GetFrame(0).GetFileLineNumber().ToString}",
                        GetType(Mivorio_Tributario).Name)
    Finally
      ' The recordset is closed whether or not the lookup failed, but only if it was actually
      ' opened.
      If rs.State = ADODB.ObjectStateEnum.adStateOpen Then
        rs.Close()
      End If
    End Try
    Return plano
  End Function

#End Region


End Class
