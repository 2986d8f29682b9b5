Imports System.Globalization
Imports System.IO
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor

' The ACODE export of frm_Exportar_Outros: the billed notes (sales invoices and other issued
' notes) of a branch in a period, one line per item, in a text file named after the branch.

Namespace Mivorio.Empresarial.Dominio.ObjetosDeValor

    ''' <summary>The period, company and branch the ACODE export covers.</summary>
    Public Class FiltrosAcode
        Public Property DataInicial As Date
        Public Property DataFinal As Date
        Public Property CodigoEmpresa As Integer
        Public Property CodigoFilial As Integer
    End Class

    ''' <summary>One item of a billed note, as the ACODE file writes it.</summary>
    Public Class NotaAcode
        Public Property NumeroDocumento As Integer
        Public Property DataEmissao As Date
        Public Property CpfCnpjCliente As String
        Public Property NomeCliente As String
        Public Property CodigoMaterial As Long
        Public Property DescricaoMaterial As String
        Public Property Quantidade As Decimal
        Public Property ValorUnitario As Decimal
        Public Property ValorTotal As Decimal
    End Class

End Namespace

Namespace Mivorio.Empresarial.Servico

    ''' <summary>Reads the billed notes of the ACODE export and writes its file.</summary>
    Public Class Acode

        Private Const Colunas As String = "N.NR_DOCUMENTO AS NumeroDocumento, N.DT_EMISSAO AS DataEmissao, E.NR_CPFCNPJ AS CpfCnpjCliente, E.DS_ENTIDADE AS NomeCliente, " &
                                          "I.CD_MATERIAL AS CodigoMaterial, M.DS_MATERIAL AS DescricaoMaterial, I.NR_QUANTIDADE AS Quantidade, I.VL_UNITARIO AS ValorUnitario, I.VL_TOTAL AS ValorTotal "

        Private Const Periodo As String = "N.CD_EMPRESA = ? AND N.CD_FILIAL = ? AND N.DT_EMISSAO >= ? AND N.DT_EMISSAO < ? "

        Private Shared ReadOnly Property Repositorio As RepositorioBaseEmpresarial
            Get
                Return RepositorioBaseEmpresarial.ObterInstancia
            End Get
        End Property

        ''' <summary>The items of the sales invoices issued (CD_STATUS 2) in the period.</summary>
        Public Function BuscarVendasFaturadas(ByVal filtro As FiltrosAcode) As List(Of NotaAcode)
            Return Repositorio.BuscarTodosPorQuery(Of NotaAcode)(
                "SELECT " & Colunas &
                "FROM DBO.TBL_NOTAS_FATURAMENTO N JOIN DBO.TBL_NOTAS_FATURAMENTO_ITENS I ON I.CD_LANCAMENTO = N.CD_LANCAMENTO " &
                "JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = I.CD_MATERIAL LEFT JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = N.CD_CLIENTE " &
                "WHERE N.CD_STATUS = 2 AND " & Periodo & "ORDER BY N.DT_EMISSAO, N.NR_DOCUMENTO, I.CD_ITEM",
                filtro.CodigoEmpresa, filtro.CodigoFilial, filtro.DataInicial.Date, filtro.DataFinal.Date.AddDays(1))
        End Function

        ''' <summary>The items of the other notes issued (TBL_NOTAS_EMITIDAS) in the period.</summary>
        Public Function BuscarOutrasNotasFaturadas(ByVal filtro As FiltrosAcode) As List(Of NotaAcode)
            Return Repositorio.BuscarTodosPorQuery(Of NotaAcode)(
                "SELECT " & Colunas &
                "FROM DBO.TBL_NOTAS_EMITIDAS N JOIN DBO.TBL_NOTAS_EMITIDAS_ITENS I ON I.CD_NOTA = N.CD_NOTA " &
                "JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = I.CD_MATERIAL LEFT JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = N.CD_ENTIDADE " &
                "WHERE " & Periodo & "ORDER BY N.DT_EMISSAO, N.NR_DOCUMENTO, I.CD_ITEM",
                filtro.CodigoEmpresa, filtro.CodigoFilial, filtro.DataInicial.Date, filtro.DataFinal.Date.AddDays(1))
        End Function

        ''' <summary>
        ''' Writes one line per item (document; emission date; customer's CPF/CNPJ; customer; product
        ''' code; product; quantity; unit value; total) in ACODE_branch_date.txt, dated by the last
        ''' emission, and returns the file's path.
        ''' </summary>
        Public Function GerarArquivoComNotas(ByVal caminho As String, ByVal notas As List(Of NotaAcode), ByVal descricaoFilial As String) As String
            Dim arquivo = NomeArquivo(caminho, descricaoFilial, notas.Max(Function(n) n.DataEmissao))
            Dim numero = Function(valor As Decimal) valor.ToString("0.00##", CultureInfo.InvariantCulture)
            File.WriteAllLines(arquivo, notas.Select(Function(n) String.Join(";", n.NumeroDocumento, n.DataEmissao.ToString("dd/MM/yyyy"), SoNumeros(n.CpfCnpjCliente), n.NomeCliente,
                                                                               n.CodigoMaterial, n.DescricaoMaterial, numero(n.Quantidade), numero(n.ValorUnitario), numero(n.ValorTotal))))
            Return arquivo
        End Function

        ''' <summary>A period without notes still gives the file, empty, dated by the filter's final date.</summary>
        Public Function GerarArquivoVazio(ByVal caminho As String, ByVal descricaoFilial As String, ByVal dataFinal As Date) As String
            Dim arquivo = NomeArquivo(caminho, descricaoFilial, dataFinal)
            File.WriteAllText(arquivo, "")
            Return arquivo
        End Function

        Private Shared Function NomeArquivo(ByVal caminho As String, ByVal descricaoFilial As String, ByVal data As Date) As String
            Directory.CreateDirectory(caminho)
            Dim filial = String.Concat(If(descricaoFilial, "").Trim().Select(Function(c) If(Path.GetInvalidFileNameChars().Contains(c), "_"c, c)))
            Return Path.Combine(caminho, String.Format("ACODE_{0}_{1:yyyyMMdd}.txt", filial, data))
        End Function

        Friend Shared Function SoNumeros(ByVal texto As String) As String
            Return String.Concat(If(texto, "").Where(Function(c) Char.IsDigit(c)))
        End Function

    End Class

End Namespace
