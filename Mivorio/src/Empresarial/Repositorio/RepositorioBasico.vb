Imports System.ComponentModel.DataAnnotations
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Reflection
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.DBO

Namespace Mivorio.Empresarial.Repositorio

    ''' <summary>
    ''' Base of the typed repositories: they read and write through the base repository they are
    ''' given. Entities name their table with [Table] and their columns with [Column]; the key is
    ''' the [Key] property.
    ''' </summary>
    Public MustInherit Class RepositorioBasico

        Protected ReadOnly Repositorio As RepositorioBaseAdodb

        Protected Sub New(ByVal repositorio As RepositorioBaseAdodb)
            Me.Repositorio = repositorio
        End Sub

        Public Function ExecutarComando(ByVal sql As String) As Integer
            Return Repositorio.ExecutarComando(sql)
        End Function

        ''' <summary>The entity whose key equals codigo.</summary>
        Public Function ObterEntidade(Of T)(ByVal codigo As Integer) As T
            Return Repositorio.BuscarPorQueryGerador(Of T)(codigo)
        End Function

        ''' <summary>The first entity that the filter (an SQL condition) selects.</summary>
        Public Function ObterEntidade(Of T)(ByVal filtro As String) As T
            Return Repositorio.BuscarPorQueryGerador(Of T)(filtro)
        End Function

        Protected Function ObterEntidades(Of T)(ByVal filtro As String, ByVal ParamArray parametros() As Object) As List(Of T)
            Return Repositorio.BuscarTodosPorQuery(Of T)(String.Format("{0} WHERE {1}", RepositorioBaseAdodb.SqlSelecao(GetType(T)), filtro), parametros)
        End Function

        ''' <summary>Inserts the entity (its key left to the table) and returns the new key.</summary>
        Protected Function InserirEntidade(ByVal entidade As Object) As Integer
            Dim tipo = entidade.GetType()
            Dim colunas As New List(Of String), valores As New List(Of Object)
            For Each prop In RepositorioBaseAdodb.PropriedadesMapeadas(tipo)
                If prop.GetCustomAttribute(Of KeyAttribute)() IsNot Nothing Then Continue For
                colunas.Add(RepositorioBaseAdodb.NomeColuna(prop))
                valores.Add(prop.GetValue(entidade, Nothing))
            Next
            SyncLock Repositorio.Conexao
                Repositorio.ExecutarComando(String.Format("INSERT INTO {0} ({1}) VALUES ({2})", RepositorioBaseAdodb.NomeTabela(tipo), String.Join(", ", colunas),
                                                          String.Join(", ", Enumerable.Repeat("?", colunas.Count))), valores.ToArray())
                Return Repositorio.BuscarPorQuery(Of Integer)("SELECT @@IDENTITY")
            End SyncLock
        End Function

        ''' <summary>Inserts the entity and returns its new key.</summary>
        Public Function CadastrarEntidade(Of T)(ByVal entidade As T) As Integer
            Return InserirEntidade(entidade)
        End Function

        ''' <summary>
        ''' Writes every mapped column of the entity to its row, found by its key and, when given,
        ''' by the extra SQL condition.
        ''' </summary>
        Public Sub AtualizarEntidade(Of T)(ByVal entidade As T, Optional ByVal condicao As String = "")
            AtualizarEntidadeMapeada(entidade, condicao)
        End Sub

        Private Sub AtualizarEntidadeMapeada(ByVal entidade As Object, ByVal condicao As String)
            Dim tipo = entidade.GetType()
            Dim colunas As New List(Of String), valores As New List(Of Object)
            Dim chave As PropertyInfo = Nothing
            For Each prop In RepositorioBaseAdodb.PropriedadesMapeadas(tipo)
                If prop.GetCustomAttribute(Of KeyAttribute)() IsNot Nothing Then chave = prop : Continue For
                colunas.Add(RepositorioBaseAdodb.NomeColuna(prop) & " = ?")
                valores.Add(prop.GetValue(entidade, Nothing))
            Next
            valores.Add(chave.GetValue(entidade, Nothing))
            Repositorio.ExecutarComando(String.Format("UPDATE {0} SET {1} WHERE {2} = ?{3}", RepositorioBaseAdodb.NomeTabela(tipo), String.Join(", ", colunas), RepositorioBaseAdodb.NomeColuna(chave),
                                                      If(String.IsNullOrWhiteSpace(condicao), "", " AND " & condicao)), valores.ToArray())
        End Sub

    End Class

    ''' <summary>A base repository on the program's shared connection.</summary>
    Partial Public Class RepositorioBase
        Inherits RepositorioBaseAdodb

        Public Sub New()
            MyBase.New(RepositorioBaseEmpresarial.ObterInstancia.Conexao)
        End Sub

    End Class

End Namespace

Namespace Mivorio.Empresarial.Repositorio

    ''' <summary>The same base repository on the shared connection, under the name some screens use.</summary>
    Public Class RepositorioEmpresarial
        Inherits RepositorioBase
    End Class

End Namespace
