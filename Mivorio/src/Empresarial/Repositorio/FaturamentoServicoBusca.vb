' Maps sales-note and purchase-note rows, with their items, customer, city and country, into the
' entity classes declared here. FaturamentoServicoBusca lists a period's settled notes, filling
' each with customer, city and country through follow-up queries, and finds single note items.
' NotaCompraRepositorio lists a purchase note's items. Columns reach the properties through the
' SQL aliases, so a renamed property needs its alias changed too.
Imports Mivorio.Empresaria.DBO.Repositorios
Imports BancoContexto = Mivorio.Empresarial.BD.BancoContexto
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Entidades
Imports Mivorio.Empresarial.Utilitarios.Enums.Faturamento

Namespace Mivorio.Empresarial.Entities

    ''' <summary>An item of a sales note (TBL_NOTAS_FATURAMENTO_ITENS).</summary>
    Public Class NotaFiscalItens
        Public Property CodigoLancamento As Integer
        Public Property CodigoItem As Integer
        Public Property CodigoMaterial As Long
        Public Property CodigoCme As Integer
    End Class

    ''' <summary>An item of a purchase note (TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS).</summary>
    Public Class NotaCompraItem
        Public Property CodigoEntrada As Integer
        Public Property CodigoItem As Integer
        Public Property CodigoMaterial As Long
        ''' <summary>
        ''' Nullable here, unlike NotaFiscalItens.CodigoCme, so a purchase item with no CME maps to
        ''' Nothing.
        ''' </summary>
        Public Property CodigoCme As Integer?
    End Class

    ''' <summary>A country with its central bank code (TBL_ENDERECO_PAIS).</summary>
    Public Class Pais
        Public Property Codigo As Integer
        Public Property CodigoBacen As Integer
        Public Property Descricao As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.Faturamento.NotaFiscal

    Partial Public Class NotaFiscal
        Public Property CodigoEmpresa As Integer
        Public Property CodigoFilial As Integer
        Public Property CodigoCliente As Integer?
        Public Property Status As EStatusLancamento
        Public Property DataEmissao As Date?
        ''' <summary>The goods' value (VL_PRODUTOS).</summary>
        Public Property Valor As Decimal
        ''' <summary>The services' value, in the field of the ISS (VL_SERVICOS).</summary>
        Public Property ValorIss As Decimal
        Public Property ValorOutras As Decimal
        Public Property Entidade As Entidade
        Public Property Cidade As Cidade
        Public Property Pais As Pais
    End Class

End Namespace

Namespace Mivorio.Empresarial.Repositorio.Faturamentos

    ''' <summary>The sales notes and their items as the SPED Fiscal export reads them.</summary>
    Public Class FaturamentoServicoBusca

        Private ReadOnly _repositorio As RepositorioBaseAdodb

        ''' <summary>
        ''' The repository is taken from the context once and reused for every query.
        ''' </summary>
        Public Sub New(ByVal contexto As BancoContexto)
            _repositorio = contexto.RepositorioBase
        End Sub

        ''' <summary>The settled (Baixado) sales notes issued in the period, each with its customer, city and country.</summary>
        Public Function ObterNotaFiscalPeriodoBaixadas(ByVal dataInicio As Date, ByVal dataFinal As Date) As List(Of Faturamento.NotaFiscal.NotaFiscal)
            ' The period is half-open: dataInicio.Date inclusive up to the day after dataFinal
            ' exclusive. So 1 to 31 keeps everything issued on the 31st at any hour. Null amounts
            ' come back as 0, and the status is compared as its integer value.
            Dim notas = _repositorio.BuscarTodosPorQuery(Of Faturamento.NotaFiscal.NotaFiscal)(
                "SELECT CD_LANCAMENTO AS Codigo, CD_EMPRESA AS CodigoEmpresa, CD_FILIAL AS CodigoFilial, CD_CLIENTE AS CodigoCliente, CD_STATUS AS Status, DT_EMISSAO AS DataEmissao, " &
                "COALESCE(VL_PRODUTOS, 0) AS Valor, COALESCE(VL_SERVICOS, 0) AS ValorIss, COALESCE(VL_OUTRAS, 0) AS ValorOutras, DS_OBS AS Observacao " &
                "FROM DBO.TBL_NOTAS_FATURAMENTO WHERE DT_EMISSAO >= ? AND DT_EMISSAO < ? AND CD_STATUS = ? ORDER BY CD_LANCAMENTO",
                dataInicio.Date, dataFinal.Date.AddDays(1), CInt(EStatusLancamento.Baixado))
            ' Caches customers by code, so several notes of the same customer cost one query.
            Dim entidades As New Dictionary(Of Integer, Entidade)
            For Each nota In notas
                ' A note without a customer uses key 0.
                Dim codigo = nota.CodigoCliente.GetValueOrDefault()
                If Not entidades.ContainsKey(codigo) Then
                    ' A customer that is not found becomes an entity that carries only its code,
                    ' so later steps never see Nothing.
                    entidades(codigo) = If(_repositorio.BuscarPorQueryGerador(Of Entidade)(codigo), New Entidade With {.Codigo = codigo})
                End If
                nota.Entidade = entidades(codigo)
                ' The city is queried per note, not cached. A customer with no city queries code 0
                ' and ends with an empty Cidade when nothing matches.
                nota.Cidade = If(_repositorio.BuscarPorQueryGerador(Of Cidade)(nota.Entidade.CodigoCidade.GetValueOrDefault()), New Cidade())
                ' The country is reached from the customer's city through its state. An empty Pais
                ' stands in when that chain finds no row.
                nota.Pais = If(_repositorio.BuscarPorQuery(Of Pais)("SELECT P.CD_PAIS AS Codigo, P.CD_PAIS_BACEN AS CodigoBacen, P.DS_PAIS AS Descricao FROM DBO.TBL_ENDERECO_CIDADES C " &
                                                                 "INNER JOIN DBO.TBL_ENDERECO_ESTADOS E ON E.CD_ESTADO = C.CD_ESTADO INNER JOIN DBO.TBL_ENDERECO_PAIS P ON P.CD_PAIS = E.CD_PAIS WHERE C.CD_CIDADE = ?",
                                                                 nota.Entidade.CodigoCidade.GetValueOrDefault()), New Pais())
            Next
            Return notas
        End Function

        ''' <summary>The item of the sales note with that material and item number (register C197), Nothing when there is none.</summary>
        Public Function ObterItemNotaSaidaSped197(ByVal codigoLancamento As Integer, ByVal codigoMaterial As Integer, ByVal item As Integer) As NotaFiscalItens
            ' Material arrives as Integer while the item's property is Long. Either a single row
            ' or Nothing is returned.
            Return _repositorio.BuscarPorQuery(Of NotaFiscalItens)("SELECT CD_LANCAMENTO AS CodigoLancamento, CD_ITEM AS CodigoItem, CD_MATERIAL AS CodigoMaterial, CD_CME AS CodigoCme " &
                                                                   "FROM DBO.TBL_NOTAS_FATURAMENTO_ITENS WHERE CD_LANCAMENTO = ? AND CD_MATERIAL = ? AND CD_ITEM = ?", codigoLancamento, codigoMaterial, item)
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.Repositorio.Faturamentos.NotaCompra

    ''' <summary>The purchase notes (TBL_COMPRAS_NOTAFISCAL_ENTRADA) and their items.</summary>
    Public Class NotaCompraRepositorio

        Private ReadOnly _repositorio As RepositorioBaseAdodb

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            _repositorio = repositorio
        End Sub

        Public Function ObterItensNotaFiscalEntrada(ByVal codigoEntrada As Integer) As List(Of NotaCompraItem)
            ' Items come back in item-number order, or as whatever the repository returns for an
            ' entry with no items.
            Return _repositorio.BuscarTodosPorQuery(Of NotaCompraItem)("SELECT CD_ENTRADA AS CodigoEntrada, CD_ITEM AS CodigoItem, CD_MATERIAL AS CodigoMaterial, CD_CME AS CodigoCme " &
                                                                       "FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS WHERE CD_ENTRADA = ? ORDER BY CD_ITEM", codigoEntrada)
        End Function

    End Class

End Namespace
