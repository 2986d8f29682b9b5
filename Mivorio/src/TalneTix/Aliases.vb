Imports Mivorio.Empresaria.DBO.Repositorios

' TalneTix is the older name of the Mivorio.Empresarial library: the names the callers reach
' through it are the Empresarial classes, with the few members only TalneTix callers use.

Namespace TalneTix.DBO

    ''' <summary>The program's shared repository, under its older name.</summary>
    Public NotInheritable Class RepositorioBaseEmpresarial

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property ObterInstancia As Global.Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial
            Get
                Return Global.Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia
            End Get
        End Property

    End Class

    ''' <summary>The base repository on the program's connection, under its older name.</summary>
    Public Class RepositorioBase
        Inherits Global.Mivorio.Empresarial.Repositorio.RepositorioBase
    End Class

End Namespace

Namespace TalneTix.Repositorio.Cadastros

    ''' <summary>An entity with the address and the state of its city, looked up by CPF/CNPJ.</summary>
    Public Class EntidadeEndereco
        Public Property Codigo As Integer
        Public Property Nome As String
        Public Property Endereco As String
        Public Property UFRG As String
    End Class

    Public Class EntidadeRepositorio
        Inherits Global.Mivorio.Empresarial.Repositorio.Cadastros.EntidadeRepositorio

        ''' <summary>The entity whose CPF/CNPJ is given (digits only or masked), with its city's state; Nothing when none.</summary>
        Public Function ObterEntidadeCpfCnpjJoinEndereco(ByVal cpfCnpj As String) As EntidadeEndereco
            Return Repositorio.BuscarPorQuery(Of EntidadeEndereco)(
                "SELECT E.CD_ENTIDADE AS Codigo, E.DS_ENTIDADE AS Nome, E.DS_ENDERECO AS Endereco, C.DS_UF AS UFRG " &
                "FROM DBO.TBL_ENTIDADES E LEFT JOIN DBO.TBL_ENDERECO_CIDADES C ON C.CD_CIDADE = E.CD_CIDADE " &
                "WHERE REPLACE(REPLACE(REPLACE(E.NR_CPFCNPJ, '.', ''), '-', ''), '/', '') = ?",
                Global.nMivorio.Tools.Utilidades.FormatarCpfCnpj(cpfCnpj))
        End Function

    End Class

End Namespace

Namespace TalneTix.Repositorio.Materiais

    Public Class MaterialRepositorio
        Inherits Global.Mivorio.Empresarial.Repositorio.Materiais.MaterialRepositorio

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

    End Class

End Namespace

Namespace TalneTix.Repositorio.Padroes

    Public Class PadroesRepositorio
        Inherits Global.Mivorio.Empresarial.Repositorio.Padroes.PadroesRepositorio

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

    End Class

End Namespace

Namespace TalneTix.Repositorio.Faturamentos

    Public Class FaturamentoRepositorio
        Inherits Global.Mivorio.Empresarial.Repositorio.Faturamentos.FaturamentoRepositorio

        Public Sub New()
            MyBase.New(Global.Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia)
        End Sub

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

    End Class

End Namespace

Namespace TalneTix.Repositorio.Financeiro

    Public Class FinanceiroRepositorio
        Inherits Global.Mivorio.Empresarial.Repositorio.Financeiro.FinanceiroRepositorio

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

    End Class

End Namespace

Namespace TalneTix.Repositorio.PDV

    Public Class PdvRepositorio
        Inherits Global.Mivorio.Empresarial.Repositorio.PDV.PdvRepositorio

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

    End Class

End Namespace


Namespace TalneTix.BD

    ''' <summary>The services' data context, under its older name.</summary>
    Public Class BancoContexto
        Inherits Global.Mivorio.Empresarial.BD.BancoContexto
    End Class

End Namespace

Namespace TalneTix.Negocios

    ''' <summary>
    ''' The services' container, under its older name: the program's one kernel, with the
    ''' services that only TalneTix callers ask for (their BancoContexto binds itself).
    ''' </summary>
    Public NotInheritable Class IoC

        Private Shared ReadOnly _kernel As New Lazy(Of Ninject.IKernel)(AddressOf Registrar)

        Private Sub New()
        End Sub

        Public Shared ReadOnly Property Kernel As Ninject.IKernel
            Get
                Return _kernel.Value
            End Get
        End Property

        Private Shared Function Registrar() As Ninject.IKernel
            Dim k = Global.Mivorio.Empresarial.Negocios.IoC.Kernel
            If Not k.GetBindings(GetType(Interfaces.IEnvioEmailServico)).Any() Then
                k.Bind(Of Interfaces.IEnvioEmailServico)().To(Of EnvioEmailServico)()
            End If
            If Not k.GetBindings(GetType(Servicos.Interfaces.ITratadorErroTributarioServico)).Any() Then
                k.Bind(Of Servicos.Interfaces.ITratadorErroTributarioServico)().To(Of Servicos.TratadorErroTributarioServico)()
            End If
            Return k
        End Function

    End Class

End Namespace

Namespace TalneTix.Utilitarios

    ''' <summary>The text helpers, under their older name.</summary>
    Public NotInheritable Class UtilitarioTexto

        Private Sub New()
        End Sub

        Public Shared Function RemoverAcentos(ByVal texto As String) As String
            Return Global.Mivorio.Empresarial.Utilitarios.UtilitarioTexto.RemoverAcentos(texto)
        End Function

    End Class

End Namespace

Namespace TalneTix.BD.Tabelas

    ''' <summary>The system-wide default settings, under their older name.</summary>
    Public Class ConfiguracoesPadraoSistema
        Inherits Global.Mivorio.Empresarial.Entities.Padroes.ConfiguracoesPadraoSistema
    End Class

End Namespace

Namespace TalneTix.Enumerador

    ''' <summary>The origins of the accounting entries that TalneTix callers name, with the program's values.</summary>
    Public Enum OrigemContabilizacao
        ContaCorrenteLancamentoDiarioSaida = Global.Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContaCorrenteLancamentoDiarioSaida
        ContaCorrenteLancamentoDiarioEntrada = Global.Mivorio.Empresarial.Enumerador.OrigemContabilizacao.ContaCorrenteLancamentoDiarioEntrada
    End Enum

End Namespace

Namespace TalneTix.Entities.Faturamento.Enumeradores

    ''' <summary>The payment kinds that TalneTix callers name, with the program's values.</summary>
    Public Enum TipoPagamento
        AVista = Global.Mivorio.Empresarial.Entities.Faturamento.Enumeradores.TipoPagamento.AVista
        Prazo = Global.Mivorio.Empresarial.Entities.Faturamento.Enumeradores.TipoPagamento.Prazo
        Outros = Global.Mivorio.Empresarial.Entities.Faturamento.Enumeradores.TipoPagamento.Outros
    End Enum

End Namespace

Namespace TalneTix.Dominio.ObjetosDeValor.ImportacaoDados

    ''' <summary>The records of the data import, under their older names.</summary>
    Public Class ImportacaoEntidade
        Inherits Global.Mivorio.Empresarial.Dominio.ObjetosDeValor.ImportacaoDados.ImportacaoEntidade
    End Class

    Public Class ImportacaoLancamentoParcelas
        Inherits Global.Mivorio.Empresarial.Dominio.ObjetosDeValor.ImportacaoDados.ImportacaoLancamentoParcelas
    End Class

    Public Class ImportacaoDesdobramentoCustos
        Inherits Global.Mivorio.Empresarial.Dominio.ObjetosDeValor.ImportacaoDados.ImportacaoDesdobramentoCustos
    End Class

End Namespace

Namespace TalneTix.Servico.ImportacaoDados

    ''' <summary>The writer of the imported data, under its older name.</summary>
    Public Class ImportarDados
        Inherits Global.Mivorio.Empresarial.Servico.ImportacaoDados.ImportarDados
    End Class

End Namespace

Namespace TalneTix.DBO

    ''' <summary>The connection data of the tax system's database, under its older name.</summary>
    Public Class GerenciadorFirebirdPostgreSql
        Inherits Global.Mivorio.Empresarial.IntegracaoTributario.GerenciadorFirebirdPostgreSql
    End Class

End Namespace

Namespace TalneTix.Negocios.Fcp

    ''' <summary>The FCP (poverty fund) rates and values, under their older name.</summary>
    Public Class FcpServico
        Inherits Global.Mivorio.Empresarial.Negocios.Fcp.FcpServico

        Public Sub New(ByVal contexto As Global.Mivorio.Empresarial.BD.BancoContexto, ByVal codigoFilial As Long, ByVal codigoEmpresa As Long)
            MyBase.New(contexto, codigoFilial, codigoEmpresa)
        End Sub

    End Class

End Namespace

Namespace TalneTix.BD.Tabelas

    ''' <summary>A daily entry of a cash account, with the amount it takes out.</summary>
    Public Class ContaCorrenteLancamentoDiario
        Inherits Global.Mivorio.Empresarial.Entities.Financeiro.LancamentoDiario

        <System.ComponentModel.DataAnnotations.Schema.Column("VL_SAIDA")> Public Property ValorSaida As Decimal?
    End Class

End Namespace

Namespace TalneTix.Bibliotecas.Criptografias

    ''' <summary>The cipher of the stored passwords, under its older name.</summary>
    Public Class CriptografiaServico
        Inherits Global.Mivorio.Empresarial.Bibliotecas.Criptografias.CriptografiaServico
    End Class

End Namespace
