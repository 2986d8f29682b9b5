Imports System.Globalization
Imports System.IO
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Dominio.ObjetosDeValor

' The SIGA files of frm_Exportar_Outros (CIDASC's agricultural defence system): the pesticide
' movement book of the branch and its agronomic prescriptions, as text files, one line per record.
' The screen hands the services the program's connection string (Funcoes.GetConnectionString).

Namespace Mivorio.Empresarial.Dominio.ObjetosDeValor

    ''' <summary>The period, company and branch of the SIGA files.</summary>
    Public Class FiltroSIGA
        Public Property dataInicial As Date
        Public Property dataFinal As Date
        Public Property codigoEmpresa As Integer
        Public Property codigoFilial As Integer
    End Class

    ''' <summary>A pesticide bought (E) or sold (S).</summary>
    Public Class MovimentoSIGA
        Public Property dataMovimento As Date
        Public Property tipoOperacao As String
        Public Property numeroDocumento As Integer
        Public Property cpfCnpjEntidade As String
        Public Property nomeEntidade As String
        Public Property codigoProduto As Long
        Public Property descricaoProduto As String
        Public Property quantidade As Decimal
    End Class

    ''' <summary>A pesticide sold under an agronomic prescription.</summary>
    Public Class ReceituarioSIGA
        Public Property numeroReceituario As Long
        Public Property dataEmissao As Date
        Public Property numeroDocumento As Integer
        Public Property cpfCnpjProdutor As String
        Public Property nomeProdutor As String
        Public Property codigoProduto As Long
        Public Property descricaoProduto As String
        Public Property quantidade As Decimal
        Public Property nomeResponsavelTecnico As String
        Public Property cpfResponsavelTecnico As String
    End Class

    ''' <summary>A branch of a company, with its technical manager where one is asked for.</summary>
    Public Class EmpresaFilialDTO
        Public Property cdEmpresa As Integer
        Public Property cdFilial As Integer
        Public Property dsFilial As String
        Public Property nrCpfCnpj As String
        Public Property dsResponsavelTecnico As String
        Public Property nrCpfResponsavelTecnico As String
        Public Property nrRegistro As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.Servico

    ''' <summary>Opens a repository on the connection string a screen hands a service.</summary>
    Friend NotInheritable Class ConexaoServico
        Private Sub New()
        End Sub

        Friend Shared Function Repositorio(ByVal stringConexao As String) As RepositorioBaseAdodb
            Dim conexao As New ADODB.Connection
            conexao.ConnectionString = stringConexao
            Return New RepositorioBaseAdodb(conexao)
        End Function
    End Class

    ''' <summary>The branches of the companies (TBL_EMPRESAS_FILIAIS and their entities).</summary>
    Public Class EmpresaFilial

        Private ReadOnly _repositorio As RepositorioBaseAdodb

        Private Const Selecao As String = "SELECT F.CD_EMPRESA AS cdEmpresa, F.CD_FILIAL AS cdFilial, F.DS_FILIAL AS dsFilial, E.NR_CPFCNPJ AS nrCpfCnpj{0} " &
                                          "FROM DBO.TBL_EMPRESAS_FILIAIS F LEFT JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = F.CD_ENTIDADE{1} "

        Public Sub New(ByVal stringConexao As String)
            _repositorio = ConexaoServico.Repositorio(stringConexao)
        End Sub

        Public Function BuscarDescricaoFilial(ByVal codigoFilial As Integer) As EmpresaFilialDTO
            Dim filial = _repositorio.BuscarPorQuery(Of EmpresaFilialDTO)(String.Format(Selecao, "", "") & "WHERE F.CD_FILIAL = ?", codigoFilial)
            If filial Is Nothing Then Throw New InvalidOperationException(String.Format("Filial {0} não cadastrada.", codigoFilial))
            Return filial
        End Function

        ''' <summary>
        ''' The branch with its technical manager (the entity CD_RESPONSAVEL_TECNICO: name and CPF) and
        ''' the branch's registration that the caller names by its column (e.g. NR_SEAPA).
        ''' </summary>
        Public Function BuscarComResponsavelTecnico(ByVal codigoEmpresa As Integer, ByVal codigoFilial As Integer, ByVal colunaRegistro As String) As EmpresaFilialDTO
            Dim filial = _repositorio.BuscarPorQuery(Of EmpresaFilialDTO)(
                String.Format(Selecao, ", R.DS_ENTIDADE AS dsResponsavelTecnico, R.NR_CPFCNPJ AS nrCpfResponsavelTecnico, F." & colunaRegistro & " AS nrRegistro",
                              " LEFT JOIN DBO.TBL_ENTIDADES R ON R.CD_ENTIDADE = F.CD_RESPONSAVEL_TECNICO") &
                "WHERE F.CD_EMPRESA = ? AND F.CD_FILIAL = ?", codigoEmpresa, codigoFilial)
            If filial Is Nothing Then Throw New InvalidOperationException(String.Format("Filial {0} da empresa {1} não cadastrada.", codigoFilial, codigoEmpresa))
            If String.IsNullOrWhiteSpace(filial.dsResponsavelTecnico) Then Throw New InvalidOperationException(String.Format("Responsável técnico não configurado para a filial {0}.", codigoFilial))
            Return filial
        End Function

    End Class

    ''' <summary>Reads the branch's pesticide movements and prescriptions and writes the SIGA files.</summary>
    Public Class Siga

        Private ReadOnly _repositorio As RepositorioBaseAdodb

        Public Sub New(ByVal stringConexao As String)
            _repositorio = ConexaoServico.Repositorio(stringConexao)
        End Sub

        Private Shared Function Parametros(ByVal filtro As FiltroSIGA) As Object()
            Return New Object() {filtro.codigoEmpresa, filtro.codigoFilial, filtro.dataInicial.Date, filtro.dataFinal.Date.AddDays(1)}
        End Function

        ''' <summary>The pesticides (TBL_MATERIAIS.X_AGROTOXICO) bought and sold (issued invoices) in the period, by date.</summary>
        Public Function BuscarMovimentos(ByVal filtro As FiltroSIGA) As List(Of MovimentoSIGA)
            Dim p = Parametros(filtro)
            Return _repositorio.BuscarTodosPorQuery(Of MovimentoSIGA)(SqlMovimentos("X_AGROTOXICO"), p.Concat(p).ToArray())
        End Function

        ''' <summary>
        ''' The purchases (E, by entry date) and issued sales invoices (S) of the materials that the
        ''' flag column marks, as MovimentoSIGA rows. Parameters: company, branch, first day and the
        ''' day after the last, twice.
        ''' </summary>
        Friend Shared Function SqlMovimentos(ByVal colunaMarca As String) As String
            Return "SELECT * FROM (" &
                "SELECT C.DT_ENTRADA AS dataMovimento, 'E' AS tipoOperacao, C.NR_DOCUMENTO AS numeroDocumento, E.NR_CPFCNPJ AS cpfCnpjEntidade, E.DS_ENTIDADE AS nomeEntidade, " &
                "       M.CD_MATERIAL AS codigoProduto, M.DS_MATERIAL AS descricaoProduto, I.NR_QUANTIDADE AS quantidade " &
                "  FROM DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA C JOIN DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS I ON I.CD_ENTRADA = C.CD_ENTRADA " &
                "  JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = I.CD_MATERIAL LEFT JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = C.CD_FORNECEDOR " &
                " WHERE M." & colunaMarca & " = 1 AND C.CD_EMPRESA = ? AND C.CD_FILIAL = ? AND C.DT_ENTRADA >= ? AND C.DT_ENTRADA < ? " &
                "UNION ALL " &
                "SELECT N.DT_EMISSAO, 'S', N.NR_DOCUMENTO, E.NR_CPFCNPJ, E.DS_ENTIDADE, M.CD_MATERIAL, M.DS_MATERIAL, I.NR_QUANTIDADE " &
                "  FROM DBO.TBL_NOTAS_FATURAMENTO N JOIN DBO.TBL_NOTAS_FATURAMENTO_ITENS I ON I.CD_LANCAMENTO = N.CD_LANCAMENTO " &
                "  JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = I.CD_MATERIAL LEFT JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = N.CD_CLIENTE " &
                " WHERE M." & colunaMarca & " = 1 AND N.CD_STATUS = 2 AND N.CD_EMPRESA = ? AND N.CD_FILIAL = ? AND N.DT_EMISSAO >= ? AND N.DT_EMISSAO < ?" &
                ") MOVIMENTOS ORDER BY dataMovimento, tipoOperacao, numeroDocumento"
        End Function

        ''' <summary>The pesticides sold in the period under a prescription (items with NR_RECEITUARIO), with their technical manager.</summary>
        Public Function BuscarReceituarios(ByVal filtro As FiltroSIGA) As List(Of ReceituarioSIGA)
            Return _repositorio.BuscarTodosPorQuery(Of ReceituarioSIGA)(
                "SELECT I.NR_RECEITUARIO AS numeroReceituario, N.DT_EMISSAO AS dataEmissao, N.NR_DOCUMENTO AS numeroDocumento, E.NR_CPFCNPJ AS cpfCnpjProdutor, E.DS_ENTIDADE AS nomeProdutor, " &
                "       M.CD_MATERIAL AS codigoProduto, M.DS_MATERIAL AS descricaoProduto, I.NR_QUANTIDADE AS quantidade, R.DS_ENTIDADE AS nomeResponsavelTecnico, R.NR_CPFCNPJ AS cpfResponsavelTecnico " &
                "  FROM DBO.TBL_NOTAS_FATURAMENTO N JOIN DBO.TBL_NOTAS_FATURAMENTO_ITENS I ON I.CD_LANCAMENTO = N.CD_LANCAMENTO " &
                "  JOIN DBO.TBL_MATERIAIS M ON M.CD_MATERIAL = I.CD_MATERIAL LEFT JOIN DBO.TBL_ENTIDADES E ON E.CD_ENTIDADE = N.CD_CLIENTE " &
                "  LEFT JOIN DBO.TBL_ENTIDADES R ON R.CD_ENTIDADE = I.CD_RESPONSAVEL_TECNICO " &
                " WHERE M.X_AGROTOXICO = 1 AND I.NR_RECEITUARIO IS NOT NULL AND N.CD_STATUS = 2 AND N.CD_EMPRESA = ? AND N.CD_FILIAL = ? AND N.DT_EMISSAO >= ? AND N.DT_EMISSAO < ? " &
                " ORDER BY N.DT_EMISSAO, I.NR_RECEITUARIO", Parametros(filtro))
        End Function

        ''' <summary>
        ''' The movement book: a header line (branch's CNPJ; registration; technical manager; CPF;
        ''' period) and one line per movement (date; E/S; document; CPF/CNPJ; name; product code;
        ''' product; quantity). Returns the file's path.
        ''' </summary>
        Public Function ExportarMovimentos(ByVal caminho As String, ByVal movimentos As List(Of MovimentoSIGA), ByVal empresaFilial As EmpresaFilialDTO, ByVal dataInicial As String, ByVal dataFinal As String) As String
            Dim linhas As New List(Of String) From {
                Linha(SoNumeros(empresaFilial.nrCpfCnpj), empresaFilial.nrRegistro, empresaFilial.dsResponsavelTecnico, SoNumeros(empresaFilial.nrCpfResponsavelTecnico), dataInicial, dataFinal)}
            linhas.AddRange(movimentos.Select(Function(m) Linha(m.dataMovimento.ToString("dd/MM/yyyy"), m.tipoOperacao, m.numeroDocumento, SoNumeros(m.cpfCnpjEntidade), m.nomeEntidade, m.codigoProduto, m.descricaoProduto, Numero(m.quantidade))))
            Return Gravar(caminho, "SIGA_Movimentos", SoNumeros(empresaFilial.nrCpfCnpj), dataInicial, dataFinal, linhas)
        End Function

        ''' <summary>The prescriptions of the establishment: one line per prescribed item. Returns the file's path.</summary>
        Public Function ExportarReceituario(ByVal caminho As String, ByVal receituarios As List(Of ReceituarioSIGA), ByVal cnpjFilial As String, ByVal dataInicial As String, ByVal dataFinal As String) As String
            Return Gravar(caminho, "SIGA_Receituarios", SoNumeros(cnpjFilial), dataInicial, dataFinal, receituarios.Select(AddressOf LinhaReceituario))
        End Function

        ''' <summary>The prescriptions of one technical manager (his CPF names the file). Returns the file's path.</summary>
        Public Function ExportarReceituarioReponsavelTecnico(ByVal caminho As String, ByVal receituarios As IEnumerable(Of ReceituarioSIGA), ByVal dataInicial As String, ByVal dataFinal As String, ByVal cpfResponsavel As String) As String
            Return Gravar(caminho, "SIGA_Receituarios_RT", SoNumeros(cpfResponsavel), dataInicial, dataFinal, receituarios.Select(AddressOf LinhaReceituario))
        End Function

        Private Shared Function LinhaReceituario(ByVal r As ReceituarioSIGA) As String
            Return Linha(r.numeroReceituario, r.dataEmissao.ToString("dd/MM/yyyy"), r.numeroDocumento, SoNumeros(r.cpfCnpjProdutor), r.nomeProdutor, r.codigoProduto, r.descricaoProduto, Numero(r.quantidade), r.nomeResponsavelTecnico, SoNumeros(r.cpfResponsavelTecnico))
        End Function

        Private Shared Function Gravar(ByVal caminho As String, ByVal nome As String, ByVal documento As String, ByVal dataInicial As String, ByVal dataFinal As String, ByVal linhas As IEnumerable(Of String)) As String
            Directory.CreateDirectory(caminho)
            Dim periodo = Function(data As String) Date.Parse(data, New CultureInfo("pt-BR")).ToString("yyyyMMdd")
            Dim arquivo = Path.Combine(caminho, String.Format("{0}_{1}_{2}_{3}.txt", nome, documento, periodo(dataInicial), periodo(dataFinal)))
            File.WriteAllLines(arquivo, linhas)
            Return arquivo
        End Function

        Private Shared Function Linha(ByVal ParamArray campos() As Object) As String
            Return String.Join(";", campos)
        End Function

        Private Shared Function Numero(ByVal valor As Decimal) As String
            Return valor.ToString("0.00##", CultureInfo.InvariantCulture)
        End Function

        Private Shared Function SoNumeros(ByVal texto As String) As String
            Return Acode.SoNumeros(texto)
        End Function

    End Class

End Namespace
