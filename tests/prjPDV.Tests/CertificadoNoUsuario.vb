Imports System.Security.Cryptography.X509Certificates
Imports Xunit

''' <summary>
''' A signing certificate in the user's store while it lives (a class fixture: the NFC-e branch's):
''' self-signed with openssl, its key and itself put in Mono's stores by certmgr, where the program
''' finds them; Dispose takes both away. The tools run without MONO_IOMAP (under it Mono's store
''' folder My meets its namesake MY).
''' </summary>
Public NotInheritable Class CertificadoNoUsuario
    Implements IDisposable

    Private Shared ReadOnly Chaves As String = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), ".mono", "keypairs")
    Private Shared ReadOnly Pasta As String = IO.Path.Combine(IO.Path.GetTempPath(), "pdv_certificado")
    Private Certificado As X509Certificate2

    Private Shared Sub Rodar(Comando As String, Argumentos As String)
        Dim Inicio As New ProcessStartInfo(Comando, Argumentos) With {.WorkingDirectory = Pasta, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True}
        Inicio.EnvironmentVariables.Remove("MONO_IOMAP")
        Using Processo = Process.Start(Inicio)
            Processo.StandardOutput.ReadToEnd()
            Processo.StandardError.ReadToEnd()
            Processo.WaitForExit()
            Assert.Equal(0, Processo.ExitCode)
        End Using
    End Sub

    Public Sub New()
        Me.New("NFCE TESTE PDV")
    End Sub

    ' Mono's store does not give back the key of some of the keys openssl makes (about one in
    ' forty, always the same for a key): the certificate is then made again.
    Friend Sub New(Nome As String)
        IO.Directory.CreateDirectory(Pasta)
        ' One that a run ended before its Dispose (Mono crashed) left behind goes first.
        Dim Antigos As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        Antigos.Open(OpenFlags.ReadWrite)
        Antigos.RemoveRange(Antigos.Certificates.Find(X509FindType.FindBySubjectName, Nome, False))
        Antigos.Close()
        For Tentativa = 1 To 5
            Rodar("openssl", "req -x509 -newkey rsa:2048 -nodes -keyout chave.pem -out cert.pem -days 30 -subj ""/CN=" & Nome & "/O=PDV"" -addext keyUsage=digitalSignature")
            Rodar("openssl", "pkcs12 -export -in cert.pem -inkey chave.pem -out cert.pfx -passout pass:teste -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1")
            Rodar("openssl", "x509 -in cert.pem -outform der -out cert.cer")
            Rodar("certmgr", "-importKey -c -p teste My cert.pfx")
            Rodar("certmgr", "-add -c My cert.cer")
            Certificado = New X509Certificate2(IO.Path.Combine(Pasta, "cert.cer"))
            Dim Loja As New X509Store(StoreName.My, StoreLocation.CurrentUser)
            Loja.Open(OpenFlags.ReadOnly)
            Dim Guardado = Loja.Certificates.Find(X509FindType.FindByThumbprint, Certificado.Thumbprint, False)
            Loja.Close()
            If Guardado.Count > 0 AndAlso Guardado(0).HasPrivateKey Then Exit For
            Dispose()
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dim Loja As New X509Store(StoreName.My, StoreLocation.CurrentUser)
        Loja.Open(OpenFlags.ReadWrite)
        Loja.Remove(Certificado)
        Loja.Close()
        ' Its key pair, by its modulus (other runs may be adding theirs meanwhile).
        Dim Modulo = Convert.ToBase64String(CType(Certificado.PublicKey.Key, Security.Cryptography.RSA).ExportParameters(False).Modulus)
        For Each Chave In IO.Directory.GetFiles(Chaves).Where(Function(f) IO.File.ReadAllText(f).Contains("<Modulus>" & Modulo & "<"))
            IO.File.Delete(Chave)
        Next
    End Sub
End Class
