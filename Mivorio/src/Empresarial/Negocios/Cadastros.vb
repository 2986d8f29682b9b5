' Four lookup services, each built from a BancoContexto's RepositorioBase. Three of them inherit a
' repository class and call its helpers, while BuscaFilialServico wraps a ConfiguracaoEmpresaSped
' instead. BuscaEnderecoEntidade chooses between a code query and a document query from the typed
' text, and returns the rows as EntidadeLocalizacao, whose properties are named after the query's
' column aliases.
Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.BD.Tabelas
Imports Mivorio.Empresarial.BD.Tabelas.Finaceiro
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Entities.Entidades
Imports Mivorio.Empresarial.Entities.Materiais
Imports Mivorio.Empresarial.Entities.PDV
Imports Mivorio.Empresarial.Repositorio.Cadastros
Imports Mivorio.Empresarial.Repositorio.Materiais

Namespace Mivorio.Empresarial.Negocios.Cadastros

    ''' <summary>Looks up entities (customers, branches) and their addresses.</summary>
    Public Class BuscaEntidadeServico
        Inherits EntidadeRepositorio

        Public Sub New(ByVal contexto As BancoContexto)
            ' The context's repository goes to the base class, so the inherited Repositorio
            ' queries run on that database.
            MyBase.New(contexto.RepositorioBase)
        End Sub

        ''' <summary>
        ''' The entities with that CPF/CNPJ (typed with or without punctuation) or, when the text
        ''' is an entity code, the entity with that code; each with its address.
        ''' </summary>
        Public Function BuscaEnderecoEntidade(ByVal documentoOuCodigo As String) As List(Of EntidadeLocalizacao)
            Dim texto = If(documentoOuCodigo, "").Trim()
            ' Punctuation is dropped: "123.456.789-09" gives "12345678909", eleven digits.
            Dim digitos = New String(texto.Where(Function(c) Char.IsDigit(c)).ToArray())
            Dim codigo As Integer
            ' The text ends at WHERE, and each branch appends its own condition. The LEFT JOIN
            ' keeps entities with no city, whose Cidade and Uf then come back null.
            Dim sql = "SELECT E.CD_ENTIDADE AS Codigo, E.DS_ENTIDADE AS Nome, E.NR_CPFCNPJ AS CpfCnpj, E.DS_ENDERECO AS Endereco, E.NR_NUMERO AS Numero, " &
                      "E.DS_BAIRRO AS Bairro, E.NR_CEP AS Cep, C.DS_CIDADE AS Cidade, C.DS_UF AS Uf " &
                      "FROM DBO.TBL_ENTIDADES E LEFT JOIN DBO.TBL_ENDERECO_CIDADES C ON C.CD_CIDADE = E.CD_CIDADE WHERE "
            ' The code search runs only for whole integers under 11 digits: "1234" goes here,
            ' "123.456.789-09" fails to parse, and an 11-digit CPF is excluded by the length test.
            If Integer.TryParse(texto, codigo) AndAlso digitos.Length < 11 Then
                Return Repositorio.BuscarTodosPorQuery(Of EntidadeLocalizacao)(sql & "E.CD_ENTIDADE = ?", codigo)
            End If
            ' Matching both the trimmed text and its digits finds a document stored with or
            ' without punctuation.
            Return Repositorio.BuscarTodosPorQuery(Of EntidadeLocalizacao)(sql & "(E.NR_CPFCNPJ = ? OR E.NR_CPFCNPJ = ?) ORDER BY E.CD_ENTIDADE", texto, digitos)
        End Function

    End Class

    ''' <summary>Looks up products, their natures of operation and units.</summary>
    Public Class BuscaMaterialServico
        Inherits MaterialRepositorio

        Public Sub New(ByVal contexto As BancoContexto)
            MyBase.New(contexto.RepositorioBase)
        End Sub

        Public Function BuscarNatureza(ByVal codigoCme As Integer) As NaturezaMaterial
            ' codigoCme is passed unchanged as the NaturezaMaterial key.
            Return ObterEntidade(Of NaturezaMaterial)(codigoCme)
        End Function

        Public Function BuscarUnidade(ByVal codigoUnidade As Integer) As MaterialUnidade
            Return ObterMaterialUnidade(codigoUnidade)
        End Function

    End Class

    ''' <summary>Looks up the settings of the company's branches.</summary>
    Public Class BuscaFilialServico
        Private ReadOnly _configuracoes As Repositorio.ConfiguracoesEmpresa.Sped.ConfiguracaoEmpresaSped

        Public Sub New(ByVal contexto As BancoContexto)
            _configuracoes = New Repositorio.ConfiguracoesEmpresa.Sped.ConfiguracaoEmpresaSped(contexto.RepositorioBase)
        End Sub

        ''' <summary>
        ''' The branch comes first here but second in the call below, so callers must pass the
        ''' branch, then the company.
        ''' </summary>
        Public Function BuscarConfiguracaoEmpresaSped(ByVal codigoFilial As Integer, ByVal codigoEmpresa As Integer) As ConfiguracaoEmpresaSped
            Return _configuracoes.ObterConfiguracaoEmpresaSped(codigoEmpresa, codigoFilial)
        End Function
    End Class

    ''' <summary>Looks up payment methods and their card brands.</summary>
    Public Class BuscaFinanceiroServico
        Inherits Repositorio.RepositorioBasico

        Public Sub New(ByVal contexto As BancoContexto)
            MyBase.New(contexto.RepositorioBase)
        End Sub

        Public Function BuscarFormaPagamentoId(ByVal codigoFormaPagamento As Integer) As FormaPagamento
            Return ObterEntidade(Of FormaPagamento)(codigoFormaPagamento)
        End Function

        ''' <summary>
        ''' Uses the payment method code as the key of FormaPagamentoBandeira, the same value
        ''' BuscarFormaPagamentoId looks up.
        ''' </summary>
        Public Function BuscarBandeiraFormaPagamento(ByVal codigoFormaPagamento As Integer) As FormaPagamentoBandeira
            Return ObterEntidade(Of FormaPagamentoBandeira)(codigoFormaPagamento)
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.Entities.PDV

    ''' <summary>An entity with its address, as the CPF/CNPJ screen shows it.</summary>
    Public Class EntidadeLocalizacao
        ''' <summary>
        ''' Each property shares its name with a column alias in BuscaEnderecoEntidade's SELECT;
        ''' keep the two in step when renaming.
        ''' </summary>
        Public Property Codigo As Integer
        Public Property Nome As String
        Public Property CpfCnpj As String
        Public Property Endereco As String
        Public Property Numero As String
        Public Property Bairro As String
        Public Property Cep As String
        Public Property Cidade As String
        Public Property Uf As String
    End Class

End Namespace
