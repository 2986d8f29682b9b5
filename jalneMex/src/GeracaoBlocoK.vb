' Builds the text of SPED Fiscal block K (production and stock control) as pipe-delimited lines,
' one record per line. GerarBlocoK is the entry point. It first binds every ADO recordset to the
' shared connection. It then writes K001, followed either by only K200 and K280 or by the full
' sequence K100 through K300, as the company's SPED configuration selects, and closes with K990.
' Most records come from database views filtered by filial, company and period. Each parent writer
' (K210, K230, K250, K260, K270) writes its child lines (K215, K235, K255, K265, K275) right after
' each parent line, while the K280, K290 and K300 text comes from a BlocoK object created in the
' entry point. Every writer appends to the shared TextSped builder and raises its own counter, and
' K990 reports the sum of those counters.
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Negocios
Imports Mivorio.Empresarial.Negocios.Cadastros
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Repositorio.ConfiguracoesEmpresa.Sped
Imports Mivorio.Empresarial.Repositorio.RepositorioEntities.Cadastros
Imports Mivorio.Empresarial.SpedFiscal.Geracao
Imports Mivorio.Empresarial.SpedFiscal.Geracao.Leiautes
Imports System.Text
Imports Ninject
Imports Mivorio.Empresarial.Repositorio.ConfiguracoesEmpresa.Nfe
Public Class GeracaoBlocoK

#Region "Variaveis"
  Private ProgressBar As ToolStripProgressBar
  ''' <summary>
  ''' Accumulates every line of the block and is never cleared, so a second GerarBlocoK call on the
  ''' same instance appends after the first output and keeps raising the counters.
  ''' </summary>
  Private TextSped As New StringBuilder
  Private ParametroPesquisa As ParametroPesquisa
  Private StatusBar As ToolStripStatusLabel
  ''' <summary>
  ''' Set in the constructor from the company row. A value of 1 makes every record print
  ''' CD_IDENTIFICACAO as the item code (the identification columns in K220); any other value prints
  ''' CD_MATERIAL.
  ''' </summary>
  Private CodigoProdutoNFe As Integer = 0
  ''' <summary>
  ''' Passed to the constructor: GerarBlocoK writes nothing unless it is True, and K001 derives its
  ''' indicator from it.
  ''' </summary>
  Private _GerarBlocoK As Boolean
  Private _GerarSomenteBlocoK200K280 As Boolean

  ''' <summary>
  ''' Assigned only inside GerarBlocoK. GerarBlocoK280, GerarBlocoK290 and GerarBlocoK300 read it,
  ''' so they can only run after that assignment.
  ''' </summary>
  Private BlocoK As BlocoK


  ''' <summary>
  ''' One reusable recordset per record type. Parents and children use different recordsets, so
  ''' reopening a child recordset for each parent row leaves the parent's cursor position intact.
  ''' </summary>
  Private TbExportarK200 As New ADODB.Recordset
  Private TbExportarK210 As New ADODB.Recordset
  Private TbExportarK215 As New ADODB.Recordset
  Private TbExportarK220 As New ADODB.Recordset
  Private TbExportarK230 As New ADODB.Recordset
  Private TbExportarK235 As New ADODB.Recordset
  Private TbExportarK250 As New ADODB.Recordset
  Private TbExportarK255 As New ADODB.Recordset
  Private TbExportarK260 As New ADODB.Recordset
  Private TbExportarK265 As New ADODB.Recordset
  Private TbExportarK270 As New ADODB.Recordset
  Private TbExportarK275 As New ADODB.Recordset

  ''' <summary>
  ''' Per-record line counters. Most are incremented as each line is written; the K280, K290-K292
  ''' and K300-K302 counters are copied from BlocoK. TotalRegistros sums all of them.
  ''' </summary>
  Private _TotalLinhasRegistroK001 As Integer = 0
  Private _TotalLinhasRegistroK100 As Integer = 0
  Private _TotalLinhasRegistroK200 As Integer = 0
  Private _TotalLinhasRegistroK210 As Integer = 0
  Private _TotalLinhasRegistroK215 As Integer = 0
  Private _TotalLinhasRegistroK220 As Integer = 0
  Private _TotalLinhasRegistroK230 As Integer = 0
  Private _TotalLinhasRegistroK235 As Integer = 0
  Private _TotalLinhasRegistroK250 As Integer = 0
  Private _TotalLinhasRegistroK255 As Integer = 0
  Private _TotalLinhasRegistroK260 As Integer = 0
  Private _TotalLinhasRegistroK265 As Integer = 0
  Private _TotalLinhasRegistroK270 As Integer = 0
  Private _TotalLinhasRegistroK275 As Integer = 0
  Private _TotalLinhasRegistroK280 As Integer = 0
  Private _TotalLinhasRegistroK290 As Integer = 0
  Private _TotalLinhasRegistroK291 As Integer = 0
  Private _TotalLinhasRegistroK292 As Integer = 0
  Private _TotalLinhasRegistroK300 As Integer = 0
  Private _TotalLinhasRegistroK301 As Integer = 0
  Private _TotalLinhasRegistroK302 As Integer = 0
  ''' <summary>
  ''' Starts at 1 so that the K990 closing line counts itself in the total it reports.
  ''' </summary>
  Private _TotalLinhasRegistroK990 As Integer = 1
  Private _TotalRegistros As Integer = 0

  Private _buscaFilialServico As BuscaFilialServico

  Public Property TotalLinhasRegistroK001 As Integer
    Get
      Return _TotalLinhasRegistroK001
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK001 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK100 As Integer
    Get
      Return _TotalLinhasRegistroK100
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK100 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK200 As Integer
    Get
      Return _TotalLinhasRegistroK200
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK200 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK210 As Integer
    Get
      Return _TotalLinhasRegistroK210
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK210 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK215 As Integer
    Get
      Return _TotalLinhasRegistroK215
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK215 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK220 As Integer
    Get
      Return _TotalLinhasRegistroK220
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK220 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK230 As Integer
    Get
      Return _TotalLinhasRegistroK230
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK230 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK235 As Integer
    Get
      Return _TotalLinhasRegistroK235
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK235 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK250 As Integer
    Get
      Return _TotalLinhasRegistroK250
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK250 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK255 As Integer
    Get
      Return _TotalLinhasRegistroK255
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK255 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK260 As Integer
    Get
      Return _TotalLinhasRegistroK260
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK260 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK265 As Integer
    Get
      Return _TotalLinhasRegistroK265
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK265 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK270 As Integer
    Get
      Return _TotalLinhasRegistroK270
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK270 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK275 As Integer
    Get
      Return _TotalLinhasRegistroK275
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK275 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK280 As Integer
    Get
      Return _TotalLinhasRegistroK280
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK280 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK290 As Integer
    Get
      Return _TotalLinhasRegistroK290
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK290 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK291 As Integer
    Get
      Return _TotalLinhasRegistroK291
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK291 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK292 As Integer
    Get
      Return _TotalLinhasRegistroK292
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK292 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK300 As Integer
    Get
      Return _TotalLinhasRegistroK300
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK300 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK301 As Integer
    Get
      Return _TotalLinhasRegistroK301
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK301 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK302 As Integer
    Get
      Return _TotalLinhasRegistroK302
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK302 = value
    End Set
  End Property

  Public Property TotalLinhasRegistroK990 As Integer
    Get
      Return _TotalLinhasRegistroK990
    End Get
    Private Set(value As Integer)
      _TotalLinhasRegistroK990 = value
    End Set
  End Property

  ''' <summary>
  ''' Computed on every read from the counters, ignoring _TotalRegistros. Example: K001 1 + K100 1 +
  ''' three K200 lines + K990 1 gives 6, the value BlocoEncerramento prints. Before any generation
  ''' it returns 1, the K990 seed alone.
  ''' </summary>
  Public Property TotalRegistros As Integer
    Get
      Return TotalLinhasRegistroK001 + TotalLinhasRegistroK100 + TotalLinhasRegistroK200 + TotalLinhasRegistroK210 + TotalLinhasRegistroK215 + TotalLinhasRegistroK220 + TotalLinhasRegistroK230 + TotalLinhasRegistroK235 + TotalLinhasRegistroK250 + TotalLinhasRegistroK255 + TotalLinhasRegistroK260 + TotalLinhasRegistroK265 + TotalLinhasRegistroK270 + TotalLinhasRegistroK275 + TotalLinhasRegistroK280 + TotalLinhasRegistroK290 + TotalLinhasRegistroK291 + TotalLinhasRegistroK292 + TotalLinhasRegistroK300 + TotalLinhasRegistroK301 + TotalLinhasRegistroK302 + TotalLinhasRegistroK990
    End Get
    Private Set(value As Integer)
      _TotalRegistros = value
    End Set
  End Property
#End Region

#Region "Construtor"

  ''' <summary>
  ''' The product-code mode is read for the global Codigo_Empresa, while the record queries filter
  ''' on parametros.CodigoEmpresa. The filial service receives a BancoContexto resolved from the
  ''' Ninject kernel.
  ''' </summary>
  Public Sub New(ByVal parametros As ParametroPesquisa, ByVal progressBar As ToolStripProgressBar, ByVal statusBar As ToolStripStatusLabel, ByVal gerarBlocoK As Boolean)
    Me.ParametroPesquisa = parametros
    Me.ProgressBar = progressBar
    Me.StatusBar = statusBar
    Me._GerarBlocoK = gerarBlocoK
    CodigoProdutoNFe = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(String.Format("SELECT NR_CODIGO_PRODUTO_NFE FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = {0}", Codigo_Empresa))
    _buscaFilialServico = New BuscaFilialServico(IoC.Kernel.Get(Of BancoContexto))
  End Sub

#End Region

  ''' <summary>
  ''' Returns the whole block as text, or an empty string when _GerarBlocoK is False or X_PDV is
  ''' True. AdicionarConexaoRecordSets runs before the Try, so every recordset has a connection and
  ''' a client cursor before any query runs. The Finally closes whatever is still open even when a
  ''' writer throws. Any failure reaches the caller as a plain Exception carrying only the original
  ''' message.
  ''' </summary>
  Public Function GerarBlocoK() As String

    AdicionarConexaoRecordSets()

    Try

      If Me._GerarBlocoK AndAlso X_PDV = False Then
        BlocoK = New BlocoK(Me.ParametroPesquisa.CodigoFilial, Me.ParametroPesquisa.CodigoEmpresa, Me.ParametroPesquisa.DataInicio, Me.ParametroPesquisa.DataFinal, Me.ParametroPesquisa.DataInventario)
        ' The setting is nullable. When it is Nothing, the "= True" comparison below yields
        ' Nothing, which If treats as False, so the full sequence runs.
        Dim gerarSomenteBlocoK200_k280 As Boolean? = (New ConfiguracaoEmpresaSped(RepositorioBaseEmpresarial.ObterInstancia)).ObterConfiguracaoEmpresaSped(Me.ParametroPesquisa.CodigoEmpresa).GerarSomenteRegistroK200K280
        GerarBlocoK001()
        ' Reduced mode writes only K200 and K280 between K001 and K990. The full path calls the
        ' writers in ascending record order, and the child records are written from inside their
        ' parent writers rather than from here.
        If gerarSomenteBlocoK200_k280 = True Then
          GerarBlocoK200()
          GerarBlocoK280()
        Else
          GerarBlocoK100()
          GerarBlocoK200()
          GerarBlocoK210()
          GerarBlocoK220()
          GerarBlocoK230()
          GerarBlocoK250()
          GerarBlocoK260()
          GerarBlocok270()
          GerarBlocoK280()
          GerarBlocoK290()
          GerarBlocoK300()
        End If
        ' Must come last, because it prints TotalRegistros, which includes only lines already
        ' counted.
        BlocoEncerramento()
      End If
      Return TextSped.ToString

    Catch ex As Exception
      Throw New Exception(ex.Message)
    Finally
      FecharConexoes()
    End Try

  End Function

  ''' <summary>
  ''' Writes a single |K990|n| line, where n is TotalRegistros as it stands after every earlier
  ''' writer has updated its counter.
  ''' </summary>
  Private Sub BlocoEncerramento()
    'BLOCO 990
    With TextSped
      .Append("|")
      .Append("K990")
      .Append("|")
      .Append(TotalRegistros)
      .Append("|")
      .AppendLine()
    End With
  End Sub

  ''' <summary>
  ''' Writes |K001|0| when _GerarBlocoK is True and |K001|1| otherwise. Inside GerarBlocoK it is
  ''' reached only in the True case.
  ''' </summary>
  Private Sub GerarBlocoK001()
    With TextSped
      .Append("|")
      .Append("K001")
      .Append("|")
      If (_GerarBlocoK) Then .Append("0") Else .Append("1")
      .Append("|")
      .AppendLine()
      TotalLinhasRegistroK001 += 1
    End With
  End Sub

  ''' <summary>
  ''' Removing the slashes from the short date turns a dd/MM/yyyy display into ddMMyyyy, so this
  ''' field's layout follows the current culture's short date pattern.
  ''' </summary>
  Private Sub GerarBlocoK100()

    With TextSped
      .Append("|")
      .Append("K100")
      .Append("|")
      .Append(Replace(Me.ParametroPesquisa.DataInicio.ToShortDateString, "/", ""))
      .Append("|")
      .Append(Replace(Me.ParametroPesquisa.DataFinal.ToShortDateString, "/", ""))
      .Append("|")
      .AppendLine()
      TotalLinhasRegistroK100 += 1
    End With

  End Sub

  ''' <summary>
  ''' Writes one stock line per item from the K200 view, dated at the period's final date rather
  ''' than at any date stored in the row.
  ''' </summary>
  Private Sub GerarBlocoK200()

    ' State 1 is ADO's open state, and ADO refuses to open a recordset that is already open, so
    ' each writer closes its recordset before reopening it.
    If TbExportarK200.State = 1 Then
      TbExportarK200.Close()
    End If

    ' The configuration is looked up with the global Codigo_Filial and Codigo_Empresa, while the
    ' query below filters on the search parameters.
    Dim configuracoes = _buscaFilialServico.BuscarConfiguracaoEmpresaSped(Codigo_Filial, Codigo_Empresa)
    Dim subgrupoNaoMostrarInventario As String = configuracoes.SubgrupoNaoMostrarInventario
    ' The setting is a semicolon-separated list: "12;15" becomes ["12","15"], and rows whose
    ' CD_SUBGRUPO equals either entry are skipped. Nothing gives an empty list, so no subgroup is
    ' excluded. Entries are compared exactly, so "12; 15" would not exclude subgroup 15.
    Dim listaSubgrupoNaoMostrarInventario As List(Of String) = If(IsNothing(subgrupoNaoMostrarInventario), New List(Of String), subgrupoNaoMostrarInventario.Split(CChar(";")).ToList())

    ' Besides filial and company, the view is filtered by the global Codigo_Usuario and has no
    ' date condition.
    Dim Str_Sql_K200 As String = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_K200 " &
                                " WHERE (CD_FILIAL = " & Me.ParametroPesquisa.CodigoFilial & ")" &
                                " AND (CD_EMPRESA = " & Me.ParametroPesquisa.CodigoEmpresa & ")" &
                                " AND (CD_USUARIO = " & Codigo_Usuario & " )" &
                                " ORDER BY CD_MATERIAL"

    Abrir_RecordSet(TbExportarK200, Str_Sql_K200)

    ' RecordCount gives the real row count here because the recordsets use client-side cursors.
    ' With zero rows, nothing is written and the recordset is just closed.
    If (TbExportarK200.RecordCount > 0) Then
      Do While Not TbExportarK200.EOF

        Dim tipoItens() As String = {"07", "08", "09"}

        ' Rows with item type 07, 08 or 09, or with an excluded subgroup, still advance the cursor
        ' but produce no line and no count.
        If Not (tipoItens.Contains(TbExportarK200.Fields("CD_TIPO_ITEM").Value.ToString())) AndAlso
            Not listaSubgrupoNaoMostrarInventario.Contains(TbExportarK200.Fields("CD_SUBGRUPO").Value.ToString()) Then

          With TextSped
            .Append("|")
            .Append("K200")
            .Append("|")
            .Append(Replace(Me.ParametroPesquisa.DataFinal.ToShortDateString, "/", ""))
            .Append("|")
            Select Case (CodigoProdutoNFe)
              Case 1
                .Append(TbExportarK200.Fields("CD_IDENTIFICACAO").Value)
              Case Else
                .Append(TbExportarK200.Fields("CD_MATERIAL").Value)
            End Select
            .Append("|")
            ' Format follows the current culture. Where the group separator is a dot and the
            ' decimal mark a comma, 1234.5 becomes "1.234,500", and dropping the dots gives
            ' "1234,500": three decimals and no grouping.
            .Append(Replace(Format(CDbl(TbExportarK200.Fields("NR_ESTOQUE_DISPONIVEL").Value), "#,###0.000"), ".", ""))
            .Append("|")
            ' A non-numeric ownership indicator, including DBNull, is written as 0.
            If IsNumeric(TbExportarK200.Fields("NR_INDICADOR_PROPRIEDADE").Value) Then
              .Append(TbExportarK200.Fields("NR_INDICADOR_PROPRIEDADE").Value)
            Else
              .Append("0")
            End If
            .Append("|")

            ' The participant field is filled only when the indicator is numeric and non-zero and
            ' CD_PARTICIPANTE is not null. In every other case, including a non-numeric indicator,
            ' the field stays empty.
            If IsNumeric(TbExportarK200.Fields("NR_INDICADOR_PROPRIEDADE").Value) Then
              If TbExportarK200.Fields("NR_INDICADOR_PROPRIEDADE").Value = 0 Then
                .Append("")
              Else
                If Not IsDBNull(TbExportarK200.Fields("CD_PARTICIPANTE").Value) Then
                  .Append(TbExportarK200.Fields("CD_PARTICIPANTE").Value)
                Else
                  .Append("")
                End If

              End If
            End If
            .Append("|")

            .AppendLine()
            TotalLinhasRegistroK200 += 1
          End With
        End If
        TbExportarK200.MoveNext()
      Loop
    End If
    TbExportarK200.Close()

  End Sub

  ''' <summary>
  ''' Writes one line per fractioning entry launched within the period, each followed at once by its
  ''' K215 lines.
  ''' </summary>
  Private Sub GerarBlocoK210()

    If TbExportarK210.State = 1 Then
      TbExportarK210.Close()
    End If

    Dim Str_Sql_K210 As String = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_K210 " &
                                 "WHERE (CD_FILIAL = " & Me.ParametroPesquisa.CodigoFilial & ")" &
                                 " AND (CD_EMPRESA = " & Me.ParametroPesquisa.CodigoEmpresa & ")" &
                                 " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataInicio, "yyyy-MM-dd") & "', 102) " &
                                 " AND CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataFinal, "yyyy-MM-dd") & "', 102)) " &
                                 " ORDER BY  DT_LANCAMENTO, CD_ITEM, CD_MATERIAL"

    Abrir_RecordSet(TbExportarK210, Str_Sql_K210)

    If (TbExportarK210.RecordCount > 0) Then
      Do While Not TbExportarK210.EOF
        With TextSped
          .Append("|")
          .Append("K210")
          .Append("|")
          ' The date field is turned into text by the culture-dependent string conversion, and its
          ' slashes are removed. The same date fills both the start and end fields.
          .Append(Replace(TbExportarK210.Fields("DT_LANCAMENTO").Value, "/", ""))
          .Append("|")
          .Append(Replace(TbExportarK210.Fields("DT_LANCAMENTO").Value, "/", ""))
          .Append("|")
          .Append(TbExportarK210.Fields("CD_FRACIONAMENTO").Value)
          .Append("|")
          Select Case (CodigoProdutoNFe)
            Case 1
              .Append(TbExportarK210.Fields("CD_IDENTIFICACAO").Value)
            Case Else
              .Append(TbExportarK210.Fields("CD_MATERIAL").Value)
          End Select
          .Append("|")
          ' The quantity is appended raw, without the three-decimal formatting used in K200, so
          ' its form follows the value's default string conversion.
          .Append(TbExportarK210.Fields("NR_QUANTIDADE").Value)
          .Append("|")
          .AppendLine()
          TotalLinhasRegistroK210 += 1
          ' The parent's CD_ITEM is passed on and matched against CD_ITEM_SAIDA in the K215 query.
          GerarBlocoK215(CInt(TbExportarK210.Fields("CD_FRACIONAMENTO").Value), CInt(TbExportarK210.Fields("CD_ITEM").Value))
        End With
        TbExportarK210.MoveNext()
      Loop
    End If
    TbExportarK210.Close()

  End Sub

  ''' <summary>
  ''' Lists the components of one K210 entry, identified by fractioning code and output item.
  ''' </summary>
  Private Sub GerarBlocoK215(ByVal codigoFracionamento As Integer, ByVal codigoItem As Integer)

    If TbExportarK215.State = 1 Then
      TbExportarK215.Close()
    End If

    Dim Str_Sql_K215 As String = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_K215 " &
                                 " WHERE (CD_FILIAL = " & Me.ParametroPesquisa.CodigoFilial & ")" &
                                 " AND (CD_EMPRESA = " & Me.ParametroPesquisa.CodigoEmpresa & ")" &
                                 " AND (CD_FRACIONAMENTO = " & codigoFracionamento & ")" &
                                 " AND ( CD_ITEM_SAIDA = " & codigoItem & ")" &
                                 " ORDER BY CD_MATERIAL"
    Abrir_RecordSet(TbExportarK215, Str_Sql_K215)

    If (TbExportarK215.RecordCount > 0) Then
      Do While Not TbExportarK215.EOF
        With TextSped
          .Append("|")
          .Append("K215")
          .Append("|")
          Select Case (CodigoProdutoNFe)
            Case 1
              .Append(TbExportarK215.Fields("CD_IDENTIFICACAO").Value)
            Case Else
              .Append(TbExportarK215.Fields("CD_MATERIAL").Value)
          End Select
          .Append("|")
          .Append(TbExportarK215.Fields("NR_QUANTIDADE").Value)
          .Append("|")
          .AppendLine()
          TotalLinhasRegistroK215 += 1
        End With
        TbExportarK215.MoveNext()
      Loop
    End If
    TbExportarK215.Close()

  End Sub

  ''' <summary>
  ''' Writes one line per movement in the K220 view whose DT_MOV falls in the period, ordered by
  ''' origin item and then date.
  ''' </summary>
  Private Sub GerarBlocoK220()

    If TbExportarK220.State = 1 Then
      TbExportarK220.Close()
    End If

    Dim Str_Sql_K220 As String = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_K220 " &
                                 " WHERE (CD_FILIAL = " & Me.ParametroPesquisa.CodigoFilial & ")" &
                                 " AND (CD_EMPRESA = " & Me.ParametroPesquisa.CodigoEmpresa & ")" &
                                 " AND (DT_MOV BETWEEN CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataInicio, "yyyy-MM-dd") & "', 102) " &
                                 " AND CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataFinal, "yyyy-MM-dd") & "', 102)) " &
                                 " ORDER BY COD_ITEM_ORI, DT_MOV"

    Abrir_RecordSet(TbExportarK220, Str_Sql_K220)

    If (TbExportarK220.RecordCount > 0) Then
      Do While Not TbExportarK220.EOF
        With TextSped
          .Append("|")
          .Append("K220")
          .Append("|")
          .Append(Replace(TbExportarK220.Fields("DT_MOV").Value, "/", ""))
          .Append("|")
          ' With identification codes enabled, the origin and destination columns come from the
          ' identification fields of the exit and entry items instead of the item codes.
          If CodigoProdutoNFe = 1 Then
            .Append(TbExportarK220.Fields("COD_IDENTIFICACAO_SAIDA").Value)
            .Append("|")
            .Append(TbExportarK220.Fields("COD_IDENTIFICACAO_ENTRADA").Value)
          Else
            .Append(TbExportarK220.Fields("COD_ITEM_ORI").Value)
            .Append("|")
            .Append(TbExportarK220.Fields("COD_ITEM_DEST").Value)
          End If
          .Append("|")
          .Append(Replace(Format(CDbl(TbExportarK220.Fields("QTD_ENTRADA").Value), "#,###0.000"), ".", ""))
          .Append("|")
          .Append(Replace(Format(CDbl(TbExportarK220.Fields("QTD").Value), "#,###0.000"), ".", ""))
          .Append("|")
          .AppendLine()
          TotalLinhasRegistroK220 += 1
        End With
        TbExportarK220.MoveNext()
      Loop
    End If
    TbExportarK220.Close()

  End Sub

  ''' <summary>
  ''' Selects orders whose DT_FIM_OP falls in the period. Each order line is followed by its K235
  ''' component lines.
  ''' </summary>
  Private Sub GerarBlocoK230()

    If TbExportarK230.State = 1 Then
      TbExportarK230.Close()
    End If

    Dim Str_Sql_K230 As String = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_K230 " &
                                " WHERE (CD_FILIAL = " & Me.ParametroPesquisa.CodigoFilial & ")" &
                                " AND (CD_EMPRESA = " & Me.ParametroPesquisa.CodigoEmpresa & ")" &
                                " AND (DT_FIM_OP BETWEEN CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataInicio, "yyyy-MM-dd") & "', 102) " &
                                " AND CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataFinal, "yyyy-MM-dd") & "', 102)) " &
                                " ORDER BY CD_MATERIAL, DT_INI_OP"

    Abrir_RecordSet(TbExportarK230, Str_Sql_K230)

    If (TbExportarK230.RecordCount > 0) Then
      Do While Not TbExportarK230.EOF
        With TextSped
          .Append("|")
          .Append("K230")
          .Append("|")
          ' The start date prefers the previous order's start and falls back to DT_INI_OP. If both
          ' are null, the field is left empty; the end date below is likewise empty when null.
          If Not IsDBNull(TbExportarK230.Fields("DT_INI_OP_ORDEM_ANT").Value) Then
            .Append(Format(CDate(TbExportarK230.Fields("DT_INI_OP_ORDEM_ANT").Value), "ddMMyyyy"))
          ElseIf Not IsDBNull(TbExportarK230.Fields("DT_INI_OP").Value) Then
            .Append(Format(CDate(TbExportarK230.Fields("DT_INI_OP").Value), "ddMMyyyy"))
          End If
          .Append("|")
          If Not IsDBNull(TbExportarK230.Fields("DT_FIM_OP").Value) Then .Append(Format(CDate(TbExportarK230.Fields("DT_FIM_OP").Value), "ddMMyyyy"))
          .Append("|")
          ' The printed document code prefers CD_ORDEM_ANTERIOR, but the K235 lookup below always
          ' uses COD_DOC_OP.
          If Not IsDBNull(TbExportarK230.Fields("CD_ORDEM_ANTERIOR").Value) Then
            .Append(TbExportarK230.Fields("CD_ORDEM_ANTERIOR").Value)
          Else
            .Append(TbExportarK230.Fields("COD_DOC_OP").Value)
          End If
          .Append("|")
          Select Case (CodigoProdutoNFe)
            Case 1
              .Append(TbExportarK230.Fields("CD_IDENTIFICACAO").Value)
            Case Else
              .Append(TbExportarK230.Fields("CD_MATERIAL").Value)
          End Select
          .Append("|")
          .Append(Replace(Format(CDbl(TbExportarK230.Fields("QTD_ENC").Value), "#,###0.000"), ".", ""))
          .Append("|")
          .AppendLine()
          TotalLinhasRegistroK230 += 1
          ' CD_MATERIAL is passed as the produced item, which the K235 query matches against
          ' CD_ITEM_PRODUZIDO.
          GerarBlocoK235(CStr(TbExportarK230.Fields("COD_DOC_OP").Value), CInt(TbExportarK230.Fields("CD_MATERIAL").Value))
        End With
        TbExportarK230.MoveNext()
      Loop
    End If
    TbExportarK230.Close()

  End Sub

  ''' <summary>
  ''' Writes the components used by one production document and produced item, with the query built
  ''' by ObterSqlExportaSpedFiscalk235.
  ''' </summary>
  Private Sub GerarBlocoK235(ByVal CodigoDocOp As String, ByVal CodigoMaterial As Integer)

    If TbExportarK235.State = 1 Then
      TbExportarK235.Close()
    End If
    Abrir_RecordSet(TbExportarK235, ObterSqlExportaSpedFiscalk235(CodigoDocOp, CodigoMaterial))

    If (TbExportarK235.RecordCount > 0) Then
      Do While Not TbExportarK235.EOF
        With TextSped
          .Append("|")
          .Append("K235")
          .Append("|")
          ' The date prefers DT_FINALIZACAO and falls back to DT_EMISSAO when the finalization
          ' date is null.
          If Not IsDBNull(TbExportarK235.Fields("DT_FINALIZACAO").Value) Then
            .Append(Format(CDate(TbExportarK235.Fields("DT_FINALIZACAO").Value), "ddMMyyyy"))
          Else
            .Append(Format(CDate(TbExportarK235.Fields("DT_EMISSAO").Value), "ddMMyyyy"))
          End If
          .Append("|")
          Select Case (CodigoProdutoNFe)
            Case 1
              .Append(TbExportarK235.Fields("CD_IDENTIFICACAO").Value)
            Case Else
              .Append(TbExportarK235.Fields("CD_MATERIAL").Value)
          End Select
          .Append("|")
          ' Six decimals here, unlike the three used by K200 or K230; dots are removed in the same
          ' way.
          .Append(Replace(Format(CDbl(TbExportarK235.Fields("NR_QUANTIDADE_APONTADA").Value), "#,###0.000000"), ".", ""))
          .Append("|")
          If Not IsDBNull(TbExportarK235.Fields("CD_ITEM_SUBSTITUTO").Value) Then
            .Append(TbExportarK235.Fields("CD_ITEM_SUBSTITUTO").Value)
          Else
            .Append("")
          End If

          .Append("|")
          .AppendLine()
          TotalLinhasRegistroK235 += 1
        End With
        TbExportarK235.MoveNext()
      Loop
    End If
    TbExportarK235.Close()

  End Sub
  ''' <summary>
  ''' Uses SUM with GROUP BY on every other column, so several postings of the same component that
  ''' share dates, units, substitute and identification collapse into one K235 line with the summed
  ''' quantity. codigoDocOp is placed into the text as given.
  ''' </summary>
  Private Function ObterSqlExportaSpedFiscalk235(codigoDocOp As String, codigoMaterial As Integer) As String
    Dim sql As New StringBuilder
    sql.AppendLine("SELECT CD_EMPRESA,")
    sql.AppendLine("       CD_FILIAL,")
    sql.AppendLine("       CD_STATUS,")
    sql.AppendLine("       CD_ITEM_PRODUZIDO,")
    sql.AppendLine("       COD_DOC_OP,")
    sql.AppendLine("       CD_MATERIAL,")
    sql.AppendLine("       SUM(NR_QUANTIDADE_APONTADA) AS NR_QUANTIDADE_APONTADA,")
    sql.AppendLine("       DT_FINALIZACAO,")
    sql.AppendLine("       DT_EMISSAO,")
    sql.AppendLine("       DS_UNIDADE,")
    sql.AppendLine("       DS_UNIDADE_ABREVIATURA,")
    sql.AppendLine("       CD_ITEM_SUBSTITUTO,")
    sql.AppendLine("       CD_IDENTIFICACAO")
    sql.AppendLine("FROM DBO.SEL_EXPORTA_SPED_FISCAL_K235")
    sql.AppendLine(String.Format("WHERE (CD_FILIAL = {0})", Me.ParametroPesquisa.CodigoFilial))
    sql.AppendLine(String.Format(" AND (CD_EMPRESA = {0})", Me.ParametroPesquisa.CodigoEmpresa))
    sql.AppendLine(String.Format(" AND (COD_DOC_OP = {0})", codigoDocOp))
    sql.AppendLine(String.Format(" AND (CD_ITEM_PRODUZIDO = {0})", codigoMaterial))
    sql.AppendLine("GROUP BY CD_EMPRESA,")
    sql.AppendLine("         CD_FILIAL,")
    sql.AppendLine("         CD_STATUS,")
    sql.AppendLine("         CD_ITEM_PRODUZIDO,")
    sql.AppendLine("         COD_DOC_OP,")
    sql.AppendLine("         CD_MATERIAL,")
    sql.AppendLine("         DT_FINALIZACAO,")
    sql.AppendLine("         DT_EMISSAO,")
    sql.AppendLine("         DS_UNIDADE,")
    sql.AppendLine("         DS_UNIDADE_ABREVIATURA,")
    sql.AppendLine("         CD_ITEM_SUBSTITUTO,")
    sql.AppendLine("         CD_IDENTIFICACAO")
    sql.AppendLine("ORDER BY CD_MATERIAL")
    Return sql.ToString
  End Function

  ''' <summary>
  ''' Only item types 03 and 04 with DT_EMISSAO in the period are selected. Each line is followed by
  ''' K255 lines for the same emission date and produced item.
  ''' </summary>
  Private Sub GerarBlocoK250()

    If TbExportarK250.State = 1 Then
      TbExportarK250.Close()
    End If

    Dim Str_Sql_K250 As String = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_K250" &
                                 " WHERE (CD_FILIAL = " & Me.ParametroPesquisa.CodigoFilial & ")" &
                                 " AND (CD_EMPRESA = " & Me.ParametroPesquisa.CodigoEmpresa & ")" &
                                 " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataInicio, "yyyy-MM-dd") & "', 102) " &
                                 " AND CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataFinal, "yyyy-MM-dd") & "', 102))" &
                                 " AND (CD_TIPO_ITEM = '03' OR CD_TIPO_ITEM = '04')" &
                                 " ORDER BY DT_EMISSAO, CD_MATERIAL"

    Abrir_RecordSet(TbExportarK250, Str_Sql_K250)

    If (TbExportarK250.RecordCount > 0) Then
      Do While Not TbExportarK250.EOF
        With TextSped
          .Append("|")
          .Append("K250")
          .Append("|")
          .Append(Format(CDate(TbExportarK250.Fields("DT_EMISSAO").Value), "ddMMyyyy"))
          .Append("|")
          Select Case (CodigoProdutoNFe)
            Case 1
              .Append(TbExportarK250.Fields("CD_IDENTIFICACAO").Value)
            Case Else
              .Append(TbExportarK250.Fields("CD_MATERIAL").Value)
          End Select
          .Append("|")
          .Append(Replace(Format(CDbl(TbExportarK250.Fields("NR_QUANTIDADE_PRODUZIDA").Value), "#,###0.000"), ".", ""))
          .Append("|")
          .AppendLine()
          TotalLinhasRegistroK250 += 1
          ' The row's emission date and material become the K255 key, so children must share the
          ' exact emission date of the parent line.
          GerarBlocoK255(CDate(TbExportarK250.Fields("DT_EMISSAO").Value), CInt(TbExportarK250.Fields("CD_MATERIAL").Value))
        End With
        TbExportarK250.MoveNext()
      Loop
    End If
    TbExportarK250.Close()

  End Sub
  Private Sub GerarBlocoK255(ByVal dataEmissao As Date, ByVal CodigoMaterial As Integer)

    If TbExportarK255.State = 1 Then
      TbExportarK255.Close()
    End If

    ' The key combines the parent's emission date with its material, matched as CD_ITEM_PRODUZIDO.
    Dim Str_Sql_K255 As String = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_K255 " &
                                  "WHERE (CD_FILIAL = " & Me.ParametroPesquisa.CodigoFilial & ")" &
                                  " AND (CD_EMPRESA = " & Me.ParametroPesquisa.CodigoEmpresa & ")" &
                                  " AND (DT_EMISSAO = CONVERT(DATETIME, '" & Format(dataEmissao, "yyyy-MM-dd") & "', 102)" &
                                  " AND CD_ITEM_PRODUZIDO = " & CodigoMaterial & ")" &
                                  " ORDER BY CD_MATERIAL"

    Abrir_RecordSet(TbExportarK255, Str_Sql_K255)

    If (TbExportarK255.RecordCount > 0) Then
      Do While Not TbExportarK255.EOF
        With TextSped
          .Append("|")
          .Append("K255")
          .Append("|")
          .Append(Format(CDate(TbExportarK255.Fields("DT_EMISSAO").Value), "ddMMyyyy"))
          .Append("|")
          Select Case (CodigoProdutoNFe)
            Case 1
              .Append(TbExportarK255.Fields("CD_IDENTIFICACAO").Value)
            Case Else
              .Append(TbExportarK255.Fields("CD_MATERIAL").Value)
          End Select
          .Append("|")
          .Append(Replace(Format(CDbl(TbExportarK255.Fields("NR_QUANTIDADE_APONTADA").Value), "#,###0.000"), ".", ""))
          .Append("|")
          If Not IsDBNull(TbExportarK255.Fields("CD_ITEM_SUBSTITUTO").Value) Then
            .Append(TbExportarK255.Fields("CD_ITEM_SUBSTITUTO").Value)
          Else
            .Append("")
          End If
          .Append("|")
          .AppendLine()
          TotalLinhasRegistroK255 += 1
        End With
        TbExportarK255.MoveNext()
      Loop
    End If
    TbExportarK255.Close()

  End Sub

  ''' <summary>
  ''' Reads the reprocessing view for finalizations within the period. CD_ENTRADA is the first
  ''' field, and each line is followed by its K265 lines.
  ''' </summary>
  Private Sub GerarBlocoK260()

    If TbExportarK260.State = 1 Then
      TbExportarK260.Close()
    End If

    Dim Str_Sql_K260 As String = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_REPROCESSAMENTO_K260" &
                                  " WHERE (CD_FILIAL = " & Me.ParametroPesquisa.CodigoFilial & ")" &
                                  " AND (CD_EMPRESA = " & Me.ParametroPesquisa.CodigoEmpresa & ")" &
                                  " AND (DT_FINALIZACAO BETWEEN CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataInicio, "yyyy-MM-dd") & "', 102) " &
                                  " AND CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataFinal, "yyyy-MM-dd") & "', 102))" &
                                  " ORDER BY  DT_FINALIZACAO, CD_ITEM, CD_MATERIAL"

    Abrir_RecordSet(TbExportarK260, Str_Sql_K260)

    If (TbExportarK260.RecordCount > 0) Then
      Do While Not TbExportarK260.EOF
        With TextSped
          .Append("|")
          .Append("K260")
          .Append("|")
          .Append(TbExportarK260.Fields("CD_ENTRADA").Value)
          .Append("|")
          Select Case (CodigoProdutoNFe)
            Case 1
              .Append(TbExportarK260.Fields("CD_IDENTIFICACAO").Value)
            Case Else
              .Append(TbExportarK260.Fields("CD_MATERIAL").Value)
          End Select
          .Append("|")
          ' These two extra pipes leave two empty fields between the item code and the
          ' finalization date.
          .Append("|")
          .Append("|")
          .Append(Replace(TbExportarK260.Fields("DT_FINALIZACAO").Value, "/", ""))
          .Append("|")
          ' The quantity is appended raw, without the formatting applied to K250.
          .Append(TbExportarK260.Fields("NR_QUANTIDADE_PRODUZIDA").Value)
          .Append("|")
          .AppendLine()
          TotalLinhasRegistroK260 += 1
          ' The parent's CD_ENTRADA and CD_ITEM select the children, with CD_ITEM matched against
          ' CD_ITEM_PRODUZIDO.
          GerarBlocok265(CInt(TbExportarK260.Fields("CD_ENTRADA").Value), CInt(TbExportarK260.Fields("CD_ITEM").Value))
        End With
        TbExportarK260.MoveNext()
      Loop
    End If
    TbExportarK260.Close()

  End Sub
  ''' <summary>
  ''' Writes the components of one K260 reprocessing entry.
  ''' </summary>
  Private Sub GerarBlocok265(ByVal codigoEntrada As Integer, ByVal codigoItem As Integer)

    If TbExportarK265.State = 1 Then
      TbExportarK265.Close()
    End If

    Dim Str_Sql_K265 As String = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_REPROCESSAMENTO_K265" &
                                  " WHERE (CD_FILIAL = " & Me.ParametroPesquisa.CodigoFilial & ")" &
                                  " AND (CD_EMPRESA = " & Me.ParametroPesquisa.CodigoEmpresa & ")" &
                                  " AND (CD_ENTRADA = " & codigoEntrada & ")" &
                                  " AND ( CD_ITEM_PRODUZIDO = " & codigoItem & ")" &
                                  " ORDER BY CD_MATERIAL"

    Abrir_RecordSet(TbExportarK265, Str_Sql_K265)

    If (TbExportarK265.RecordCount > 0) Then
      Do While Not TbExportarK265.EOF
        With TextSped
          .Append("|")
          .Append("K265")
          .Append("|")
          Select Case (CodigoProdutoNFe)
            Case 1
              .Append(TbExportarK265.Fields("CD_IDENTIFICACAO").Value)
            Case Else
              .Append(TbExportarK265.Fields("CD_MATERIAL").Value)
          End Select
          .Append("|")
          ' Five decimals, with dots removed as in K200.
          .Append(Replace(Format(CDbl(TbExportarK265.Fields("NR_QUANTIDADE_APONTADA").Value), "#,###0.00000"), ".", ""))
          .Append("|")

          .Append("|") ' -- QUANTIDADE_BAIXADA -- "
          .AppendLine()
          TotalLinhasRegistroK265 += 1
        End With
        TbExportarK265.MoveNext()
      Loop
    End If
    TbExportarK265.Close()

  End Sub
  ''' <summary>
  ''' Writes one line per correction launched within the period, ordered by material and date, each
  ''' followed by its K275 lines.
  ''' </summary>
  Private Sub GerarBlocok270()

    If TbExportarK270.State = 1 Then
      TbExportarK270.Close()
    End If

    Dim Str_Sql_K270 As String = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_K270" &
                                 " WHERE (CD_FILIAL = " & Me.ParametroPesquisa.CodigoFilial & ")" &
                                 " AND (CD_EMPRESA = " & Me.ParametroPesquisa.CodigoEmpresa & ")" &
                                 " AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataInicio, "yyyy-MM-dd") & "', 102) " &
                                 " AND CONVERT(DATETIME, '" & Format(Me.ParametroPesquisa.DataFinal, "yyyy-MM-dd") & "', 102))" &
                                 " ORDER BY CD_MATERIAL, DT_LANCAMENTO"

    Abrir_RecordSet(TbExportarK270, Str_Sql_K270)

    If (TbExportarK270.RecordCount > 0) Then
      Do While Not TbExportarK270.EOF
        With TextSped
          .Append("|")
          .Append("K270")
          .Append("|")
          .Append(Format(CDate(TbExportarK270.Fields("DT_INICIAL").Value), "ddMMyyyy"))
          .Append("|")
          .Append(Format(CDate(TbExportarK270.Fields("DT_FINAL").Value), "ddMMyyyy"))
          .Append("|")
          ' The order code prefers the production order and falls back to the service order.
          If Not IsDBNull(TbExportarK270.Fields("CD_ORDEM_PRODUCAO").Value) Then
            .Append(TbExportarK270.Fields("CD_ORDEM_PRODUCAO").Value)
          Else
            .Append(TbExportarK270.Fields("CD_ORDEM_SERVICO").Value)
          End If

          .Append("|")
          Select Case (CodigoProdutoNFe)
            Case 1
              .Append(TbExportarK270.Fields("CD_IDENTIFICACAO").Value)
            Case Else
              .Append(TbExportarK270.Fields("CD_MATERIAL").Value)
          End Select

          .Append("|")
          ' Positive and negative corrections each get three decimals and have their dots removed.
          .Append(Replace(Format(CDbl(TbExportarK270.Fields("NR_QUANTIDADE_CORRECAO_POSITIVA").Value), "#,###0.000"), ".", ""))
          .Append("|")
          .Append(Replace(Format(CDbl(TbExportarK270.Fields("NR_QUANTIDADE_CORRECAO_NEGATIVA").Value), "#,###0.000"), ".", ""))
          .Append("|")
          .Append(TbExportarK270.Fields("NR_ORIGEM").Value)
          .Append("|")
          .AppendLine()
          TotalLinhasRegistroK270 += 1
          ' CD_CORRECAO is the only key that links a K275 line to this correction.
          GerarBlocoK275(CInt(TbExportarK270.Fields("CD_CORRECAO").Value))
        End With
        TbExportarK270.MoveNext()
      Loop
    End If
    TbExportarK270.Close()

  End Sub

  ''' <summary>
  ''' Writes the item lines of one K270 correction.
  ''' </summary>
  Private Sub GerarBlocoK275(ByVal codigoCorrecao As Integer)

    If TbExportarK275.State = 1 Then
      TbExportarK275.Close()
    End If

    Dim Str_Sql_K275 As String = "SELECT * FROM DBO.SEL_EXPORTA_SPED_FISCAL_K275 " &
                                  " WHERE (CD_FILIAL = " & Me.ParametroPesquisa.CodigoFilial & ")" &
                                  " AND (CD_EMPRESA = " & Me.ParametroPesquisa.CodigoEmpresa & ")" &
                                  " AND (CD_CORRECAO = " & codigoCorrecao & ")" &
                                  " ORDER BY CD_ITEM"

    Abrir_RecordSet(TbExportarK275, Str_Sql_K275)

    If (TbExportarK275.RecordCount > 0) Then
      Do While Not TbExportarK275.EOF
        With TextSped
          .Append("|")
          .Append("K275")
          .Append("|")
          Select Case (CodigoProdutoNFe)
            Case 1
              .Append(TbExportarK275.Fields("CD_IDENTIFICACAO").Value)
            Case Else
              .Append(TbExportarK275.Fields("CD_MATERIAL").Value)
          End Select
          .Append("|")
          ' Unlike K270, these quantities are appended raw, without formatting.
          .Append(TbExportarK275.Fields("NR_QUANTIDADE_CORRECAO_POSITIVA").Value)
          .Append("|")
          .Append(TbExportarK275.Fields("NR_QUANTIDADE_CORRECAO_NEGATIVA").Value)
          .Append("|")
          ' The substitute material field stays empty when the column is null.
          If Not (IsDBNull(TbExportarK275.Fields("CD_MATERIAL_SUBSTITUTO").Value)) Then
            .Append(TbExportarK275.Fields("CD_MATERIAL_SUBSTITUTO").Value)
          End If
          .Append("|")
          .AppendLine()
          TotalLinhasRegistroK275 += 1
        End With
        TbExportarK275.MoveNext()
      Loop
    End If
    TbExportarK275.Close()
  End Sub

  ''' <summary>
  ''' Runs only when the filial's X_BLOCO_K280 flag is set, looked up with the global company and
  ''' filial codes. The counter is assigned from BlocoK rather than incremented, so it stays 0 when
  ''' the flag is off.
  ''' </summary>
  Private Sub GerarBlocoK280()
    Dim gerarRegistroK280 As Boolean = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)(String.Format("SELECT X_BLOCO_K280 FROM TBL_EMPRESAS_FILIAIS_CONFIGURACOES_SPED WHERE CD_EMPRESA = {0} AND CD_FILIAL = {1}", Codigo_Empresa, Codigo_Filial))

    If gerarRegistroK280 Then
      TextSped.Append(BlocoK.ObterBlocoK280(CodigoProdutoNFe = 1))
      Me._TotalLinhasRegistroK280 = BlocoK.QuantidadeRegistrosK280
    End If
  End Sub

  ''' <summary>
  ''' The text and all three counters come from BlocoK, which must have produced the K290 section
  ''' before the counts are read.
  ''' </summary>
  Private Sub GerarBlocoK290()
    TextSped.Append(BlocoK.ObterBlocoProducaoConjuntaOrdemProducao(CodigoProdutoNFe = 1))
    Me._TotalLinhasRegistroK290 = BlocoK.QuantidadeRegistrosK290
    Me._TotalLinhasRegistroK291 = BlocoK.QuantidadeRegistrosK291
    Me._TotalLinhasRegistroK292 = BlocoK.QuantidadeRegistrosK292
  End Sub

  ''' <summary>
  ''' Unlike K280 and K290, this call passes no product-code flag. Its three counters are copied
  ''' from BlocoK after the text is produced.
  ''' </summary>
  Private Sub GerarBlocoK300()
    TextSped.Append(BlocoK.ProducaoConjuntaIndustrializacaoEfetuadaPorTerceiros())
    Me._TotalLinhasRegistroK300 = BlocoK.QuantidadeRegistrosK300
    Me._TotalLinhasRegistroK301 = BlocoK.QuantidadeRegistrosK301
    Me._TotalLinhasRegistroK302 = BlocoK.QuantidadeRegistrosK302
  End Sub

  Private Sub GerarBlocoK990()
    With TextSped
      .Append("|K001|1|")
      .AppendLine()
      .Append("|K990|2|")
      .AppendLine()
      If (_GerarBlocoK) Then .Append("0") Else .Append("1")
      TotalLinhasRegistroK001 += 1
    End With
  End Sub

  ''' <summary>
  ''' Every writer closes its own recordset, so after a normal run nothing is left open. This pass
  ''' matters when an exception stops a writer in the middle of its loop.
  ''' </summary>
  Private Sub FecharConexoes()
    If TbExportarK200.State = 1 Then TbExportarK200.Close()
    If TbExportarK210.State = 1 Then TbExportarK210.Close()
    If TbExportarK215.State = 1 Then TbExportarK215.Close()
    If TbExportarK220.State = 1 Then TbExportarK220.Close()
    If TbExportarK230.State = 1 Then TbExportarK230.Close()
    If TbExportarK235.State = 1 Then TbExportarK235.Close()
    If TbExportarK250.State = 1 Then TbExportarK250.Close()
    If TbExportarK255.State = 1 Then TbExportarK255.Close()
    If TbExportarK260.State = 1 Then TbExportarK260.Close()
    If TbExportarK265.State = 1 Then TbExportarK265.Close()
    If TbExportarK270.State = 1 Then TbExportarK270.Close()
    If TbExportarK275.State = 1 Then TbExportarK275.Close()
  End Sub

  ''' <summary>
  ''' Must run before any Abrir_RecordSet. The client-side cursor makes RecordCount return the real
  ''' row count, which every writer checks before its loop.
  ''' </summary>
  Private Sub AdicionarConexaoRecordSets()
    TbExportarK200.ActiveConnection = CnBanco
    TbExportarK200.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    TbExportarK210.ActiveConnection = CnBanco
    TbExportarK210.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    TbExportarK215.ActiveConnection = CnBanco
    TbExportarK215.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    TbExportarK220.ActiveConnection = CnBanco
    TbExportarK220.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    TbExportarK230.ActiveConnection = CnBanco
    TbExportarK230.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    TbExportarK235.ActiveConnection = CnBanco
    TbExportarK235.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    TbExportarK250.ActiveConnection = CnBanco
    TbExportarK250.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    TbExportarK255.ActiveConnection = CnBanco
    TbExportarK255.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    TbExportarK260.ActiveConnection = CnBanco
    TbExportarK260.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    TbExportarK265.ActiveConnection = CnBanco
    TbExportarK265.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    TbExportarK270.ActiveConnection = CnBanco
    TbExportarK270.CursorLocation = ADODB.CursorLocationEnum.adUseClient

    TbExportarK275.ActiveConnection = CnBanco
    TbExportarK275.CursorLocation = ADODB.CursorLocationEnum.adUseClient
  End Sub

End Class
