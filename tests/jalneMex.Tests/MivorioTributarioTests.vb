Imports System.Windows.Forms
Imports jalneMex
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.IntegracaoTributario

' The export of a billed note to the tax system (Mivorio_Tributario.LctoFisSai_Faturamento, as
' frm_Integracao_Mivorio_Tributario runs it), with the tax system's tables as temporary tables of
' the same PostgreSQL database.
Public Class MivorioTributarioTests

    Public Sub New()
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("pt-BR")
    End Sub

    Private Shared Sub Executar(sql As String, ParamArray valores() As Object)
        RepositorioBaseEmpresarial.ObterInstancia.ExecutarComando(sql, valores)
    End Sub

    Private Shared Function Linhas(banco As GerenciadorFirebirdPostgreSql, sql As String) As List(Of String)
        Dim dados As New Data.DataSet
        banco.ObterAdapter(sql).Fill(dados)
        Return dados.Tables(0).Rows.Cast(Of Data.DataRow).Select(Function(r) String.Join("|", r.ItemArray.Select(Function(v) Convert.ToString(v, Globalization.CultureInfo.InvariantCulture)))).ToList()
    End Function

    ' A note of three items in two CFOPs gives one header and one total per CFOP; a second run
    ' updates them instead of writing them again, and the note keeps the tax system's key.
    <Fact>
    Public Sub ExportarFaturamento_DuasVezes_GravaUmCabecalhoETotaisPorCfop()
        Variaveis.CnBanco = New ADODB.Connection
        Variaveis.CnBanco.Open("Provider=SQLOLEDB.1;Password=pdv;User ID=pdv;Initial Catalog=pdv;Data Source=localhost")
        Variaveis.st_Status = New ToolStripStatusLabel
        Variaveis.Codigo_Empresa = 1 : Variaveis.Codigo_Filial = 1 : Variaveis.Codigo_Usuario = 5
        Variaveis.Codigo_Empresa_Mivorio_Tributario = 1
        Dim banco As New GerenciadorFirebirdPostgreSql With {.DescricaoServidor = "localhost", .NumeroPorta = 5432, .NomeBanco = "pdv", .Usuario = "pdv", .Senha = "pdv"}
        Variaveis.ConexaoBancoDadosFireBird = banco
        banco.ExecutarComando(banco.CriarComando("CREATE TEMP TABLE LCTOFISSAI (CODIGOEMPRESA integer, CHAVELCTOFISSAI integer, CODIGOESTAB integer, CODIGOPESSOA integer, NUMERONF integer, ESPECIENF varchar(5), SERIENF varchar(3), DATALCTOFIS date, VALORCONTABIL numeric(18,2), CODIGOUSUARIO integer, DATAHORALCTOFIS timestamp, CHAVEORIGEM varchar(40), ORIGEMDADO integer)"))
        banco.ExecutarComando(banco.CriarComando("CREATE TEMP TABLE LCTOFISSAICFOP (CODIGOEMPRESA integer, CHAVELCTOFISSAI integer, CODIGOCFOP varchar(10), ALIQIMPOSTO numeric(6,2), DATALCTOFIS date, CODIGOESTAB integer, VALORCONTABILIMPOSTO numeric(18,2), BASECALCULOIMPOSTO numeric(18,2), VALORIMPOSTO numeric(18,2), ISENTASIMPOSTO numeric(18,2), OUTRASIMPOSTO numeric(18,2))"))
        banco.ExecutarComando(banco.CriarComando("CREATE TEMP TABLE PESSOA (CODIGOPESSOA integer, INSCRFEDERAL varchar(20), SEQUENCIA integer, SIGLAESTADO varchar(2))"))
        Executar("DELETE FROM DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = ?", 1)
        Executar("INSERT INTO DBO.TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB (CD_EMPRESA) VALUES (?)", 1)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ?", 9501)
        Executar("DELETE FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9501)
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO (CD_LANCAMENTO, CD_EMPRESA, CD_FILIAL, CD_CLIENTE, CD_STATUS, DT_EMISSAO, NR_DOCUMENTO, DS_ESPECIE, NR_SERIE_NF, VL_TOTAL) VALUES (9501, 1, 1, 1, 2, '2026-12-10', 321, 'NF/NFE', '1', 300)")
        Executar("INSERT INTO DBO.TBL_NOTAS_FATURAMENTO_ITENS (CD_LANCAMENTO, CD_ITEM, DS_CFOP, AL_ICMS, VL_TOTAL, VL_BASE_ICMS, VL_ICMS) VALUES (9501, 1, '5.102', 18, 200, 200, 36), (9501, 2, '5.102', 18, 50, 40, 7.2), (9501, 3, '5.405', 0, 50, 0, 0)")

        Using New FechaMensagens
            Dim tributario As New Mivorio_Tributario
            tributario.LctoFisSai_Faturamento(9501, False, False)
            tributario.LctoFisSai_Faturamento(9501, False, False)
        End Using

        Dim cabecalhos = Linhas(banco, "SELECT NUMERONF, SERIENF, VALORCONTABIL FROM LCTOFISSAI")
        Assert.Equal({"321|1|300.00"}, cabecalhos)
        Dim cfops = Linhas(banco, "SELECT CODIGOCFOP, VALORCONTABILIMPOSTO, BASECALCULOIMPOSTO, VALORIMPOSTO FROM LCTOFISSAICFOP ORDER BY CODIGOCFOP")
        Assert.Equal({"5102|250.00|240.00|43.20", "5405|50.00|0.00|0.00"}, cfops)
        Assert.False(String.IsNullOrEmpty(RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)("SELECT CD_CHAVE_MIVORIO_TRIBUTARIO FROM DBO.TBL_NOTAS_FATURAMENTO WHERE CD_LANCAMENTO = ?", 9501)))
    End Sub

End Class
