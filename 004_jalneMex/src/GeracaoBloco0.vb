Imports System.Text
Imports Ninject
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.BD.Tabelas
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Utilitarios.Enums.Faturamento
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Faturamentos
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Cadastros

Partial Public Class GeracaoBloco0

    Private TextSped As StringBuilder
    Private ParametroPesquisa As ParametroPesquisa

    Private _TotalLinhasRegistro0150 As Integer
    Private _TotalLinhasRegistro0175 As Integer
    Public Property TotalLinhasRegistro0190 As Integer

    Private Sub GerarBloco16010150()
        Dim Config As ConfiguracaoEmpresaSped = New BuscaFilialServico(IoC.Kernel.Get(Of BancoContexto)()).BuscarConfiguracaoEmpresaSped(Codigo_Filial, Codigo_Empresa)
        If Config.Gerar1601 = False Then Exit Sub

        Try
            Dim Lista As List(Of Mivorio.Empresarial.Entities.Faturamento.NotaFiscal.NotaFiscal) = New FaturamentoServicoBusca(IoC.Kernel.Get(Of BancoContexto)()).ObterNotaFiscalPeriodoBaixadas(ParametroPesquisa.DataInicio, ParametroPesquisa.DataFinal).Where(Function(x) x.CodigoEmpresa = ParametroPesquisa.CodigoEmpresa AndAlso x.CodigoFilial = ParametroPesquisa.CodigoFilial AndAlso x.Status = EStatusLancamento.Baixado).ToList()
            ' One 0150 record is written per participant code, and its fields come from the
            ' group's first invoice. GroupBy never yields an empty group, so index 0 always
            ' exists.
            Dim ListaPorParticipante = Lista.GroupBy(Function(x) x.Entidade.Codigo)

            For Each NotaFiscal In ListaPorParticipante
                TextSped.Append("|")
                TextSped.Append("0150")
                TextSped.Append("|")
                ' Dots, slashes and hyphens are stripped, so "12.345.678/0001-90" becomes
                ' "12345678000190".
                TextSped.Append(NotaFiscal(0).Entidade.NumeroCPFCNPJ.Replace(".", "").Replace("/", "").Replace("-", ""))
                TextSped.Append("|")
                TextSped.Append(Funcoes.RemoveAcentosECaracteresEspeciais(NotaFiscal(0).Entidade.Nome).Replace("|", ""))
                TextSped.Append("|")
                ' A country code of zero or less leaves the field empty.
                If NotaFiscal(0).Pais.CodigoBacen > 0 Then
                    TextSped.Append(NotaFiscal(0).Pais.CodigoBacen)
                End If
                TextSped.Append("|")
                TextSped.Append(NotaFiscal(0).Entidade.NumeroCPFCNPJ.Replace(".", "").Replace("/", "").Replace("-", ""))
                TextSped.Append("|")
                TextSped.Append("|")
                ' An IE of ISENTO leaves the field empty.
                If NotaFiscal(0).Entidade.InscricaoEstadual.Trim <> "ISENTO" Then
                    TextSped.Append(NotaFiscal(0).Entidade.InscricaoEstadual.Replace("-", ""))
                End If
                TextSped.Append("|")
                TextSped.Append(NotaFiscal(0).Cidade.CodigoRais)
                TextSped.Append("|")
                TextSped.Append("|")
                ' Pipes are removed so the value cannot split fields, and the result is cut to 60
                ' characters.
                TextSped.Append(Left(Funcoes.RemoveAcentosECaracteresEspeciais(NotaFiscal(0).Entidade.Endereco.Replace("|", "")), 60))
                TextSped.Append("|")
                TextSped.Append(NotaFiscal(0).Entidade.NumeroEndereco)
                TextSped.Append("|")
                ' A null or whitespace-only complement leaves the field empty.
                If Not String.IsNullOrEmpty(NotaFiscal(0).Entidade.DescricaoComplemento) AndAlso Not String.IsNullOrEmpty(NotaFiscal(0).Entidade.DescricaoComplemento.Trim) Then
                    TextSped.Append(Left(Funcoes.RemoveAcentosECaracteresEspeciais(NotaFiscal(0).Entidade.DescricaoComplemento.Replace("|", "")), 60))
                End If
                TextSped.Append("|")
                TextSped.Append(Left(Funcoes.RemoveAcentosECaracteresEspeciais(NotaFiscal(0).Entidade.Bairro.Replace("|", "")), 60))
                TextSped.Append("|")
                TextSped.AppendLine()

                _TotalLinhasRegistro0150 += 1
            Next
        Catch ex As Exception
            Exit Sub
        End Try
    End Sub

    Private Function GerarConsultaCteOs150(ByVal filtro As String) As String
        Dim sql As New StringBuilder
        sql.AppendLine("SELECT TBL_ENTIDADES.CD_ENTIDADE, TBL_ENTIDADES.DS_ENTIDADE, TBL_ENDERECO_PAIS.CD_PAIS_BACEN, TBL_ENTIDADES.NR_CPFCNPJ, TBL_ENTIDADES.NR_IE, ")
        sql.AppendLine("TBL_ENTIDADES.NR_CPFCNPJ, TBL_ENDERECO_CIDADES.CD_RAIS, TBL_ENTIDADES.NR_IE_SUFRAMA, TBL_ENTIDADES.DS_ENDERECO, TBL_ENTIDADES.NR_NUMERO,")
        sql.AppendLine("TBL_ENTIDADES.DS_COMPLEMENTO, TBL_ENTIDADES.DS_BAIRRO")
        sql.AppendLine("FROM TBL_EMPRESAS_FILIAIS_SERIE_NOTAS WITH (NOLOCK) INNER JOIN ")
        sql.AppendLine("TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS WITH (NOLOCK) ON")
        sql.AppendLine("TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SERIE = TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_SERIE_NF LEFT OUTER JOIN")
        ' The entity joins its city, state and country with inner joins, and that whole chain is
        ' left-joined to the service document by recipient. A document without a complete
        ' recipient chain yields null entity columns.
        sql.AppendLine("TBL_ENTIDADES WITH (NOLOCK) INNER JOIN")
        sql.AppendLine("TBL_ENDERECO_CIDADES WITH (NOLOCK) ON TBL_ENTIDADES.CD_CIDADE = TBL_ENDERECO_CIDADES.CD_CIDADE INNER JOIN")
        sql.AppendLine("TBL_ENDERECO_ESTADOS WITH (NOLOCK) ON TBL_ENDERECO_CIDADES.CD_ESTADO = TBL_ENDERECO_ESTADOS.CD_ESTADO INNER JOIN")
        sql.AppendLine("TBL_ENDERECO_PAIS WITH (NOLOCK) ON TBL_ENDERECO_ESTADOS.CD_PAIS = TBL_ENDERECO_PAIS.CD_PAIS ON")
        sql.AppendLine("TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_DESTINATARIO = TBL_ENTIDADES.CD_ENTIDADE")
        ' Every bare CD_FILIAL and CD_EMPRESA in the filter becomes the transport table's column,
        ' which avoids ambiguous names after the joins. The filter must therefore use the bare
        ' names, because an already-qualified name would gain a second prefix.
        sql.AppendLine(String.Format("WHERE {0}", filtro.Replace("CD_FILIAL", "TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_FILIAL").Replace("CD_EMPRESA", "TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_EMPRESA")))
        ' Status, emission date, company and branch are in the grouping, so one recipient can
        ' appear in several rows.
        sql.AppendLine("GROUP BY TBL_ENTIDADES.CD_ENTIDADE, TBL_ENTIDADES.DS_ENTIDADE, TBL_ENDERECO_PAIS.CD_PAIS_BACEN, TBL_ENTIDADES.NR_CPFCNPJ,")
        sql.AppendLine("TBL_ENTIDADES.NR_IE, TBL_ENDERECO_CIDADES.CD_RAIS, TBL_ENTIDADES.NR_IE_SUFRAMA, TBL_ENTIDADES.DS_ENDERECO,")
        sql.AppendLine("TBL_ENTIDADES.NR_NUMERO, TBL_ENTIDADES.DS_COMPLEMENTO, TBL_ENTIDADES.DS_BAIRRO,")
        sql.AppendLine("TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.CD_SINTEGRA, TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_STATUS,")
        sql.AppendLine("TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.DT_EMISSAO, TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_EMPRESA,")
        sql.AppendLine("TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_FILIAL, TBL_ENTIDADES.NR_IE_PRODUTOR_RURAL")
        sql.AppendLine("HAVING (TBL_TRANSPORTES_CONHECIMENTO_FRETE_OS.CD_STATUS = 2)")

        Return sql.ToString
    End Function

    Private Sub GerarRegistros0175(ByVal logs As List(Of ParticipanteBloco175Log))
        Dim text = New StringBuilder()
        For Each l In logs
            ' IE changes whose previous value was ISENTO produce no record.
            If l.NomeCampo = "txt_IE" AndAlso l.ValorAnterior = "ISENTO" Then Continue For
            text.Append("0175")
            text.Append("|")
            text.Append(Format(l.DataLog, "ddMMyyyy"))
            text.Append("|")
            Select Case l.NomeCampo
                Case "txt_Entidade"
                    text.Append("03")
                ' COD_PAIS and COD_MUN append no code, so the field stays empty.
                Case "COD_PAIS"
                Case "txt_NrCNPJ"
                    ' This rewrites the log object itself, not only the output.
                    l.ValorAnterior = l.ValorAnterior.Replace(".", "").Replace("-", "").Replace("/", "")
                    ' A current value longer than 11 characters gets code 05, and anything else
                    ' gets 06.
                    text.Append(If(Len(l.ValorAtual) > 11, "05", "06"))
                Case "txt_IE"
                    l.ValorAnterior = l.ValorAnterior.Replace(".", "").Replace("-", "").Replace("/", "")
                    text.Append("07")
                Case "COD_MUN"
                Case "txt_Suframa"
                    text.Append("09")
                Case "txt_Endereco"
                    text.Append("10")
                Case "txt_Numero"
                    text.Append("11")
                Case "txt_Complemento"
                    text.Append("12")
                Case "txt_Bairro"
                    text.Append("13")
            End Select
            text.Append("|")
            ' A blank previous value is written as "SEM INFORMACAO ANTERIOR". Otherwise the first
            ' 100 characters are taken and then trimmed.
            text.Append(If(Trim(l.ValorAnterior) <> "", Trim(Mid(l.ValorAnterior, 1, 100)), "SEM INFORMACAO ANTERIOR"))
            text.Append("|")
            text.AppendLine()
        Next
        _TotalLinhasRegistro0175 += logs.Count
    End Sub
End Class
