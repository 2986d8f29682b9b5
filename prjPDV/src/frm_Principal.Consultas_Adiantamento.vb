' Builds SQL text for company, receivable and advance-payment lookups, and runs it through the
' shared enterprise repository instance. The company and branch codes come from global variables,
' so those must be set before any of these methods run. ReturnNumeroCupomPacela pairs
' hyphen-separated codes, calls ReturnNumberCupomFiscal for each pair, and joins the results into
' a label. Excluir_Dados_Adiantamento deletes the records of a card-paid advance, removing child
' rows before their parents. BuscarContaContabilCliente picks a customer's ledger account
' according to company flags and the entity's registration numbers.
Imports System.Text
Partial Public Class frm_Principal
    Inherits System.Windows.Forms.Form

#Region "Métodos"

    ''' <summary>
    ''' Returns whatever the repository gives for the current company's name and branch name. The
    ''' branch filter sits in the join condition, so a row appears only when that branch belongs to
    ''' that company.
    ''' </summary>
    Private Function ReturnObjectDapperNomes()
        Dim query As New StringBuilder
        query.AppendLine("SELECT TBL_EMPRESAS.DS_EMPRESA, TBL_EMPRESAS_FILIAIS.DS_FILIAL FROM TBL_EMPRESAS_FILIAIS")
        query.AppendLine("INNER JOIN TBL_EMPRESAS ON TBL_EMPRESAS_FILIAIS.CD_EMPRESA = TBL_EMPRESAS.CD_EMPRESA")
        query.AppendLine($"AND TBL_EMPRESAS_FILIAIS.CD_FILIAL = {Variaveis.Codigo_Filial}")
        query.AppendLine($"WHERE TBL_EMPRESAS.CD_EMPRESA = {Variaveis.Codigo_Empresa}")
        Return TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(query.ToString)
    End Function

    ''' <summary>
    ''' Every launch piece is tried against every installment piece, and Exit For ends the inner
    ''' loop at the first pair that returns a row, so each launch adds at most one
    ''' "document/installment" entry. Example: "10-11-" and "5-" split to {"10","11",""} and
    ''' {"5",""}. The empty pieces are skipped, so at most two entries can result.
    ''' </summary>
    Private Function ReturnNumeroCupomPacela(codigoLancamento As String, codigoParcela As String) As String
        Dim numeroCupom As String = ""
        Dim listaLancamentos As List(Of String) = codigoLancamento.Split("-").ToList
        Dim listaParcelas As List(Of String) = codigoParcela.Split("-").ToList

        Dim numeroQuebra As New StringBuilder

        For Each lancamento In listaLancamentos
            For Each parcela In listaParcelas
                If lancamento <> "" AndAlso parcela <> "" Then
                    If Not IsNothing(ReturnNumberCupomFiscal(lancamento, parcela)) Then
                        ' Entries are separated by commas, with no comma before the first one.
                        ' Each call repeats the lookup, and the fields are read late-bound from
                        ' the returned object.
                        numeroCupom &= If(numeroCupom <> "", ",", "") & ReturnNumberCupomFiscal(lancamento, parcela).NR_DOCUMENTO & "/" & ReturnNumberCupomFiscal(lancamento, parcela).NR_PARCELA
                        Exit For
                    End If
                End If

            Next
        Next

        ' A label longer than 25 characters gets a single line break after character 25. Passing
        ' the full count as Mid's length simply runs to the end, so a 60-character label becomes
        ' lines of 25 and 35 characters.
        If numeroCupom.Count > 25 Then
            numeroQuebra.AppendLine(Mid(numeroCupom, 1, 25))
            numeroQuebra.Append(Mid(numeroCupom, 26, numeroCupom.Count))
            numeroCupom = numeroQuebra.ToString
        End If

        Return numeroCupom
    End Function

    ''' <summary>
    ''' Matches the installment on CD_ID, not on NR_PARCELA. Both codes are inserted unquoted, so
    ''' callers pass numeric text.
    ''' </summary>
    Private Function ReturnNumberCupomFiscal(codigoLancamento As String, codigoParcela As String)
        Dim query As New StringBuilder(419)

        query.AppendLine("SELECT TBL_FINANCEIRO_TITULOS_ARECEBER.NR_DOCUMENTO, TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS.NR_PARCELA FROM TBL_FINANCEIRO_TITULOS_ARECEBER")
        query.AppendLine("INNER JOIN TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS ON TBL_FINANCEIRO_TITULOS_ARECEBER.CD_LANCAMENTO = TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS.CD_LANCAMENTO")
        query.AppendLine($"WHERE TBL_FINANCEIRO_TITULOS_ARECEBER.CD_LANCAMENTO = {codigoLancamento}")
        query.AppendLine($"AND TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS.CD_ID = {codigoParcela}")

        Return TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(query.ToString)

    End Function

    ''' <summary>
    ''' Does nothing unless X_Adiantamento_TEF is True. On any exception the remaining deletions are
    ''' skipped and the user is told to remove the entries by hand; deletions that already ran stay
    ''' in effect.
    ''' </summary>
    Private Sub Excluir_Dados_Adiantamento()
        Try
            If X_Adiantamento_TEF = True Then
                ' When Cd_CR_Adiantamento is not numeric, only the receivable deletion is skipped.
                ' The advance and transfer deletions below still run.
                If IsNumeric(Variaveis.Cd_CR_Adiantamento) Then
                    st_Status.Text = "Aguarde... Estornando Lançamento Financeiro - Parcelas."
                    Procedures.Deleta_RegTabela("TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS", "CD_LANCAMENTO", Variaveis.Cd_CR_Adiantamento)
                    st_Status.Text = "Aguarde... Estornando Lançamento Financeiro."
                    TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO = " & Variaveis.Cd_CR_Adiantamento)
                End If
                st_Status.Text = "Aguarde... Estornando Adiantamento."
                ' The advance and the transfer are both matched on Cd_TRF_Adiantamento.
                TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TBL_ENTIDADES_ADIANTAMENTOS WHERE CD_LCTO_TRANSFERENCIA = " & Variaveis.Cd_TRF_Adiantamento)
                st_Status.Text = "Aguarde... Estornando Transferência Financeira."
                TalneTix.DBO.RepositorioBaseEmpresarial.ObterInstancia.Query("DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_TRANSFERENCIAS WHERE CD_TRANSFERENCIA = " & Variaveis.Cd_TRF_Adiantamento)
            End If
        Catch
            MsgBox("Falha ao Excluir Lançamento Financeiro Adiantamentos!" & Chr(13) & Chr(10) & "Localize os Lançamentos para Excluí-los Manualmente.", MsgBoxStyle.Critical, My.Application.Info.Title)
        End Try

    End Sub

    ''' <summary>
    ''' Returns 0 when nothing matches, and also after the error message, because control then
    ''' reaches End Function with the Integer default.
    ''' </summary>
    Private Function BuscarContaContabilCliente(codigoEntidade As Integer) As Integer

        Try
            Dim geraConta As Boolean = Funcoes.retornarValorConsulta(Of Boolean)($"SELECT X_GERA_CONTA_CTB_AUTOMATICA FROM TBL_EMPRESAS WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa}", True, False)
            Dim usaMatriz As Boolean = Funcoes.retornarValorConsulta(Of Boolean)($"SELECT X_USA_CONTA_CTB_MATRIZ_FILIAL FROM TBL_EMPRESAS WHERE CD_EMPRESA = {Variaveis.Codigo_Empresa}", True, False)
            Dim nrInternacional As String = Funcoes.retornarValorConsulta(Of String)($"SELECT NR_REGISTRO_INTERNACIONAL FROM TBL_ENTIDADES WHERE CD_ENTIDADE = {codigoEntidade}", "", False)
            Dim cpfCnpj As String = Funcoes.retornarValorConsulta(Of String)($"SELECT NR_CPFCNPJ FROM TBL_ENTIDADES WHERE CD_ENTIDADE = {codigoEntidade}", "", False)

            Dim queryWhere As New StringBuilder
            Dim queryFinale As String = ""
            If geraConta Then
                If nrInternacional <> "" Then
                    ' A number that already contains a dot is matched as stored. Otherwise both
                    ' its formatted and raw forms are OR'd together. Single quotes are doubled
                    ' inside the literals.
                    If nrInternacional.Contains(".") Then
                        queryWhere.Append($"NR_CPFCNPJ = '{nrInternacional.Replace("'", "''")}'")
                    Else
                        queryWhere.Append($"NR_CPFCNPJ = '{Funcoes.Formata_RegistroInternacional(nrInternacional).Replace("'", "''")}' OR ")
                        queryWhere.Append($"NR_CPFCNPJ = '{nrInternacional.Replace("'", "''")}'")
                    End If
                End If

                If Funcoes.verificaEntidadeEstrangeira(codigoEntidade) Then
                    ' A foreign entity with no international number returns 0 without querying.
                    If queryWhere.Length = 0 Then Return 0
                    queryFinale = $"SELECT CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE ({queryWhere.ToString}) AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")"
                Else
                    If usaMatriz Then
                        ' Only the first 10 characters of the CPF/CNPJ are used, as a LIKE
                        ' substring, so accounts of any registration that contains that prefix
                        ' also qualify.
                        queryFinale = $"SELECT CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ Like '%{Mid(cpfCnpj, 1, 10).Replace("'", "''")}%') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")"
                    Else
                        queryFinale = $"SELECT CD_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (NR_CPFCNPJ = '{cpfCnpj.Replace("'", "''")}') AND (X_ATRIBUTO = 1) AND (CD_EMPRESA = " & Variaveis.Codigo_Empresa & ")"
                    End If
                End If
                Return Funcoes.retornarValorConsulta(Of Integer)(queryFinale, 0, False)
            Else
                ' When automatic account generation is off, the account is read straight from the
                ' entity's configured ledger account for the current company.
                Return Funcoes.retornarValorConsulta(Of Integer)($"SELECT CD_CONTA_CTB_CLI FROM SEL_ENTIDADES_CONTA_CONTABEIS WHERE CD_ENTIDADE = {codigoEntidade} AND CD_EMPRESA = {Variaveis.Codigo_Empresa}", 0, False)
            End If
        Catch ex As Exception
            MsgBox($"Falha ao obter a conta contábil do cliente!{Chr(13) + Chr(10)}Verifique os dados cadastrados.", MsgBoxStyle.Critical, My.Application.Info.Title)
        End Try

    End Function

#End Region


End Class
