' Builds the "Bloco 1" section of a pipe-delimited fiscal export as text and returns it.
' GerarBloco1 is the only public entry point: it picks a layout code, binds the ADO recordsets to
' the shared connection, then writes records 1001, 1010, 1100, 1105, 1600 and 1601 into one
' StringBuilder. Each generator increments its own line counter, and the closing 1990 record
' writes the sum of those counters. Records 1100, 1105 and 1600 come from database views filtered
' by the same branch, company and emission-date clause built in the constructor. Record 1601 comes
' from a service query grouped by entity. The recordsets are closed in a Finally block, so cleanup
' runs whether or not generation succeeds.
Imports System.Text
Imports System.Windows.Forms
Imports ADODB
Imports Ninject
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.BD.Tabelas
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Cadastros
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.Faturamentos

Public Class GeracaoBloco1

#Region "[ Atributos ]"

    ''' <summary>
    ''' Only ever made visible by the generators when a query returns rows; its value is never
    ''' advanced here.
    ''' </summary>
    Private ProgressBar As ToolStripProgressBar
    ''' <summary>
    ''' Output buffer shared by every generator. Each record is appended as "|code|field|...|"
    ''' followed by a line break, in the order GerarBloco1 calls them.
    ''' </summary>
    Private TextSped As New StringBuilder
    Private ParametroPesquisa As ParametroPesquisa
    Private StatusBar As ToolStripStatusLabel
    ''' <summary>
    ''' Loaded once in the constructor from the company table. A value of 1 makes the 1105 records
    ''' write CD_IDENTIFICACAO, and any other value writes CD_MATERIAL.
    ''' </summary>
    Private CodigoProdutoNFe As Integer = 0

    ''' <summary>
    ''' WHERE-clause fragment built once in the constructor and reused by every view query and count
    ''' in this class.
    ''' </summary>
    Private filtro As String

    Dim _contexto As BancoContexto

    ''' <summary>
    ''' Each recordset gets its connection and client-side cursor in AdicionarConexaoRecordSets,
    ''' which must run before they are opened.
    ''' </summary>
    Private TbExportar1100NFFaturamento As New Recordset
    Private TbExportar1100NFOutras As New Recordset

    Private TbExportar1105NFFaturamento As New Recordset
    Private TbExportar1105NFOutras As New Recordset

    Private TbExportar1600 As New Recordset

    ''' <summary>
    ''' Per-record line counters. Each generator increments the counter for its own record type, and
    ''' TotalRegistros sums them for the 1990 record.
    ''' </summary>
    Private _TotalLinhasRegistro1001 As Integer = 0
    Private _TotalLinhasRegistro1010 As Integer = 0
    Private _TotalLinhasRegistro1100 As Integer = 0
    Private _TotalLinhasRegistro1105 As Integer = 0
    Private _TotalLinhasRegistro1600 As Integer = 0
    Private _TotalLinhasRegistro1601 As Integer = 0
    ''' <summary>
    ''' Starts at 1 so that the closing 1990 line counts itself in the total it reports.
    ''' </summary>
    Private _TotalLinhasRegistro1990 As Integer = 1
    Private _TotalRegistros As Integer = 0

#End Region

#Region "[ Propriedades ]"

    Public Property TotalLinhasRegistro1001() As Integer
        Get
            Return Me._TotalLinhasRegistro1001
        End Get
        Private Set(ByVal value As Integer)
            Me._TotalLinhasRegistro1001 = value
        End Set
    End Property

    Public Property TotalLinhasRegistro1601() As Integer
        Get
            Return _TotalLinhasRegistro1601
        End Get
        Private Set(ByVal value As Integer)
            _TotalLinhasRegistro1601 = value
        End Set
    End Property

    Public Property TotalLinhasRegistro1010() As Integer
        Get
            Return Me._TotalLinhasRegistro1010
        End Get
        Private Set(ByVal value As Integer)
            Me._TotalLinhasRegistro1010 = value
        End Set
    End Property

    Public Property TotalLinhasRegistro1100() As Integer
        Get
            Return Me._TotalLinhasRegistro1100
        End Get
        Private Set(ByVal value As Integer)
            Me._TotalLinhasRegistro1100 = value
        End Set
    End Property

    Public Property TotalLinhasRegistro1105() As Integer
        Get
            Return Me._TotalLinhasRegistro1105
        End Get
        Private Set(ByVal value As Integer)
            Me._TotalLinhasRegistro1105 = value
        End Set
    End Property

    Public Property TotalLinhasRegistro1600() As Integer
        Get
            Return Me._TotalLinhasRegistro1600
        End Get
        Private Set(ByVal value As Integer)
            Me._TotalLinhasRegistro1600 = value
        End Set
    End Property

    Public Property TotalLinhasRegistro1990() As Integer
        Get
            Return Me._TotalLinhasRegistro1990
        End Get
        Private Set(ByVal value As Integer)
            Me._TotalLinhasRegistro1990 = value
        End Set
    End Property

    ''' <summary>
    ''' Computed from the seven counters rather than stored. For example, one 1001, one 1010, two
    ''' 1100, two 1105 and the 1990 line give 1+1+2+2+0+0+1 = 7.
    ''' </summary>
    Public Property TotalRegistros() As Integer
        Get
            Return Me.TotalLinhasRegistro1001 + Me.TotalLinhasRegistro1010 + Me.TotalLinhasRegistro1100 +
                   Me.TotalLinhasRegistro1105 + Me.TotalLinhasRegistro1600 + Me.TotalLinhasRegistro1601 + Me.TotalLinhasRegistro1990
        End Get
        Private Set(ByVal value As Integer)
            Me._TotalRegistros = value
        End Set
    End Property

#End Region

#Region "[ Construtor ]"
    ''' <summary>
    ''' Captures the search parameters and UI controls, reads the company's product-code setting,
    ''' resolves a database context from the IoC kernel and prebuilds the shared filter.
    ''' </summary>
    Public Sub New(ByVal parametros As ParametroPesquisa, ByVal progressBar As ToolStripProgressBar, ByVal statusBar As ToolStripStatusLabel)
        Me.ParametroPesquisa = parametros
        Me.ProgressBar = progressBar
        Me.StatusBar = statusBar
        ' The query interpolates the global company code, and its result drives the column choice
        ' in both 1105 generators.
        Me.CodigoProdutoNFe = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(
            String.Format("SELECT NR_CODIGO_PRODUTO_NFE FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = {0}",
                          Variaveis.Codigo_Empresa))
        _contexto = IoC.Kernel.Get(Of BancoContexto)()

        ' Restricts rows to the selected branch and company, with DT_EMISSAO between the two dates
        ' inclusive. Both dates are formatted as yyyy-MM-dd and converted with style 102, so the
        ' time of day is ignored on both sides.
        Me.filtro = String.Format(
            "(CD_FILIAL = {0} And CD_EMPRESA = {1}) AND (CONVERT(DATE, DT_EMISSAO, 102) BETWEEN CONVERT(DATETIME, '{2}', 102) AND CONVERT(DATETIME, '{3}', 102))",
            Me.ParametroPesquisa.CodigoFilial,
            Me.ParametroPesquisa.CodigoEmpresa,
            Format(Me.ParametroPesquisa.DataInicio, "yyyy-MM-dd"),
            Format(Me.ParametroPesquisa.DataFinal, "yyyy-MM-dd"))

    End Sub
#End Region

#Region "[ Métodos ]"

    ''' <summary>
    ''' Returns the full Bloco 1 text. The StringBuilder and counters are instance fields that are
    ''' never reset, so calling this twice on one instance appends to and counts on top of the first
    ''' run.
    ''' </summary>
    Public Function GerarBloco1(descricaoEntidade0150 As String) As String

        Dim VersaoLayout As String = ""
        ' Maps the layout year to a three-digit layout code. For example, "2019" gives "013", and
        ' "2012" gives "006" when DataFinal falls in July or later, otherwise "005". Any year not
        ' listed leaves the code empty.
        Select Case Me.ParametroPesquisa.VersaoLayout
            Case "2008"
                VersaoLayout = "001"
            Case "2009"
                VersaoLayout = "002"
            Case "2010"
                VersaoLayout = "003"
            Case "2011"
                VersaoLayout = "004"
            Case "2012"
                If Month(Me.ParametroPesquisa.DataFinal) >= 7 Then
                    VersaoLayout = "006"
                Else
                    VersaoLayout = "005"
                End If
            Case "2013"
                VersaoLayout = "007"
            Case "2014"
                VersaoLayout = "008"
            Case "2015"
                VersaoLayout = "009"
            Case "2016"
                VersaoLayout = "010"
            Case "2017"
                VersaoLayout = "011"
            Case "2018"
                VersaoLayout = "012"
            Case "2019"
                VersaoLayout = "013"
            Case "2020"
                VersaoLayout = "014"
            Case "2021"
                VersaoLayout = "015"
            Case "2022"
                VersaoLayout = "016"
            Case "2023"
                VersaoLayout = "017"
            Case "2024"
                VersaoLayout = "018"
            Case "2025"
                VersaoLayout = "019"
            Case "2026"
                VersaoLayout = "020"
        End Select

        ' Must precede any generator, because they open the recordsets that this step binds to
        ' Variaveis.CnBanco.
        Call AdicionarConexaoRecordSets()

        Try
            Call GerarBloco1001()

            ' When the X_PDV flag is set, records 1100, 1105 and 1600 are skipped and a fixed 1010
            ' line is written inline instead.
            If Variaveis.X_PDV = False Then

                Call GerarBloco1010(VersaoLayout)
                Call GerarBloco1100(VersaoLayout)
                Call GerarBloco1105()

                ' This is a string comparison. It works because every code is zero-padded to three
                ' digits, so "015" < "016" while "016" and later skip record 1600.
                If VersaoLayout < "016" Then
                    Call GerarBloco1600()
                End If
            Else
                ' Fixed 1010 line for the X_PDV path: the record code followed by six "N" flags.
                TextSped.Append("|")
                TextSped.Append("1010")
                TextSped.Append("|")
                TextSped.Append("N")
                TextSped.Append("|")
                TextSped.Append("N")
                TextSped.Append("|")
                TextSped.Append("N")
                TextSped.Append("|")
                TextSped.Append("N")
                TextSped.Append("|")
                TextSped.Append("N")
                TextSped.Append("|")
                TextSped.Append("N")
                TextSped.Append("|")

                Variaveis.st_Status.Text = "Aguarde... Pesquisando dados Bloco 1010 - Cartões Crédito/Débito."
                Call Application.DoEvents()

                ' Only layout "013" gets three more flags here. The first is "S" when the
                ' card-sales view has any row in the period.
                If VersaoLayout = "013" Then
                    If Busca_Count("DBO.SEL_EXPORTA_SPED_FISCAL_1600", filtro) > 0 Then
                        TextSped.Append("S")
                    Else
                        TextSped.Append("N")
                    End If

                    TextSped.Append("|")
                    TextSped.Append("N")
                    TextSped.Append("|")
                    TextSped.Append("N")
                    TextSped.Append("|")
                End If

                TextSped.AppendLine()

                ' The counter is updated directly because this line bypasses GerarBloco1010.
                Me._TotalLinhasRegistro1010 += 1
            End If

            ' Record 1601 is written only when the branch's configuration enables it and the
            ' layout year is exactly "2023".
            If New BuscaFilialServico(_contexto) _
                .BuscarConfiguracaoEmpresaSped(Variaveis.Codigo_Filial, Variaveis.Codigo_Empresa).Gerar1601 AndAlso ParametroPesquisa.VersaoLayout = "2023" Then
                Call GerarRegistros1601(descricaoEntidade0150)
            End If

            ' Must run last, because it reads TotalRegistros after every other counter has been
            ' incremented.
            Call GerarBlocoEncerramento()

            Return Me.TextSped.ToString

        Catch ex As Exception
            ' Any failure reaches the caller as a plain Exception carrying only the original
            ' message.
            Throw New Exception(ex.Message)
        Finally
            ' Runs on both the success and the failure paths, closing whichever recordsets were
            ' left open.
            Call Me.FecharConexoes()
        End Try
    End Function

    ''' <summary>
    ''' Emits one 1601 line per entity that has notes in the period, restricted in memory to the
    ''' selected company and branch.
    ''' </summary>
    Private Sub GerarRegistros1601(descricaoEntidade0150 As String)
        Dim vendas = New FaturamentoServicoBusca(IoC.Kernel.Get(Of BancoContexto)()).ObterNotaFiscalPeriodoBaixadas(ParametroPesquisa.DataInicio,
            ParametroPesquisa.DataFinal).Where(Function(x) x.CodigoEmpresa = ParametroPesquisa.CodigoEmpresa AndAlso
                                                           x.CodigoFilial = ParametroPesquisa.CodigoFilial).ToList()

        ' Groups the notes by entity code, so each group yields a single aggregated line.
        Dim agrupados As IEnumerable(Of IGrouping(Of Integer, Mivorio.Empresarial.Entities.Faturamento.NotaFiscal.NotaFiscal)) = vendas.GroupBy(Function(x) _
                                                                                               x.Entidade.Codigo)

        ' With no notes in the period, no 1601 line is written and the counter stays at zero.
        If (agrupados Is Nothing OrElse agrupados.Count = 0) Then Return

        For Each group In agrupados.ToList()
            TextSped.Append("|")
            TextSped.Append("1601")
            TextSped.Append("|")
            ' Uses the first note's entity document number, with dots, slashes and hyphens
            ' removed, followed by an empty field.
            TextSped.Append((group(0).Entidade.NumeroCPFCNPJ).Replace(".", "").Replace("/", "").Replace("-", ""))
            TextSped.Append("|")
            TextSped.Append("|")
            ' The total value is appended with default formatting, while the ISS and other values
            ' below use "N2" (two decimals with group separators under the current culture).
            TextSped.Append(group.Sum(Function(x) x.Valor))
            TextSped.Append("|")
            TextSped.Append(group.Sum(Function(x) x.ValorIss).ToString("N2"))
            TextSped.Append("|")
            TextSped.Append(group.Sum(Function(x) x.ValorOutras).ToString("N2"))
            TextSped.Append("|")
            TextSped.AppendLine()
            TotalLinhasRegistro1601 += 1
        Next
    End Sub

    ''' <summary>
    ''' Writes the opening 1001 line with the indicator "0" and counts it.
    ''' </summary>
    Private Sub GerarBloco1001()

        Me.TextSped.Append("|")
        Me.TextSped.Append("1001")
        Me.TextSped.Append("|")
        Me.TextSped.Append("0")
        Me.TextSped.Append("|")
        Me.TextSped.AppendLine()

        Me.TotalLinhasRegistro1001 += 1
    End Sub

    ''' <summary>
    ''' Writes the 1010 line of yes/no indicators. Its field count grows with the layout code, and
    ''' each flag is "S" only where a query or configuration below says so.
    ''' </summary>
    Private Sub GerarBloco1010(ByVal VersaoLayout As String)
        Me.TextSped.Append("|")
        Me.TextSped.Append("1010")
        Me.TextSped.Append("|")

        Variaveis.st_Status.Text = "Aguarde... Pesquisando dados Bloco 1010 - Exportação."
        Call Application.DoEvents()

        ' The first flag is "S" if either 1100 source view (billing notes or other notes) has any
        ' row in the period.
        If (Busca_Count("SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_1100", Me.filtro) > 0 Or
            Busca_Count("SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_1100", Me.filtro) > 0) Then
            Me.TextSped.Append("S")
        Else
            Me.TextSped.Append("N")
        End If

        Me.TextSped.Append("|")
        Me.TextSped.Append("N")
        Me.TextSped.Append("|")
        Me.TextSped.Append("N")
        Me.TextSped.Append("|")
        Me.TextSped.Append("N")
        Me.TextSped.Append("|")
        Me.TextSped.Append("N")
        Me.TextSped.Append("|")
        Me.TextSped.Append("N")
        Me.TextSped.Append("|")

        Variaveis.st_Status.Text = "Aguarde... Pesquisando dados Bloco 1010 - Cartões Crédito/Débito."
        Call Application.DoEvents()

        ' The card flag is "S" if the card-sales view has rows or the branch configuration enables
        ' 1601. The configuration is not tied to the 2023 check used in GerarBloco1.
        If (Busca_Count("DBO.SEL_EXPORTA_SPED_FISCAL_1600", Me.filtro) > 0 OrElse New BuscaFilialServico(_contexto).BuscarConfiguracaoEmpresaSped(
            Variaveis.Codigo_Filial, Variaveis.Codigo_Empresa).Gerar1601) Then
            Me.TextSped.Append("S")
        Else
            Me.TextSped.Append("N")
        End If

        Me.TextSped.Append("|")
        Me.TextSped.Append("N")
        Me.TextSped.Append("|")
        Me.TextSped.Append("N")
        Me.TextSped.Append("|")
        ' Layout "013" adds three "N" flags.
        If VersaoLayout = "013" Then
            Me.TextSped.Append("N")
            Me.TextSped.Append("|")
            Me.TextSped.Append("N")
            Me.TextSped.Append("|")
            Me.TextSped.Append("N")
            Me.TextSped.Append("|")
        End If
        ' Codes "014" onward add four "N" flags. For example, "016" converts to 16, so it gets
        ' these four but not the "013" three.
        If Convert.ToInt32(VersaoLayout) >= 14 Then
            Me.TextSped.Append("N")
            Me.TextSped.Append("|")
            Me.TextSped.Append("N")
            Me.TextSped.Append("|")
            Me.TextSped.Append("N")
            Me.TextSped.Append("|")
            Me.TextSped.Append("N")
            Me.TextSped.Append("|")
        End If

        Me._TotalLinhasRegistro1010 += 1

        Me.TextSped.AppendLine()
    End Sub

    ''' <summary>
    ''' Billing notes are written before other notes, so all 1100 lines from the first view come
    ''' first.
    ''' </summary>
    Private Sub GerarBloco1100(ByVal VersaoLayout As String)
        Call GerarBloco1100NotasFaturamento(VersaoLayout)
        Call GerarBloco1100OutrasNotas(VersaoLayout)
    End Sub

    Private Sub GerarBloco1100NotasFaturamento(ByVal VersaoLayout As String)
        'Vendas
        If Me.TbExportar1100NFFaturamento.State = 1 Then
            Call Me.TbExportar1100NFFaturamento.Close()
        End If

        ' Reopens the recordset with the shared filter. The State check above closes a recordset
        ' left open (ADO state 1) before it is reused.
        Dim comandoSQL = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_1100 WHERE (" & Me.filtro & ")"
        Abrir_RecordSet(Me.TbExportar1100NFFaturamento, comandoSQL)

        ' RecordCount is reliable here because the recordset uses a client-side cursor.
        If Me.TbExportar1100NFFaturamento.RecordCount > 0 Then

            Me.ProgressBar.Visible = True

            While Not Me.TbExportar1100NFFaturamento.EOF
                Me.TextSped.Append("|")
                Me.TextSped.Append("1100")
                Me.TextSped.Append("|")
                Me.TextSped.Append(Me.TbExportar1100NFFaturamento.Fields("NR_TIPO_DOCUMENTO").Value)
                Me.TextSped.Append("|")
                Me.TextSped.Append(Me.TbExportar1100NFFaturamento.Fields("NR_DECLARACAO").Value)
                Me.TextSped.Append("|")
                ' DT_DECLARACAO is converted with CDate without a null check, unlike the optional
                ' fields that follow, which become empty when they are DBNull.
                Me.TextSped.Append(Format(CDate(Me.TbExportar1100NFFaturamento.Fields("DT_DECLARACAO").Value), "ddMMyyyy"))
                Me.TextSped.Append("|")
                Me.TextSped.Append(Me.TbExportar1100NFFaturamento.Fields("NR_TIPO_EXPORTACAO").Value)
                Me.TextSped.Append("|")
                If Not IsDBNull(Me.TbExportar1100NFFaturamento.Fields("NR_REGISTRO_EXPORTACAO").Value) Then
                    Me.TextSped.Append(Me.TbExportar1100NFFaturamento.Fields("NR_REGISTRO_EXPORTACAO").Value)
                Else
                    Me.TextSped.Append("")
                End If
                Me.TextSped.Append("|")
                If Not IsDBNull(Me.TbExportar1100NFFaturamento.Fields("DT_REGISTRO_EXPORTACAO").Value) Then
                    Me.TextSped.Append(Format(CDate(Me.TbExportar1100NFFaturamento.Fields("DT_REGISTRO_EXPORTACAO").Value),
                                              "ddMMyyyy"))
                Else
                    Me.TextSped.Append("")
                End If
                Me.TextSped.Append("|")
                If Not IsDBNull(Me.TbExportar1100NFFaturamento.Fields("NR_CONHECIMENTO_EMBARQUE").Value) Then
                    Me.TextSped.Append(Me.TbExportar1100NFFaturamento.Fields("NR_CONHECIMENTO_EMBARQUE").Value)
                Else
                    Me.TextSped.Append("")
                End If
                Me.TextSped.Append("|")
                If Not IsDBNull(Me.TbExportar1100NFFaturamento.Fields("DT_CONHECIMENTO_EMBARQUE").Value) Then
                    Me.TextSped.Append(Format(CDate(Me.TbExportar1100NFFaturamento.Fields("DT_CONHECIMENTO_EMBARQUE").Value),
                        "ddMMyyyy"))
                Else
                    Me.TextSped.Append("")
                End If
                Me.TextSped.Append("|")
                ' Only layout "013" appends the endorsement date, bill-of-lading type and
                ' destination country as three more fields.
                If VersaoLayout = "013" Then
                    Me.TextSped.Append(Format(CDate(Me.TbExportar1100NFFaturamento.Fields("DT_AVERBACAO_DECLARACAO_EXPORTACAO").
                                            Value), "ddMMyyyy"))
                    Me.TextSped.Append("|")
                    Me.TextSped.Append(Me.TbExportar1100NFFaturamento.Fields("DS_TIPO_CONHECIMENTO_EMBARQUE").Value)
                    Me.TextSped.Append("|")
                    Me.TextSped.Append(Me.TbExportar1100NFFaturamento.Fields("CD_PAIS_DESTINO").Value)
                    Me.TextSped.Append("|")
                End If
                Me.TextSped.AppendLine()
                Me._TotalLinhasRegistro1100 += 1
                Me.TbExportar1100NFFaturamento.MoveNext()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Same 1100 layout as the billing-note version, read from the view for other entities' notes
    ''' and counted in the same 1100 counter.
    ''' </summary>
    Private Sub GerarBloco1100OutrasNotas(ByVal VersaoLayout As String)
        'Notas Outras Entidades
        If Me.TbExportar1100NFOutras.State = 1 Then
            Call Me.TbExportar1100NFOutras.Close()
        End If

        ' Applies the same filter, so both 1100 sources cover the same branch, company and date
        ' range.
        Dim comandoSQL = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_1100 WHERE (" & Me.filtro & ")"
        Abrir_RecordSet(Me.TbExportar1100NFOutras, comandoSQL)
        If Me.TbExportar1100NFOutras.RecordCount > 0 Then

            Me.ProgressBar.Visible = True

            While Not Me.TbExportar1100NFOutras.EOF
                Me.TextSped.Append("|")
                Me.TextSped.Append("1100")
                Me.TextSped.Append("|")
                Me.TextSped.Append(Me.TbExportar1100NFOutras.Fields("NR_TIPO_DOCUMENTO").Value)
                Me.TextSped.Append("|")
                Me.TextSped.Append(Me.TbExportar1100NFOutras.Fields("NR_DECLARACAO").Value)
                Me.TextSped.Append("|")
                Me.TextSped.Append(Format(CDate(Me.TbExportar1100NFOutras.Fields("DT_DECLARACAO").Value), "ddMMyyyy"))
                Me.TextSped.Append("|")
                Me.TextSped.Append(Me.TbExportar1100NFOutras.Fields("NR_TIPO_EXPORTACAO").Value)
                Me.TextSped.Append("|")
                If Not IsDBNull(Me.TbExportar1100NFOutras.Fields("NR_REGISTRO_EXPORTACAO").Value) Then
                    Me.TextSped.Append(Me.TbExportar1100NFOutras.Fields("NR_REGISTRO_EXPORTACAO").Value)
                Else
                    Me.TextSped.Append("")
                End If
                Me.TextSped.Append("|")
                If Not IsDBNull(Me.TbExportar1100NFOutras.Fields("DT_REGISTRO_EXPORTACAO").Value) Then
                    Me.TextSped.Append(Format(CDate(Me.TbExportar1100NFOutras.Fields("DT_REGISTRO_EXPORTACAO").Value),
                        "ddMMyyyy"))
                Else
                    Me.TextSped.Append("")
                End If
                Me.TextSped.Append("|")
                If Not IsDBNull(Me.TbExportar1100NFOutras.Fields("NR_CONHECIMENTO_EMBARQUE").Value) Then
                    Me.TextSped.Append(Me.TbExportar1100NFOutras.Fields("NR_CONHECIMENTO_EMBARQUE").Value)
                Else
                    Me.TextSped.Append("")
                End If
                Me.TextSped.Append("|")
                If Not IsDBNull(Me.TbExportar1100NFOutras.Fields("DT_CONHECIMENTO_EMBARQUE").Value) Then
                    Me.TextSped.Append(Format(CDate(Me.TbExportar1100NFOutras.Fields("DT_CONHECIMENTO_EMBARQUE").Value),
                        "ddMMyyyy"))
                Else
                    Me.TextSped.Append("")
                End If
                Me.TextSped.Append("|")
                If VersaoLayout = "013" Then
                    Me.TextSped.Append(Format(CDate(Me.TbExportar1100NFOutras.Fields("DT_AVERBACAO_DECLARACAO_EXPORTACAO").Value),
                        "ddMMyyyy"))
                    Me.TextSped.Append("|")
                    Me.TextSped.Append(Me.TbExportar1100NFOutras.Fields("DS_TIPO_CONHECIMENTO_EMBARQUE").Value)
                    Me.TextSped.Append("|")
                    Me.TextSped.Append(Me.TbExportar1100NFOutras.Fields("CD_PAIS_DESTINO").Value)
                    Me.TextSped.Append("|")
                End If
                Me.TextSped.AppendLine()
                Me._TotalLinhasRegistro1100 += 1
                Me.TbExportar1100NFOutras.MoveNext()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Billing notes come first, then other notes, mirroring the order used for 1100.
    ''' </summary>
    Private Sub GerarBloco1105()
        Call GerarBloco1105NotasFaturamento()
        Call GerarBloco1105OutrasNotas()

    End Sub

    Private Sub GerarBloco1105NotasFaturamento()
        ' The 1105 rows are read only when the matching 1100 view has rows, so 1105 lines never
        ' appear without 1100 data from the same source.
        If Busca_Count("SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_1100", Me.filtro) > 0 Then
            'Vendas
            If Me.TbExportar1105NFFaturamento.State = 1 Then
                Call Me.TbExportar1105NFFaturamento.Close()
            End If

            Dim comandoSQL = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_NOTAS_FATURAMENTO_1105 WHERE (" & Me.filtro &
                             ")"
            Abrir_RecordSet(Me.TbExportar1105NFFaturamento, comandoSQL)

            If Me.TbExportar1105NFFaturamento.RecordCount > 0 Then
                Me.ProgressBar.Visible = True

                While Not Me.TbExportar1105NFFaturamento.EOF
                    Me.TextSped.Append("|")
                    Me.TextSped.Append("1105")
                    Me.TextSped.Append("|")
                    ' The model code goes through Double and is formatted "00", so a model of 1 is
                    ' written as "01".
                    Me.TextSped.Append(Format(CType(Me.TbExportar1105NFFaturamento.Fields("CD_MODELO").Value, Double),
                                              "00"))
                    Me.TextSped.Append("|")
                    Me.TextSped.Append(Me.TbExportar1105NFFaturamento.Fields("NR_SERIE_DANFE").Value)
                    Me.TextSped.Append("|")
                    Me.TextSped.Append(Me.TbExportar1105NFFaturamento.Fields("NR_DOCUMENTO").Value)
                    Me.TextSped.Append("|")
                    If Not IsDBNull(Me.TbExportar1105NFFaturamento.Fields("NR_CHAVE_NFE").Value) Then
                        Me.TextSped.Append(Me.TbExportar1105NFFaturamento.Fields("NR_CHAVE_NFE").Value)
                    Else
                        Me.TextSped.Append("")
                    End If
                    Me.TextSped.Append("|")
                    Me.TextSped.Append(Format(CDate(Me.TbExportar1105NFFaturamento.Fields("DT_EMISSAO").Value), "ddMMyyyy"))
                    Me.TextSped.Append("|")
                    ' The product column depends on the company setting read in the constructor.
                    Select Case CodigoProdutoNFe
                        Case 1
                            Me.TextSped.Append(Me.TbExportar1105NFFaturamento.Fields("CD_IDENTIFICACAO").Value)
                        Case Else
                            Me.TextSped.Append(Me.TbExportar1105NFFaturamento.Fields("CD_MATERIAL").Value)
                    End Select
                    Me.TextSped.Append("|")
                    Me.TextSped.AppendLine()
                    Me._TotalLinhasRegistro1105 += 1
                    Me.TbExportar1105NFFaturamento.MoveNext()
                End While
            End If
        End If
    End Sub

    Private Sub GerarBloco1105OutrasNotas()
        ' Same gating as the billing-note version, using the other-notes 1100 view.
        If Busca_Count("SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_1100", Me.filtro) > 0 Then
            If Me.TbExportar1105NFOutras.State = 1 Then
                Call Me.TbExportar1105NFOutras.Close()
            End If

            Dim comandoSQL = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_OUTRAS_NOTAS_1105 WHERE (" & Me.filtro & ")"
            Abrir_RecordSet(Me.TbExportar1105NFOutras, comandoSQL)

            If Me.TbExportar1105NFOutras.RecordCount > 0 Then
                Me.ProgressBar.Visible = True

                While Not Me.TbExportar1105NFOutras.EOF
                    Me.TextSped.Append("|")
                    Me.TextSped.Append("1105")
                    Me.TextSped.Append("|")
                    Me.TextSped.Append(Format(CType(Me.TbExportar1105NFOutras.Fields("CD_MODELO").Value, Double), "00"))
                    Me.TextSped.Append("|")
                    Me.TextSped.Append(Me.TbExportar1105NFOutras.Fields("NR_SERIE_DANFE").Value)
                    Me.TextSped.Append("|")
                    Me.TextSped.Append(Me.TbExportar1105NFOutras.Fields("NR_DOCUMENTO").Value)
                    Me.TextSped.Append("|")
                    If Not IsDBNull(Me.TbExportar1105NFOutras.Fields("NR_CHAVE_NFE").Value) Then
                        Me.TextSped.Append(Me.TbExportar1105NFOutras.Fields("NR_CHAVE_NFE").Value)
                    Else
                        Me.TextSped.Append("")
                    End If
                    Me.TextSped.Append("|")
                    Me.TextSped.Append(Format(CDate(Me.TbExportar1105NFOutras.Fields("DT_EMISSAO").Value), "ddMMyyyy"))
                    Me.TextSped.Append("|")
                    Select Case CodigoProdutoNFe
                        Case 1
                            Me.TextSped.Append(Me.TbExportar1105NFOutras.Fields("CD_IDENTIFICACAO").Value)
                        Case Else
                            Me.TextSped.Append(Me.TbExportar1105NFOutras.Fields("CD_MATERIAL").Value)
                    End Select
                    Me.TextSped.Append("|")
                    Me.TextSped.AppendLine()
                    Me._TotalLinhasRegistro1105 += 1
                    Me.TbExportar1105NFOutras.MoveNext()
                End While
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes one 1600 line per entity, with credit and debit card totals summed in SQL over the
    ''' filtered period.
    ''' </summary>
    Private Sub GerarBloco1600()
        'Vendas
        If Me.TbExportar1600.State = 1 Then
            Call Me.TbExportar1600.Close()
        End If

        ' The GROUP BY on CD_ENTIDADE makes the database return one row per entity. For example,
        ' two rows for one entity with 100 and 50 credit become a single row with 150.
        Dim comandoSQL = "SELECT CD_ENTIDADE, SUM(VL_CARTAO_CREDITO) AS VL_CARTAO_CREDITO, " &
                         "SUM(VL_CARTAO_DEBITO) AS VL_CARTAO_DEBITO FROM DBO.SEL_EXPORTA_SPED_FISCAL_1600 WHERE (" &
                         Me.filtro & ") GROUP BY CD_ENTIDADE"
        Abrir_RecordSet(Me.TbExportar1600, comandoSQL)

        If Me.TbExportar1600.RecordCount > 0 Then

            Me.ProgressBar.Visible = True

            While Not Me.TbExportar1600.EOF
                Me.TextSped.Append("|")
                Me.TextSped.Append("1600")
                Me.TextSped.Append("|")
                ' The summed values are appended as returned, with no numeric formatting.
                Me.TextSped.Append(Me.TbExportar1600.Fields("CD_ENTIDADE").Value)
                Me.TextSped.Append("|")
                Me.TextSped.Append(Me.TbExportar1600.Fields("VL_CARTAO_CREDITO").Value)
                Me.TextSped.Append("|")
                Me.TextSped.Append(Me.TbExportar1600.Fields("VL_CARTAO_DEBITO").Value)
                Me.TextSped.Append("|")
                Me.TextSped.AppendLine()
                Me._TotalLinhasRegistro1600 += 1
                Me.TbExportar1600.MoveNext()
            End While
        End If
    End Sub

    ''' <summary>
    ''' Writes the closing 1990 line, whose only field is the total line count for the whole block
    ''' including this line.
    ''' </summary>
    Private Sub GerarBlocoEncerramento()
        Me.TextSped.Append("|")
        Me.TextSped.Append("1990")
        Me.TextSped.Append("|")
        ' Reads the computed property, so the value reflects every counter at the moment this
        ' runs.
        Me.TextSped.Append(Me.TotalRegistros)
        Me.TextSped.Append("|")
        Me.TextSped.AppendLine()
    End Sub

    ''' <summary>
    ''' Binds all five recordsets to the global connection before any generator opens them.
    ''' </summary>
    Private Sub AdicionarConexaoRecordSets()
        With Me.TbExportar1100NFFaturamento
            .ActiveConnection = Variaveis.CnBanco
            ' A client-side cursor is what lets the generators test RecordCount before looping.
            .CursorLocation = CursorLocationEnum.adUseClient
        End With

        With Me.TbExportar1100NFOutras
            .ActiveConnection = Variaveis.CnBanco
            .CursorLocation = CursorLocationEnum.adUseClient
        End With

        With Me.TbExportar1105NFFaturamento
            .ActiveConnection = Variaveis.CnBanco
            .CursorLocation = CursorLocationEnum.adUseClient
        End With

        With Me.TbExportar1105NFOutras
            .ActiveConnection = Variaveis.CnBanco
            .CursorLocation = CursorLocationEnum.adUseClient
        End With

        With Me.TbExportar1600
            .ActiveConnection = Variaveis.CnBanco
            .CursorLocation = CursorLocationEnum.adUseClient
        End With

    End Sub

    ''' <summary>
    ''' Closes only the recordsets that are open (state 1), so recordsets that were never opened in
    ''' this run are left alone.
    ''' </summary>
    Private Sub FecharConexoes()
        If Me.TbExportar1100NFFaturamento.State = 1 Then
            Call Me.TbExportar1100NFFaturamento.Close()
        End If

        If Me.TbExportar1100NFOutras.State = 1 Then
            Call Me.TbExportar1100NFOutras.Close()
        End If

        If Me.TbExportar1105NFFaturamento.State = 1 Then
            Call Me.TbExportar1105NFFaturamento.Close()
        End If

        If Me.TbExportar1105NFOutras.State = 1 Then
            Call Me.TbExportar1105NFOutras.Close()
        End If

        If Me.TbExportar1600.State = 1 Then
            Call Me.TbExportar1600.Close()
        End If
    End Sub

#End Region

End Class
