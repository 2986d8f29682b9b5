' Copies the cost-center split of one entry into the Firebird table LCTOFISSAICCUSTOTABCTB. For
' each CFOP nature in the shared list, it reads the split costs with origin 9. For each cost, it
' loads that nature's fiscal accounting table and then walks the shared
' Variaveis.Lista_TabelaCTBFis. Each row whose account maps to a nonzero management code gets one
' insert. The insert is keyed by company, the outgoing fiscal entry key looked up from
' codigoOrigem, table code, sequence and cost center.
Imports jalneMex.Variaveis
Imports FirebirdSql.Data.FirebirdClient
Imports System.Math
Imports System.Web.Services
Imports System.Text
Imports System.Data.SqlClient
Imports System.Data.Common
Imports ADODB
Imports System.Data.Odbc
Imports System.Data
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.BD.Tabelas
Imports Mivorio.Empresarial.Negocios
Imports Ninject

Partial Public Class Mivorio_Tributario

    ''' <summary>
    ''' codigoLancamento filters the split costs, and codigoOrigem is used only to look up the
    ''' fiscal entry key.
    ''' </summary>
    Private Sub IntegrarCentroCustoCte(codigoLancamento As Integer, codigoOrigem As String)

        Variaveis.st_Status.Text = "Aguarde... Pesquisando Centro de Custo "
        ' Lets the status bar repaint before the nested loops below hold the UI thread.
        Application.DoEvents()

        For Each ieNaturezaCFOP In Variaveis.Lista_NaturezaCFOPCTB

            ' The filter does not use the current nature, so the same query runs on every nature
            ' pass, with the origin fixed at 9.
            Dim ListaCustoDesdobrado As List(Of CustosDesdobrados) =
                                IoC.Kernel.Get(Of BancoContexto)().BuscarTodosRegistros(Of CustosDesdobrados) _
                                (Function(x) x.CodigoLancamento = codigoLancamento AndAlso x.CodigoOrigem = 9).ToList()

            ' When there are no split costs, nothing is written for this nature.
            If ListaCustoDesdobrado IsNot Nothing AndAlso ListaCustoDesdobrado.Count > 0 Then

                For Each ieCustoDesdobrado In ListaCustoDesdobrado

                    ' Runs for each cost entry, right before the shared
                    ' Variaveis.Lista_TabelaCTBFis is read, with the nature's accounting-value
                    ' table code.
                    Funcoes_Firebird.Get_Dados_Tabela_CTB(ieNaturezaCFOP.CodigoTABCTBFISVLRContabil, Codigo_Empresa_Mivorio_Tributario)

                    For Each ieTABCTBFis As TabelaCTBFis In Variaveis.Lista_TabelaCTBFis

                        ' Skips rows with a blank account and rows whose account resolves to
                        ' management code "0".
                        If Not String.IsNullOrWhiteSpace(ieTABCTBFis.ContaCTB) AndAlso Funcoes_Firebird.Get_Codigo_Conta_CTB_Lancamento_Gerencial_Firebird(CStr(Funcoes_Firebird.Get_Codigo_Conta_CTB_Firebird(ieTABCTBFis.ContaCTB, Codigo_Empresa_Mivorio_Tributario)), Codigo_Empresa_Mivorio_Tributario) <> "0" Then

                            Dim CodigoChaveLcto As String = Funcoes_Firebird.Get_Chave_Lcto_Fis_Sai_Firebird(codigoOrigem, Codigo_Empresa_Mivorio_Tributario)

                            Dim sSQL_Select As String = String.Format("SELECT * FROM LCTOFISSAICCUSTOTABCTB " &
                               "WHERE CODIGOEMPRESA = {0} AND CHAVELCTOFISSAI = {1} AND CODIGOCENTROCUSTO = {2}",
                               Codigo_Empresa_Mivorio_Tributario,
                               CodigoChaveLcto, ieCustoDesdobrado.CodigoCentroCusto)

                            Dim dsConsulta As DbDataAdapter = ConexaoBancoDadosFireBird.ObterAdapter(sSQL_Select)
                            Dim dtsConsulta As DataSet = New DataSet
                            ' FillSchema loads the column metadata along with the rows, and
                            ' dtbConsulta is passed to every AdicionarParametro call below.
                            dsConsulta.FillSchema(dtsConsulta, SchemaType.Source, "LCTOFISSAICCUSTOTABCTB")
                            dsConsulta.Fill(dtsConsulta, "LCTOFISSAICCUSTOTABCTB")
                            Dim dtbConsulta As DataTable = dtsConsulta.Tables("LCTOFISSAICCUSTOTABCTB")

                            Dim strComando As StringBuilder = New StringBuilder
                            strComando.AppendLine("INSERT INTO LCTOFISSAICCUSTOTABCTB ( CODIGOEMPRESA,  CHAVELCTOFISSAI,   CODIGOTABCTBFIS,  SEQ,  CODIGOCENTROCUSTO,  PERCENTUAL)")
                            strComando.AppendLine("VALUES                             (@CODIGOEMPRESA, @CHAVELCTOFISSAI,  @CODIGOTABCTBFIS, @SEQ, @CODIGOCENTROCUSTO, @PERCENTUAL)")


                            Dim cmdComando As DbCommand = ConexaoBancoDadosFireBird.CriarComando(strComando.ToString)

                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdComando, "@CODIGOEMPRESA", Codigo_Empresa_Mivorio_Tributario, dtbConsulta)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdComando, "@CHAVELCTOFISSAI", CodigoChaveLcto, dtbConsulta)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdComando, "@CODIGOTABCTBFIS", ieNaturezaCFOP.CodigoTABCTBFISVLRContabil, dtbConsulta)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdComando, "@SEQ", ieTABCTBFis.SEQ, dtbConsulta)
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdComando, "@CODIGOCENTROCUSTO", ieCustoDesdobrado.CodigoCentroCusto, dtbConsulta)
                            ' NumeroPercentual is converted to Double before it is bound.
                            ConexaoBancoDadosFireBird.AdicionarParametro(cmdComando, "@PERCENTUAL", Convert.ToDouble(ieCustoDesdobrado.NumeroPercentual), dtbConsulta)

                            ' Runs once per nature, cost and qualifying row, so 2 natures × 3
                            ' costs × 4 rows give 24 inserts.
                            ConexaoBancoDadosFireBird.ExecutarComando(cmdComando)

                        End If

                    Next

                Next

            End If


        Next

    End Sub

End Class
