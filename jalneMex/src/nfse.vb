Imports System.Security.Cryptography.X509Certificates
Imports System.Xml
Imports System.Xml.Schema

''' <summary>
''' The NFS-e (RPS) service of a sales note: the caller sets Nr_Documento and Cod_Lancamento,
''' picks the certificate and the environment, then builds, validates and sends the files under
''' the application folder's NFSe directory. The certificate, web-service and environment lookups
''' are the ones Estoque_RZ and nfse_proprio already hold.
''' </summary>
Public Class nfse
    Public Cod_Lancamento As String = ""
    Public Nr_Documento As String = ""
    Public Ds_Nome_Certificado As String = ""
    Public Cod_Rais_Municipio As String = ""
    Public Erros As String = ""

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Opens the caller's connection, creates the NFSe working folders and reads the branch's
    ''' municipality code (CD_RAIS_FILIAL), which the callers read right after creating this.
    ''' </summary>
    Public Sub New(ByVal _Conexao As Conexao)
        Try
            _Conexao.Conectar(True)

            For Each Pasta In {"Assinadas", "Canceladas", "Enviadas", "Geradas", "Lotes", "Schemas", "Validacao"}
                If Not System.IO.Directory.Exists(My.Application.Info.DirectoryPath & "\NFSe\" & Pasta) Then
                    System.IO.Directory.CreateDirectory(My.Application.Info.DirectoryPath & "\NFSe\" & Pasta)
                End If
            Next

            Cod_Rais_Municipio = Busca_Campo_Tabela("", "CD_RAIS_FILIAL", "SEL_EMPRESAS_FILIAIS", "CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial, "")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Public Function Busca_X509(ByVal Ds_Nome_Certificado As String) As X509Certificate2
        Return New Estoque_RZ().Busca_X509(Ds_Nome_Certificado)
    End Function

    Public Function Busca_Nome_X509() As String
        Return New Estoque_RZ().Busca_Nome_X509()
    End Function

    ''' <summary>Reads DS_SCHEMA and DS_URL of the service from TBL_PDV_CONFIGURACOES_FISCO_WEBSERVICE.</summary>
    Public Function WebService(ByVal Ds_Servico As String, ByRef Ds_Schema As String, ByRef Ds_URL As String, Optional ByVal X_Mostrar_Mensagem As Boolean = True) As Boolean
        Return New Estoque_RZ().WebService(Ds_Servico, Ds_Schema, Ds_URL, X_Mostrar_Mensagem)
    End Function

    ''' <summary>NR_AMBIENTE of TBL_NFSE_CONFIGURACOES for the current branch ("2", homologação, when none).</summary>
    Public Function Ambiente_NFSE() As String
        Return New nfse_proprio().Ambiente_NFSE()
    End Function

    ''' <summary>
    ''' Validates the XML file against the schema. Nr_Tela_NFSe 0 shows the errors in a message
    ''' box; any other value leaves them in Erros. Returns False on schema errors and on any
    ''' exception.
    ''' </summary>
    Public Function ValidaXml(ByVal arquivoXml As String, ByVal arquivoSchema As String, ByVal Ds_Software_NFSE As String, Optional ByVal Nr_Tela_NFSe As Long = 0) As Boolean
        Try
            Dim Mensagens As New System.Text.StringBuilder
            Dim Total As Integer = 0
            Dim Configuracao As New XmlReaderSettings With {.ValidationType = ValidationType.Schema}
            Configuracao.Schemas.Add(Nothing, arquivoSchema)
            AddHandler Configuracao.ValidationEventHandler,
                Sub(sender As Object, args As ValidationEventArgs)
                    Mensagens.Append("Linha: " & args.Exception.LineNumber & "    Posição: " & args.Exception.LinePosition & "  -  " & args.Message & vbCr)
                    Total += 1
                End Sub

            Using Leitor = XmlReader.Create(arquivoXml, Configuracao)
                Do While Leitor.Read()
                Loop
            End Using

            If Total = 0 Then Return True

            Dim Texto As String = "FALHA NA VALIDAÇÃO DA NFS-e [" & Ds_Software_NFSE & "]" & vbCr & vbCr & vbCr & "TOTAL DE ERROS: " & CStr(Total) & vbCr & Mensagens.ToString()
            If Nr_Tela_NFSe = 0 Then
                MsgBox(Texto, MsgBoxStyle.Critical, My.Application.Info.Title)
            Else
                Erros = Texto
            End If
            Return False
        Catch ex As Exception
            MsgBox("FALHA NA VALIDAÇÃO DA NFS-e" + vbCrLf + "Descrição da Falha: " & ex.Message, MsgBoxStyle.Critical, My.Application.Info.Title)
            Return False
        End Try
    End Function

End Class
