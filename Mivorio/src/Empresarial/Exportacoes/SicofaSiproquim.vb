Imports System.Globalization
Imports System.IO
Imports System.Text
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor
Imports Mivorio.Empresarial.Entities.Exportacoes.Sicofa
Imports Mivorio.Empresarial.Entities.Exportacoes.Siproquin

' The SICOFA report (a spreadsheet of the branch's sold items) and the Federal Police's
' SIPROQUIM 2 map (the controlled products bought and sold) of frm_Exportar_Outros.

Namespace Mivorio.Empresarial.Entities.Exportacoes.Sicofa

    ''' <summary>One sold item, one row of the SICOFA spreadsheet (its columns in this order).</summary>
    Public Class LayoutSicofa
        Public Property DataEmissao As Date
        Public Property NumeroNota As Integer
        Public Property CpfCnpjCliente As String
        Public Property NomeCliente As String
        Public Property CodigoProduto As Long
        Public Property DescricaoProduto As String
        Public Property Quantidade As Decimal
        Public Property ValorTotal As Decimal
    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Exportacoes.Sicofa

    Public NotInheritable Class ArquivoSicofaServico

        Private Sub New()
        End Sub

        ''' <summary>The items of the branch's sales invoices issued (CD_STATUS 2) in the period, by date and note.</summary>
        Public Shared Function GerarArquivo(ByVal contexto As BancoContexto, ByVal dataInicial As Date, ByVal dataFinal As Date, ByVal codigoEmpresa As String, ByVal codigoFilial As String) As List(Of LayoutSicofa)
            Return contexto.RepositorioBase.BuscarTodosPorQuery(Of LayoutSicofa)(
                "SELECT N.DT_EMISSAO AS DataEmissao, N.NR_DOCUMENTO AS NumeroNota, E.NR_CPFCNPJ AS CpfCnpjCliente, E.DS_ENTIDADE AS NomeCliente, " &
                "       I.CD_MATERIAL AS CodigoProduto, M.DS_MATERIAL AS DescricaoProduto, I.NR_QUANTIDADE AS Quantidade, I.VL_TOTAL AS ValorTotal " &
                "  FROM DBO.TBL_NOTAS_FATURAMENTO N JOIN DBO.TBL_NOTAS_FATURAMENTO_ITENS I ON I.CD_LANCAMENTO = N.CD_LANCAMENTO " &
                "  JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = I.CD_MATERIAL LEFT JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = N.CD_CLIENTE " &
                " WHERE N.CD_STATUS = 2 AND N.CD_EMPRESA = ? AND N.CD_FILIAL = ? AND N.DT_EMISSAO >= ? AND N.DT_EMISSAO < ? " &
                " ORDER BY N.DT_EMISSAO, N.NR_DOCUMENTO, I.CD_ITEM",
                CInt(codigoEmpresa), CInt(codigoFilial), dataInicial.Date, dataFinal.Date.AddDays(1))
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.Utilitarios

    ''' <summary>Writes lists as Excel workbooks (through the MiniExcel package).</summary>
    Public NotInheritable Class UtilitarioExcel

        Private Sub New()
        End Sub

        ''' <summary>Writes caminho\nome.xlsx: a header row of T's properties, then one row per item.</summary>
        Public Shared Sub GerarXlsx(Of T)(ByVal lista As IEnumerable(Of T), ByVal nome As String, ByVal caminho As String)
            MiniExcelLibs.MiniExcel.SaveAs(Path.Combine(caminho, nome & ".xlsx"), lista, overwriteFile:=True)
        End Sub

    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Exportacoes.Siproquin

    ''' <summary>The branch, the period and the activities the SIPROQUIM map declares.</summary>
    Public Class ParametrosExportacao
        Public Property CodigoEmpresa As Integer
        Public Property CodigoFilial As Integer
        Public Property ComercializacaoInternacional As Boolean
        Public Property ComercializacaoNacional As Boolean
        Public Property Consumo As Boolean
        Public Property Fabricacao As Boolean
        Public Property Producao As Boolean
        Public Property Transformacao As Boolean
        Public Property Transporte As Boolean
        Public Property Armazenamento As Boolean
        Public Property DataInicio As Date
        Public Property DataFinal As Date
    End Class

End Namespace

Namespace Mivorio.Empresarial.Negocios.Exportacoes.Siproquin

    ''' <summary>Builds the text of the SIPROQUIM 2 map.</summary>
    Public Class GeradorLayoutServico

        Private ReadOnly _repositorio As RepositorioBaseEmpresarial
        Private ReadOnly _parametros As ParametrosExportacao

        Public Sub New(ByVal repositorio As RepositorioBaseEmpresarial, ByVal parametros As ParametrosExportacao)
            _repositorio = repositorio
            _parametros = parametros
        End Sub

        ''' <summary>
        ''' EM line: branch's CNPJ; period's month/year; the eight activities as 1/0 (international
        ''' and national trade, consumption, manufacture, production, transformation, transport,
        ''' storage). Then one MV line per controlled product (TBL_MATERIAIS.X_CONTROLADO) bought (E)
        ''' or sold (S): E/S; date; document; CPF/CNPJ; name; product code; product; quantity.
        ''' </summary>
        Public Function ObterTexto() As String
            Dim p = _parametros
            Dim cnpj = _repositorio.BuscarPorQuery(Of String)("SELECT E.NR_CPFCNPJ FROM DBO.TBL_EMPRESAS_FILIAIS F JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = F.CD_ENTIDADE WHERE F.CD_EMPRESA = ? AND F.CD_FILIAL = ?", p.CodigoEmpresa, p.CodigoFilial)
            If cnpj Is Nothing Then Throw New InvalidOperationException(String.Format("Filial {0} da empresa {1} não cadastrada.", p.CodigoFilial, p.CodigoEmpresa))
            Dim bit = Function(marcado As Boolean) If(marcado, "1", "0")
            Dim texto As New StringBuilder
            texto.AppendLine(String.Join(";", "EM", Servico.Acode.SoNumeros(cnpj), p.DataInicio.ToString("MM/yyyy"),
                                         bit(p.ComercializacaoInternacional), bit(p.ComercializacaoNacional), bit(p.Consumo), bit(p.Fabricacao),
                                         bit(p.Producao), bit(p.Transformacao), bit(p.Transporte), bit(p.Armazenamento)))
            Dim periodo = New Object() {p.CodigoEmpresa, p.CodigoFilial, p.DataInicio.Date, p.DataFinal.Date.AddDays(1)}
            For Each m In _repositorio.BuscarTodosPorQuery(Of MovimentoSIGA)(Servico.Siga.SqlMovimentos("X_CONTROLADO"), periodo.Concat(periodo).ToArray())
                texto.AppendLine(String.Join(";", "MV", m.tipoOperacao, m.dataMovimento.ToString("dd/MM/yyyy"), m.numeroDocumento, Servico.Acode.SoNumeros(m.cpfCnpjEntidade), m.nomeEntidade,
                                             m.codigoProduto, m.descricaoProduto, m.quantidade.ToString("0.00##", CultureInfo.InvariantCulture)))
            Next
            Return texto.ToString()
        End Function

    End Class

End Namespace
