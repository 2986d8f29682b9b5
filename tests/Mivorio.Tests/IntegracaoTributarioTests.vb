Imports System.Data
Imports Mivorio.Empresarial.DBO.Enumeradoes
Imports Mivorio.Empresarial.IntegracaoTributario

' The connection to the tax bookkeeping database as 004's integration uses it, here a PostgreSQL
' one (db/setup.sh's database): the values 004 hands over as text (dates "dd-MM-yyyy", numbers
' with "." and five decimals) are written in the types of the table's columns.
Public Class IntegracaoTributarioTests

    <Fact>
    Public Sub AdicionarParametro_NoPostgreSql_GravaOTextoNoTipoDaColuna()
        Dim conexao As New GerenciadorFirebirdPostgreSql With {.Descricao = "TESTE", .DescricaoServidor = "localhost", .NumeroPorta = 5432, .NomeBanco = "pdv", .Usuario = "pdv", .Senha = "pdv"}
        Assert.Equal(TipoBanco.PostgreSQL, conexao.ObterTipoBanco())
        Try
            conexao.ExecutarComando(conexao.CriarComando("CREATE TEMP TABLE LCTOFISSAIAJUSTE_TESTE (CODIGOEMPRESA integer, DATALCTOFIS date, VALORAJUSTE numeric(18,5), SUBSERIE varchar(5))"))
            Dim tabela = Ler(conexao)

            Dim comando = conexao.CriarComando("INSERT INTO LCTOFISSAIAJUSTE_TESTE (CODIGOEMPRESA, DATALCTOFIS, VALORAJUSTE, SUBSERIE) VALUES (@CODIGOEMPRESA, @DATALCTOFIS, @VALORAJUSTE, @SUBSERIE)")
            conexao.AdicionarParametro(comando, "@CODIGOEMPRESA", 7L, tabela)
            conexao.AdicionarParametro(comando, "@DATALCTOFIS", "14-12-2026", tabela)
            conexao.AdicionarParametro(comando, "@VALORAJUSTE", "1234.50000", tabela)
            conexao.AdicionarParametro(comando, "@SUBSERIE", Nothing, tabela)
            Assert.Equal(1, conexao.ExecutarComando(comando))

            Dim linha = Ler(conexao).Rows(0)
            Assert.Equal(7, CInt(linha("CODIGOEMPRESA")))
            Assert.Equal(New Date(2026, 12, 14), CDate(linha("DATALCTOFIS")))
            Assert.Equal(1234.5D, CDec(linha("VALORAJUSTE")))
            Assert.True(IsDBNull(linha("SUBSERIE")))
        Finally
            conexao.FecharConexao()
        End Try
    End Sub

    Private Shared Function Ler(ByVal conexao As GerenciadorFirebirdPostgreSql) As DataTable
        Dim dados As New DataSet()
        Dim adaptador = conexao.ObterAdapter("SELECT * FROM LCTOFISSAIAJUSTE_TESTE")
        adaptador.FillSchema(dados, SchemaType.Source, "LCTOFISSAIAJUSTE_TESTE")
        adaptador.Fill(dados, "LCTOFISSAIAJUSTE_TESTE")
        Return dados.Tables(0)
    End Function

End Class
