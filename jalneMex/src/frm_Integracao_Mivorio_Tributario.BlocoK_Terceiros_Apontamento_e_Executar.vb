' Sends block K data from the local database to the tax system one row at a time, and runs the
' integration from the button handler once the tax period is confirmed. The two export methods
' follow the same path. Each opens a client-side ADODB recordset filtered by the company, branch
' and date range typed on the form. Each copies every row into one reused IntegracaoBlocoKConsumo
' attached to a ParametrosBlocoKConsumo and hands it to a Mivorio_Tributario instance, updating
' the caption, progress bar and status text as it goes. They share form and Variaveis state such
' as the log file name, the timing fields and the row counters. The button handler builds the
' shared Firebird repository and connection, checks the export configuration and the fiscal
' period, and only then calls ExecutarIntegracaoContabil.
Imports ADODB
Imports FirebirdSql.Data.FirebirdClient
Imports Mivorio.Empresarial.Business.FB.Repositorio
Imports Mivorio.Empresarial.BD.Repositorio
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities

Partial Public Class frm_Integracao_Mivorio_Tributario
    Inherits System.Windows.Forms.Form

#Region "<<<< Bloco K >>>>"
    ''' <summary>
    ''' GERAR REGISTRO "K255"
    '''    EXPORTAÇÃO DOS DADOS DE CONSUMO POR ORDEM DE PRODUÇÃO
    ''' </summary>
    Private Sub BlocoK_Ordem_Producao_Terceiros_Consumo()
        ' The log name comes from the clock with colons removed, so hh:mm:ss becomes hhmmss and
        ' "Bloco_k_consumo" & hhmmss & "_.txt"; two runs within the same second get the same file
        ' name.
        Variaveis.Ds_Nome_Arquivo_Log = "Bloco_k_consumo" & Replace(TimeString, ":", "") & "_.txt"
        ' The recordset is created outside the Try so that the Catch block can still reach it and
        ' close it.
        Dim db_Local As New ADODB.Recordset

        Try
            Variaveis.frm_Chamou = Me.Name
            t_inicioArquivo = Now

            ' This writes the opening log entry. Only the Catch block writes a closing entry, with
            ' the error text and timings, so a successful run leaves just this one.
            Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log, Me.TreeView, "", "", "", True)

            Call Procedures.Loading_Inicia()

            ' The parameters are built once per run and reused for every row; inside the loop only
            ' IntegracaoConsumo is reassigned.
            Dim param = New ParametrosBlocoKConsumo
            param.CodigoFilialMivorioTributario = CInt(Codigo_Filial_Mivorio_Tributario)
            param.CodigoEmpresaMivorioTributario = CodigoEmpresaMivorioTributario
            param.ExportacaoUnica = False
            param.IntegracaoWebService = False
            param.AtualizaProdutoSaida = atualizaProdutoSaida
            param.SaidaProdutoReferencia = saidaProdutoReferencia

            Variaveis.st_Status.Text = "Aguarde... Verificando Dados Para Integração."
            Application.DoEvents()

            Dim tSQL As String

            db_Local.ActiveConnection = Variaveis.CnBanco
            ' A client-side cursor makes RecordCount return the real row count, which sizes the
            ' progress bar and the percentage; a server-side cursor can report -1.
            db_Local.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Both date bounds are inclusive. The typed dates are parsed with CDate and rewritten
            ' as yyyy-MM-dd, so the literal does not depend on the form's culture; text that
            ' cannot be parsed throws here and goes to the Catch block.
            tSQL = " SELECT DT_EMISSAO, CD_ITEM_PRODUZIDO, CD_MATERIAL, NR_QUANTIDADE_PRODUZIDA, CD_ITEM_SUBSTITUTO " &
                   " FROM DBO.SEL_EXPORTA_SPED_FISCAL_K255 " &
                   " WHERE CD_EMPRESA = " & CLng(txt_Empresa.Text) & " AND CD_FILIAL = " & CLng(txt_Filial.Text) &
                   " AND " & " ((DT_EMISSAO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") &
                   "', 102)) AND (DT_EMISSAO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") &
                   "', 102))) "

            db_Local.Open(tSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            tSQL = String.Empty


            ' With no rows, nothing is sent and no message appears, but the recordset is still
            ' closed and the loading indicator ended.
            If db_Local.RecordCount > 0 Then
                ' One instance serves every row. Each row overwrites the fields assigned below,
                ' while fields this loop never sets keep their earlier values.
                Dim Integracao As New IntegracaoBlocoKConsumo

                Nr_Registro = db_Local.RecordCount
                Nr_Registro_Atual = 1

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = db_Local.RecordCount

                Application.DoEvents()

                Variaveis.st_Status.Text = "Aguarde... Buscando Código Mivorio da Filial."
                Application.DoEvents()
                Busca_Campo_Tabela(Me.Name, "CD_FILIAL_MIVORIO", "TBL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & CLng(txt_Empresa.Text) & " AND CD_FILIAL = " & CLng(txt_Filial.Text), "")

                Dim tributario = New Mivorio_Tributario

                db_Local.MoveFirst()
                Do While Not db_Local.EOF
                    ' Nr_Registro_Atual starts at 1, so the caption shows the row being processed.
                    ' With 4 rows it reads 25.00% on the first and 100.00% on the last, while the
                    ' bar advances only after a row is sent.
                    Me.Text = "Gerando: - " & Format((Nr_Registro_Atual / Nr_Registro) * 100.0, "Standard") & "% Concluído"


                    txt_Processados.Text = ("Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Produto: " & db_Local.Fields("CD_ITEM_PRODUZIDO").Value)
                    Application.DoEvents()

                    Integracao.Dt_Lacto = CDate(db_Local.Fields("DT_EMISSAO").Value)
                    Integracao.Cod_Material_Produzir = db_Local.Fields("CD_ITEM_PRODUZIDO").Value
                    Integracao.Dt_Lacto_Fim = CDate(db_Local.Fields("DT_EMISSAO").Value)
                    Integracao.Cod_Material_Consumo = db_Local.Fields("CD_MATERIAL").Value
                    Integracao.Nr_Quantidade = db_Local.Fields("NR_QUANTIDADE_PRODUZIDA").Value
                    ' A null substitute item is sent as 0 instead of being assigned from DBNull.
                    If Not IsDBNull(db_Local.Fields("CD_ITEM_SUBSTITUTO").Value) Then
                        Integracao.Cod_Material_Substituto = db_Local.Fields("CD_ITEM_SUBSTITUTO").Value
                    Else
                        Integracao.Cod_Material_Substituto = 0
                    End If

                    param.IntegracaoConsumo = Integracao
                    ' Rows are sent synchronously one at a time. An exception here skips the
                    ' remaining rows and jumps to the Catch block, and rows already sent are not
                    ' undone.
                    tributario.BlocoK_Ordem_Producao_Terceiros_Consumo(param)

                    Me.ProgressBar.Value += 1
                    Nr_Registro_Atual += 1
                    Application.DoEvents()
                    db_Local.MoveNext()
                Loop

                MsgBox("Integração - Ordem de Produção Terceiros Consumo com Sucesso!", vbInformation, My.Application.Info.Title)

            End If

            db_Local.Close()
            db_Local = Nothing

            Call Procedures.Loading_Fim()

        Catch ex As Exception
            ' The recordset is closed only if it still exists and is open; after a normal finish
            ' it has already been set to Nothing.
            If db_Local IsNot Nothing AndAlso db_Local.State <> ObjectStateEnum.adStateClosed Then db_Local.Close()
            Call Procedures.Loading_Fim()
            t_fimArquivo = Now
            ' Both totals cover the whole span, so 90 seconds is logged as "1.500000 minutos e
            ' 90.000000 segundos".
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim tTempo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            ' GetCurrentMethod().Name records which export method failed alongside the error
            ' message and timings.
            Call Procedures.Gravar_Log_Exportacao(True, Variaveis.Ds_Nome_Arquivo_Log, Me.TreeView, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & tTempo, False)

        End Try

    End Sub


    ''' <summary>
    ''' GERAR REGISTRO "K280"
    '''    EXPORTAÇÃO DOS DADOS DE ESTOQUE CORRECOES DO APONTAMENTO
    ''' </summary>
    Private Sub BlocoKEstoqueCorrecoesApontamento()
        Variaveis.Ds_Nome_Arquivo_Log = "Bloco_k_Correcao_Apontamento" & Replace(TimeString, ":", "") & "_.txt"
        Dim db_Local As New ADODB.Recordset

        Try
            ' Confirmation is asked before any log entry or query, so answering No leaves nothing
            ' written.
            If MsgBox("Confirma Integração Estoque Correção Apontamento ?", vbQuestion + vbYesNo, My.Application.Info.Title) = vbNo Then
                Exit Sub
            End If

            Variaveis.frm_Chamou = Me.Name

            t_inicioArquivo = Now

            Call Procedures.Gravar_Log_Exportacao(False, Variaveis.Ds_Nome_Arquivo_Log, Me.TreeView, "", "", "", True)

            Dim param = New ParametrosBlocoKConsumo
            param.CodigoFilialMivorioTributario = CInt(Codigo_Filial_Mivorio_Tributario)
            param.CodigoEmpresaMivorioTributario = CodigoEmpresaMivorioTributario
            param.ExportacaoUnica = False
            param.IntegracaoWebService = False
            param.AtualizaProdutoSaida = atualizaProdutoSaida
            param.SaidaProdutoReferencia = saidaProdutoReferencia

            Call Procedures.Loading_Inicia()

            Variaveis.st_Status.Text = "Aguarde... Verificando Dados Para Integração."
            Application.DoEvents()

            Dim tSQL As String

            db_Local.ActiveConnection = Variaveis.CnBanco
            db_Local.CursorLocation = ADODB.CursorLocationEnum.adUseClient

            ' Rows are filtered by DT_CADASTRO, while DT_ESTOQUE is carried separately into
            ' Dt_Lacto_Fim.
            tSQL = " SELECT CD_EMPRESA, CD_FILIAL, DT_CADASTRO, DT_ESTOQUE, NR_TIPO_ESTOQUE, " &
                   " CD_MATERIAL, CD_PROPRIETARIO, NR_QUANTIDADE_CORRECAO_POSITIVA, " &
                   " NR_QUANTIDADE_CORRECAO_NEGATIVA, CD_CORRECAO  " &
                   " FROM DBO.SEL_EXPORTA_SPED_FISCAL_K280 " &
                   " WHERE CD_EMPRESA = " & CLng(txt_Empresa.Text) & " AND CD_FILIAL = " & CLng(txt_Filial.Text) &
                   " AND " & " ((DT_CADASTRO >= CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") &
                   "', 102)) AND (DT_CADASTRO <= CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") &
                   "', 102))) "

            db_Local.Open(tSQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)

            tSQL = String.Empty

            If db_Local.RecordCount > 0 Then
                Dim Integracao As New IntegracaoBlocoKConsumo

                Nr_Registro = db_Local.RecordCount
                Nr_Registro_Atual = 1

                ProgressBar.Visible = True
                ProgressBar.Value = 0
                ProgressBar.Maximum = db_Local.RecordCount

                Application.DoEvents()

                Dim tributario = New Mivorio_Tributario

                db_Local.MoveFirst()
                Do While Not db_Local.EOF
                    Me.Text = "Gerando: - " & Format((Nr_Registro_Atual / Nr_Registro) * 100.0, "Standard") & "% Concluído"


                    txt_Processados.Text = ("Registro: " & Nr_Registro_Atual & " de " & Nr_Registro & " Produto: " & db_Local.Fields("CD_MATERIAL").Value)
                    Application.DoEvents()

                    Integracao.Dt_Lacto = CDate(db_Local.Fields("DT_CADASTRO").Value)
                    Integracao.Dt_Lacto_Fim = CDate(db_Local.Fields("DT_ESTOQUE").Value)
                    ' Only CD_PROPRIETARIO is checked for null. A null in any other converted
                    ' column makes CType throw, which ends the run in the Catch block.
                    Integracao.TipoEstoque = CType(db_Local.Fields("NR_TIPO_ESTOQUE").Value, Integer)
                    Integracao.Cod_Material_Produzir = db_Local.Fields("CD_MATERIAL").Value
                    ' A null owner is sent as 0.
                    Integracao.CodigoProprietario = If(Not IsDBNull(db_Local.Fields("CD_PROPRIETARIO").Value), CType(db_Local.Fields("CD_PROPRIETARIO").Value, Integer), 0)
                    Integracao.QuantidadeCorrecaoPositiva = CType(db_Local.Fields("NR_QUANTIDADE_CORRECAO_POSITIVA").Value, Decimal)
                    Integracao.QuantidadeCorrecaoNegativa = CType(db_Local.Fields("NR_QUANTIDADE_CORRECAO_NEGATIVA").Value, Decimal)
                    Integracao.CodigoCorrecao = CType(db_Local.Fields("CD_CORRECAO").Value, Integer)

                    param.IntegracaoConsumo = Integracao
                    ' This sends the row to BlocoKEstoqueApontamento, not to the consumption
                    ' method, even though the parameter type is the same.
                    tributario.BlocoKEstoqueApontamento(param)

                    Me.ProgressBar.Value += 1
                    Nr_Registro_Atual += 1
                    Application.DoEvents()
                    db_Local.MoveNext()
                Loop

                MsgBox("Integração - Estoque Correções Apontamento com Sucesso!", vbInformation, My.Application.Info.Title)

            End If

            db_Local.Close()
            db_Local = Nothing

            Call Procedures.Loading_Fim()

        Catch ex As Exception
            If db_Local IsNot Nothing AndAlso db_Local.State <> ObjectStateEnum.adStateClosed Then db_Local.Close()
            Call Procedures.Loading_Fim()
            t_fimArquivo = Now
            t_diferencaArquivo = t_fimArquivo.Subtract(t_inicioArquivo)
            Dim tTempo As String = t_diferencaArquivo.TotalMinutes.ToString("0.000000") & " minutos e " & t_diferencaArquivo.TotalSeconds.ToString("0.000000") & " segundos"

            Call Procedures.Gravar_Log_Exportacao(True, Variaveis.Ds_Nome_Arquivo_Log, Me.TreeView, ex.Message, System.Reflection.MethodInfo.GetCurrentMethod.Name, "Inicio: " & t_inicioArquivo.ToString & "  Fim: " & t_fimArquivo.ToString & " Tempo Decorido: " & tTempo, False)

        End Try

    End Sub
#End Region

    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        Try
            ' The check runs before any repository is created, so this exit has nothing to
            ' dispose.
            If Variaveis.Ds_Conexao_FB = "" Then
                MsgBox("Empresa Atual sem conexão configurada!", vbExclamation, My.Application.Info.Title)
                Exit Sub
            End If

            TreeView.Nodes.Clear()

            Variaveis.st_Status.Text = "Aguarde... Conectando Banco Dados Tributário"
            Application.DoEvents()

            ' The repository and connection are stored in shared Variaveis so that
            ' ExecutarIntegracaoContabil and the export methods can reach the tax database.
            Variaveis.RepositorioFirebird = New RepositorioBase(Variaveis.Ds_Conexao_FB, Variaveis.ConexaoBancoDadosFireBird.ObterTipoBanco())
            Variaveis.cFirebird = New FbConnection(Variaveis.Ds_Conexao_FB)

            ' The typed dates are put into the query with slashes turned into dots and single
            ' quotes doubled, so dd/MM/yyyy becomes the dd.MM.yyyy literal Firebird accepts. The
            ' query yields 1 only when both dates fall inside the stored launch window; any other
            ' result counts as closed.
            Dim exercicioEncerrado = CInt(Variaveis.RepositorioFirebird.BuscarPorQuery(Of Integer)($"SELECT 1 FROM CFGESTABFIS WHERE CODIGOEMPRESA = {CodigoEmpresaMivorioTributario} AND '{txt_DtInicial.Text.Replace("/", ".").Replace("'", "''")}' >= DATAINICIALLCTOUSU AND '{txt_DtFinal.Text.Replace("/", ".").Replace("'", "''")}' <= DATAFINALLCTOUSU"))
            Dim bValidarPeriodoTributario = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)($"SELECT X_VALIDAR_PERIODO_TRIBUTARIO FROM TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa}")

            ' Both queries above have already run when this check happens. The repository is
            ' disposed before leaving so no open connection is left behind.
            If Busca_Count("TBL_EMPRESAS_CONFIGURACAO_EXPORTACAO_CTB", "CD_EMPRESA = " & Variaveis.Codigo_Empresa) = 0 Then
                MsgBox("Configurações de Exportação Contábil NÃO CONFIGURADAS!" & vbNewLine & "Favor configurar pelo menu: [ GERENCIADOR EMPRESAS / CONFIGURAÇÃO EXPORTAÇÃO CONTÁBIL ].", vbExclamation, My.Application.Info.Title)
                Variaveis.RepositorioFirebird.Dispose()
                Exit Sub
            End If

            ' The integration runs when the period is open or when the company has switched period
            ' validation off; otherwise the user only sees a message.
            If exercicioEncerrado = 1 OrElse Not bValidarPeriodoTributario Then
                Call ExecutarIntegracaoContabil()
            Else
                MsgBox("Período para integração fechado no fiscal.", vbInformation, "Atenção")
            End If

            ' The repository is disposed on the normal path as well, so every exit after it is
            ' created releases it.
            Variaveis.RepositorioFirebird.Dispose()

        Catch ex As Exception
            ' A failure of the tax database (Firebird or PostgreSQL) shows the connection message with
            ' its own text; any other exception shows its own message.
            If Variaveis.RepositorioFirebird IsNot Nothing Then Variaveis.RepositorioFirebird.Dispose()
            If TypeOf ex Is System.Data.Common.DbException Then
                MsgBox("Falha ao conectar com a base do tributário, verifique os dados de conexão." & vbNewLine & ex.Message, vbInformation, "Atenção")
            Else
                MsgBox(ex.Message, vbExclamation, "Atenção")
            End If
        End Try
    End Sub

End Class
