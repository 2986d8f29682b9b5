' Builds the records for importing a fixed-width receivables file and handles the rateio model box
' on the import form. ObterLancamentoFer reads column positions from the first element of a line
' and creates an ImportacaoLancamento only when the same document is not already stored for that
' client, company and branch. ObterParcelasFER and carregarDadosDesdobramentoCustosFER then build
' the installment and the cost split for a stored entry, given its code. CriaEntidade turns
' elements 1 to 14 of the same array into an ImportacaoEntidade. The rateio model handlers follow
' the lookup pattern of the other code boxes on the form.
Imports System.ComponentModel
Imports ADODB
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor.ImportacaoDados
Imports Mivorio.Empresarial.Entidades.ImportacaoDados
Imports Mivorio.Empresarial.Entidades
Imports Mivorio.Empresarial.Enumerador
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor.Arquivos.TXT


Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns Nothing when the document already exists, so a repeated line produces no entry.
    ''' Positions are 1-based Mid columns on ConteudoLinha(0). The document number is columns 49 to
    ''' 63. cd_Cliente must convert to Integer, or the conversion throws before any query runs.
    ''' </summary>
    Private Function ObterLancamentoFer(ByVal ConteudoLinha() As String, ByRef cd_Cliente As String) As ImportacaoLancamento

        Dim lancamentoTemp As ImportacaoLancamento = Nothing
        Dim SQL As String = String.Empty
        Dim numDocumento As String = Trim(Mid(ConteudoLinha(0), 49, 15))

        ' The client, company and branch are sent unquoted as integers. The document number is
        ' quoted, with its single quotes doubled.
        SQL = String.Format("SELECT COUNT(CD_LANCAMENTO) FROM TBL_FINANCEIRO_TITULOS_ARECEBER WHERE (CD_CLIENTE = {0}) AND (NR_DOCUMENTO = '{1}') AND (CD_EMPRESA = {2}) AND (CD_FILIAL = {3})", CType(cd_Cliente, Integer), numDocumento.Replace("'", "''"), CType(Me.txt_Empresa.Text, Integer), Codigo_Filial)
        ' A count of zero builds a new entry. Any other count leaves lancamentoTemp as Nothing.
        If retornarValorConsulta(Of Integer)(SQL, 0, False) <= 0 Then

            Dim Lancamento_Local As New ImportacaoLancamento()

            Lancamento_Local.codigoCliente = CType(cd_Cliente, Integer)

            Lancamento_Local.informacaoReferente = numDocumento

            ' A numeric document above Integer.MaxValue (2147483647) keeps only its last 8
            ' characters. For example, "123456789012345" becomes "89012345", while
            ' informacaoReferente keeps the full text.
            If IsNumeric(numDocumento) AndAlso CDbl(numDocumento) > Integer.MaxValue Then
                Lancamento_Local.numeroDocumento = Strings.Right(numDocumento, 8)
            Else
                Lancamento_Local.numeroDocumento = numDocumento
            End If

            Lancamento_Local.numeroParcelas = 1

            Lancamento_Local.codigoEmpresa = CType(Me.txt_Empresa.Text, Integer)
            Lancamento_Local.codigoFilial = Codigo_Filial
            Lancamento_Local.codigoUsuario = Codigo_Usuario
            Lancamento_Local.codigoUsuarioAT = Codigo_Usuario
            Lancamento_Local.dataAtualizacao = CType(Dt_Atual, DateTime)
            Lancamento_Local.dataCadastro = CType(Dt_Atual, DateTime)
            Lancamento_Local.codigoOrigemDados = 1
            Lancamento_Local.codigoCarteira = CType(Me.txt_Carteira.Text, Integer)
            Lancamento_Local.codigoFormaPagamento = CType(Me.txt_FormaPagamento.Text, Integer)
            Lancamento_Local.contaContabilCredito = 0
            Lancamento_Local.contaContabilDebito = 0

            Lancamento_Local.observacao = Trim(Mid(ConteudoLinha(0), 33, 16))
            Lancamento_Local.descricaoEspecie = Trim(Mid(ConteudoLinha(0), 64, 4))

            ' When the box is empty, codigoTabelaContabil is not assigned and keeps the object's
            ' default.
            If Me.txt_TabelaContabil.Text <> "" Then
                Lancamento_Local.codigoTabelaContabil = Me.txt_TabelaContabil.Text
            End If

            'INICIO REGISTRO DO ARQUIVO
            Dim Dt_Lancamento = Trim(Mid(ConteudoLinha(0), 18, 8))
            ' The emission date is columns 8 to 15, the entry date is columns 18 to 25 and the
            ' reference month is columns 26 to 27.
            Dim Dt_Emissao As String = Trim(Mid(ConteudoLinha(0), 8, 8))
            Dim DT_Referencia_Local = Trim(Mid(ConteudoLinha(0), 26, 2))

            ' Removing "/" and "." leaves bare ddmmyyyy digits, so a date written with or without
            ' separators ends up the same.
            Dt_Lancamento = Replace(Replace(Trim(Dt_Lancamento), "/", ""), ".", "")
            Dt_Emissao = Replace(Replace(Trim(Dt_Emissao), "/", ""), ".", "")
            DT_Referencia_Local = Replace(Replace(Trim(DT_Referencia_Local), "/", ""), ".", "")

            ' The text is rebuilt as dd/mm/yyyy. The later CType to DateTime parses it with the
            ' current culture, so it is read day first only under a day-first culture.
            Dt_Lancamento = Mid(Trim(Dt_Lancamento), 1, 2) & "/" & Mid(Trim(Dt_Lancamento), 3, 2) & "/" & Mid(Trim(Dt_Lancamento), 5, 4)
            Dt_Emissao = Mid(Trim(Dt_Emissao), 1, 2) & "/" & Mid(Trim(Dt_Emissao), 3, 2) & "/" & Mid(Trim(Dt_Emissao), 5, 4)

            ' The competence date is always the first of the month. Its month comes from columns
            ' 26 to 27 and its year from the entry date. For example, month "07" with an entry
            ' year yyyy gives 01/07/yyyy.
            Dim DT_Comp As String = "01" & "/" & DT_Referencia_Local & "/" & Mid(Trim(Dt_Lancamento), 5, 4)

            ' The value is columns 94 to 109, converted implicitly from text to Decimal. A blank
            ' field throws.
            Dim Vl_Debito As Decimal = Trim(Mid(ConteudoLinha(0), 94, 16))

            Lancamento_Local.dataLancamento = CType(Dt_Lancamento, DateTime)
            Lancamento_Local.dataEmissao = CType(Dt_Emissao, DateTime)
            Lancamento_Local.dataCompetencia = CType(DT_Comp, DateTime)
            Lancamento_Local.valorTitulo = Vl_Debito

            ' The document type is columns 16 to 17. CInt throws on a blank field.
            Lancamento_Local.tipoDocumentoFER = CInt(Trim(Mid(ConteudoLinha(0), 16, 2)))

            lancamentoTemp = Lancamento_Local
        End If

        Return lancamentoTemp

    End Function

    ''' <summary>
    ''' Reads the stored title back by CD_LANCAMENTO and builds a single cost split that covers its
    ''' whole value. Returns Nothing when no row is found.
    ''' </summary>
    Private Function carregarDadosDesdobramentoCustosFER(ByVal codigoLancamento As Integer) As Object
        Dim msg As String = String.Empty
        Dim sql As String
        Dim rs As Recordset
        Dim desdobramentoLocal As New ImportacaoDesdobramentoCustos

        sql = String.Format("SELECT * FROM TBL_FINANCEIRO_TITULOS_ARECEBER WHERE CD_LANCAMENTO ={0}", codigoLancamento)
        rs = New Recordset
        rs.ActiveConnection = CnBanco
        rs.Open(sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

        If rs.RecordCount > 0 Then
            'carrega desdobramento
            desdobramentoLocal.nomeFormulario = "frm_Financeiro_Titulos_AReceber"
            desdobramentoLocal.codigoLancamento = CLng(codigoLancamento)
            desdobramentoLocal.numeroDocumento = rs.Fields("NR_DOCUMENTO").Value
            desdobramentoLocal.codigoEmpresa = CInt(rs.Fields("CD_EMPRESA").Value)
            desdobramentoLocal.codigoFilial = CInt(rs.Fields("CD_FILIAL").Value)
            ' No managerial account and cost centre 0 are set. The split carries only the amount
            ' and the origin.
            desdobramentoLocal.codigoContaGerencial = Nothing
            desdobramentoLocal.codigoCentroCusto = 0
            desdobramentoLocal.dataLancamento = CDate(rs.Fields("DT_LANCAMENTO").Value)
            ' The competence is taken from DT_LANCAMENTO, so it equals the entry date rather than
            ' the competence built at import.
            desdobramentoLocal.dataCompetencia = CDate(rs.Fields("DT_LANCAMENTO").Value)
            desdobramentoLocal.dataPagamento = Date.MinValue
            desdobramentoLocal.dataCadastro = Dt_Atual
            desdobramentoLocal.dataAtualizacao = Dt_Atual
            Dim valorCustoLocal = rs.Fields("VL_TITULO").Value
            desdobramentoLocal.valorCusto = valorCustoLocal
            ' valorCusto is the title value itself, so the percentage works out to 100 for any
            ' nonzero title.
            desdobramentoLocal.percentualCusto = (desdobramentoLocal.valorCusto / valorCustoLocal) * 100
            desdobramentoLocal.observacao = rs.Fields("DS_OBS").Value
            desdobramentoLocal.codigoUsuario = Codigo_Usuario
            desdobramentoLocal.codigoUsuarioAT = Codigo_Usuario
            desdobramentoLocal.origem = OrigemDesdobramentoCusto.Financeiro_ContasAReceber
        Else
            ' The recordset is closed on this path too, before the early return.
            rs.Close()
            Return Nothing
        End If

        rs.Close()
        Return desdobramentoLocal

    End Function

    ''' <summary>
    ''' Este Metodo é responsável por gerar os Lançamentos de Parcelas
    ''' </summary>
    ''' <param name="codigoLancamento">Codigo do Lancamento</param>
    Private Function ObterParcelasFER(ByVal codigoLancamento As Integer, ByVal numeroParcela As Integer, ByVal valorParcela As Double, ByVal dataVencimento As Date) As Object

        ' Packs the arguments with the current user and date. No database access happens here.
        Dim IMPORTACAO_LANCAMENTOS_PARCELA As New ImportacaoLancamentoParcelas()

        With IMPORTACAO_LANCAMENTOS_PARCELA
            .codigoLancamento = codigoLancamento
            .numeroParcela = numeroParcela
            .dataVencimento = dataVencimento
            ' The Double installment value is converted to Decimal for the entity.
            .valorParcela = CDec(valorParcela)
            .codigoUsuario = Codigo_Usuario
            .codigoUsuarioAT = Codigo_Usuario
            .dataCadastro = CType(Dt_Atual, DateTime)
            .dataAtualizacao = CType(Dt_Atual, DateTime)
        End With

        Return IMPORTACAO_LANCAMENTOS_PARCELA

    End Function

    ''' <summary>
    ''' Expects at least 15 elements. A shorter array throws when a missing index is read.
    ''' </summary>
    Private Function CriaEntidade(ByVal ConteudoLinha() As String) As ImportacaoEntidade

        Dim Cidade As String
        Dim tamanhoCampoCPFCNPJ As Integer
        Dim maskedConfiguration As MaskedTextProvider

        Dim Entidade_Importacao As New ImportacaoEntidade()

        ' Single quotes are stripped and each text is cut to its column width: 100, 100, 120, 50
        ' and 40 characters.
        Entidade_Importacao.descricaoEntidade = Mid(Trim(ConteudoLinha(1)).Replace("'", ""), 1, 100)
        Entidade_Importacao.descricaoFantasia = Mid(Trim(ConteudoLinha(2)).Replace("'", ""), 1, 100)
        Entidade_Importacao.descricaoEndereco = Mid(Trim(ConteudoLinha(6)).Replace("'", ""), 1, 120)
        Entidade_Importacao.descricaoComplemento = Mid(Trim(ConteudoLinha(8)).Replace("'", ""), 1, 50)
        Entidade_Importacao.descricaoBairro = Mid(Trim(ConteudoLinha(9)).Replace("'", ""), 1, 40)
        Entidade_Importacao.numeroInscricaoMunicipal = Trim(ConteudoLinha(11))
        Entidade_Importacao.numeroDDD = Trim(ConteudoLinha(12))
        Entidade_Importacao.numeroTelefone = Trim(ConteudoLinha(13))
        Entidade_Importacao.descricaoEmail = Trim(ConteudoLinha(14))
        Entidade_Importacao.xAtivo = 1
        Entidade_Importacao.codigoUsuario = CInt(Variaveis.Codigo_Usuario)
        Entidade_Importacao.dataAtualizacao = CDate(Me.Dt_Atual)
        Entidade_Importacao.codigoFilial = CInt(Variaveis.Codigo_Filial)
        Entidade_Importacao.xTipo = 1
        ' The state registration is cut to 25 characters before it is formatted.
        Entidade_Importacao.numeroIE = FormatarInscricaoEstadual(Mid(Trim(ConteudoLinha(10)).Replace("'", ""), 1, 25))
        Entidade_Importacao.descricaoFilialEntidade = Variaveis.Codigo_Filial.ToString

        ' The CEP mask takes five digits, a literal hyphen and three digits. For example,
        ' "12345678" becomes "12345-678".
        maskedConfiguration = New MaskedTextProvider("99999\-999")
        maskedConfiguration.Set(Trim(ConteudoLinha(4)))
        Entidade_Importacao.descricaoCep = maskedConfiguration.ToString

        ' The length after removing ".", "-" and "/" picks the mask. For example,
        ' "12.345.678/0001-90" leaves 14 characters, which is over 11, so the CNPJ mask is used.
        ' Eleven or fewer characters use the CPF mask.
        tamanhoCampoCPFCNPJ = Len(Replace(Replace(Replace(Trim(ConteudoLinha(3)), ".", ""), "-", ""), "/", ""))
        If tamanhoCampoCPFCNPJ > 11 Then
            maskedConfiguration = New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
            maskedConfiguration.Set(Trim(ConteudoLinha(3)))
            Entidade_Importacao.cpfCnpj = maskedConfiguration.ToString
        Else
            maskedConfiguration = New MaskedTextProvider("999\.999\.999\-99")
            maskedConfiguration.Set(Trim(ConteudoLinha(3)))
            Entidade_Importacao.cpfCnpj = maskedConfiguration.ToString
        End If

        Dim codigoRais As String = Trim(ConteudoLinha(5))
        ' Non-numeric text becomes the literal NULL, so raw text never enters the unquoted
        ' condition.
        If Not IsNumeric(codigoRais) Then codigoRais = "NULL"
        Cidade = Busca_Campo_Tabela(Me.Name, "CD_CIDADE", "DBO.TBL_ENDERECO_CIDADES", "CD_RAIS = " & codigoRais, "")
        ' The city lookup result must convert to Integer, or this line throws.
        Entidade_Importacao.codigoCidade = CType(Cidade, Integer)

        ' A blank or non-numeric street number is stored as "0".
        If Trim(ConteudoLinha(7)) = "" Then
            Entidade_Importacao.numeroNumero = CType(0, String)
        Else
            If IsNumeric(Trim(ConteudoLinha(7))) Then
                Entidade_Importacao.numeroNumero = Trim(ConteudoLinha(7))
            Else
                Entidade_Importacao.numeroNumero = CType(0, String)
            End If
        End If

        Return Entidade_Importacao

    End Function

    ''' <summary>
    ''' frm_Nome gets a "_ModeloRateio" suffix before the standard search opens, as the other lookup
    ''' buttons set their own suffix.
    ''' </summary>
    Private Sub btnModeloRateio_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnModeloRateio.Click

        Try

            frm_Nome = Me.Name & "_ModeloRateio"

            Centra_Pesquisa(frm_PesqPadrao, frm_Nome, False)

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & _
                System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Follows the same rules as the company lookup for txt_DescCampo, non-numeric text and unknown
    ''' codes.
    ''' </summary>
    Private Sub txtModeloRateio_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtModeloRateio.Validating

        Try
            If txtModeloRateio.Text = txt_DescCampo Then Exit Sub

            ' The code goes into the query unquoted, so this numeric check must run first.
            If Not IsNumeric(Me.txtModeloRateio.Text) Then
                Me.lblModeloRateioInfo.Text = ""
                Provider_Erro(ErrorProvider, txtModeloRateio, "")
                Exit Sub
            End If

            st_Status.Text = "Aguarde... Pesquisando Modelo Rateio."
            Application.DoEvents()

            Dim Contas_Local As New Recordset
            Dim SQL As String

            Contas_Local.ActiveConnection = CnBanco
            Contas_Local.CursorLocation = CursorLocationEnum.adUseClient

            ' The CD_MODELO > 0 condition makes code 0 count as unknown, which cancels validation.
            SQL = String.Format("SELECT DS_MODELO FROM DBO.SEL_CONTABIL_MODELO_RATEIO WHERE CD_MODELO = {0} AND (CD_MODELO > 0)", Me.txtModeloRateio.Text)
            Contas_Local.Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
            SQL = String.Empty

            ' The client-side cursor set above is what makes RecordCount a real row count here.
            If Contas_Local.RecordCount = 0 Then

                Provider_Erro(ErrorProvider, txtModeloRateio, "Nenhum Modelo com este Código")

                lblModeloRateioInfo.Text = ""
                e.Cancel = True

            Else

                lblModeloRateioInfo.Text = Contas_Local.Fields("DS_MODELO").Value
                Provider_Erro(ErrorProvider, txtModeloRateio, "")

            End If

            Contas_Local.Close()
            Contas_Local = Nothing

        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & _
                System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' The search key opens the same lookup as the button, passing these KeyEventArgs as the
    ''' click's EventArgs.
    ''' </summary>
    Private Sub txtModeloRateio_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtModeloRateio.KeyDown

        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btnModeloRateio_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message + vbCrLf + "Natureza do Evento: " & _
                System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txtModeloRateio_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtModeloRateio.KeyPress
        ' Replaces the typed character with whatever Numeros returns for its character code.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Values above ProgressBar.Maximum are ignored instead of being assigned. DoEvents lets the
    ''' bar repaint during a long import.
    ''' </summary>
    Private WriteOnly Property ProgressoBarra() As Integer
        Set(ByVal value As Integer)
            If ProgressBar.Maximum >= value Then
                ProgressBar.Value = value
                Application.DoEvents()
            End If
        End Set
    End Property

#Region "Classes Auxiliares"

    ''' <summary>
    ''' Values start at 1, so 0 matches no member.
    ''' </summary>
    Private Enum ContribuicaoCliente As Integer
        ADefinir = 1
        LucroReal = 2
        Presumido = 3
        Simples = 4
        MicroEmpreendedorIndividual = 5
    End Enum

#End Region

End Class
