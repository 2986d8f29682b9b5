Imports System.Security.Cryptography
Imports System.Text

Namespace Mivorio.Empresarial.Bibliotecas.Criptografias

    ''' <summary>
    ''' Ciphers the passwords the system stores (user passwords in TBL_USUARIOS.DS_SENHA and the
    ''' database password of the saved connection string). Same cipher and key as the program's
    ''' Cryptografia.clsCrypto(texto, True), so both screens check the same stored passwords.
    ''' </summary>
    Public Class CriptografiaServico

        Private Const Chave As String = "CHAVE_CRIPTOGRAFIA_PLACEHOLDER"

        Private Shared Function CriarAlgoritmo() As TripleDESCryptoServiceProvider
            Dim des As New TripleDESCryptoServiceProvider
            des.Key = New MD5CryptoServiceProvider().ComputeHash(Encoding.ASCII.GetBytes(Chave))
            des.Mode = CipherMode.ECB
            Return des
        End Function

        Public Function Cifra(ByVal texto As String) As String
            Dim dados = Encoding.ASCII.GetBytes(If(texto, ""))
            Using des = CriarAlgoritmo()
                Return Convert.ToBase64String(des.CreateEncryptor().TransformFinalBlock(dados, 0, dados.Length))
            End Using
        End Function

        Public Function Decifra(ByVal textoCifrado As String) As String
            If String.IsNullOrEmpty(textoCifrado) Then Return String.Empty
            Dim dados = Convert.FromBase64String(textoCifrado)
            Using des = CriarAlgoritmo()
                Return Encoding.ASCII.GetString(des.CreateDecryptor().TransformFinalBlock(dados, 0, dados.Length))
            End Using
        End Function

    End Class

End Namespace
