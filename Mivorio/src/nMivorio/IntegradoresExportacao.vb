Imports System.Globalization
Imports System.IO
Imports Mivorio.Empresarial.DBO

' The text files of two of frm_Exportar_Outros' exports: ACCERA (the Bayer files: the company's
' stock position and its sales) and SICCA (the branch's sales), one line per record, fields
' separated by ";".

Namespace nMivorio.IntegradorAccera

    Public Class GeradorAccera

        ''' <summary>
        ''' The folder of the files: the export screen's folder.
        ''' </summary>
        Public Property CaminhoArquivos As String

        ''' <summary>
        ''' Writes Estoque_cnpj_date.txt (CNPJ; product code; product; available stock, of every
        ''' branch of the company) and Vendas_cnpj_start_end.txt (CNPJ; document; emission date;
        ''' customer's CPF/CNPJ; product code; product; quantity; unit value; total of the issued
        ''' invoices of the period).
        ''' </summary>
        Public Sub GerarArquivos(ByVal cnpjEmpresa As String, ByVal codigoEmpresa As String, ByVal dataInicial As Date, ByVal dataFinal As Date)
            Dim repositorio = RepositorioBaseEmpresarial.ObterInstancia
            Dim cnpj = ArquivoTexto.SoNumeros(cnpjEmpresa)
            Directory.CreateDirectory(CaminhoArquivos)

            Dim estoque = repositorio.BuscarTodosPorQuery(Of Object)(
                "SELECT CD_MATERIAL, MAX(DS_MATERIAL) AS DS_MATERIAL, SUM(NR_ESTOQUE_DISPONIVEL) AS NR_ESTOQUE FROM DBO.SEL_MATERIAIS_ESTOQUE WHERE CD_EMPRESA = ? GROUP BY CD_MATERIAL ORDER BY CD_MATERIAL", CInt(codigoEmpresa))
            File.WriteAllLines(Path.Combine(CaminhoArquivos, String.Format("Estoque_{0}_{1:yyyyMMdd}.txt", cnpj, dataFinal)),
                               estoque.Select(Function(e) ArquivoTexto.Linha(e, cnpj, "CD_MATERIAL", "DS_MATERIAL", "#NR_ESTOQUE")))

            Dim vendas = ArquivoTexto.Vendas(repositorio, "N.CD_EMPRESA = ?", New Object() {CInt(codigoEmpresa)}, dataInicial, dataFinal)
            File.WriteAllLines(Path.Combine(CaminhoArquivos, String.Format("Vendas_{0}_{1:yyyyMMdd}_{2:yyyyMMdd}.txt", cnpj, dataInicial, dataFinal)),
                               vendas.Select(Function(v) ArquivoTexto.LinhaVenda(v, cnpj)))
        End Sub

    End Class

    ''' <summary>What the ACCERA and SICCA files share: the sales query and the line format.</summary>
    Friend NotInheritable Class ArquivoTexto
        Private Sub New()
        End Sub

        Friend Shared Function SoNumeros(ByVal texto As String) As String
            Return Mivorio.Empresarial.Servico.Acode.SoNumeros(texto)
        End Function

        ''' <summary>The items of the issued sales invoices (CD_STATUS 2) that the condition selects in the period.</summary>
        Friend Shared Function Vendas(ByVal repositorio As RepositorioBaseEmpresarial, ByVal condicao As String, ByVal parametros() As Object, ByVal dataInicial As Date, ByVal dataFinal As Date) As List(Of Object)
            Return repositorio.BuscarTodosPorQuery(Of Object)(
                "SELECT N.NR_DOCUMENTO, N.DT_EMISSAO, E.NR_CPFCNPJ, I.CD_MATERIAL, M.DS_MATERIAL, I.NR_QUANTIDADE, I.VL_UNITARIO, I.VL_TOTAL " &
                "  FROM DBO.TBL_NOTAS_FATURAMENTO N JOIN DBO.TBL_NOTAS_FATURAMENTO_ITENS I ON I.CD_LANCAMENTO = N.CD_LANCAMENTO " &
                "  JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = I.CD_MATERIAL LEFT JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = N.CD_CLIENTE " &
                " WHERE N.CD_STATUS = 2 AND " & condicao & " AND N.DT_EMISSAO >= ? AND N.DT_EMISSAO < ? ORDER BY N.DT_EMISSAO, N.NR_DOCUMENTO, I.CD_ITEM",
                parametros.Concat({dataInicial.Date, dataFinal.Date.AddDays(1)}).ToArray())
        End Function

        Friend Shared Function LinhaVenda(ByVal venda As Object, ByVal cnpj As String) As String
            Return Linha(venda, cnpj, "NR_DOCUMENTO", "@DT_EMISSAO", "$NR_CPFCNPJ", "CD_MATERIAL", "DS_MATERIAL", "#NR_QUANTIDADE", "#VL_UNITARIO", "#VL_TOTAL")
        End Function

        ''' <summary>The CNPJ, then the row's columns in order: #name a number, @name a date, $name only the digits.</summary>
        Friend Shared Function Linha(ByVal registro As Object, ByVal cnpj As String, ByVal ParamArray colunas() As String) As String
            Dim linhaRegistro = CType(registro, IDictionary(Of String, Object))
            Dim valor = Function(nome As String) linhaRegistro.First(Function(c) String.Equals(c.Key, nome, StringComparison.OrdinalIgnoreCase)).Value
            Return cnpj & ";" & String.Join(";", colunas.Select(Function(coluna)
                                                                    Dim v = valor(coluna.TrimStart("#"c, "@"c, "$"c))
                                                                    If v Is Nothing Then Return ""
                                                                    Select Case coluna(0)
                                                                        Case "#"c : Return Convert.ToDecimal(v).ToString("0.00##", CultureInfo.InvariantCulture)
                                                                        Case "@"c : Return CDate(v).ToString("dd/MM/yyyy")
                                                                        Case "$"c : Return SoNumeros(v.ToString())
                                                                    End Select
                                                                    Return v.ToString()
                                                                End Function))
        End Function
    End Class

End Namespace

Namespace nMivorio.IntegradorSicca

    Public Class GeradorSicca

        ''' <summary>
        ''' Writes SICCA_cnpj_start_end.txt in the folder: one line per item of the branch's issued
        ''' sales invoices of the period (CNPJ; document; emission date; customer's CPF/CNPJ; product
        ''' code; product; quantity; unit value; total).
        ''' </summary>
        Public Sub GerarArquivo(ByVal cnpj As String, ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer, ByVal dataInicial As Date, ByVal dataFinal As Date, ByVal caminho As String)
            Dim vendas = IntegradorAccera.ArquivoTexto.Vendas(RepositorioBaseEmpresarial.ObterInstancia, "N.CD_EMPRESA = ? AND N.CD_FILIAL = ?", New Object() {codigoEmpresa, codigoFilial}, dataInicial, dataFinal)
            Directory.CreateDirectory(caminho)
            Dim documento = IntegradorAccera.ArquivoTexto.SoNumeros(cnpj)
            File.WriteAllLines(Path.Combine(caminho, String.Format("SICCA_{0}_{1:yyyyMMdd}_{2:yyyyMMdd}.txt", documento, dataInicial, dataFinal)),
                               vendas.Select(Function(v) IntegradorAccera.ArquivoTexto.LinhaVenda(v, documento)))
        End Sub

    End Class

End Namespace
