Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Linq.Expressions
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.Repositorio

Namespace Mivorio.Empresarial.BD

    ''' <summary>
    ''' The data context of the services: reads and inserts the mapped classes ([Table]/[Column])
    ''' on the program's shared connection. Conditions are given as lambdas over the class.
    ''' </summary>
    Public Class BancoContexto
        Inherits RepositorioBasico

        Public Sub New()
            MyBase.New(RepositorioBaseEmpresarial.ObterInstancia)
        End Sub

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        ''' <summary>The base repository the context reads and writes through.</summary>
        Public ReadOnly Property RepositorioBase As RepositorioBaseAdodb
            Get
                Return Repositorio
            End Get
        End Property

        ''' <summary>Every row of T's table that satisfies the condition (all of them without one).</summary>
        Public Function BuscarTodosRegistros(Of T)(Optional ByVal condicao As Expression(Of Func(Of T, Boolean)) = Nothing) As List(Of T)
            Dim registros = Repositorio.BuscarTodosPorQuery(Of T)(RepositorioBaseAdodb.SqlSelecao(GetType(T)))
            Return If(condicao Is Nothing, registros, registros.Where(condicao.Compile()).ToList())
        End Function

        Public Function BuscarUmRegistro(Of T)(ByVal condicao As Expression(Of Func(Of T, Boolean))) As T
            Return BuscarTodosRegistros(condicao).FirstOrDefault()
        End Function

        Public Sub Inserir(ByVal registro As Object)
            InserirEntidade(registro)
        End Sub

        Public Function InserirERetornarId(ByVal registro As Object) As Integer
            Return InserirEntidade(registro)
        End Function

    End Class

End Namespace

Namespace Mivorio.Empresarial.BD.Tabelas

    ''' <summary>An operation nature (CME) of the products (TBL_CME).</summary>
    <Table("TBL_CME", Schema:="DBO")>
    Public Class NaturezaMaterial
        <Key><Column("CD_CME")> Public Property Codigo As Integer
        <Column("DS_CME")> Public Property Descricao As String
    End Class

End Namespace

Namespace Mivorio.Empresarial.BD.Tabelas.Finaceiro

    ''' <summary>The card brand (NF-e tBand) a payment method is paid with (TBL_FINANCEIRO_FORMAS_PAGAMENTO).</summary>
    <Table("TBL_FINANCEIRO_FORMAS_PAGAMENTO", Schema:="DBO")>
    Public Class FormaPagamentoBandeira
        <Key><Column("CD_FORMA_PAGAMENTO")> Public Property CodigoFormaPagamento As Integer
        <Column("NR_BANDEIRA_CARTAO_NFE")> Public Property CodigoBandeira As String

        ''' <summary>The brand's name, from the NF-e code (01 Visa … 99 Outros).</summary>
        <NotMapped> Public ReadOnly Property DescricaoBandeira As String
            Get
                Select Case If(CodigoBandeira, "").Trim().PadLeft(2, "0"c)
                    Case "01" : Return "Visa"
                    Case "02" : Return "Mastercard"
                    Case "03" : Return "American Express"
                    Case "04" : Return "Sorocred"
                    Case "05" : Return "Diners Club"
                    Case "06" : Return "Elo"
                    Case "07" : Return "Hipercard"
                    Case "08" : Return "Aura"
                    Case "09" : Return "Cabal"
                    Case "00" : Return Nothing
                    Case Else : Return "Outros"
                End Select
            End Get
        End Property
    End Class

End Namespace

Namespace Mivorio.Empresarial.BD

    ''' <summary>An entity as the data imports register it (TBL_ENTIDADES with its audit columns).</summary>
    Public Class Entidade
        Inherits Entities.Entidades.Entidade
        <Column("X_CLIENTE")> Public Property Cliente As Boolean
        <Column("NR_INSCMUNICIPAL")> Public Property InscricaoMunicipal As String
        <Column("CD_FILIAL")> Public Property CodigoFilial As Integer?
        <Column("CD_USUARIO")> Public Property CodigoUsuario As Integer?
        <Column("CD_USUARIOAT")> Public Property CodigoUsuarioAtualizou As Integer?
        <Column("DT_CADASTRO")> Public Property DataCadastro As Date?
        <Column("DT_ATUALIZACAO")> Public Property DataAtualizacao As Date?
    End Class

    ''' <summary>A city (TBL_ENDERECO_CIDADES), found by its IBGE code.</summary>
    Public Class Cidade
        Inherits Entities.Entidades.Cidade
    End Class

End Namespace

Namespace Mivorio.Empresarial.BD.Tabelas.Finaceiro

    ''' <summary>A transfer between two accounts with the document, currency and accounting table the imports give it.</summary>
    Public Class ContaCorrenteTransferencia
        Inherits Entities.Financeiro.ContaCorrenteTransferencia
        <Column("CD_MOEDA")> Public Property CodigoMoeda As Integer?
        <Column("VL_MOEDA")> Public Property ValorMoeda As Decimal
        <Column("DS_REFERENTE")> Public Property Referente As String
        <Column("NR_DOCUMENTO")> Public Property NumeroDocumento As String
        <Column("NR_CHEQUE")> Public Property NumeroCheque As String
        <Column("CD_TABELA_CONTABIL")> Public Property TabelaContabil As Integer?
    End Class

End Namespace
