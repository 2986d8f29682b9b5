Imports System.Windows.Forms
Imports jalneMex
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.IntegracaoTributario

' The tax-bookkeeping integration (frm_Integracao_Mivorio_Tributario and Mivorio_Tributario) into the
' tax system's stand-in database (stubs/tributario, db/setup.sh's "tributario"); each test removes
' the tax rows of its own documents before it runs.
Public Class MivorioTributarioTests
    Implements IDisposable

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    ' Each test's connections end with it (the server's connections are few).
    Public Sub Dispose() Implements IDisposable.Dispose
        If Variaveis.CnBanco IsNot Nothing AndAlso Variaveis.CnBanco.State = 1 Then Variaveis.CnBanco.Close()
        Variaveis.ConexaoBancoDadosFireBird?.FecharConexao()
        _tributario?.FecharConexao()
    End Sub

    Private Shared _tributario As GerenciadorFirebirdPostgreSql

    Private Shared Sub Executar(sql As String, ParamArray valores() As Object)
        RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando(sql, valores)
    End Sub

    ' The program's connection for company 1, branch 1, and the tax system's database.
    Private Shared Function Conectar() As GerenciadorFirebirdPostgreSql
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open("Provider=SQLOLEDB.1;Password=pdv;User ID=pdv;Initial Catalog=pdv;Data Source=localhost")
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.ErrorProvider = New ErrorProvider
        Variaveis.Codigo_Empresa = 1 : Variaveis.Codigo_Filial = 1 : Variaveis.Codigo_Usuario = 5
        Variaveis.Codigo_Empresa_Mivorio_Tributario = 1
        Dim banco As New GerenciadorFirebirdPostgreSql With {.DescricaoServidor = "localhost", .NumeroPorta = 5432, .NomeBanco = "tributario", .Usuario = "pdv", .Senha = "pdv"}
        Variaveis.ConexaoBancoDadosFireBird = banco
        _tributario = banco
        Return banco
    End Function

    Private Shared Function Linhas(banco As GerenciadorFirebirdPostgreSql, sql As String) As List(Of String)
        Dim dados As New Data.DataSet
        banco.ObterAdapter(sql).Fill(dados)
        Return dados.Tables(0).Rows.Cast(Of Data.DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))).ToList()
    End Function

    Private Shared Sub Tributario(banco As GerenciadorFirebirdPostgreSql, sql As String)
        banco.ExecutarComando(banco.CriarComando(sql))
    End Sub

    ' The tax rows of the documents of these origin keys (header and CFOP totals), removed.
    Private Shared Sub RemoverLancamentos(banco As GerenciadorFirebirdPostgreSql, tabela As String, chave As String, ParamArray origens() As String)
        Dim filtro = "CHAVEORIGEM IN ('" & String.Join("', '", origens) & "')"
        Tributario(banco, "DELETE FROM " & tabela & "CFOP WHERE " & chave & " IN (SELECT " & chave & " FROM " & tabela & " WHERE " & filtro & ")")
        Tributario(banco, "DELETE FROM " & tabela & " WHERE " & filtro)
    End Sub

    ' A note of three items in two CFOPs, saved as the note window saves it (its series' code only),
    ' gives one header (the series' species and number) and one total per CFOP, and takes the
    ' series' model (which E113 reads) as the header's; a second run updates them instead of writing
    ' them again, and the note keeps the tax system's key; the header carries the note's access key. The
    ' customer is registered in PESSOA once and the header takes its code. Its service (80,00 less 5,00,
    ' no CFOP typed) gets a row of its own, at the NF-e's CFOP 5933 with no ICMS, so that the rows add up to the header.
    <Fact>
    Public Sub ExportarFaturamento_DuasVezes_GravaUmCabecalhoETotaisPorCfop()
        Dim banco = Conectar()
        RemoverLancamentos(banco, "LCTOFISSAI", "CHAVELCTOFISSAI", "QEMP_SAI_NFV_9501")
        Tributario(banco, "DELETE FROM PESSOA WHERE INSCRFEDERAL = '95.010.950/0001-01'")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA) VALUES (?)", 1)
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9501)
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, CD_CIDADE) VALUES (9501, 'CLIENTE 9501', '95.010.950/0001-01', 3550308)")
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9501)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_SERVICOS WHERE CD_LANCAMENTO = ?", 9501)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9501)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_STATUS, CD_SERIE_NF, DT_EMISSAO, NR_DOCUMENTO, VL_TOTAL, NR_CHAVE_NFE) VALUES (9501, 1, 1, 9501, 2, 1, '2026-12-10', 321, 378, '35261201234567000195550010000003211000003210')")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_SERVICOS (CD_LANCAMENTO, CD_ITEM, VL_TOTAL, VL_DESCONTO_ITEM) VALUES (9501, 1, 80, 5)")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, DS_CFOP, AL_ICMS, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_FRETE, VL_DESCONTO_RATEADO) VALUES (9501, 1, '5.102', 18, 200, 200, 36, 4, 1.6), (9501, 2, '5.102', 18, 50, 40, 7.2, 1, 0.4), (9501, 3, '5.405', 0, 50, 0, 0, 0, 0)")

        ' A note without adjustments (C197) writes nothing to the export's log.
        Variaveis.Ds_Nome_Arquivo_Log = "NFV_9501.txt"
        Dim log = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Mivorio_Tributario).Assembly.Location), "Log_Exportacao", "NFV_9501.txt")
        IO.File.Delete(log)
        Using New FechaMensagens
            Dim tributario As New Mivorio_Tributario
            tributario.LctoFisSai_Faturamento(9501, False, False)
            tributario.LctoFisSai_Faturamento(9501, False, False)
        End Using
        Assert.False(IO.File.Exists(log), If(IO.File.Exists(log), IO.File.ReadAllText(log), ""))

        Dim cabecalhos = Linhas(banco, "SELECT NUMERONF, ESPECIENF, SERIENF, VALORCONTABIL, CODIGOTIPODCTOSINTEGRA, CDMODELO, CHAVENFESAI FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_NFV_9501'")
        Assert.Equal({"321|NFE|1|378.00|55|55|35261201234567000195550010000003211000003210"}, cabecalhos)
        Dim pessoas = Linhas(banco, "SELECT P.NOMEPESSOA, P.SIGLAESTADO, P.CODIGOMUNIC, P.CODIGOPESSOA = L.CODIGOPESSOA FROM PESSOA P, LCTOFISSAI L WHERE P.INSCRFEDERAL = '95.010.950/0001-01' AND L.CHAVEORIGEM = 'QEMP_SAI_NFV_9501'")
        Tributario(banco, "DELETE FROM PESSOA WHERE INSCRFEDERAL = '95.010.950/0001-01'")
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9501)
        Assert.Equal({"CLIENTE 9501|SP|3550308|True"}, pessoas)
        Assert.Equal(55, RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)("SELECT CD_SINTEGRA FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9501))
        Dim cfops = Linhas(banco, "SELECT CODIGOCFOP, VALORCONTABILIMPOSTO, BASECALCULOIMPOSTO, VALORIMPOSTO FROM LCTOFISSAICFOP WHERE CHAVELCTOFISSAI = " & Linhas(banco, "SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_NFV_9501'")(0) & " ORDER BY CODIGOCFOP")
        ' The items' accounting value with their shares of the note's freight (5) and discount (2), as the note's total.
        Assert.Equal({"5102|253.00|240.00|43.20", "5405|50.00|0.00|0.00", "5933|75.00|0.00|0.00"}, cfops)
        Assert.False(String.IsNullOrEmpty(RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)("SELECT CD_CHAVE_MIVORIO_TRIBUTARIO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9501)))

        ' Cancelled once exported (status 4), the next run updates it as a cancelled note: amounts zeroed, situation 2, flag 1.
        Executar("UPDATE DBO.TBL_NOTAS_FATURAMENTO SET CD_STATUS = 4 WHERE CD_LANCAMENTO = ?", 9501)
        Using New FechaMensagens
            Call New Mivorio_Tributario().LctoFisSai_Faturamento(9501, False, False)
        End Using
        Assert.Equal({"0.00|2|1"}, Linhas(banco, "SELECT VALORCONTABIL, CDSITUACAO, CANCELADA FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_NFV_9501'"))
        Assert.Equal({"5102|0.00|0.00|0.00", "5405|0.00|0.00|0.00", "5933|0.00|0.00|0.00"}, Linhas(banco, "SELECT CODIGOCFOP, VALORCONTABILIMPOSTO, BASECALCULOIMPOSTO, VALORIMPOSTO FROM LCTOFISSAICFOP WHERE CHAVELCTOFISSAI = " &
                                                                          Linhas(banco, "SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_NFV_9501'")(0) & " ORDER BY CODIGOCFOP"))
    End Sub

    ' A note's item under a nature that makes the ST adjustment (C197), saved with ST rate 18 % and
    ' margin 40 %: the item's procedure computes its ST (20 x 1,40 x 18 % less the ICMS of 3,60), the
    ' invoice's complement takes it for the item's product, and the export writes it to LCTOFISSAICOMPL
    ' with the item's CFOP, the tax system's product and the nature's message (SPEDFIS0460) as its
    ' observation, logging nothing. With the company's ST section off nothing goes to LCTOFISSAISUBTRIBUT;
    ' with it on, two more runs write the item there once, with the complement's operation.
    <Fact>
    Public Sub ExportarFaturamento_NaturezaComAjuste_GravaOC197DoSt()
        Dim banco = Conectar()
        Dim substituicoes = "SELECT S.SEQ, S.CODIGOOPERACAOFIS, S.CODIGOCFOP, S.ALIQIMPOSTOCFOP, S.BASECALCULOSUBTRIBUT, S.VALORSUBTRIBUT, S.ALIQICMSSUPORT, S.SIGLAESTADO, S.CODIGOPRODUTO " &
                            "FROM LCTOFISSAISUBTRIBUT S JOIN LCTOFISSAI L ON L.CHAVELCTOFISSAI = S.CHAVELCTOFISSAI WHERE L.CHAVEORIGEM = 'QEMP_SAI_NFV_9502'"
        Tributario(banco, "DELETE FROM LCTOFISSAISUBTRIBUT WHERE CHAVELCTOFISSAI IN (SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_NFV_9502')")
        Tributario(banco, "DELETE FROM LCTOFISSAICOMPL WHERE CHAVELCTOFISSAI IN (SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_NFV_9502')")
        RemoverLancamentos(banco, "LCTOFISSAI", "CHAVELCTOFISSAI", "QEMP_SAI_NFV_9502")
        Tributario(banco, "DELETE FROM SPEDFIS0460 WHERE CODIGOOBS = '9502'")
        Tributario(banco, "DELETE FROM PESSOA WHERE INSCRFEDERAL = '123.456.789-09'")
        Tributario(banco, "DELETE FROM OPERACAOFIS WHERE CODIGOOPERACAOFIS = 53")
        Tributario(banco, "DELETE FROM PRODUTO WHERE CODIGOPRODUTO = 98151")
        Tributario(banco, "INSERT INTO OPERACAOFIS VALUES (53)")
        Tributario(banco, "INSERT INTO PRODUTO (CODIGOPRODUTO, CODIGOEMPRESA, REFERENPRODUTO) VALUES (98151, 1, '98151')")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA) VALUES (?)", 1)
        Executar("DELETE FROM DBO.TBL_MENSAGENS WHERE CD_MENSAGEM = ?", 9502)
        Executar("DELETE FROM DBO.TBL_CME_MENSAGEM_PADRAO WHERE CD_CME = ?", 9502)
        Executar("DELETE FROM DBO.TBL_CME WHERE CD_CME = ?", 9502)
        Executar("INSERT INTO DBO.TBL_MENSAGENS (CD_MENSAGEM, DS_MENSAGEM) VALUES (9502, 'ICMS ST RETIDO 9502')")
        Executar("INSERT INTO DBO.TBL_CME_MENSAGEM_PADRAO (CD_CME, CD_MENSAGEM) VALUES (9502, 9502)")
        Executar("INSERT INTO DBO.TBL_CME (CD_CME, DS_CME, DS_SITTRIBUTARIA, CD_CFOP_CONTRIBUINTE, CD_CFOP_NAO_CONTRIBUINTE, X_ICMS_CONTRIBUINTE, X_ICMS_NAO_CONTRIBUINTE, X_GERA_C197_AUTOMATICO, CD_OPERACAO_FISCAL) " &
                 "VALUES (9502, 'VENDA COM ST 9502', '010', 5401, 5401, true, true, true, 53)")
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_COMPLEMENTARES WHERE CD_LANCAMENTO = ?", 9502)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_MENSAGENS WHERE CD_LANCAMENTO = ?", 9502)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9502)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9502)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_STATUS, CD_SERIE_NF, DT_EMISSAO, NR_DOCUMENTO) VALUES (9502, 1, 1, 20, 2, 1, '2026-12-10', 322)")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_CME, NR_QUANTIDADE, VL_UNITARIO, VL_TOTAL, AL_ICMS, AL_ICMS_SUBST, AL_MARGEM_SUBST) " &
                 "VALUES (9502, 1, 98151, 9502, 2, 10, 20, 18, 18, 40)")
        ' The note's messages and complement as the note window writes them when it invoices the note.
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_MENSAGENS (CD_LANCAMENTO, CD_MENSAGEM, DS_MENSAGEM) SELECT CD_LANCAMENTO, CD_MENSAGEM, DS_MENSAGEM FROM DBO.SEL_GERA_NOTAS_FATURAMENTO_MENSAGENS WHERE CD_LANCAMENTO = 9502")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_COMPLEMENTARES (CD_LANCAMENTO, CD_ITEM, CD_OPERACAO, CD_MATERIAL, AL_COMPLEMENTAR, VL_BASE_COMPLEMENTAR, VL_COMPLEMENTAR) " &
                 "SELECT A.CD_LANCAMENTO, 1, B.CD_OPERACAO_FISCAL, A.CD_MATERIAL, A.AL_ICMS_SUBST, SUM(A.VL_BASE_ICMS_SUBST), SUM(A.VL_ICMS_SUBST) FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS A " &
                 "JOIN DBO.TBL_CME B ON A.CD_CME = B.CD_CME WHERE A.CD_LANCAMENTO = 9502 AND B.X_GERA_C197_AUTOMATICO GROUP BY A.CD_LANCAMENTO, A.CD_MATERIAL, A.AL_ICMS_SUBST, B.CD_OPERACAO_FISCAL")

        Variaveis.Ds_Nome_Arquivo_Log = "NFV_9502.txt"
        Dim log = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Mivorio_Tributario).Assembly.Location), "Log_Exportacao", "NFV_9502.txt")
        IO.File.Delete(log)
        Using New FechaMensagens
            Dim tributario As New Mivorio_Tributario
            tributario.LctoFisSai_Faturamento(9502, False, False)
        End Using
        Tributario(banco, "DELETE FROM PESSOA WHERE INSCRFEDERAL = '123.456.789-09'")
        Assert.False(IO.File.Exists(log), If(IO.File.Exists(log), IO.File.ReadAllText(log), ""))

        Dim nota = Variaveis.CnBanco.Execute("SELECT I.DS_CFOP, I.DS_NATUREZA, I.DS_SITTRIBUTARIA, I.VL_BASE_ICMS_SUBST, I.VL_ICMS_SUBST, N.VL_TOTAL " &
                                             "FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS I JOIN DBO.TBL_NOTAS_FATURAMENTO N ON N.CD_LANCAMENTO = I.CD_LANCAMENTO WHERE I.CD_LANCAMENTO = 9502")
        Assert.Equal("5401|VENDA COM ST 9502|10|28.0000|1.4400|21.44", String.Join("|", Enumerable.Range(0, 6).Select(Function(i) Convert.ToString(nota.Fields(i).Value, Globalization.CultureInfo.InvariantCulture))))
        Assert.Equal({"53|28.00|18.00|1.44|5401|98151|9502"}, Linhas(banco, "SELECT C.CODIGOOPERACAOFIS, C.BASECALCULOCOMPL, C.ALIQCOMPL, C.VALORCOMPL, C.CODIGOCFOP, C.CODIGOPRODUTO, C.CODIGOOBS FROM LCTOFISSAICOMPL C " &
                     "JOIN LCTOFISSAI L ON L.CHAVELCTOFISSAI = C.CHAVELCTOFISSAI WHERE L.CHAVEORIGEM = 'QEMP_SAI_NFV_9502' AND C.CODIGOOPERACAOFIS = 53"))
        Assert.Empty(Linhas(banco, substituicoes))
        ' The nature's message is also the note's C110 observation (operation 1789).
        Assert.Equal({"9502|ICMS ST RETIDO 9502"}, Linhas(banco, "SELECT C.CODOBS0450, C.COMPLOBS0450 FROM LCTOFISSAICOMPL C JOIN LCTOFISSAI L ON L.CHAVELCTOFISSAI = C.CHAVELCTOFISSAI " &
                     "WHERE L.CHAVEORIGEM = 'QEMP_SAI_NFV_9502' AND C.CODIGOOPERACAOFIS = 1789"))

        Executar("UPDATE DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB SET X_WEBSERVICE_SAIDA_ST = true WHERE CD_EMPRESA = ?", 1)
        Using New FechaMensagens
            Dim tributario As New Mivorio_Tributario
            tributario.LctoFisSai_Faturamento(9502, False, False)
            tributario.LctoFisSai_Faturamento(9502, False, False)
        End Using
        Tributario(banco, "DELETE FROM PESSOA WHERE INSCRFEDERAL = '123.456.789-09'")
        Assert.False(IO.File.Exists(log), If(IO.File.Exists(log), IO.File.ReadAllText(log), ""))
        Assert.Equal({"1|53|5401|18.00|28.00|1.44|18.00|SP|98151"}, Linhas(banco, substituicoes))
    End Sub

    ' An outgoing other note (TBL_NOTAS_EMITIDAS, a sale's document type) of two items in one CFOP and rate,
    ' through frm_Integracao_Mivorio_Tributario's "Saídas - Outras" (the period's exits), with the
    ' people, tax-substitution and cost-centre sections on: the participant (..._NOTAS_EMITIDAS_PESSOAS)
    ' goes to PESSOA, the header (..._NOTAS_EMITIDAS_SAIDAS) to LCTOFISSAI, the items summed per CFOP
    ' (..._NOTAS_EMITIDAS_SAIDAS_CFOP) to LCTOFISSAICFOP, and the note keeps the header's key. Its ST
    ' complement (C197, operation 53) goes to LCTOFISSAICOMPL, then its nature's message as the
    ' header's C110 (operation 1789) and C195 (1788) observations. Its item 2, of product 20, under ST goes to
    ' LCTOFISSAISUBTRIBUT with the operation of product 20's complement (numbered 1, as the invoice numbers them).
    <Fact>
    Public Sub ExportarOutrasNotasSaidas_GravaCabecalhoECfop()
        Dim banco = Conectar()
        Tributario(banco, "DELETE FROM LCTOFISSAISUBTRIBUT WHERE CHAVELCTOFISSAI IN (SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_OUT_9601')")
        Tributario(banco, "DELETE FROM LCTOFISSAICOMPL WHERE CHAVELCTOFISSAI IN (SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_OUT_9601')")
        RemoverLancamentos(banco, "LCTOFISSAI", "CHAVELCTOFISSAI", "QEMP_SAI_OUT_9601")
        Tributario(banco, "DELETE FROM PESSOA WHERE INSCRFEDERAL = '33.444.555/0001-06'")
        Tributario(banco, "DELETE FROM OPERACAOFIS WHERE CODIGOOPERACAOFIS = 53")
        Tributario(banco, "INSERT INTO OPERACAOFIS VALUES (53)")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA, X_WEBSERVICE_ATUALIZA_PRODUTO_SAIDA, X_WEBSERVICE_SAIDA_PRODUTO_REFERENCIA, X_WEBSERVICE_ATUALIZA_CLIENTE, " &
                 "X_WEBSERVICE_SAIDA_PESSOA, X_WEBSERVICE_SAIDA_PRODUTO, X_WEBSERVICE_SAIDA_COBRANCA, X_WEBSERVICE_SAIDA_ITENS, X_WEBSERVICE_SAIDA_PIS_COFINS, X_WEBSERVICE_SAIDA_ST, " &
                 "X_WEBSERVICE_SAIDA_CENTRO_CUSTO) VALUES (1, false, false, true, true, false, false, false, false, true, true)")
        Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET CD_FILIAL_MIVORIO = 1 WHERE CD_FILIAL = 1")
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9601)
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, NR_SEQUENCIAL, NR_IE, CD_CIDADE) VALUES (9601, 'DESTINATARIO', '33.444.555/0001-06', 1, 'ISENTO', 3550308)")
        Executar("DELETE FROM DBO.TBL_CME WHERE CD_CME = ?", 9601)
        Executar("INSERT INTO DBO.TBL_CME (CD_CME, CD_CFOP_CONTRIBUINTE, CD_SITTRIBUTARIA_IPI_SAIDA) VALUES (9601, 5949, 53)")
        Executar("DELETE FROM DBO.TBL_MENSAGENS WHERE CD_MENSAGEM = ?", 9601)
        Executar("DELETE FROM DBO.TBL_CME_MENSAGEM_PADRAO WHERE CD_CME = ?", 9601)
        Executar("INSERT INTO DBO.TBL_MENSAGENS (CD_MENSAGEM, DS_MENSAGEM) VALUES (9601, 'ICMS ST RETIDO 9601')")
        Executar("INSERT INTO DBO.TBL_CME_MENSAGEM_PADRAO (CD_CME, CD_MENSAGEM) VALUES (9601, 9601)")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_COMPLEMENTARES WHERE CD_NOTA = ?", 9601)
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_COMPLEMENTARES (CD_NOTA, CD_ITEM, CD_MATERIAL, CD_OPERACAO, AL_COMPLEMENTAR, VL_BASE_COMPLEMENTAR, VL_COMPLEMENTAR) VALUES (9601, 1, 20, 53, 18, 30.8, 3.14)")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ?", 9601)
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ?", 9601)
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_TIPODOCUMENTO, CD_STATUS, CD_STATUS_NFE_RETORNO, NR_TIPO_NFE, DT_EMISSAO, NR_DOCUMENTO, DS_ESPECIE, CD_SERIE_NF, CD_SINTEGRA, " &
                 "CD_FRETE, CD_FORMA_PAGAMENTO, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_IPI, VL_TOTAL) VALUES (9601, 1, 1, 9601, 1, 2, 100, 1, '2026-12-11', 654, 'NF/NFE', 1, 55, 9, 1, 0, 0, 0, 0, 153.14)")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, CD_CME, DS_CFOP, AL_ICMS, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_BASE_IPI, VL_OUTRAS, AL_ICMS_SUBST, VL_BASE_ICMS_SUBST, VL_ICMS_SUBST) VALUES " &
                 "(9601, 1, 1, 9601, '5.949', 12, 100, 100, 12, 0, 0, 0, 0, 0), (9601, 2, 20, 9601, '5.949', 12, 50, 25, 3, 0, 0, 18, 30.8, 3.14)")

        Using New FechaMensagens
            Dim tela As New frm_Integracao_Mivorio_Tributario
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/12/2026"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/12/2026"
            GetType(frm_Integracao_Mivorio_Tributario).GetMethod("Gerar_Arquivo_Saidas_Outras", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tela, {0L})
        End Using

        Dim cabecalhos = Linhas(banco, "SELECT NUMERONF, ESPECIENF, CODIGOTIPODCTOSINTEGRA, SIGLAESTADOORIGEM, CONTRIBUINTE, CDSITUACAO, MODALIDADEFRETE, CHAVEORIGEM FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_OUT_9601'")
        Assert.Equal({"654|NF|55|SP|0|0|9|QEMP_SAI_OUT_9601"}, cabecalhos)
        Dim chave = Linhas(banco, "SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_OUT_9601'")(0)
        Dim cfops = Linhas(banco, "SELECT CODIGOCFOP, ALIQIMPOSTO, VALORCONTABILIMPOSTO, BASECALCULOIMPOSTO, VALORIMPOSTO FROM LCTOFISSAICFOP WHERE CHAVELCTOFISSAI = " & chave)
        ' The items' accounting value with item 2's ST, as the note's total.
        Assert.Equal({"5949|12.00|153.14|125.00|15.00"}, cfops)
        Assert.Equal({"1|53|30.80|18.00|3.14||", "2|1789|0.00|0.00|0.00|9601|", "3|1788|0.00|0.00|0.00||9601"},
                     Linhas(banco, "SELECT SEQ, CODIGOOPERACAOFIS, BASECALCULOCOMPL, ALIQCOMPL, VALORCOMPL, CODOBS0450, CODIGOOBS FROM LCTOFISSAICOMPL WHERE CHAVELCTOFISSAI = " & chave & " ORDER BY SEQ"))
        Assert.Equal({"2|53|30.80|3.14|20"}, Linhas(banco, "SELECT SEQ, CODIGOOPERACAOFIS, BASECALCULOSUBTRIBUT, VALORSUBTRIBUT, CODIGOPRODUTO FROM LCTOFISSAISUBTRIBUT WHERE CHAVELCTOFISSAI = " & chave))
        Assert.Equal({"DESTINATARIO|33.444.555/0001-06|1|SP|2"}, Linhas(banco, "SELECT NOMEPESSOA, INSCRFEDERAL, SEQUENCIA, SIGLAESTADO, TIPOINSCR FROM PESSOA WHERE INSCRFEDERAL = '33.444.555/0001-06'"))
        Assert.Equal(chave, RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)("SELECT CD_CHAVE_MIVORIO_TRIBUTARIO FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ?", 9601))
    End Sub

    ' With the company's products export on (not by reference), "Saídas - Outras" run twice writes the
    ' note's product (one without a reference) to PRODUTO once, under its code, with its NCM and unit,
    ' and the unit to UNIDADEMEDIDA, then the note's header, logging nothing.
    <Fact>
    Public Sub ExportarOutrasNotasSaidas_ProdutosLigados_GravaProdutoEUnidade()
        Dim banco = Conectar()
        RemoverLancamentos(banco, "LCTOFISSAI", "CHAVELCTOFISSAI", "QEMP_SAI_OUT_9631")
        Tributario(banco, "DELETE FROM PRODUTO WHERE CODIGOPRODUTO = 9631")
        Tributario(banco, "DELETE FROM UNIDADEMEDIDA WHERE SIGLAUNIDMED = 'UN'")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA, X_WEBSERVICE_ATUALIZA_PRODUTO_SAIDA, X_WEBSERVICE_SAIDA_PRODUTO_REFERENCIA, X_WEBSERVICE_ATUALIZA_CLIENTE, " &
                 "X_WEBSERVICE_SAIDA_PESSOA, X_WEBSERVICE_SAIDA_PRODUTO, X_WEBSERVICE_SAIDA_COBRANCA, X_WEBSERVICE_SAIDA_ITENS, X_WEBSERVICE_SAIDA_PIS_COFINS, X_WEBSERVICE_SAIDA_ST, " &
                 "X_WEBSERVICE_SAIDA_CENTRO_CUSTO) VALUES (1, false, false, false, false, true, false, false, false, false, false)")
        Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET CD_FILIAL_MIVORIO = 1 WHERE CD_FILIAL = 1")
        RemoverMateriais(9631)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_NCM, CD_TIPO_ITEM, CD_SUBGRUPO, X_ATIVO) VALUES (9631, 'PRODUTO 9631', 1, '21069090', '00', 1, true)")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA = ?", 9631)
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = ?", 9631)
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_TIPODOCUMENTO, CD_STATUS, CD_STATUS_NFE_RETORNO, NR_TIPO_NFE, DT_EMISSAO, NR_DOCUMENTO, DS_ESPECIE, CD_SERIE_NF, CD_SINTEGRA, " &
                 "CD_FRETE, CD_FORMA_PAGAMENTO, VL_FRETE, VL_SEGURO, VL_OUTRAS, VL_IPI, VL_TOTAL) VALUES (9631, 1, 1, 4, 1, 2, 100, 1, '2027-03-11', 963, 'NF/NFE', 1, 55, 9, 1, 0, 0, 0, 0, 40)")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, CD_MATERIAL, CD_CME, DS_CFOP, AL_ICMS, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, VL_BASE_IPI) VALUES (9631, 1, 9631, 20, '5.102', 18, 40, 40, 7.2, 0)")
        ' The tax system's repository, as Executar opens it, and the server's date, as the host's connection reads it.
        Variaveis.RepositorioFirebird = New Mivorio.Empresarial.Repositorio.RepositorioBase(banco.RetornarStringConexao(), banco.ObterTipoBanco())
        Variaveis.Dt_Servidor = "11/03/2027"
        Dim inicio = Now.AddSeconds(-1)

        Using New FechaMensagens
            Dim integracao = Tela("01/03/2027", "31/03/2027")
            For vez = 1 To 2
                GetType(frm_Integracao_Mivorio_Tributario).GetMethod("Gerar_Arquivo_Saidas_Outras", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(integracao, {0L})
            Next
        End Using
        RemoverMateriais(9631)

        Assert.Equal({"9631|1|PRODUTO 9631|9631|2106.90.90|UN"}, Linhas(banco, "SELECT CODIGOPRODUTO, CODIGOEMPRESA, DESCRPRODUTO, REFERENPRODUTO, CODIGONCM, UNIDADEMEDIDA FROM PRODUTO WHERE CODIGOPRODUTO = 9631"))
        Assert.Equal({"UN|UNIDADE"}, Linhas(banco, "SELECT SIGLAUNIDMED, DESCRUNIDMED FROM UNIDADEMEDIDA WHERE SIGLAUNIDMED = 'UN'"))
        Assert.Equal({"963"}, Linhas(banco, "SELECT NUMERONF FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_OUT_9631'"))
        Dim logs = IO.Directory.GetFiles(IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Mivorio_Tributario).Assembly.Location), "Log_Exportacao"), "NFVO_Exp_*")
        Assert.Empty(logs.Where(Function(l) IO.File.GetLastWriteTime(l) >= inicio).SelectMany(AddressOf IO.File.ReadAllLines).Where(Function(l) l.StartsWith("Natureza do Evento")))
    End Sub

    ' A purchase note (TBL_COMPRAS_NOTAFISCAL_ENTRADA, listed by SEL_COMPRAS_NOTAFISCAL_ENTRADA) and an
    ' incoming other note (TBL_NOTAS_EMITIDAS of the service orders' entry type 5, NF-e emission type 1 as the
    ' note window writes it), through frm_Integracao_Mivorio_Tributario's "Entradas - Compras" and
    ' "Entradas - Outras": each header goes to LCTOFISENT under its supplier (PESSOA) and its items, summed
    ' per CFOP and rate, to LCTOFISENTCFOP, the other note with its series' printed number; each document keeps the key. The purchase's nature's standard
    ' message goes to SPEDFIS0460, and nothing is logged; "Saídas - Outras" leaves the entry note out.
    ' Cancelled (status 4), an other note not yet exported and the purchase once exported go, on the next two
    ' runs, with their amounts 0, situation 2 and flag 1, once each; the other note beside them keeps its own.
    <Fact>
    Public Sub ExportarEntradasComprasEOutras_GravaCabecalhoECfop()
        Dim banco = Conectar()
        RemoverLancamentos(banco, "LCTOFISENT", "CHAVELCTOFISENT", "QEMP_ENT_NFE_9901", "QEMP_ENT_OUT_9902", "QEMP_ENT_OUT_9903")
        RemoverLancamentos(banco, "LCTOFISSAI", "CHAVELCTOFISSAI", "QEMP_SAI_OUT_9902")
        Tributario(banco, "DELETE FROM PESSOA WHERE INSCRFEDERAL = '33.444.555/0001-81'")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA) VALUES (?)", 1)
        Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET CD_FILIAL_MIVORIO = 1 WHERE CD_FILIAL = 1")
        Executar("DELETE FROM DBO.TBL_CME WHERE CD_CME = ?", 9901)
        Executar("INSERT INTO DBO.TBL_CME (CD_CME, CD_CFOP_CONTRIBUINTE) VALUES (9901, 1102)")
        Tributario(banco, "DELETE FROM SPEDFIS0460 WHERE CODIGOOBS = '9901'")
        Executar("DELETE FROM DBO.TBL_MENSAGENS WHERE CD_MENSAGEM = ?", 9901)
        Executar("DELETE FROM DBO.TBL_CME_MENSAGEM_PADRAO WHERE CD_CME = ?", 9901)
        Executar("INSERT INTO DBO.TBL_MENSAGENS (CD_MENSAGEM, DS_MENSAGEM) VALUES (9901, 'COMPRA PARA REVENDA 9901')")
        Executar("INSERT INTO DBO.TBL_CME_MENSAGEM_PADRAO (CD_CME, CD_MENSAGEM) VALUES (9901, 9901)")
        Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = ?", 9901)
        Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = ?", 9901)
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, CD_STATUS, DT_EMISSAO, DT_ENTRADA, NR_DOCUMENTO, DS_ESPECIE, DS_SERIE, VL_TOTAL) " &
                 "VALUES (9901, 1, 1, 4, 2, '2027-02-04', '2027-02-05', 4321, 'NF/NFE', '1', 200)")
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS (CD_ENTRADA, CD_ITEM, CD_CME, AL_ICMS, VL_TOTAL, VL_BASE_ICMS, VL_ICMS) VALUES (9901, 1, 9901, 12, 150, 150, 18), (9901, 2, 9901, 12, 50, 50, 6)")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_ITENS WHERE CD_NOTA IN (9902, 9903)")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA IN (9902, 9903)")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_TIPODOCUMENTO, CD_STATUS, NR_TIPO_NFE, CD_SERIE_NF, DT_EMISSAO, NR_DOCUMENTO, DS_ESPECIE, VL_TOTAL) " &
                 "VALUES (9902, 1, 1, 21, 5, 2, 1, 1, '2027-02-06', 655, 'NF/NFE', 80), (9903, 1, 1, 21, 5, 4, 1, 1, '2027-02-06', 656, 'NF/NFE', 30)")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_ITENS (CD_NOTA, CD_ITEM, DS_CFOP, AL_ICMS, VL_TOTAL, VL_BASE_ICMS, VL_ICMS) VALUES (9902, 1, '1.949', 0, 80, 0, 0), (9903, 1, '1.949', 0, 30, 0, 0)")

        Variaveis.Ds_Nome_Arquivo_Log = "ENT_9901.txt"
        Dim log = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Mivorio_Tributario).Assembly.Location), "Log_Exportacao", "ENT_9901.txt")
        IO.File.Delete(log)
        Dim exportar = Sub(exportacoes As String())
                           Using New FechaMensagens
                               Dim tela As New frm_Integracao_Mivorio_Tributario
                               Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
                               Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
                               Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/02/2027"
                               Campo(Of TextBox)(tela, "txt_DtFinal").Text = "28/02/2027"
                               For Each exportacao In exportacoes
                                   GetType(frm_Integracao_Mivorio_Tributario).GetMethod(exportacao, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tela, {0L})
                               Next
                           End Using
                       End Sub
        exportar({"Gerar_Arquivo_Entradas_Compras", "Gerar_Arquivo_Entrada_Outras", "Gerar_Arquivo_Saidas_Outras"})

        Assert.Equal({"4321|NF|1|200.00|QEMP_ENT_NFE_9901", "655|NF|1|80.00|QEMP_ENT_OUT_9902"}, Linhas(banco, "SELECT NUMERONF, ESPECIENF, SERIENF, VALORCONTABIL, CHAVEORIGEM FROM LCTOFISENT WHERE CHAVEORIGEM IN ('QEMP_ENT_NFE_9901', 'QEMP_ENT_OUT_9902') ORDER BY CHAVEORIGEM"))
        Assert.Equal({"1102|12.00|200.00|200.00|24.00|0.00", "1949|0.00|80.00|0.00|0.00|80.00"},
                     Linhas(banco, "SELECT CODIGOCFOP, ALIQIMPOSTO, VALORCONTABILIMPOSTO, BASECALCULOIMPOSTO, VALORIMPOSTO, ISENTASIMPOSTO FROM LCTOFISENTCFOP WHERE CHAVELCTOFISENT IN (SELECT CHAVELCTOFISENT FROM LCTOFISENT " &
                            "WHERE CHAVEORIGEM IN ('QEMP_ENT_NFE_9901', 'QEMP_ENT_OUT_9902')) ORDER BY CODIGOCFOP"))
        Assert.Empty(Linhas(banco, "SELECT NUMERONF FROM LCTOFISSAI WHERE CHAVEORIGEM = 'QEMP_SAI_OUT_9902'"))
        ' The other note's supplier, not yet in the tax system, is registered and the entry takes its person.
        Assert.Equal({"True"}, Linhas(banco, "SELECT P.CODIGOPESSOA = L.CODIGOPESSOA FROM PESSOA P, LCTOFISENT L WHERE P.INSCRFEDERAL = '33.444.555/0001-81' AND L.CHAVEORIGEM = 'QEMP_ENT_OUT_9902'"))
        Assert.Equal({"COMPRA PARA REVENDA 9901"}, Linhas(banco, "SELECT DESCROBS FROM SPEDFIS0460 WHERE CODIGOOBS = '9901'"))
        Assert.False(IO.File.Exists(log), If(IO.File.Exists(log), IO.File.ReadAllText(log), ""))

        Executar("UPDATE DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA SET CD_STATUS = 4 WHERE CD_ENTRADA = ?", 9901)
        exportar({"Gerar_Arquivo_Entradas_Compras", "Gerar_Arquivo_Entrada_Outras", "Gerar_Arquivo_Entradas_Compras", "Gerar_Arquivo_Entrada_Outras"})
        Assert.Equal({"QEMP_ENT_NFE_9901|0.00|2|1|0.00|0.00|0.00|0.00", "QEMP_ENT_OUT_9902|80.00|0|0|80.00|0.00|0.00|80.00", "QEMP_ENT_OUT_9903|0.00|2|1|0.00|0.00|0.00|0.00"},
                     Linhas(banco, "SELECT L.CHAVEORIGEM, L.VALORCONTABIL, L.CDSITUACAO, L.CANCELADA, C.VALORCONTABILIMPOSTO, C.BASECALCULOIMPOSTO, C.VALORIMPOSTO, C.ISENTASIMPOSTO FROM LCTOFISENT L " &
                            "JOIN LCTOFISENTCFOP C ON C.CHAVELCTOFISENT = L.CHAVELCTOFISENT WHERE L.CHAVEORIGEM IN ('QEMP_ENT_NFE_9901', 'QEMP_ENT_OUT_9902', 'QEMP_ENT_OUT_9903') ORDER BY L.CHAVEORIGEM"))
    End Sub

    ' Two freight bills of February 2027 (TBL_TRANSPORTES_CONHECIMENTO_FRETE) through
    ' frm_Integracao_Mivorio_Tributario's "Saídas - Conhecimento de Transporte", which lists the bills
    ' of the period: each goes to LCTOFISSAI, with the CT-e's model (its series', or 57 for a series the ERP
    ' does not hold, as an imported bill's) and its service taker's person (PESSOA), and its nature and rate to
    ' LCTOFISSAICFOP; the header carries the CT-e's access key.
    <Fact>
    Public Sub ExportarConhecimentosTransporte_GravaCabecalhoECfop()
        Dim banco = ExportarConhecimentos("")

        Assert.Equal({"331|CTE|1|57|300.00|QEMP_SAI_CTE_9911|35270201234567000195570010000003311000003310", "332|CTE|1|57|80.00|QEMP_SAI_CTE_9912|"}, Linhas(banco, "SELECT NUMERONF, ESPECIENF, SERIENF, CDMODELO, VALORCONTABIL, CHAVEORIGEM, CHAVENFESAI FROM LCTOFISSAI WHERE CHAVEORIGEM IN ('QEMP_SAI_CTE_9911', 'QEMP_SAI_CTE_9912') ORDER BY NUMERONF"))
        Assert.Equal({"5353|12.00|300.00|36.00", "6353|7.00|80.00|5.60"}, Linhas(banco, "SELECT CODIGOCFOP, ALIQIMPOSTO, BASECALCULOIMPOSTO, VALORIMPOSTO FROM LCTOFISSAICFOP WHERE CHAVELCTOFISSAI IN " &
                     "(SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVEORIGEM IN ('QEMP_SAI_CTE_9911', 'QEMP_SAI_CTE_9912')) ORDER BY CODIGOCFOP"))
        Assert.Equal({"REMETENTE|SP|2", "REMETENTE|SP|2"}, Linhas(banco, "SELECT p.NOMEPESSOA, p.SIGLAESTADO, p.TIPOINSCR FROM LCTOFISSAI l JOIN PESSOA p ON p.CODIGOPESSOA = l.CODIGOPESSOA " &
                     "WHERE l.CHAVEORIGEM IN ('QEMP_SAI_CTE_9911', 'QEMP_SAI_CTE_9912') AND p.INSCRFEDERAL = '01.425.787/0001-04'"))
    End Sub

    ' Only the final number typed (the initial left blank) sends the bills up to it: 331 goes, 332 does not.
    <Fact>
    Public Sub ExportarConhecimentosTransporte_SoNumeroFinal_EnviaAteEle()
        Dim banco = ExportarConhecimentos("331")
        Assert.Equal({"331"}, Linhas(banco, "SELECT NUMERONF FROM LCTOFISSAI WHERE CHAVEORIGEM IN ('QEMP_SAI_CTE_9911', 'QEMP_SAI_CTE_9912') ORDER BY NUMERONF"))
    End Sub

    ' The two bills, run through the export with this final document number.
    Private Shared Function ExportarConhecimentos(numeroFinal As String) As GerenciadorFirebirdPostgreSql
        Dim banco = Conectar()
        RemoverLancamentos(banco, "LCTOFISSAI", "CHAVELCTOFISSAI", "QEMP_SAI_CTE_9911", "QEMP_SAI_CTE_9912")
        Tributario(banco, "DELETE FROM PESSOA WHERE INSCRFEDERAL = '01.425.787/0001-04'")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA) VALUES (?)", 1)
        Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET CD_FILIAL_MIVORIO = 1 WHERE CD_FILIAL = 1")
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9911)
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, NR_SEQUENCIAL, NR_IE, CD_CIDADE) VALUES (9911, 'REMETENTE', '01.425.787/0001-04', 1, '110042490114', 3550308)")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE = ?", 9911)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS (CD_SERIE, CD_EMPRESA, CD_FILIAL, DS_ESPECIE_NF, DS_SERIE, CD_SINTEGRA) VALUES (9911, 1, 1, 'CTE', '1', 57)")
        Executar("DELETE FROM DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE WHERE CD_CONHECIMENTO IN (?, ?)", 9911, 9912)
        Executar("INSERT INTO DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE (CD_CONHECIMENTO, CD_EMPRESA, CD_FILIAL, CD_SERIE_NF, CD_STATUS, NR_CONHECIMENTO, NR_SERIE, DT_EMISSAO, " &
                 "CD_TOMADOR_SERVICO, CD_REMETENTE, DS_CFOP, AL_ICMS, VL_TOTAL, VL_BASE_ICMS, VL_ICMS, NR_CHAVE_CTE) VALUES " &
                 "(9911, 1, 1, 9911, 2, 331, '1', '2027-02-03', 0, 9911, '5.353', 12, 300, 300, 36, '35270201234567000195570010000003311000003310'), (9912, 1, 1, NULL, 2, 332, '1', '2027-02-04', 0, 9911, '6.353', 7, 80, 80, 5.6, NULL)")

        Using New FechaMensagens
            Dim tela As New frm_Integracao_Mivorio_Tributario
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/02/2027"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "28/02/2027"
            Campo(Of ComboBox)(tela, "cmb_Agrupar_Saidas_Cupom_Fiscal").SelectedIndex = 0
            Campo(Of TextBox)(tela, "txt_NrDocumento_Final").Text = numeroFinal
            GetType(frm_Integracao_Mivorio_Tributario).GetMethod("Gerar_Arquivo_Saidas_Conhecimento_Transporte", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tela, Nothing)
        End Using

        Return banco
    End Function

    ' An NFC-e of the PDV (TBL_PDV, series of species NFCE) with a cancelled item and a SAT CF-e
    ' (series of species SAT, its device registered in EQUIPAMENTOSAT; its item as the till saves it,
    ' without CFOP or ICMS base, and its consumer without a sequence), through
    ' frm_Integracao_Mivorio_Tributario's NFC-e and SAT/CF-e exports, which list them (SEL_PDV_NFCE,
    ' SEL_PDV_SAT_CFE) and hand each to LctoFisSai_NFCe:
    ' each receipt read from SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_NFCE goes to LCTOFISSAI and its live
    ' items, summed per CFOP (SEL_EXPORTAR_MIVORIO_SAIDAS_PDV_CFOP), to LCTOFISSAICFOP.
    <Fact>
    Public Sub ExportarNFCeESat_GravaCabecalhoECfopSemItemCancelado()
        Dim banco = Conectar()
        RemoverLancamentos(banco, "LCTOFISSAI", "CHAVELCTOFISSAI", "QEMP_ECF_9701", "QEMP_ECF_9702")
        Tributario(banco, "DELETE FROM EQUIPAMENTOSAT WHERE NUMEROSERIESAT = 'EMULADOR'")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA, NR_EXPORTACAO_SERVICOS_DETALHAMENTO_ICMS, X_WEBSERVICE_ATUALIZA_PRODUTO_SAIDA, X_WEBSERVICE_SAIDA_PRODUTO_REFERENCIA, " &
                 "X_WEBSERVICE_ATUALIZA_CLIENTE, X_WEBSERVICE_SAIDA_PESSOA, X_WEBSERVICE_SAIDA_PRODUTO, X_WEBSERVICE_SAIDA_COBRANCA, X_WEBSERVICE_SAIDA_ITENS, X_WEBSERVICE_SAIDA_PIS_COFINS, " &
                 "X_WEBSERVICE_SAIDA_ST, X_WEBSERVICE_SAIDA_CENTRO_CUSTO) VALUES (1, 0, false, false, false, false, false, false, false, false, false, false)")
        Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET CD_FILIAL_MIVORIO = 1 WHERE CD_FILIAL = 1")
        Executar("DELETE FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = ?", 9701)
        Executar("INSERT INTO DBO.TBL_ENTIDADES (CD_ENTIDADE, DS_ENTIDADE, NR_CPFCNPJ, NR_IE, CD_CIDADE) VALUES (9701, 'CONSUMIDOR', '123.456.789-09', 'ISENTO', 3550308)")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE IN (?, ?)", 9701, 9702)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS (CD_SERIE, CD_EMPRESA, CD_FILIAL, DS_ESPECIE_NF, DS_SERIE, CD_SINTEGRA) VALUES (9701, 1, 1, 'NFCE', '1', 65), (9702, 1, 1, 'SAT', '2', 59)")
        Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (?, ?)", 9701, 9702)
        Executar("INSERT INTO DBO.TBL_PDV (CD_PDV, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_SERIE_NF, CD_IMPRESSORA, CD_FORMA_PAGAMENTO, CD_STATUS, CD_STATUS_NFE_RETORNO, NR_CUPOM_FISCAL, DT_CUPOM_FISCAL) " &
                 "VALUES (9701, 1, 1, 9701, 9701, 1, 1, 2, 100, 777, '2026-12-12'), (9702, 1, 1, 9701, 9702, 1, 1, 2, 100, 778, '2026-12-13')")
        Executar("INSERT INTO DBO.TBL_PDV_ITENS (CD_PDV, CD_ITEM, DS_CFOP, AL_ICMS, VL_TOTAL, VL_DESCONTO_RATEADO, VL_BASE_ICMS, VL_ICMS, X_SERVICO, X_CANCELADO) VALUES " &
                 "(9701, 1, '5.102', 18, 60, 10, 50, 9, false, false), (9701, 2, '5.102', 18, 40, 0, 40, 7.2, false, false), (9701, 3, '5.102', 18, 25, 0, 25, 4.5, false, true), " &
                 "(9702, 1, NULL, 0, 30, 0, NULL, NULL, false, false)")

        Using New FechaMensagens
            Dim tela As New frm_Integracao_Mivorio_Tributario
            Campo(Of TextBox)(tela, "txt_Empresa").Text = "1"
            Campo(Of TextBox)(tela, "txt_Filial").Text = "1"
            Campo(Of TextBox)(tela, "txt_DtInicial").Text = "01/12/2026"
            Campo(Of TextBox)(tela, "txt_DtFinal").Text = "31/12/2026"
            Campo(Of ComboBox)(tela, "cmb_Agrupar_Saidas_Cupom_Fiscal").SelectedIndex = 0
            For Each exportacao In {"Gerar_Arquivo_Saidas_NFCe", "Gerar_Arquivo_Saida_SAT_CFe"}
                GetType(frm_Integracao_Mivorio_Tributario).GetMethod(exportacao, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(tela, Nothing)
            Next
        End Using

        Assert.Equal({"777|QEMP_ECF_9701|", "778|QEMP_ECF_9702|1"}, Linhas(banco, "SELECT NUMERONF, CHAVEORIGEM, CODIGOSAT FROM LCTOFISSAI WHERE CHAVEORIGEM IN ('QEMP_ECF_9701', 'QEMP_ECF_9702') ORDER BY NUMERONF"))
        Assert.Equal({"1|EMULADOR"}, Linhas(banco, "SELECT CODIGOSAT, NUMEROSERIESAT FROM EQUIPAMENTOSAT WHERE NUMEROSERIESAT = 'EMULADOR'"))
        Assert.Equal({"5102|0.00|30.00|0.00|0.00", "5102|18.00|90.00|90.00|16.20"}, Linhas(banco, "SELECT CODIGOCFOP, ALIQIMPOSTO, VALORCONTABILIMPOSTO, BASECALCULOIMPOSTO, VALORIMPOSTO FROM LCTOFISSAICFOP WHERE CHAVELCTOFISSAI IN " &
                     "(SELECT CHAVELCTOFISSAI FROM LCTOFISSAI WHERE CHAVEORIGEM IN ('QEMP_ECF_9701', 'QEMP_ECF_9702')) ORDER BY CODIGOCFOP, ALIQIMPOSTO"))
        ' The two receipts, which have no key or XML, go: the till's NFC-e windows list every receipt.
        Executar("DELETE FROM DBO.TBL_PDV_ITENS WHERE CD_PDV IN (?, ?)", 9701, 9702)
        Executar("DELETE FROM DBO.TBL_PDV WHERE CD_PDV IN (?, ?)", 9701, 9702)
    End Sub

    ' The products a test adds, with their stock and kardex, removed (the till's stock file lists
    ' every product of the branch).
    Private Shared Sub RemoverMateriais(ParamArray codigos() As Integer)
        For Each tabela In {"TBL_MATERIAIS_ESTOQUE", "TBL_MATERIAIS_KARDEX_ESTOQUE", "TBL_MATERIAIS_KARDEX_CUSTO", "TBL_MATERIAIS"}
            Executar("DELETE FROM DBO." & tabela & " WHERE CD_MATERIAL IN (" & String.Join(", ", codigos) & ")")
        Next
    End Sub

    ' The screen as the host opens it: its default instance (the integrations read its boxes
    ' through it), with company 1, branch 1 and the period.
    Private Shared Function Tela(dataInicial As String, dataFinal As String) As frm_Integracao_Mivorio_Tributario
        Dim formas = GetType(frm_Integracao_Mivorio_Tributario).Assembly.GetType("jalneMex.My.MyProject").GetProperty("Forms", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Dim resultado As frm_Integracao_Mivorio_Tributario = formas.GetType().GetProperty("frm_Integracao_Mivorio_Tributario").GetValue(formas)
        Campo(Of TextBox)(resultado, "txt_Empresa").Text = "1"
        Campo(Of TextBox)(resultado, "txt_Filial").Text = "1"
        Campo(Of TextBox)(resultado, "txt_DtInicial").Text = dataInicial
        Campo(Of TextBox)(resultado, "txt_DtFinal").Text = dataFinal
        Return resultado
    End Function

    ' Ticks the option and clicks Executar on the screen as the host shows it (its load picks company 1's
    ' registered tax connection and the branch's tax codes), with the company's export settings
    ' validating the period against the tax system's (CFGESTABFIS); gives the messages it showed.
    Private Shared Function Integrar(tela As frm_Integracao_Mivorio_Tributario, lista As String, item As String) As List(Of String)
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA, X_WEBSERVICE_CONTA_CONTABIL_DETALHAMENTO, X_VALIDAR_PERIODO_TRIBUTARIO) VALUES (1, false, true)")
        Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET CD_EMPRESA_MIVORIO = 1, CD_FILIAL_MIVORIO = 1 WHERE CD_EMPRESA = 1 AND CD_FILIAL = 1")
        Dim periodo = {Campo(Of TextBox)(tela, "txt_DtInicial").Text, Campo(Of TextBox)(tela, "txt_DtFinal").Text}
        ' The host's menu images (blank), which the screen's buttons take on load.
        Variaveis.img_Menus = New ImageList
        For i = 0 To 20
            Variaveis.img_Menus.Images.Add(New Drawing.Bitmap(16, 16))
        Next
        tela.Show()
        Campo(Of TextBox)(tela, "txt_DtInicial").Text = periodo(0)
        Campo(Of TextBox)(tela, "txt_DtFinal").Text = periodo(1)
        Dim opcoes = Campo(Of CheckedListBox)(tela, lista)
        opcoes.SetItemChecked(opcoes.Items.IndexOf(item), True)
        Using mensagens As New FechaMensagens
            DirectCast(GetType(frm_Integracao_Mivorio_Tributario).GetProperty("btn_Executar", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(tela), ToolStripButton).PerformClick()
            Return mensagens.Textos
        End Using
    End Function

    ' A period the tax system has closed for the company (outside CFGESTABFIS's dates) stops
    ' Executar with the code's message, and nothing is imported.
    <Fact>
    Public Sub Executar_PeriodoFechadoNoFiscal_AvisaENaoImporta()
        Dim banco = Conectar()
        Tributario(banco, "DELETE FROM HISTORICOCTB WHERE CODIGOHISTCTB = 98104")
        Tributario(banco, "INSERT INTO HISTORICOCTB VALUES (98104, 'FECHADO 981')")
        Executar("DELETE FROM DBO.TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO = 98104")
        Dim integracao = Tela("01/01/2029", "31/01/2029")

        Dim mensagens = Integrar(integracao, "ckd_Importacao", "Histórico Contábil")
        integracao.Close()
        Tributario(banco, "DELETE FROM HISTORICOCTB WHERE CODIGOHISTCTB = 98104")

        Assert.Equal({"Período para integração fechado no fiscal."}, mensagens)
        Assert.Equal(0, RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO = ?", 98104))
    End Sub

    ' An empty initial date fails the tax system's period query: Executar shows the connection
    ' message with the tax database's own error beneath it, not the connection message alone.
    <Fact>
    Public Sub Executar_SemDataInicial_MostraOErroDoTributario()
        Conectar()
        Dim integracao = Tela("", "31/01/2026")

        Dim mensagens = Integrar(integracao, "ckd_Importacao", "Histórico Contábil")
        integracao.Close()

        Dim linhas = mensagens.Single().Split({vbCrLf, vbLf}, StringSplitOptions.None)
        Assert.Equal("Falha ao conectar com a base do tributário, verifique os dados de conexão.", linhas(0))
        Assert.Contains("date", linhas(1))
    End Sub

    ' "Histórico Contábil" imports the tax system's accounting histories (HISTORICOCTB) not yet in
    ' TBL_CONTABIL_HISTORICO, each linked to its code, and leaves the ones already there.
    <Fact>
    Public Sub ImportarHistoricos_GravaOsNovosEDesconsideraOsExistentes()
        Dim banco = Conectar()
        Tributario(banco, "DELETE FROM HISTORICOCTB WHERE CODIGOHISTCTB IN (98101, 98102, 98103)")
        banco.ExecutarComando(banco.CriarComando("INSERT INTO HISTORICOCTB VALUES (98101, 'PAGTO FORNECEDOR 981'), (98102, 'RECEBIMENTO 981'), (98103, 'JA EXISTE 981')"))
        Executar("DELETE FROM DBO.TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO IN (98101, 98102, 98103)")
        Executar("INSERT INTO DBO.TBL_CONTABIL_HISTORICO (CD_HISTORICO, DS_HISTORICO) VALUES (98103, 'NOSSO 981')")
        Dim integracao = Tela("01/03/2028", "31/03/2028")

        Integrar(integracao, "ckd_Importacao", "Histórico Contábil")

        integracao.Close()
        Dim historicos As New List(Of String)
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT CD_HISTORICO, CD_HISTORICO_VINCULADO, DS_HISTORICO FROM DBO.TBL_CONTABIL_HISTORICO WHERE CD_HISTORICO IN (98101, 98102, 98103) ORDER BY CD_HISTORICO", Variaveis.CnBanco)
        Do While Not rs.EOF
            historicos.Add(rs.Fields("CD_HISTORICO").Value & "|" & rs.Fields("CD_HISTORICO_VINCULADO").Value & "|" & rs.Fields("DS_HISTORICO").Value)
            rs.MoveNext()
        Loop
        Assert.Equal({"98101|98101|PAGTO FORNECEDOR 981", "98102|98102|RECEBIMENTO 981", "98103||NOSSO 981"}, historicos)
    End Sub

    ' "Plano de Contas" imports the tax system's accounts of the company (PLANOESPEC) that the
    ' chart lacks, with classification, short name, balance nature (1 debit) and type.
    <Fact>
    Public Sub ImportarPlanoDeContas_GravaAsContasQueOPlanoNaoTem()
        Dim banco = Conectar()
        Tributario(banco, "DELETE FROM PLANOESPEC WHERE CONTACTB IN (98101, 98102, 98103)")
        banco.ExecutarComando(banco.CriarComando("INSERT INTO PLANOESPEC VALUES (1, 98101, 'CAIXA 981', '1.1.1.01.981', 'CX981', '1', '1'), (1, 98102, 'FORNECEDORES 981', '2.1.1.01.981', NULL, '2', '0'), " &
                                                 "(2, 98103, 'OUTRA EMPRESA 981', '1.1.1.02.981', NULL, '1', '1')"))
        Executar("DELETE FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA IN (98101, 98102, 98103)")
        Dim integracao = Tela("01/03/2028", "31/03/2028")

        Integrar(integracao, "ckd_Importacao", "Plano de Contas")
        integracao.Close()

        Dim contas As New List(Of String)
        Dim rs As New ADODB.Recordset
        rs.Open("SELECT CD_CONTA, CD_EMPRESA, DS_CONTA, DS_CLASSIFICACAO, DS_ABREVIACAO, NR_NATUREZA, X_TIPO FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE CD_CONTA IN (98101, 98102, 98103) ORDER BY CD_CONTA", Variaveis.CnBanco)
        Do While Not rs.EOF
            contas.Add(String.Join("|", Enumerable.Range(0, 7).Select(Function(i) Convert.ToString(rs.Fields(i).Value))))
            rs.MoveNext()
        Loop
        Assert.Equal({"98101|1|CAIXA 981|1.1.1.01.981|CX981|D|True", "98102|1|FORNECEDORES 981|2.1.1.01.981||C|False"}, contas)
    End Sub

    ' "Inventário" sends each product of the branch with stock and cost at the final date (a
    ' product without stock left out) to PRODUTO, with its NCM, unit and type, and its position to
    ' LCTOINV, dated on the final month's first day. The stock and cost are those the note window
    ' books when it invoices a note (PROCEDURE_CALCULA_ESTOQUE, origin 41, for each item): the
    ' product's stock less the note's quantity, at the branch's average cost. With the presentation
    ' movement (H020) set, a product of a subgroup the settings leave out of the inventory still goes
    ' to PRODUTO, as its H020 entry names it, with no position in LCTOINV.
    <Fact>
    Public Sub IntegrarInventario_GravaProdutosEPosicaoDoEstoque()
        Dim banco = Conectar()
        Tributario(banco, "DELETE FROM LCTOINV WHERE CODIGOPRODUTO IN ('98101', '98102', '98103', '98105')")
        Tributario(banco, "DELETE FROM PRODUTO WHERE CODIGOPRODUTO IN (98101, 98102, 98103, 98105)")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA, CD_MOVIMENTO_APRESENTACAO_INVENTARIO, DS_SUBGRUPO_NAO_MOSTRAR_INVENTARIO) VALUES (1, 2, '98105')")
        ' The settings screen saves every flag, so the two settings above load (a NULL flag stops the load).
        Executar("DO $$ DECLARE c record; BEGIN FOR c IN SELECT column_name, data_type FROM information_schema.columns WHERE table_name = 'tbl_empresas_configuracao_exportacao_ctb' AND data_type IN ('boolean', 'integer') LOOP " &
                 "EXECUTE format('UPDATE dbo.tbl_empresas_configuracao_exportacao_ctb SET %I = COALESCE(%I, %s)', c.column_name, c.column_name, CASE c.data_type WHEN 'boolean' THEN 'false' ELSE '0' END); END LOOP; END $$")
        Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET CD_FILIAL_MIVORIO = 1 WHERE CD_FILIAL = 1")
        RemoverMateriais(98101, 98102, 98103, 98105)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = ?", 98105)
        Executar("INSERT INTO DBO.TBL_MATERIAIS_SUBGRUPO (CD_SUBGRUPO, CD_GRUPO, DS_SUBGRUPO) VALUES (98105, 1, 'CORRETIVOS 981')")
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_SUBGRUPO, CD_NCM, CD_TIPO_ITEM, X_ATIVO, NR_ESTOQUE_DISPONIVEL) VALUES " &
                 "(98101, 'ADUBO 981', 1, 1, '31052000', 0, true, 50), (98102, 'SEMENTE 981', 1, 1, NULL, 0, true, 8), (98103, 'SEM ESTOQUE 981', 1, 1, NULL, 0, true, 4), (98105, 'CORRETIVO 981', 1, 98105, NULL, 0, true, 6)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, VL_CUSTO_MEDIO) VALUES (1, 1, 98101, 12.5), (1, 1, 98102, 3.25), (1, 1, 98103, 9), (1, 1, 98105, 2)")
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 98101)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 98101)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_STATUS, DT_EMISSAO) VALUES (98101, 1, 1, 2, '2028-03-10')")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE) VALUES (98101, 1, 98101, 10), (98101, 2, 98102, 1), (98101, 3, 98103, 4), (98101, 4, 98105, 1)")
        Dim itens = Variaveis.CnBanco.Execute("SELECT CD_ID, CD_MATERIAL FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = 98101")
        Do Until itens.EOF
            Variaveis.CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE 1, 41, 98101, " & itens.Fields("CD_ID").Value & ", '280310', 1, " & itens.Fields("CD_MATERIAL").Value)
            itens.MoveNext()
        Loop
        Dim integracao = Tela("01/03/2028", "31/03/2028")

        ' The option's own routine, as Executar runs it for "Inventário".
        Using New FechaMensagens
            GetType(frm_Integracao_Mivorio_Tributario).GetMethod("Gerar_Arquivo_Inventario", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(integracao, Nothing)
        End Using
        integracao.Close()
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 98101)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 98101)

        Assert.Equal({"98101|ADUBO 981|3105.20.00|UN|0", "98102|SEMENTE 981||UN|0", "98105|CORRETIVO 981||UN|0"},
                     Linhas(banco, "SELECT CODIGOPRODUTO, DESCRPRODUTO, CODIGONCM, UNIDADEMEDIDA, INDICADORTIPO FROM PRODUTO WHERE CODIGOPRODUTO IN (98101, 98102, 98103, 98105) ORDER BY CODIGOPRODUTO"))
        Assert.Equal({"1|98101|2028-03-01|40.00000|12.50000", "1|98102|2028-03-01|7.00000|3.25000"},
                     Linhas(banco, "SELECT CODIGOESTAB, CODIGOPRODUTO, TO_CHAR(DATAINVENT, 'YYYY-MM-DD'), QTDEESTOQUE, PRECOUNIT FROM LCTOINV WHERE CODIGOPRODUTO IN ('98101', '98102', '98103', '98105') ORDER BY CODIGOPRODUTO"))
        RemoverMateriais(98101, 98102, 98103, 98105)
        Executar("DELETE FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = ?", 98105)
    End Sub

    ' "Inventário" with a product whose nature (its CME) names the PIS/COFINS debit table: the
    ' product goes with that table as its COFINS debit type, its COFINS credit type kept.
    <Fact>
    Public Sub IntegrarInventario_NaturezaComTabelaDeDebito_GravaODebitoDaCofins()
        Dim banco = Conectar()
        Tributario(banco, "DELETE FROM LCTOINV WHERE CODIGOPRODUTO = '98104'")
        Tributario(banco, "DELETE FROM PRODUTO WHERE CODIGOPRODUTO = 98104")
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA) VALUES (?)", 1)
        Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET CD_FILIAL_MIVORIO = 1 WHERE CD_FILIAL = 1")
        RemoverMateriais(98104)
        Executar("DELETE FROM DBO.TBL_CME WHERE CD_CME = ?", 98104)
        Executar("INSERT INTO DBO.TBL_CME (CD_CME, DS_CME, CD_TABELA_SPED_TIPO_DEBITO_PIS_COFINS) VALUES (98104, 'VENDA 981', 410)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_SUBGRUPO, CD_TIPO_ITEM, X_ATIVO, NR_ESTOQUE_DISPONIVEL, CD_CME_DUF) VALUES (98104, 'CALCARIO 981', 1, 1, 0, true, 6, 98104)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, VL_CUSTO_MEDIO) VALUES (1, 1, 98104, 2)")
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 98104)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 98104)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_STATUS, DT_EMISSAO) VALUES (98104, 1, 1, 2, '2028-04-10')")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE) VALUES (98104, 1, 98104, 1)")
        Dim item = Variaveis.CnBanco.Execute("SELECT CD_ID FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = 98104")
        Variaveis.CnBanco.Execute("PROCEDURE_CALCULA_ESTOQUE 1, 41, 98104, " & item.Fields("CD_ID").Value & ", '280410', 1, 98104")
        Dim integracao = Tela("01/04/2028", "30/04/2028")

        Using New FechaMensagens
            GetType(frm_Integracao_Mivorio_Tributario).GetMethod("Gerar_Arquivo_Inventario", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(integracao, Nothing)
        End Using
        integracao.Close()
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 98104)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 98104)
        RemoverMateriais(98104)
        Executar("DELETE FROM DBO.TBL_CME WHERE CD_CME = ?", 98104)

        Assert.Equal({"98104|410|4.3.07.00"}, Linhas(banco, "SELECT CODIGOPRODUTO, TIPODEBITOCOFINS, TIPOCREDITOCOFINS FROM PRODUTO WHERE CODIGOPRODUTO = 98104"))
    End Sub

    ' "Complementares E111 - E113": the adjustments of the period's issued notes and purchases, summed
    ' per operation code, go to the state's E111 table (OUTRAOPERACAOICMS<UF>, branch SP), numbered
    ' from 1 within each operation, dated on the final date; each note's adjustment goes to its E113
    ' table (INFADICAPURACAOICMS<UF>) with its person, model, series (the sale's number, the purchase's
    ' text), date and product (the tax system's, by the material's code: the company's products are not
    ' integrated by reference, so the tax system holds each under its code, one without a reference too),
    ' numbered on across the run. An other note saved as its window saves it (its series, no model)
    ' takes its series' model, and names each product of its adjustments.
    <Fact>
    Public Sub IntegrarComplementaresE111E113_SomaOsAjustesPorOperacaoEPorNota()
        Dim banco = Conectar()
        Tributario(banco, "DELETE FROM OUTRAOPERACAOICMSSP WHERE DATALCTOFIS = '2028-05-31'")
        Tributario(banco, "DELETE FROM INFADICAPURACAOICMSSP WHERE DATALCTOFIS = '2028-05-31'")
        Tributario(banco, "DELETE FROM OPERACAOFIS WHERE CODIGOOPERACAOFIS IN (51, 52)")
        Tributario(banco, "DELETE FROM PESSOA WHERE CODIGOPESSOA IN (501, 504) OR INSCRFEDERAL IN ('11.222.333/0001-81', '22.333.444/0001-05')")
        Tributario(banco, "DELETE FROM PRODUTO WHERE CODIGOPRODUTO IN (98121, 98122)")
        banco.ExecutarComando(banco.CriarComando("INSERT INTO OPERACAOFIS VALUES (51), (52)"))
        banco.ExecutarComando(banco.CriarComando("INSERT INTO PESSOA (CODIGOPESSOA, INSCRFEDERAL, SEQUENCIA, SIGLAESTADO) VALUES (501, '11.222.333/0001-81', 0, 'SP'), (504, '22.333.444/0001-05', 0, 'SP')"))
        banco.ExecutarComando(banco.CriarComando("INSERT INTO PRODUTO (CODIGOPRODUTO, CODIGOEMPRESA, REFERENPRODUTO) VALUES (98121, 1, '98121'), (98122, 1, '98122')"))
        Executar("UPDATE DBO.TBL_EMPRESAS_FILIAIS SET CD_EMPRESA_MIVORIO = 1, CD_FILIAL_MIVORIO = 1 WHERE CD_FILIAL = 1")
        RemoverMateriais(98121)
        RemoverMateriais(98122)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, CD_REFERENCIA, DS_MATERIAL, CD_UNIDADE, CD_SUBGRUPO, X_ATIVO) VALUES (98121, '98121', 'AJUSTADO 981', 1, 1, true), (98122, NULL, 'SEM REFERENCIA 981', 1, 1, true)")
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_COMPLEMENTARES WHERE CD_LANCAMENTO IN (98101, 98102, 98103)")
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO IN (98101, 98102, 98103)")
        Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_COMPLEMENTARES WHERE CD_ENTRADA = 98101")
        Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = 98101")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_COMPLEMENTARES WHERE CD_NOTA = 98104")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = 98104")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS (CD_NOTA, CD_EMPRESA, CD_FILIAL, CD_ENTIDADE, CD_STATUS, CD_SERIE_NF, NR_DOCUMENTO, DT_EMISSAO) VALUES (98104, 1, 1, 4, 2, 1, 98104, '2028-05-08')")
        Executar("INSERT INTO DBO.TBL_NOTAS_EMITIDAS_COMPLEMENTARES (CD_NOTA, CD_ITEM, CD_MATERIAL, CD_OPERACAO, VL_COMPLEMENTAR) VALUES (98104, 1, 98121, 52, 1.5), (98104, 2, 98122, 52, 2.5)")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_STATUS, CD_SINTEGRA, CD_SERIE_NF, NR_DOCUMENTO, DT_EMISSAO) VALUES " &
                 "(98101, 1, 1, 1, 2, 55, 1, 98101, '2028-05-05'), (98102, 1, 1, 1, 2, 55, 1, 98102, '2028-05-06'), (98103, 1, 1, 1, 2, 55, 1, 98103, '2028-06-01')")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_COMPLEMENTARES (CD_LANCAMENTO, CD_ITEM, CD_MATERIAL, CD_OPERACAO, VL_COMPLEMENTAR) VALUES " &
                 "(98101, 1, 98121, 51, 12.5), (98102, 1, 98121, 51, 7.25), (98102, 2, 98121, 52, 3), (98103, 1, 98121, 51, 100)")
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_FORNECEDOR, CD_STATUS, CD_SINTEGRA, DS_SERIE, NR_DOCUMENTO, DT_EMISSAO) " &
                 "VALUES (98101, 1, 1, 4, 2, 1, '2', 777, '2028-05-07')")
        Executar("INSERT INTO DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_COMPLEMENTARES (CD_ENTRADA, CD_ITEM, CD_MATERIAL, CD_OPERACAO, VL_COMPLEMENTAR) VALUES (98101, 1, 98122, 52, 4)")
        Dim formas = GetType(frm_Integracao_Mivorio_Tributario).Assembly.GetType("jalneMex.My.MyProject").GetProperty("Forms", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Static).GetValue(Nothing)
        Dim principal = formas.GetType().GetProperty("frm_Principal").GetValue(formas)
        DirectCast(principal.GetType().GetProperty("st_UF", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(principal), ToolStripStatusLabel).Text = "SP"
        Dim integracao = Tela("01/05/2028", "31/05/2028")

        Using New FechaMensagens
            GetType(frm_Integracao_Mivorio_Tributario).GetMethod("IntegrarComplementaresE111E113", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(integracao, Nothing)
        End Using
        integracao.Close()

        Dim e111 = Linhas(banco, "SELECT CODIGOEMPRESA, CODIGOESTAB, CODIGOOPERACAOFIS, TO_CHAR(DATALCTOFIS, 'YYYY-MM-DD'), SEQ, VALOROUTRAOPERACAOFIS FROM OUTRAOPERACAOICMSSP WHERE DATALCTOFIS = '2028-05-31' ORDER BY CODIGOOPERACAOFIS")
        Dim e113 = Linhas(banco, "SELECT CODIGOOPERACAOFIS, TO_CHAR(DATALCTOFIS, 'YYYY-MM-DD'), SEQ, SEQINFADIC, CODIGOPESSOA, CODIGOMODELO, SERIE, SUBSERIE, NUMERONF, TO_CHAR(DATADOCUMENTO, 'YYYY-MM-DD'), " &
                              "CODIGOPRODUTO, VALORAJUSTE FROM INFADICAPURACAOICMSSP WHERE DATALCTOFIS = '2028-05-31' ORDER BY SEQINFADIC")
        Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_COMPLEMENTARES WHERE CD_ENTRADA = 98101")
        Executar("DELETE FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA WHERE CD_ENTRADA = 98101")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS_COMPLEMENTARES WHERE CD_NOTA = 98104")
        Executar("DELETE FROM DBO.TBL_NOTAS_EMITIDAS WHERE CD_NOTA = 98104")
        RemoverMateriais(98121, 98122)
        Assert.Equal({"1|1|51|2028-05-31|1|19.75", "1|1|52|2028-05-31|1|11.00"}, e111)
        Assert.Equal({"51|2028-05-31|1|1|501|55|1||98101|2028-05-05|98121|12.50", "51|2028-05-31|1|2|501|55|1||98102|2028-05-06|98121|7.25",
                      "52|2028-05-31|1|3|504|1|2||777|2028-05-07|98122|4.00", "52|2028-05-31|1|4|501|55|1||98102|2028-05-06|98121|3.00",
                      "52|2028-05-31|1|5|504|55|1||98104|2028-05-08|98121|1.50", "52|2028-05-31|1|6|504|55|1||98104|2028-05-08|98122|2.50"}, e113)
    End Sub

    ' "Produção e Estoque - Estoque Escriturado" (block K200): each product of the branch of an
    ' item type up to 06 moved by the final date (one of type 07, one first moved later, left out)
    ' goes to SPEDFISK200 with its kardex balance at the final date, dated on it.
    <Fact>
    Public Sub BlocoKEstoqueEscriturado_GravaOSaldoDeCadaProdutoNaData()
        Dim banco = Conectar()
        Tributario(banco, "DELETE FROM SPEDFISK200 WHERE CODIGOPRODUTO IN ('98111', '98112', '98113', '98114')")
        Tributario(banco, "DELETE FROM PRODUTO WHERE CODIGOPRODUTO IN (98111, 98112, 98113, 98114)")
        ' The date as the tax system compares it with its text parameters (Firebird converts them).
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA) VALUES (?)", 1)
        RemoverMateriais(98111, 98112, 98113, 98114)
        Executar("INSERT INTO DBO.TBL_MATERIAIS (CD_MATERIAL, DS_MATERIAL, CD_UNIDADE, CD_SUBGRUPO, CD_TIPO_ITEM, X_ATIVO) VALUES " &
                 "(98111, 'FARINHA 981', 1, 1, '01', true), (98112, 'PAO 981', 1, 1, '04', true), (98113, 'SERVICO 981', 1, 1, '09', true), (98114, 'NOVO 981', 1, 1, '00', true)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_ESTOQUE (CD_EMPRESA, CD_FILIAL, CD_MATERIAL, NR_ESTOQUE_DISPONIVEL) VALUES (1, 1, 98111, 90), (1, 1, 98112, 8), (1, 1, 98113, 1), (1, 1, 98114, 5)")
        Executar("INSERT INTO DBO.TBL_MATERIAIS_KARDEX_ESTOQUE (CD_CONTADOR, CD_EMPRESA, CD_FILIAL, CD_MATERIAL, DT_LANCAMENTO, NR_SALDO) VALUES " &
                 "(98111, 1, 1, 98111, '2028-07-02', 120), (98112, 1, 1, 98111, '2028-07-20', 70), (98113, 1, 1, 98112, '2028-07-03', 12), (98114, 1, 1, 98111, '2028-08-03', 90), " &
                 "(98115, 1, 1, 98113, '2028-07-03', 1), (98116, 1, 1, 98114, '2028-08-05', 5)")
        Dim integracao = Tela("01/07/2028", "31/07/2028")

        Using New FechaMensagens
            GetType(frm_Integracao_Mivorio_Tributario).GetMethod("BlocoK_Estoque_Escriturado", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(integracao, Nothing)
        End Using
        integracao.Close()

        Assert.Equal({"1|2028-07-31|98111|0|1|70.000", "1|2028-07-31|98112|0|1|12.000"},
                     Linhas(banco, "SELECT CODIGOEMPRESA, DATALCTOFIS, CODIGOPRODUTO, INDICADORESTOQUE, SEQ, QUANTIDADE FROM SPEDFISK200 WHERE CODIGOPRODUTO IN ('98111', '98112', '98113', '98114') ORDER BY CODIGOPRODUTO"))
        RemoverMateriais(98111, 98112, 98113, 98114)
    End Sub

    ' "Produção e Estoque - Consumo Específico" (register 0210): a production order of the period
    ' makes a product of two items, and each item goes to SPEDFIS0210 under the product with its
    ' quantity per unit made (the order's technical-sheet quantity) and no loss.
    <Fact>
    Public Sub BlocoKConsumoEspecifico_GravaOsItensDeCadaProdutoPorUnidade()
        Dim banco = Conectar()
        Tributario(banco, "DELETE FROM SPEDFIS0210 WHERE CODIGOPRODUTO = '98131'")
        RemoverOrdens(98131)
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_STATUS, DT_ENTRADA, DT_ENTREGA) VALUES (98131, 1, 1, 1, '2028-09-10', '2028-09-12')")
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO (CD_ENTRADA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE_PRODUZIDA) VALUES (98131, 1, 98131, 10)")
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_CONSUMO (CD_ENTRADA, CD_ITEM, CD_ITEM_PRODUZIDO, CD_MATERIAL, NR_QUANTIDADE_FT, NR_QUANTIDADE_APONTADA) VALUES " &
                 "(98131, 1, 1, 98132, 0.5, 5), (98131, 2, 1, 98133, 2, 20)")
        Dim integracao = Tela("01/09/2028", "30/09/2028")

        Using New FechaMensagens
            GetType(frm_Integracao_Mivorio_Tributario).GetMethod("BlocoK_Consumo_Especifico", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(integracao, Nothing)
        End Using
        integracao.Close()
        RemoverOrdens(98131)

        Assert.Equal({"98131|98132|0.500000|0.0000", "98131|98133|2.000000|0.0000"},
                     Linhas(banco, "SELECT CODIGOPRODUTO, CODIGOINSUMO, QUANTIDADE, PERDA FROM SPEDFIS0210 WHERE CODIGOPRODUTO = '98131' ORDER BY CODIGOINSUMO"))
    End Sub

    ' "Produção e Estoque - Ordem de Produção" (K230, then K235): two orders of the period, one
    ' delivered and one still open (its end taken as its start), each go to SPEDFISK230 with the
    ' product and quantity made, and what each consumed to SPEDFISK235 under it, dated on its start.
    <Fact>
    Public Sub BlocoKOrdemProducao_GravaCadaOrdemEOQueConsumiu()
        Dim banco = Conectar()
        Tributario(banco, "DELETE FROM SPEDFISK230 WHERE CODIGOORDEMPRODUCAO IN ('98141', '98142')")
        Tributario(banco, "DELETE FROM SPEDFISK235 WHERE CODIGOORDEMPRODUCAO IN ('98141', '98142')")
        RemoverOrdens(98141, 98142)
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_STATUS, DT_ENTRADA, DT_ENTREGA) VALUES (98141, 1, 1, 1, '2028-10-03', '2028-10-05'), (98142, 1, 1, 1, '2028-10-20', NULL)")
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO (CD_ENTRADA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE_PRODUZIDA) VALUES (98141, 1, 98141, 12), (98142, 1, 98142, 3)")
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_CONSUMO (CD_ENTRADA, CD_ITEM, CD_ITEM_PRODUZIDO, CD_MATERIAL, NR_QUANTIDADE_APONTADA) VALUES (98141, 1, 1, 98143, 6), (98142, 1, 1, 98144, 1.5)")
        Dim integracao = Tela("01/10/2028", "31/10/2028")

        Using New FechaMensagens
            GetType(frm_Integracao_Mivorio_Tributario).GetMethod("BlocoK_Ordem_Producao", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(integracao, Nothing)
        End Using
        integracao.Close()
        RemoverOrdens(98141, 98142)

        Assert.Equal({"1|98141|98141|2028-10-03|2028-10-05|12.000|2028-10-03", "1|98142|98142|2028-10-20|2028-10-20|3.000|2028-10-20"},
                     Linhas(banco, "SELECT CODIGOEMPRESA, CODIGOORDEMPRODUCAO, CODIGOPRODUTO, TO_CHAR(DATAINICIOORDEMPRODUCAO, 'YYYY-MM-DD'), TO_CHAR(DATAFIMORDEMPRODUCAO, 'YYYY-MM-DD'), " &
                                   "QUANTIDADE, TO_CHAR(DATALCTOFIS, 'YYYY-MM-DD') FROM SPEDFISK230 WHERE CODIGOORDEMPRODUCAO IN ('98141', '98142') ORDER BY CODIGOORDEMPRODUCAO"))
        Assert.Equal({"98141|98141|2028-10-03|98143|6.000|", "98142|98142|2028-10-20|98144|1.500|"},
                     Linhas(banco, "SELECT CODIGOORDEMPRODUCAO, CODIGOPRODUTO, TO_CHAR(DATASAIDA, 'YYYY-MM-DD'), CODIGOINSUMO, QUANTIDADE, CODIGOINSUMOSUBSTITUIDO FROM SPEDFISK235 WHERE CODIGOORDEMPRODUCAO IN ('98141', '98142') ORDER BY CODIGOORDEMPRODUCAO"))
    End Sub

    ' An order whose item has no quantity pointed yet stops its consumption step (K235), and the run
    ' does not tell of success.
    <Fact>
    Public Sub BlocoKOrdemProducao_ConsumoQueFalha_NaoAvisaSucesso()
        Conectar()
        RemoverOrdens(98145)
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO (CD_ENTRADA, CD_EMPRESA, CD_FILIAL, CD_STATUS, DT_ENTRADA, DT_ENTREGA) VALUES (98145, 1, 1, 1, '2028-11-03', NULL)")
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO (CD_ENTRADA, CD_ITEM, CD_MATERIAL, NR_QUANTIDADE_PRODUZIDA) VALUES (98145, 1, 98145, 4)")
        Executar("INSERT INTO DBO.TBL_ORDEM_PRODUCAO_CONSUMO (CD_ENTRADA, CD_ITEM, CD_ITEM_PRODUZIDO, CD_MATERIAL, NR_QUANTIDADE_FT) VALUES (98145, 1, 1, 98146, 2)")
        Dim integracao = Tela("01/11/2028", "30/11/2028")

        Using mensagens As New FechaMensagens
            GetType(frm_Integracao_Mivorio_Tributario).GetMethod("BlocoK_Ordem_Producao", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(integracao, Nothing)
            integracao.Close()
            RemoverOrdens(98145)
            Assert.DoesNotContain("Integração - Ordem de Produção com Sucesso!", mensagens.Textos)
        End Using
    End Sub

    ' The production orders a test adds, with what they made and consumed, removed.
    Private Shared Sub RemoverOrdens(ParamArray codigos() As Integer)
        For Each tabela In {"TBL_ORDEM_PRODUCAO_CONSUMO", "TBL_ORDEM_PRODUCAO_PRODUTO_PRODUZIDO", "TBL_ORDEM_PRODUCAO"}
            Executar("DELETE FROM DBO." & tabela & " WHERE CD_ENTRADA IN (" & String.Join(", ", codigos) & ")")
        Next
    End Sub

End Class
