' Books a TEF fee as an outflow entry in the daily bank-account ledger, then posts it through
' SP_CONTABIL_CONTABILIZAR, logs it before and after posting, and links it to the cash register
' through AtualizarCodigoCaixa. GerarFinanceiroTarifaTef drives the flow in a fixed order: it
' formats the entity code with FormatarCodigoEntidadeSql, inserts the row, recovers the new key,
' and hands that key first to posting and then to cash linking. It reads shared form state: the
' TEF account and history settings, the user, company and branch codes, and the PDV number shown
' in st_PDV. It reports progress in st_Status. Get_Dados_Financeiro is separate: it looks up the
' accounting account set for the current printer and returns it through a ByRef argument.
Imports ADODB
Imports System.Type
Imports System.Drawing.Color
Imports MRG.Controls.UI
Imports Utilitarios.EnumeradorGeral
Imports nMivorio
Imports nMivorio.ambiente.Variaveis
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities.Faturamento
Imports Mivorio.Empresarial.Entities.Faturamento.Enumeradores

Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Métodos"

#Region "Lançamentos Financeiros Estacionamento"

    ''' <summary>
    ''' Books the TEF fee as an outflow on the configured bank account and returns the new
    ''' CD_LANCAMENTO. Returns 0 when a guard fails, when the value is zero or negative, when
    ''' nothing is inserted, or when an error is raised before the key is read.
    ''' </summary>
    Private Function GerarFinanceiroTarifaTef(ValorTarifaTef As Double, CodigoEntidade As String, codigoContaContabilEntidade As Integer, numeroDocumento As String) As Long

        ' Stays 0 until the key lookup after the insert runs; whatever it holds when the Try block
        ' ends, even after a caught error, is the value returned.
        Dim cdLancamento As Long = 0

        ' All four conditions must hold or nothing is written, the status bar is left unchanged
        ' and 0 is returned; st_PDV must be numeric because its text is later converted with CDbl
        ' and spliced into SQL.
        If IsNumeric(Cod_Conta_Corrente_Tarifa_TEF) AndAlso
           IsNumeric(Cod_Historico_Tarifa_TEF) AndAlso
           IsNumeric(st_PDV.Text) AndAlso
           ValorTarifaTef > 0 Then

            ' Set before any database work and reset to "Pronto." after the Try block, whether the
            ' work succeeds or fails.
            Me.st_Status.Text = "Aguarde... Gerando Dados Tarifa TEF"

            Try
                ' Formatting comes first so that an invalid entity code throws ArgumentException
                ' into the Catch before any row is inserted.
                Dim entidadeSql As String = FormatarCodigoEntidadeSql(CodigoEntidade)
                ' The entry inserted below gets a CD_LANCAMENTO above the highest one now in the
                ' table.
                Dim primeiroLancamento As Long = Busca_MaxItem("CD_LANCAMENTO", "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS", "")

                ' A positive PDV number takes the PDV, dates and document number from the PDV
                ' view; zero or a negative number books a standalone entry stamped with the server
                ' clock and the numeroDocumento argument.
                If CDbl(st_PDV.Text) > 0 Then

                    ' INSERT ... SELECT writes one entry for each row the view returns for this
                    ' PDV, and none when it returns no row. DT_LANCAMENTO fills all four date
                    ' columns and numeroDocumento is not used. The fee goes through
                    ' Double.ToString with any comma turned into a dot, so 12,5 under a
                    ' comma-decimal culture reaches SQL as 12.5.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS " _
                                                               & "(CD_ENTIDADE, " _
                                                               & "CD_PDV, " _
                                                               & "CD_USUARIO, " _
                                                               & "CD_USUARIOAT, " _
                                                               & "CD_EMPRESA, " _
                                                               & "CD_FILIAL, " _
                                                               & "CD_CONTA_CORRENTE, " _
                                                               & "CD_HISTORICO, " _
                                                               & "CD_CONTA_SAIDA, " _
                                                               & "DT_LANCAMENTO, DT_CONTABIL, " _
                                                               & "DT_CADASTRO, " _
                                                               & "DT_ATUALIZACAO, " _
                                                               & "DS_REFERENTE, " _
                                                               & "NR_DOCUMENTO, " _
                                                               & "VL_SAIDA, " _
                                                               & "CD_ORIGEM_DADOS)" _
                                                               & "SELECT " _
                                                               & " " & entidadeSql & ", " _
                                                               & "CD_PDV, " _
                                                               & "" & Codigo_Usuario & ", " _
                                                               & "" & Codigo_Usuario & ", " _
                                                               & "" & Codigo_Empresa & ", " _
                                                               & "" & Codigo_Filial & ", " _
                                                               & "" & Cod_Conta_Corrente_Tarifa_TEF & ", " _
                                                               & "" & IIf(IsNumeric(Cod_Historico_Tarifa_TEF), Cod_Historico_Tarifa_TEF, "NULL") & ", " _
                                                               & "" & IIf(IsNumeric(codigoContaContabilEntidade), codigoContaContabilEntidade, "NULL") & ", " _
                                                               & "DT_LANCAMENTO, DT_LANCAMENTO, " _
                                                               & "DT_LANCAMENTO, " _
                                                               & "DT_LANCAMENTO, " _
                                                               & "'TARIFA TEF', " _
                                                               & "  NR_DOCUMENTO, " _
                                                               & "" & Replace(ValorTarifaTef.ToString, ",", ".") & ", " _
                                                               & "17 " _
                                                               & "FROM DBO.SEL_GERA_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS_PDV " _
                                                               & "WHERE CD_PDV = " & st_PDV.Text)

                Else

                    ' This branch leaves CD_PDV out. Single quotes in numeroDocumento are doubled,
                    ' so a document number such as O'X is stored as typed rather than ending the
                    ' string literal.
                    RepositorioBaseEmpresarial.ObterInstancia.Query("INSERT INTO DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS " _
                                                               & "(CD_ENTIDADE, " _
                                                               & "CD_USUARIO, " _
                                                               & "CD_USUARIOAT, " _
                                                               & "CD_EMPRESA, " _
                                                               & "CD_FILIAL, " _
                                                               & "CD_CONTA_CORRENTE, " _
                                                               & "CD_HISTORICO, " _
                                                               & "CD_CONTA_SAIDA, " _
                                                               & "DT_LANCAMENTO, DT_CONTABIL, " _
                                                               & "DT_CADASTRO, " _
                                                               & "DT_ATUALIZACAO, " _
                                                               & "DS_REFERENTE, " _
                                                               & "NR_DOCUMENTO, " _
                                                               & "VL_SAIDA, " _
                                                               & "CD_ORIGEM_DADOS)" _
                                                               & "VALUES( " _
                                                               & " " & entidadeSql & ", " _
                                                               & "" & Codigo_Usuario & ", " _
                                                               & "" & Codigo_Usuario & ", " _
                                                               & "" & Codigo_Empresa & ", " _
                                                               & "" & Codigo_Filial & ", " _
                                                               & "" & Cod_Conta_Corrente_Tarifa_TEF & ", " _
                                                               & "" & IIf(IsNumeric(Cod_Historico_Tarifa_TEF), Cod_Historico_Tarifa_TEF, "NULL") & ", " _
                                                               & "" & IIf(IsNumeric(codigoContaContabilEntidade), codigoContaContabilEntidade, "NULL") & ", " _
                                                             & "GETDATE(), GETDATE(), " _
                                                             & "GETDATE(), " _
                                                             & "GETDATE(), " _
                                                             & "'TARIFA TEF', " _
                                                             & "  '" & Replace(numeroDocumento, "'", "''") & "', " _
                                                             & "" & Replace(ValorTarifaTef.ToString, ",", ".") & ", " _
                                                             & "17 )")

                End If

                ' Takes the highest TEF fee this user inserted from that key on as the entry just
                ' inserted, and 0 when none was. Posting and cash linking below depend on this key,
                ' so it must be read after the insert and before them.
                cdLancamento = retornarValorConsulta(Of Integer)(" SELECT MAX(CD_LANCAMENTO) FROM TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE CD_LANCAMENTO >= " & primeiroLancamento & " AND CD_USUARIO = " & Codigo_Usuario & " AND DS_REFERENTE = 'TARIFA TEF'", 0, False)

                'Gerar log
                Dim logDadosAnteriores As String = "Método: " & GetCurrentMethodName() &
                               "CodigoEntidade: " & CodigoEntidade &
                               "Codigo_Usuario: " & Codigo_Usuario &
                               "Codigo_Empresa: " & Codigo_Empresa &
                               "Codigo_Filial: " & Codigo_Filial &
                               "Cod_Conta_Corrente_Tarifa_TEF: " & Cod_Conta_Corrente_Tarifa_TEF &
                               IIf(IsNumeric(Cod_Historico_Tarifa_TEF), Cod_Historico_Tarifa_TEF, "NULL") &
                               IIf(IsNumeric(codigoContaContabilEntidade), codigoContaContabilEntidade, "NULL") &
                               Replace(ValorTarifaTef.ToString, ",", ".") & " FROM DBO.SEL_GERA_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS_PDV " _
                                                                         & "WHERE CD_PDV = " & st_PDV.Text
                ' The input values are written as the before-data, keyed by the TEF account code
                ' in both key arguments, before posting changes anything.
                gravarLogsDireto("", logDadosAnteriores, "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS", Cod_Conta_Corrente_Tarifa_TEF, Cod_Conta_Corrente_Tarifa_TEF)

                ' Must come after the key lookup, since the new key is its first argument; the
                ' remaining arguments are fixed numbers passed as they stand.
                RepositorioBaseEmpresarial.ObterInstancia.Query("SP_CONTABIL_CONTABILIZAR " & cdLancamento & ", 2, " & Codigo_Filial & ", 1, 1")
                ' After posting, reads back one CONCAT summary of the ledger fields. The filter is
                ' CD_PDV, not the new key. Nothing is used when no row matches.
                Dim logDadosAtuais As String = "Após procedure SP_CONTABIL_CONTABILIZAR : " & retornarValorConsulta(Of String)("SELECT CONCAT (" _
                                                                                    & "'CD_ENTIDADE :', CD_ENTIDADE," _
                                                                                    & "' | ','CD_PDV: ', CD_PDV," _
                                                                                    & "' | ','CD_USUARIO: ', CD_USUARIO," _
                                                                                    & "' | ','CD_USUARIOAT: ', CD_USUARIOAT," _
                                                                                    & "' | ','CD_EMPRESA: ', CD_EMPRESA," _
                                                                                    & "' | ', 'CD_FILIAL: ' , CD_FILIAL," _
                                                                                    & "' | ','CD_CONTA_CORRENTE: ', CD_CONTA_CORRENTE," _
                                                                                    & "' | ','CD_HISTORICO: ', CD_HISTORICO," _
                                                                                    & "' | ','CD_CONTA_SAIDA: ', CD_CONTA_SAIDA," _
                                                                                    & "' | ','DT_LANCAMENTO: ' , DT_LANCAMENTO," _
                                                                                    & "' | ','DT_CONTABIL: ' , DT_CONTABIL," _
                                                                                    & "' | ','DT_CADASTRO: ', DT_CADASTRO," _
                                                                                    & "' | ','DT_ATUALIZACAO: ' ,DT_ATUALIZACAO," _
                                                                                    & "' | ','DS_REFERENTE: ', DS_REFERENTE," _
                                                                                    & "' | ', 'NR_DOCUMENTO: ', NR_DOCUMENTO," _
                                                                                    & "' | ','VL_SAIDA: ', VL_SAIDA," _
                                                                                    & "' | ','CD_ORIGEM_DADOS: ', CD_ORIGEM_DADOS)" _
                                                                                    & " from TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS where CD_PDV = " & st_PDV.Text, Nothing, False)
                ' The read-back summary is written as the after-data, with the same table and key
                ' arguments as the before-data log.
                gravarLogsDireto(logDadosAtuais, "", "TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS", Cod_Conta_Corrente_Tarifa_TEF, Cod_Conta_Corrente_Tarifa_TEF)
                ' Runs last, so the cash register is linked only after the entry exists and has
                ' been posted; an exception at any earlier step skips it.
                AtualizarCodigoCaixa(TipoPagamento.Tarifa_TEF, cdLancamento)

            Catch ex As Exception

                ' Errors are reported with the method name and not rethrown. The steps after the
                ' failing one are skipped, so an entry can stay inserted without being posted or
                ' linked.
                Call Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbNewLine, System.Reflection.MethodBase.GetCurrentMethod().Name), Me.Name, Nothing)

            End Try

            Me.st_Status.Text = "Pronto."

        End If

        Return cdLancamento

    End Function

    ''' <summary>
    ''' Turns an entity code into SQL text that is either a plain number or the NULL keyword. Any
    ''' other input raises ArgumentException, so GerarFinanceiroTarifaTef fails before its insert.
    ''' </summary>
    Private Shared Function FormatarCodigoEntidadeSql(codigo As String) As String
        If IsNumeric(codigo) Then
            ' IsNumeric and CLng use the current culture, and the result is written with the
            ' invariant culture, so "0042" becomes "42".
            Return CLng(codigo).ToString(System.Globalization.CultureInfo.InvariantCulture)
        End If
        ' Nothing fails IsNumeric and is tested here before Trim is called. Matching ignores case
        ' and surrounding spaces, so " null " gives "NULL".
        If codigo IsNot Nothing AndAlso String.Equals(codigo.Trim(), "NULL", StringComparison.OrdinalIgnoreCase) Then
            Return "NULL"
        End If
        ' Reached by Nothing, empty text and any other non-numeric code.
        Throw New ArgumentException("Código de entidade inválido.", NameOf(codigo))
    End Function

    ''' <summary>
    ''' Returns, through Cd_Conta_CTB, the accounting account set for the printer in Cd_Impressora,
    ''' with 1 when that column holds no number.
    ''' </summary>
    Public Sub Get_Dados_Financeiro(ByRef Cd_Conta_CTB As Long)

        Try

            Dim TmpSQL As String = String.Empty
            Dim Tab_Impressora As New Recordset

            With Tab_Impressora

                .ActiveConnection = CnBanco
                ' A client-side cursor loads the result set into memory, so the field can be read
                ' once the query has run.
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Cd_Impressora comes from shared state and is spliced into the SQL text as it
                ' stands.
                TmpSQL = "SELECT CD_CONTA_CONTABIL FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_IMPRESSORA = " & Cd_Impressora
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Tab_Impressora, TmpSQL)

                TmpSQL = String.Empty

                ' A NULL or non-numeric CD_CONTA_CONTABIL falls back to account 1. When the query
                ' returns no row, reading the field raises an error, the Catch runs, and
                ' Cd_Conta_CTB keeps the value the caller passed.
                If IsNumeric(.Fields("CD_CONTA_CONTABIL").Value) Then
                    Cd_Conta_CTB = .Fields("CD_CONTA_CONTABIL").Value
                Else
                    Cd_Conta_CTB = 1
                End If

                .Close()

            End With

            Tab_Impressora = Nothing
            TmpSQL = Nothing

        Catch e As Exception
            ' Errors are reported with an empty form name and are not rethrown, so the caller gets
            ' no signal beyond Cd_Conta_CTB being left as it was.
            Call Trata_Erros(e.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

#End Region

#End Region
End Class
