' Holds NFS-e settings and two private helpers that share the nfse_Rps instance. GetAssinaturaRsa
' signs a string with the private key of the certificate named in nfse_Rps and returns the
' signature as Base64. GetTipoTributacaoMunicipio maps a municipality code and an operation number
' to a one-letter taxation code.
Imports System
Imports System.Linq
Imports System.Security.Cryptography
Imports System.Security.Cryptography.Xml
Imports System.Text

Partial Public Class nfse_proprio

#Region "Tags Fora dos Grupos e em nível de CTe"

    Public Ds_Software_NFSE As String = "", Cod_Rais_Municipio As String = "", Cod_Lancamento As String = "", Nr_Ambiente_NFSE As String = "",
           Ds_Chave_Acesso_NFSE As String = "", Ds_URL_NFSE As String = ""
    Dim Nr_CPF_Responsavel As String
    Public Ds_Senha_NFSE As String
    Dim Ds_Codigo_Cidade_NFSE As String
    Dim Ds_Cidade_NFSE As String
    Dim Ds_UF_NFSE As String
    Dim Nr_IM_Filial As String
#End Region

    ''' <summary>
    ''' Supplies the certificate name and the Busca_X509 lookup that GetAssinaturaRsa calls each
    ''' time it signs.
    ''' </summary>
    Public nfse_Rps As New nfse

    Private Function GetAssinaturaRsa(ByVal dados_Assinatura As String) As String
        Dim Certificado As X509Certificates.X509Certificate2 = nfse_Rps.Busca_X509(nfse_Rps.Ds_Nome_Certificado)

        'Obtendo chave privada
        Dim key As RSAPKCS1SignatureFormatter = New RSAPKCS1SignatureFormatter(TryCast(Certificado.PrivateKey, System.Security.Cryptography.RSACryptoServiceProvider))
        ' ASCIIEncoding replaces any non-ASCII character with '?', so accented text is signed in
        ' that altered form.
        Dim byteData As Byte() = (New ASCIIEncoding).GetBytes(dados_Assinatura)
        key.SetHashAlgorithm("SHA1")
        ' The hash is computed here, and the formatter was told SHA1 so that the PKCS#1 signature
        ' names the same algorithm.
        Dim hash__1 As Byte() = New SHA1CryptoServiceProvider().ComputeHash(byteData)
        'Assinar o a mensagem
        byteData = key.CreateSignature(hash__1)
        Return Convert.ToBase64String(byteData)

    End Function

    Private Function GetTipoTributacaoMunicipio(ByVal codigoMunicipio As String, ByVal naturezaOperacao As Integer) As String
        Dim retorno = "T"
        Dim codMunReceRibeirao As Integer = 3550308
        Dim tiposTributacaoRibeirao As New Dictionary(Of Integer, String) From {
            {1, "T"},
            {2, "F"},
            {3, "A"},
            {4, "B"},
            {5, "D"},
            {6, "M"},
            {7, "N"},
            {8, "R"},
            {9, "S"},
            {10, "X"},
            {11, "V"},
            {12, "P"}
        }

        Dim tiposTributacaoOutras As New Dictionary(Of Integer, String) From {
            {1, "T"},
            {2, "F"},
            {3, "I"},
            {5, "J"}
        }

        ' CDbl throws on a non-numeric code. For example, operation 4 with code 3550308 gives "B",
        ' while with any other code 4 is missing from the second table and the default "T" is
        ' returned.
        If CDbl(codigoMunicipio) = codMunReceRibeirao Then
            If tiposTributacaoRibeirao.ContainsKey(naturezaOperacao) Then
                retorno = tiposTributacaoRibeirao(naturezaOperacao)
            End If
        Else
            If tiposTributacaoOutras.ContainsKey(naturezaOperacao) Then
                retorno = tiposTributacaoOutras(naturezaOperacao)
            End If
        End If

        Return retorno
    End Function

End Class
