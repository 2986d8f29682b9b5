' Writes one inventory position into the tax database as a pair of rows: a header in LCTOINV and a
' detail in LCTOINVPROPRIEDADE. Each row is inserted, or updated if one already exists for the
' company, branch, product and first-of-month date. IntegrarInventario drives the whole flow.
' BuscarCodigoProduto picks the product code that both existence queries filter on. The two
' private helpers turn the participant's entity code into a PESSOA code for the detail row. Shared
' state comes from Variaveis (connection, company code, server time, status label) and from the
' final-date text box on the integration form, which must hold a dd/MM/yyyy value before the call.
Imports System.Data.Common
Imports System.Text
Imports nMivorio.Tools
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.BD.Tabelas
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor

Partial Public Class Mivorio_Tributario

#Region " Inventário "

#Region " Integrar Inventnario "

    ''' <summary>
    ''' Returns String.Empty on success, or the caught exception's message followed by a blank line.
    ''' The LCTOINV statement runs before the LCTOINVPROPRIEDADE lookup is even built, so each
    ''' table's insert-or-update is decided and executed separately.
    ''' </summary>
    Public Function IntegrarInventario(ByVal inventario As IntegracaoTributarioInventario, ByVal exportacaoUnica As Boolean, ByVal integracaoWebService As Boolean, ByVal configuracaoCTB As Contabilidade.ConfiguracaoExportacaoCtb) As String

        ' Receives only the exception message from the Catch block; it stays empty on the success
        ' path, which returns earlier.
        Dim msgErro As New StringBuilder

        Try

            Dim strSql As String = ""

            Variaveis.st_Status.Text = "Aguarde... Gerando Inventário."
            ' Lets the status label repaint before the blocking database calls start.
            Application.DoEvents()

            ' Expects day/month/year separated by slashes: index 1 is the month and index 2 the
            ' year. A text with fewer than two slashes throws here, and the Catch reports it as
            ' the returned message.
            Dim dtFinal = frm_Integracao_Mivorio_Tributario.txt_DtFinal.Text.Split("/"c)
            Dim dataInicial As String = String.Empty
            ' The day is always forced to 01. With a final date of 15/07/YYYY, SQL Server gets
            ' "07/01/YYYY" (month first) and other databases get "01/07/YYYY", as H020 sends it.
            If (Variaveis.ConexaoBancoDadosFireBird.ObterTipoBanco() = Mivorio.Empresarial.DBO.Enumeradoes.TipoBanco.SqlServer) Then
                dataInicial = dtFinal(1) + "/" + "01" + "/" + dtFinal(2)
            Else
                dataInicial = "01" + "/" + dtFinal(1) + "/" + dtFinal(2)
            End If
            ' Key values are embedded as literals with single quotes doubled. The date's slashes
            ' become dots, so "01/07/YYYY" is sent as "01.07.YYYY". The product code comes from
            ' BuscarCodigoProduto, matching the code bound later to @CODIGOPRODUTO.
            strSql = "SELECT * " & _
                     "FROM LCTOINV " & _
                     "WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND " & _
                           "CODIGOESTAB = " & inventario.CodigoFilialMivorio & " AND " & _
                           "CODIGOPRODUTO = '" & Replace(BuscarCodigoProduto(configuracaoCTB, inventario), "'", "''") & "' AND " & _
                           "DATAINVENT = '" & Replace(Replace(dataInicial, "/", "."), "'", "''") & "'"

            Dim da_1 As DbDataAdapter = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(strSql)
            Dim ds_1 As New DataSet
            ' Loading the schema before the data gives dt_1 the source column definitions even
            ' when no row comes back; dt_1 is then handed to every AdicionarParametro call for
            ' this table.
            da_1.FillSchema(ds_1, SchemaType.Source, "LCTOINV")
            da_1.Fill(ds_1, "LCTOINV")
            Dim dt_1 As DataTable = ds_1.Tables("LCTOINV")

            ' Zero rows means no entry exists for this key, so the row is inserted; any existing
            ' match sends it down the UPDATE path.
            If dt_1.Rows.Count <= 0 Then

                strSql = "INSERT INTO LCTOINV ( " & _
                                "CODIGOEMPRESA,  " & _
                                "CODIGOESTAB,  " & _
                                "CODIGOPRODUTO,  " & _
                                "DATAINVENT,  " & _
                                "QTDEESTOQUE,  " & _
                                "PRECOUNIT,  " & _
                                "VALORICMS,  " & _
                                "VALORPIS,  " & _
                                "VALORCOFINS,  " & _
                                "DATAHORALCTOINV,  " & _
                                "CODIGOUSUARIO,  " & _
                                "ORIGEMDADO, " &
                                "MOTIVOINVENTARIO" &
                                ")" & _
                         "VALUES              (" & _
                                "@CODIGOEMPRESA, " & _
                                "@CODIGOESTAB, " & _
                                "@CODIGOPRODUTO, " & _
                                "@DATAINVENT, " & _
                                "@QTDEESTOQUE, " & _
                                "@PRECOUNIT, " & _
                                "@VALORICMS, " & _
                                "@VALORPIS, " & _
                                "@VALORCOFINS, " & _
                                "@DATAHORALCTOINV, " & _
                                "@CODIGOUSUARIO, " & _
                                "@ORIGEMDADO, " &
                                "@MOTIVOINVENTARIO" &
                            ")"

            Else

                ' The key columns are also assigned, but with the same values the WHERE matches
                ' on, so the key never changes. Because every parameter name is shared with the
                ' INSERT, one binding sequence serves both statements.
                strSql = "UPDATE LCTOINV SET " & _
                                "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                                "CODIGOESTAB = @CODIGOESTAB, " & _
                                "CODIGOPRODUTO = @CODIGOPRODUTO, " & _
                                "DATAINVENT = @DATAINVENT, " & _
                                "QTDEESTOQUE = @QTDEESTOQUE, " & _
                                "PRECOUNIT = @PRECOUNIT, " & _
                                "VALORICMS = @VALORICMS, " & _
                                "VALORPIS = @VALORPIS, " & _
                                "VALORCOFINS = @VALORCOFINS, " & _
                                "DATAHORALCTOINV = @DATAHORALCTOINV, " & _
                                "CODIGOUSUARIO = @CODIGOUSUARIO, " & _
                                "ORIGEMDADO = @ORIGEMDADO, " & _
                                "MOTIVOINVENTARIO = @MOTIVOINVENTARIO " & _
                                "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " & _
                                      "CODIGOESTAB = @CODIGOESTAB AND " & _
                                      "CODIGOPRODUTO = @CODIGOPRODUTO AND " & _
                                      "DATAINVENT = @DATAINVENT"

            End If

            Dim objCmd As DbCommand = Variaveis.ConexaoBancoDadosFireBird.CriarComando(strSql)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, dt_1)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOESTAB", inventario.CodigoFilialMivorio, dt_1)

            ' Same choice as BuscarCodigoProduto, repeated inline so the stored code equals the
            ' one the existence check used.
            If Not configuracaoCTB.X_Webservice_Saida_Produto_Referencia Then
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOPRODUTO", inventario.CodigoMaterial, dt_1)
            Else
                Dim Codigo_Produto As String = Funcoes_Firebird.Get_Codigo_Produto_Firebird(inventario.CodigoReferencia)
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOPRODUTO", Codigo_Produto, dt_1)
            End If

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@DATAINVENT", dataInicial, dt_1)

            ' Format follows the current culture, so with a comma separator 12.5 becomes
            ' "12,50000", and the Replace turns it into "12.50000". Quantity and unit price are
            ' both sent as five-decimal strings.
            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@QTDEESTOQUE", Replace(Format(inventario.EstoquePosicao, "0.00000"), ",", "."), dt_1)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@PRECOUNIT", Replace(Format(inventario.ValorCustoMedioPosicao, "0.00000"), ",", "."), dt_1)

            ' The ICMS, PIS and COFINS values, the user code (0) and the data origin (2) are fixed
            ' constants, not taken from the inventory item.
            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@VALORICMS", 0, dt_1)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@VALORPIS", 0, dt_1)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@VALORCOFINS", 0, dt_1)

            ' The timestamp comes from Variaveis.Dt_Servidor, not from the local clock.
            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@DATAHORALCTOINV", Variaveis.Dt_Servidor, dt_1)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOUSUARIO", 0, dt_1)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@ORIGEMDADO", 2, dt_1)

            ' Stored one above the configured value, so a configured 0 is written as 1; the detail
            ' row gets the same value.
            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@MOTIVOINVENTARIO", configuracaoCTB.CodigoMovimentoApresentacaoInventario + 1, dt_1)

            Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(objCmd)

            ' The detail table is checked with the same four-part key, independently of the header
            ' outcome. A missing detail row is therefore inserted even when the header was only
            ' updated.
            strSql = "SELECT * " & _
                     "FROM LCTOINVPROPRIEDADE " & _
                     "WHERE CODIGOEMPRESA = " & Variaveis.Codigo_Empresa_Mivorio_Tributario & " AND " & _
                           "CODIGOESTAB = " & inventario.CodigoFilialMivorio & " AND " & _
                           "CODIGOPRODUTO = '" & Replace(BuscarCodigoProduto(configuracaoCTB, inventario), "'", "''") & "' AND " & _
                           "DATAINVENT = '" & Replace(Replace(dataInicial, "/", "."), "'", "''") & "'"

            ' The adapter, dataset and table variables are reused, so from here on dt_1 describes
            ' LCTOINVPROPRIEDADE and its schema drives the second command's parameters.
            da_1 = Variaveis.ConexaoBancoDadosFireBird.ObterAdapter(strSql)
            ds_1 = New DataSet
            da_1.FillSchema(ds_1, SchemaType.Source, "LCTOINVPROPRIEDADE")
            da_1.Fill(ds_1, "LCTOINVPROPRIEDADE")
            dt_1 = ds_1.Tables("LCTOINVPROPRIEDADE")

            If dt_1.Rows.Count <= 0 Then

                strSql = "INSERT INTO LCTOINVPROPRIEDADE ( " & _
                                "CODIGOEMPRESA,  " & _
                                "CODIGOESTAB,  " & _
                                "DATAINVENT,  " & _
                                "CODIGOPRODUTO,  " & _
                                "SEQ, " & _
                                "PRECOUNIT,  " & _
                                "INDICADORPROPRIEDADE,  " & _
                                "CODIGOPESSOAPART,  " & _
                                "CONTACTB,  " & _
                                "QUANTIDADE, " &
                                "MOTIVOINVENTARIO) " & _
                         "VALUES                         (" & _
                                "@CODIGOEMPRESA, " & _
                                "@CODIGOESTAB, " & _
                                "@DATAINVENT, " & _
                                "@CODIGOPRODUTO, " & _
                                "@SEQ, " & _
                                "@PRECOUNIT, " & _
                                "@INDICADORPROPRIEDADE, " & _
                                "@CODIGOPESSOAPART, " & _
                                "@CONTACTB, " & _
                                "@QUANTIDADE, " &
                                "@MOTIVOINVENTARIO" &
                                ")"

            Else

                ' The key columns are again rewritten with their own values. SEQ is always reset
                ' to 1, keeping a single sequence per product and date.
                strSql = "UPDATE LCTOINVPROPRIEDADE SET " & _
                                "CODIGOEMPRESA = @CODIGOEMPRESA, " & _
                                "CODIGOESTAB = @CODIGOESTAB, " & _
                                "CODIGOPRODUTO = @CODIGOPRODUTO, " & _
                                "DATAINVENT = @DATAINVENT, " & _
                                "QUANTIDADE = @QUANTIDADE, " & _
                                "SEQ = @SEQ, " & _
                                "PRECOUNIT = @PRECOUNIT, " & _
                                "INDICADORPROPRIEDADE = @INDICADORPROPRIEDADE, " & _
                                "CODIGOPESSOAPART = @CODIGOPESSOAPART, " & _
                                "CONTACTB = @CONTACTB, " & _
                                "MOTIVOINVENTARIO = @MOTIVOINVENTARIO " & _
                                "WHERE CODIGOEMPRESA = @CODIGOEMPRESA AND " & _
                                      "CODIGOESTAB = @CODIGOESTAB AND " & _
                                      "CODIGOPRODUTO = @CODIGOPRODUTO AND " & _
                                      "DATAINVENT = @DATAINVENT"

            End If

            objCmd = Variaveis.ConexaoBancoDadosFireBird.CriarComando(strSql)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOEMPRESA", Variaveis.Codigo_Empresa_Mivorio_Tributario, dt_1)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOESTAB", inventario.CodigoFilialMivorio, dt_1)

            If Not configuracaoCTB.X_Webservice_Saida_Produto_Referencia Then
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOPRODUTO", inventario.CodigoMaterial, dt_1)
            Else
                Dim Codigo_Produto As String = Funcoes_Firebird.Get_Codigo_Produto_Firebird(inventario.CodigoReferencia)
                Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOPRODUTO", Codigo_Produto, dt_1)
            End If

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@DATAINVENT", dataInicial, dt_1)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@QUANTIDADE", Replace(Format(inventario.EstoquePosicao, "0.00000"), ",", "."), dt_1)

            ' Each inventory item produces exactly one detail line, so the sequence number is
            ' fixed at 1.
            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@SEQ", 1, dt_1)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@INDICADORPROPRIEDADE", inventario.IndicadorPropriedade, dt_1)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@PRECOUNIT", Replace(Format(inventario.ValorCustoMedioPosicao, "0.00000"), ",", "."), dt_1)

            ' When the helper finds no PESSOA code it returns an empty Integer?, and If
            ' substitutes DBNull.Value so the column is stored as NULL.
            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CODIGOPESSOAPART", If(ObterCpfCnpjPessoaTributarioPorEntidadeEmpresarial(inventario.CodigoPessoalParticipacao), DBNull.Value), dt_1)

            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@MOTIVOINVENTARIO", configuracaoCTB.CodigoMovimentoApresentacaoInventario + 1, dt_1)

            ' A missing ledger account is likewise stored as NULL.
            Variaveis.ConexaoBancoDadosFireBird.AdicionarParametro(objCmd, "@CONTACTB", If(inventario.CodigoContaContabil, DBNull.Value), dt_1)

            Variaveis.ConexaoBancoDadosFireBird.ExecutarComando(objCmd)

            Application.DoEvents()

            ' Reached only on success; if an exception occurs, the label keeps the "Aguarde..."
            ' text.
            Variaveis.st_Status.Text = "Pronto."
            Application.DoEvents()
            Return String.Empty

        Catch ex As Exception  'Se ocorrer algum erro
            msgErro.AppendLine(ex.Message)
            msgErro.AppendLine()
        End Try
        Return msgErro.ToString

    End Function

    ''' <summary>
    ''' Resolves entity code → Entidade → CPF/CNPJ → PESSOA row matched on INSCRFEDERAL →
    ''' CODIGOPESSOA. Returns Nothing when the code is null or not positive, when no entity comes
    ''' back, or when no PESSOA row matches. If several rows match, the first one is used.
    ''' </summary>
    Private Function ObterCpfCnpjPessoaTributarioPorEntidadeEmpresarial(codigoEntidadeEmpresarial As Integer?) As Integer?
        Dim entidadeEmpresarial = ObterEntidadeEmpresarialPorCodigo(codigoEntidadeEmpresarial)

        If entidadeEmpresarial Is Nothing Then Return Nothing

        Dim tabelaTributario As DataTable = ConsultarDadosFirebird("PESSOA", String.Format("SELECT * FROM PESSOA WHERE INSCRFEDERAL = '{0}'", Replace(entidadeEmpresarial.NumeroCPFCNPJ, "'", "''")))

        ' New Integer? yields a true empty nullable for the no-row case, giving both branches of
        ' If a nullable result.
        Return If(tabelaTributario.Rows.Count > 0,
            tabelaTributario.Rows(0)("CODIGOPESSOA").ToString().ToInt(),
            New Integer?)
    End Function

    Private Function ObterEntidadeEmpresarialPorCodigo(codigoEntidade As Integer?) As Entidade

        ' A null code is coalesced to 0, so null, zero and negative codes all skip the context
        ' query and return Nothing.
        If If(codigoEntidade, 0) > 0 Then Return _contexto.BuscarUmRegistro(Of Entidade)(Function(x) x.Codigo = codigoEntidade)
        Return Nothing

    End Function

#End Region

#Region " Buscar Código Produto "

    ''' <summary>
    ''' Supplies the code used in both existence queries of IntegrarInventario. With the reference
    ''' setting on, the Firebird lookup by CodigoReferencia runs here and again in each parameter
    ''' branch, four times per item in total. Otherwise CodigoMaterial is used as is.
    ''' </summary>
    Private Function BuscarCodigoProduto(ByVal configuracaoCTB As Contabilidade.ConfiguracaoExportacaoCtb, ByVal inventario As IntegracaoTributarioInventario) As String
        If configuracaoCTB.X_Webservice_Saida_Produto_Referencia Then
            Return Funcoes_Firebird.Get_Codigo_Produto_Firebird(inventario.CodigoReferencia)
        Else
            Return inventario.CodigoMaterial
        End If
    End Function

#End Region

#End Region

End Class
