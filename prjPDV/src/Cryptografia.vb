' Encrypts and decrypts text with Triple DES, and builds a hex digest from an encryption made with
' a second key. Both keys are MD5 hashes of the two key strings set in the constructor. Each
' private routine sets the Key and Mode of the shared des instance before use, so no call depends
' on an earlier one. Text passes through ASCII bytes, then the cipher, then Base64, and any error
' yields an empty string.
Imports System.Security.Cryptography

Public Class Cryptografia
    Dim myKey As String
    Dim myKeyHash As String
    Dim des As TripleDESCryptoServiceProvider
    Dim hashmd5 As MD5CryptoServiceProvider

    Sub New()
        des = New TripleDESCryptoServiceProvider
        hashmd5 = New MD5CryptoServiceProvider
        myKey = "CHAVE_CRIPTOGRAFIA_PLACEHOLDER"
        myKeyHash = "CHAVE_HASH_PLACEHOLDER"
    End Sub

    ''' <summary>
    ''' Operacao True encrypts and False decrypts; any exception becomes "".
    ''' </summary>
    Function clsCrypto(texto As String, Operacao As Boolean) As String
        Try
            Select Case Operacao
                Case True
                    clsCrypto = Cifra(texto)
                Case False
                    clsCrypto = DeCifra(texto)
            End Select
        Catch ex As Exception
            clsCrypto = ""
        End Try
    End Function

    Function clsCryptHash(texto As String)
        clsCryptHash = CifraHash(texto)
    End Function

    Private Function DeCifra(texto As String) As String
        Dim arrayByte() As Byte
        Dim cryptoTransform As ICryptoTransform
        Dim strTextoDecifrado As String

        Try
            ' MD5 yields 16 bytes, which is a valid Triple DES key length.
            des.Key = hashmd5.ComputeHash((System.Text.Encoding.ASCII.GetBytes(myKey)))
            des.Mode = CipherMode.ECB
            cryptoTransform = des.CreateDecryptor
            ' texto must be Base64 produced by Cifra with the same key; bad Base64 or a padding
            ' mismatch falls to the catch and returns "".
            arrayByte = Convert.FromBase64String(texto)
            strTextoDecifrado = System.Text.Encoding.ASCII.GetString(cryptoTransform.TransformFinalBlock(arrayByte, 0, arrayByte.Length))
            Return strTextoDecifrado
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function Cifra(texto As String) As String
        Dim arrayByte() As Byte
        Dim cryptoTransform As ICryptoTransform

        Try
            des.Key = hashmd5.ComputeHash((System.Text.Encoding.ASCII.GetBytes(myKey)))
            des.Mode = CipherMode.ECB
            cryptoTransform = des.CreateEncryptor()
            Dim encoding As New System.Text.ASCIIEncoding()
            ' ASCII encoding turns non-ASCII characters into '?', so they do not survive a round
            ' trip.
            arrayByte = System.Text.ASCIIEncoding.ASCII.GetBytes(texto)
            Return Convert.ToBase64String(cryptoTransform.TransformFinalBlock(arrayByte, 0, arrayByte.Length))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function CifraHash(texto As String) As String
        Dim arrayByte() As Byte
        Dim cryptoTransform As ICryptoTransform

        Try
            des.Key = hashmd5.ComputeHash((System.Text.Encoding.ASCII.GetBytes(myKeyHash)))
            des.Mode = CipherMode.ECB
            cryptoTransform = des.CreateEncryptor()
            Dim encoding As New System.Text.ASCIIEncoding()
            arrayByte = System.Text.ASCIIEncoding.ASCII.GetBytes(texto)
            ' Encrypts with the hash key, Base64-encodes the result, MD5-hashes its ASCII bytes,
            ' then hex-formats it: 32 characters on success.
            Return GetString(hashmd5.ComputeHash(System.Text.ASCIIEncoding.ASCII.GetBytes(Convert.ToBase64String(cryptoTransform.TransformFinalBlock(arrayByte, 0, arrayByte.Length)))))
        Catch ex As Exception
            Return ""
        End Try
    End Function

    Private Function GetString(ByVal bytes() As Byte)
        ' "X2" writes two uppercase hex digits per byte, so 10 becomes "0A".
        Return String.Join("", bytes.Select(Function(b) b.ToString("X2")))
    End Function

End Class
