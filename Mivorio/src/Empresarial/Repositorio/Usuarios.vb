' Handles user data: users by key, active users by login or code, the stored password, and
' per-user shortcut keys. The shortcut keys are created with fixed defaults the first time a user
' without a row reads them. All access goes through the repository given to the constructor.
Imports Mivorio.Empresaria.DBO.Repositorios
Imports Mivorio.Empresarial.Entities.Usuarios

Namespace Mivorio.Empresarial.Repositorio.Usuarios

    Public Class UsuarioRepositorio
        Inherits RepositorioBasico

        Public Sub New(ByVal repositorio As RepositorioBaseAdodb)
            MyBase.New(repositorio)
        End Sub

        Public Function ObterUsuario(ByVal codigoUsuario As Integer) As Usuario
            Return ObterEntidade(Of Usuario)(codigoUsuario)
        End Function

        ''' <summary>The active user whose login (or, when numeric, whose code) is the one typed.</summary>
        Public Function ObterUsuarioAtivo(ByVal login As String) As Usuario
            If IsNumeric(login) Then
                ' Numeric text is taken only as a user code. For example, "42" finds user 42,
                ' never a login spelled "42". Inactive users give Nothing.
                Return ObterEntidades(Of Usuario)("CD_CODUSUARIO = ? AND X_ATIVO = 1", CInt(login)).FirstOrDefault()
            End If
            ' Matches the login exactly as typed, among active users only.
            Return ObterEntidades(Of Usuario)("DS_LOGIN = ? AND X_ATIVO = 1", login).FirstOrDefault()
        End Function

        ''' <summary>The stored (ciphered) password of the user.</summary>
        Public Function ObterSenhaCifrada(ByVal codigoUsuario As Integer) As String
            ' Returns the column as stored. Any comparison with a typed password is left to the
            ' caller.
            Return Repositorio.BuscarPorQuery(Of String)("SELECT DS_SENHA FROM DBO.TBL_USUARIOS WHERE CD_CODUSUARIO = ?", codigoUsuario)
        End Function

        ''' <summary>
        ''' The user's shortcut keys; a user with no row first gets the default keys.
        ''' </summary>
        Public Function ObterTeclasConfiguracao(ByVal codigoUsuario As Integer) As TeclasUsuario
            Dim teclas = ObterEntidades(Of TeclasUsuario)("CD_USUARIO = ?", codigoUsuario).FirstOrDefault()
            If teclas Is Nothing Then
                ' Inserts the row with fixed default values, so later reads for this user find it.
                Repositorio.ExecutarComando("INSERT INTO DBO.TBL_TECLAS_USUARIO (CD_USUARIO, CD_NOVO, CD_EDITAR, CD_EXCLUIR, CD_PESQUISAR, CD_IMPRIMIR, CD_SALVAR, CD_CANCELAR, CD_AJUDA, CD_INFOTAB, CD_SAIR, CD_CAMPO_PESQ) VALUES (?, 112, 113, 114, 115, 122, 117, 118, 119, 120, 121, 116)", codigoUsuario)
                ' First, not FirstOrDefault, because the row was just inserted. If the insert left
                ' no matching row, First throws.
                teclas = ObterEntidades(Of TeclasUsuario)("CD_USUARIO = ?", codigoUsuario).First()
            End If
            Return teclas
        End Function

    End Class

End Namespace
