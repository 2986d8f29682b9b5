' Serves the point of sale with sales, their items, payments and installments, and receipt
' numbering. It also covers the terminals (printers) with their settings and Z reductions. Inserts
' return the new identity from InserirEntidade. Scalar queries and updates go straight to the
' shared repository. ObterTodasReducoesZ builds its filter and parameter list together, so each
' appended condition keeps its "?" in step with the value added.
Imports System.ComponentModel.DataAnnotations.Schema
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Entities.PDV
Imports PdvVenda = Mivorio.Empresarial.Entities.PDV.Pdv

Namespace Mivorio.Empresarial.Repositorio.PDV

    ''' <summary>Sales of the point of sale, their items, payments and installments, and the terminals.</summary>
    Public Class PdvRepositorio
        Inherits RepositorioBasico

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        Public Function ObterPdv(ByVal codigoPdv As Integer) As PdvVenda
            Return ObterEntidade(Of PdvVenda)(codigoPdv)
        End Function

        Public Function ObterPdvItem(ByVal codigoPdv As Integer, ByVal item As Integer) As PdvItens
            ' An item is identified by the sale and its item number. Gives Nothing when missing.
            Return ObterEntidades(Of PdvItens)("CD_PDV = ? AND CD_ITEM = ?", codigoPdv, item).FirstOrDefault()
        End Function

        Public Function ObterImpressora(ByVal codigoImpressora As Integer) As Impressora
            Return ObterEntidade(Of Impressora)(codigoImpressora)
        End Function

        Public Function InserirPdv(ByVal pdv As PdvVenda) As Integer
            ' The sale's [Key] property is not inserted. The returned value is the identity the
            ' table assigned.
            Return InserirEntidade(pdv)
        End Function

        Public Function InserirPdvItem(ByVal item As PdvItens) As Integer
            Return InserirEntidade(item)
        End Function

        Public Function InserirPdvFormasPagamentoMultiplas(ByVal pagamento As PdvFormasPagamentoMultiplas) As Integer
            Return InserirEntidade(pagamento)
        End Function

        ''' <summary>The DAV (pre-sale document) the sale was made from, 0 when none.</summary>
        Public Function ObterCodigoDavVinculada(ByVal codigoPdv As Integer) As Integer
            Return Repositorio.BuscarPorQuery(Of Integer)("SELECT CD_DAV FROM DBO.TBL_PDV WHERE CD_PDV = ?", codigoPdv)
        End Function

        ''' <summary>The highest receipt number of the series in the company's branch (0 when none).</summary>
        Public Function BuscarNumeroUltimaNota(ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer, ByVal serie As Integer) As Integer
            ' The maximum is taken only within that company, branch and CD_SERIE_NF.
            Return Repositorio.BuscarPorQuery(Of Integer)("SELECT MAX(NR_CUPOM_FISCAL) FROM DBO.TBL_PDV WHERE CD_EMPRESA = ? AND CD_FILIAL = ? AND CD_SERIE_NF = ?", codigoEmpresa, codigoFilial, serie)
        End Function

        ''' <summary>Moves the NFC-e series' last number (TBL_EMPRESAS_FILIAIS_SERIE_NOTAS.NR_ULTIMA_NOTA) on by one.</summary>
        Public Sub AtualizarSerieCupom(ByVal serie As Integer)
            ' The increment happens in the database, so nothing is read first. Only CD_SERIE is
            ' matched, and two calls advance the number by two.
            Repositorio.ExecutarComando("UPDATE DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS SET NR_ULTIMA_NOTA = NR_ULTIMA_NOTA + 1 WHERE CD_SERIE = ?", serie)
        End Sub

        ''' <summary>Whether the terminal keeps the product search open after an item is sold.</summary>
        Public Function BuscarConfiguracaoPermanecerPesquisa(ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer, ByVal numeroSerie As String) As Boolean
            ' The terminal is identified by company, branch and serial number.
            Return Repositorio.BuscarPorQuery(Of Boolean)("SELECT X_PERMANECER_PESQUISA FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_EMPRESA = ? AND CD_FILIAL = ? AND NR_SERIE = ?", codigoEmpresa, codigoFilial, numeroSerie)
        End Function

        Public Function BuscarConfiguracaoSuprimento(ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer, ByVal codigoUsuario As Integer, ByVal numeroSerie As String) As DadosConfiguracaoSuprimento
            ' A terminal without a row gets a default DadosConfiguracaoSuprimento instead of
            ' Nothing.
            Return If(ObterEntidades(Of DadosConfiguracaoSuprimento)("CD_EMPRESA = ? AND CD_FILIAL = ? AND NR_SERIE = ?", codigoEmpresa, codigoFilial, numeroSerie).FirstOrDefault(),
                      New DadosConfiguracaoSuprimento())
        End Function

        Public Function ObterTodasReducoesZ(ByVal dataInicial As Date, ByVal dataFinal As Date, ByVal numeroReducao As String, ByVal codigoEmpresa As Integer,
                                            ByVal codigoFilial As Integer, ByVal codigoImpressora As Integer, ByVal status As String) As List(Of ReducaoZ)
            ' The end bound is the day after dataFinal, exclusive. Reductions at any time on the
            ' final day are therefore included.
            Dim filtro = "CD_EMPRESA = ? AND CD_FILIAL = ? AND CD_IMPRESSORA = ? AND DT_REDUCAO_Z >= ? AND DT_REDUCAO_Z < ?"
            Dim parametros As New List(Of Object) From {codigoEmpresa, codigoFilial, codigoImpressora, dataInicial.Date, dataFinal.Date.AddDays(1)}
            If Not String.IsNullOrEmpty(numeroReducao) Then
                filtro &= " AND NR_CONTADOR_REDUCAO_Z = ?"
                ' The reduction number must be integer text, because CInt throws on anything else.
                parametros.Add(CInt(numeroReducao))
            End If
            ' "Sucesso" means transmitted. "Pendentes" means not transmitted with no error text,
            ' and "Erros" means not transmitted with error text. Any other status, including
            ' Nothing, adds no condition.
            Select Case status
                Case "Sucesso" : filtro &= " AND X_TRANSMITIDA = 1"
                Case "Pendentes" : filtro &= " AND X_TRANSMITIDA = 0 AND DS_ERRO_TRANSMISSSAO IS NULL"
                Case "Erros" : filtro &= " AND X_TRANSMITIDA = 0 AND DS_ERRO_TRANSMISSSAO IS NOT NULL"
            End Select
            ' The parameters were added in the same order as the "?" marks in the filter.
            Return ObterEntidades(Of ReducaoZ)(filtro, parametros.ToArray())
        End Function

        ''' <summary>The printer's latest Z reduction (its restart counter is the one in force).</summary>
        Public Function ObterUltimoContadorReinicio(ByVal codigoImpressora As Integer, ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer, ByVal codigoUsuario As Integer) As ReducaoZ
            ' Ties on DT_REDUCAO_Z go to the higher CD_LANCAMENTO. Gives Nothing when the printer
            ' has no reduction.
            Return ObterEntidades(Of ReducaoZ)("CD_IMPRESSORA = ? AND CD_EMPRESA = ? AND CD_FILIAL = ? ORDER BY DT_REDUCAO_Z DESC, CD_LANCAMENTO DESC",
                                               codigoImpressora, codigoEmpresa, codigoFilial).FirstOrDefault()
        End Function

        Public Function BuscarQuantidadeImpressoras(ByVal codigoFilial As Integer) As Integer
            ' Counts terminals by branch code only, whatever the company.
            Return Repositorio.BuscarPorQuery(Of Integer)("SELECT COUNT(*) FROM DBO.TBL_PDV_IMPRESSORAS WHERE CD_FILIAL = ?", codigoFilial)
        End Function

        Public Function BuscarParcelas(ByVal codigoPdv As Integer) As List(Of ParcelaPdv)
            ' Installments come back in number order. A sale with none gives an empty list.
            Return ObterEntidades(Of ParcelaPdv)("CD_PDV = ? ORDER BY NR_PARCELA", codigoPdv)
        End Function

        Public Sub AtualizarValorParcela(ByVal numeroParcela As Integer, ByVal valorParcela As Decimal, ByVal codigoPdv As Integer)
            ' Values are passed in "?" order: value, installment number, then sale, which is not
            ' the order of the method's arguments.
            Repositorio.ExecutarComando("UPDATE DBO.TBL_PDV_PARCELAS SET VL_PARCELA = ? WHERE NR_PARCELA = ? AND CD_PDV = ?", valorParcela, numeroParcela, codigoPdv)
        End Sub

    End Class

    ''' <summary>An installment of a sale (TBL_PDV_PARCELAS).</summary>
    <Table("TBL_PDV_PARCELAS", Schema:="DBO")>
    Public Class ParcelaPdv
        ''' <summary>
        ''' ParcelaPdv has no [Key]. Its rows are addressed by sale and installment number, as
        ''' AtualizarValorParcela does.
        ''' </summary>
        <Column("CD_PDV")> Public Property CodigoPdv As Integer
        <Column("NR_PARCELA")> Public Property NumeroParcela As Integer
        <Column("VL_PARCELA")> Public Property ValorParcela As Decimal
        ''' <summary>
        ''' Nullable, so an installment row without a due date still loads.
        ''' </summary>
        <Column("DT_VENCIMENTO")> Public Property DataVencimento As Date?
    End Class

End Namespace
