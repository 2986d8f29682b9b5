' Shared helper routines for the application: they look up branch tax rates and NF-e/NFS-e codes
' in the database, fill lookup controls, retry ADODB opens after deadlocks, sign XML with an X509
' certificate, load each user's shortcut keys and read the server clock. Most queries use the
' global connection CnBanco, retornarValorConsulta or the RepositorioBaseEmpresarial singleton.
' Most failures are reported through Trata_Erros rather than thrown. Callers then get a default
' value (0, "" or Nothing) instead of an exception. Shortcut keys are stored as virtual-key codes
' 112–123 (F1–F12), and Busca_CodTecla and Busca_Descricao_Tecla convert between those codes and
' their names.
Imports System.Text
Imports ADODB
Imports System.Security.Cryptography.X509Certificates
Imports Mivorio.Empresarial.BD
Imports System.Security.Cryptography.Xml
Imports System.Xml
Imports nMivorio.Utils
Imports Mivorio.GeradorArquivoTexto

Partial Public Module Funcoes


    ''' <summary>
    ''' Uses the global Codigo_Empresa and Codigo_Filial to find the current branch's city; the
    ''' codigoServico argument only picks the service row. Returns "" when the rate is missing,
    ''' blank or whitespace; otherwise it returns the stored text untrimmed.
    ''' </summary>
    Public Function BuscarAliquotaIssServicoFilial(codigoServico As Integer) As String
        Dim cidadeFilial As Integer = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)($"SELECT CD_CIDADE FROM TBL_EMPRESAS_FILIAIS INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE WHERE CD_EMPRESA = {Codigo_Empresa} AND TBL_EMPRESAS_FILIAIS.CD_FILIAL = {Codigo_Filial}")
        Dim aliquotaIss = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)($"SELECT ISNULL(AL_ISS, '') AS DS_CODIGO_TRIBUTACAO_NFSE FROM TBL_MATERIAIS_SERVICOS_ALIQUOTA_ISS_FILIAL WHERE CD_SERVICO = {codigoServico} AND CD_CIDADE = {cidadeFilial}")
        ' When the query returns Nothing, ?.Trim also yields Nothing, and VB string equality
        ' treats Nothing as "", so that case also lands in the first branch.
        If aliquotaIss?.Trim = "" Then
            Return ""
        Else
            Return aliquotaIss
        End If
    End Function

    ''' <summary>
    ''' Counts log rows for the nature code dated between the two days, inclusive. Both dates are
    ''' parsed with CDate under the current culture and rewritten as yyyy-MM-dd, so "05/03/2024"
    ''' becomes '2024-03-05' on a dd/MM culture. Returns 0 when the query yields nothing.
    ''' </summary>
    Public Function ObterNaturezaCstAlterada(ByVal codigoNatureza As Integer, ByVal dataInicial As String, dataFinal As String) As Integer
        Return retornarValorConsulta(Of Integer)($"SELECT COUNT(*) FROM TBL_LOG_CST_NATUREZA WHERE CODIGO_NATUREZA = {codigoNatureza} AND DATA_ALTERACAO >= '{format(CDate(dataInicial), "yyyy-MM-dd")}' AND DATA_ALTERACAO <= '{format(CDate(dataFinal), "yyyy-MM-dd")}' ", 0, False)
    End Function

    ''' <summary>
    ''' Only builds the SQL text, following the chain branch → entity → city → state.
    ''' BuscarAliquotaEstadoFilial runs it to get CD_ESTADO.
    ''' </summary>
    Public Function MontarSqlEstadoEntidadeFilial(codigoFilial As Integer) As String
        Dim SQL As New StringBuilder
        SQL.AppendLine("SELECT TBL_ENDERECO_CIDADES.CD_ESTADO FROM TBL_EMPRESAS_FILIAIS ")
        SQL.AppendLine("INNER JOIN TBL_ENTIDADES ON TBL_EMPRESAS_FILIAIS.CD_ENTIDADE = TBL_ENTIDADES.CD_ENTIDADE ")
        SQL.AppendLine($"INNER JOIN TBL_ENDERECO_CIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE WHERE TBL_EMPRESAS_FILIAIS.CD_FILIAL = {codigoFilial}")
        Return SQL.ToString
    End Function

    ''' <summary>
    ''' Two-step lookup: first the branch's state code, then that state's internal ICMS rate
    ''' (AL_ICMS_DENTRO). Any exception is reported and the method returns 0.
    ''' </summary>
    Public Function BuscarAliquotaEstadoFilial(codigoFilial As Integer) As Double
        Dim aliquotaEstadual As Double
        Try

            Dim codigoEstado = retornarValorConsulta(Of Integer)(MontarSqlEstadoEntidadeFilial(codigoFilial), 0, False)
            aliquotaEstadual = retornarValorConsulta(Of Double)($"SELECT AL_ICMS_DENTRO FROM TBL_ENDERECO_ESTADOS WHERE CD_ESTADO = {codigoEstado}", 0.0, False)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try
        Return aliquotaEstadual
    End Function

    ''' <summary>
    ''' Same city resolution as BuscarAliquotaIssServicoFilial. From the same table row, it returns
    ''' the NFS-e tributação code instead of the ISS rate, with the same "" result for missing or
    ''' blank values.
    ''' </summary>
    Public Function BuscarTributacaoServicoFilial(codigoServico As Integer) As String
        Dim cidadeFilial As Integer = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)($"SELECT CD_CIDADE FROM TBL_EMPRESAS_FILIAIS INNER JOIN TBL_ENTIDADES ON TBL_ENTIDADES.CD_ENTIDADE = TBL_EMPRESAS_FILIAIS.CD_ENTIDADE WHERE CD_EMPRESA = {Codigo_Empresa} AND TBL_EMPRESAS_FILIAIS.CD_FILIAL = {Codigo_Filial}")
        Dim tributacao = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)($"SELECT ISNULL(DS_CODIGO_TRIBUTACAO_NFSE, '') AS DS_CODIGO_TRIBUTACAO_NFSE FROM TBL_MATERIAIS_SERVICOS_ALIQUOTA_ISS_FILIAL WHERE CD_SERVICO = {codigoServico} AND CD_CIDADE = {cidadeFilial}")
        If tributacao?.Trim = "" Then
            Return ""
        Else
            Return tributacao
        End If
    End Function

    ''' <summary>
    ''' Maps tributação codes 1–10 to a single letter. Codes 1 and 9 both give "T", and 5 and 6 both
    ''' give "K". Any other value leaves Valor unset, so the result is Nothing. No return type is
    ''' declared, so the result is Object.
    ''' </summary>
    Public Function ObterTagTributacao(ByVal tributacao As Integer)
        Dim Valor

        Select Case tributacao
            Case 1
                Valor = "T"
            Case 2
                Valor = "E"
            Case 3
                Valor = "C"
            Case 4
                Valor = "F"
            Case 5
                Valor = "K"
            Case 6
                Valor = "K"
            Case 7
                Valor = "H"
            Case 8
                Valor = "M"
            Case 9
                Valor = "T"
            Case 10
                Valor = "G"
        End Select

        Return Valor
    End Function

    Public Function ConcatenarEmailTomador(ByVal email As String)

        Try

            If (email.Contains(",")) Then
                email = email.Replace(",", ";")
            End If


            If Not (email.Contains(";")) Then
                Return email

            Else
                ' Split always returns an array with at least one element, so emails(0) exists
                ' even for a trailing ";".
                Dim emails() = email.Split(";")
                email = String.Empty
                If (emails IsNot Nothing) Then
                    email = emails(0)
                End If
                Return email
            End If

        Catch ex As Exception
            MsgBox("Falha ao concatenar o email do tomador, verifique o mesmo no cadastro do tomador", MsgBoxStyle.Information + MsgBoxStyle.OkOnly, "Atenção")
        End Try

    End Function


    ''' <summary>
    ''' Fills a description control from a numeric code. campoPesquisa is read from nomeTabela where
    ''' campoFiltro equals codigo, and filtroAdicional is ANDed in when given. Returns True only
    ''' when a non-empty value is found. A non-numeric code clears the description and falls through
    ''' with the default False.
    ''' </summary>
    Public Function BuscaNomePesquisaSecundaria(ByVal codigo As String,
                                                ByVal nomeTabela As String,
                                                ByRef campoReceberConsulta As Windows.Forms.Control,
                                                ByRef campoReceberCodigo As Windows.Forms.Control,
                                                ByVal campoPesquisa As String,
                                                ByVal campoFiltro As String,
                                                Optional ByVal filtroAdicional As String = "",
                                                Optional ByVal campoObrigatorio As Boolean = True) As Boolean


        If IsNumeric(codigo) Then
            ' codigo is inserted as an unquoted number. Only input that passes IsNumeric reaches
            ' this line, so the filter compares numerically; for example, "15" gives "WHERE CD_X
            ' = 15".
            Dim _SQL As String = String.Format("SELECT {0} FROM {1} WHERE {2}  = {3} ", campoPesquisa, nomeTabela, campoFiltro, codigo)

            If (filtroAdicional <> "") Then
                _SQL += " AND " & filtroAdicional
            End If

            campoReceberConsulta.Enabled = True

            campoReceberConsulta.Text = retornarValorConsulta(Of String)(_SQL, "", False)

            campoReceberCodigo.Text = codigo

            ' An empty result clears both controls. It also sets the error-provider text, which is
            ' blank when the field is optional, so optional fields fail silently.
            If (campoReceberConsulta.Text = "") Then
                Call Provider_Erro(ErrorProvider, campoReceberCodigo, If(campoObrigatorio, "Nenhum Registro Localizado!", ""))
                campoReceberCodigo.Text = ""
                campoReceberConsulta.Text = ""
                Return False
            Else
                Call Provider_Erro(ErrorProvider, campoReceberCodigo, "")
                Return True
            End If
        Else
            campoReceberConsulta.Text = ""
        End If
    End Function


    ''' <summary>
    ''' Tells callers whether an error message describes a deadlock. A message containing lowercase
    ''' "deadlock" makes it sleep one second and return True, asking the caller to retry. Any other
    ''' message is reported and the result is False. The check is case-sensitive.
    ''' </summary>
    Public Function Get_DeadLock(ByVal Erro As String) As Boolean
        Try
            ' The comparison yields a Boolean, and Trim turns it into "True" or "False", which If
            ' converts back, so the test is just "message has no 'deadlock'".
            If Trim(Erro.ToString.IndexOf("deadlock") < 0) Then
                Call Trata_Erros(Erro & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
                Get_DeadLock = False
            Else
                'Aguardar um Segundo
                System.Threading.Thread.Sleep(1000)
                Get_DeadLock = True
            End If
        Catch ex As Exception
            Get_DeadLock = False
        End Try
    End Function

    ''' <summary>
    ''' Opens the recordset read-only on the SQL text. The caller must already have set
    ''' ActiveConnection on Tabela. A deadlock failure jumps back to Abrir after Get_DeadLock's
    ''' one-second wait, and this repeats for as long as every failure mentions a deadlock. Other
    ''' open errors are reported by Get_DeadLock and the recordset stays closed.
    ''' </summary>
    Public Sub Abrir_RecordSet(ByRef Tabela As ADODB.Recordset, ByVal SqlPesq As String)

        Try

            With Tabela
Abrir:

                Try
                    .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Catch ex As Exception
                    If Get_DeadLock(ex.Message) Then
                        GoTo Abrir
                    End If
                End Try
            End With

        Catch ex As Exception
            Call Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Produces an enveloped XML-DSig signature over the whole document with the first certificate
    ''' in the collection. The Signature element is appended as the last child of the root. Returns
    ''' "" when the collection is empty or a CryptographicException occurs, such as a certificate
    ''' without an accessible private key. Other exceptions propagate to the caller.
    ''' </summary>
    Public Function AssinarXml(ByVal Xml As String, ByVal tagXml As String, colecaoCertificados As X509Certificate2Collection) As String

        Dim Tmp As String = String.Empty

        Try
            Dim _CertificadoSelecionado As New X509Certificate2

            If colecaoCertificados.Count = 0 Then
                Return String.Empty
            End If

            _CertificadoSelecionado = colecaoCertificados(0)

            Dim doc As New XmlDocument
            doc.PreserveWhitespace = False
            ' Raw ampersands would make LoadXml throw, so every "&" is escaped first. The input
            ' must not already hold entities: "&amp;" would become "&amp;amp;".
            doc.LoadXml(Xml.Replace("&", "&amp;"))

            ' Create a SignedXml object.
            Dim _SignedXml As SignedXml
            _SignedXml = New SignedXml(doc)

            'attachs the certificate's private key to the SignedXml object
            _SignedXml.SigningKey = _CertificadoSelecionado.PrivateKey

            'Creates the Reference object.
            Dim r As New Reference
            ' An empty Uri makes the reference cover the entire document. The enveloped transform
            ' then removes the Signature element itself before the digest is computed.
            r.Uri = ""

            'Create an XmlDsigEnvelopedSignatureTransform object and add it to the Transform object of the SignedXml object.
            Dim env As New XmlDsigEnvelopedSignatureTransform
            r.AddTransform(env)

            'Create a Canonical transformation
            Dim c14 As New XmlDsigC14NTransform
            r.AddTransform(c14)

            ' Add the Reference to the SignedXml object.
            _SignedXml.AddReference(r)

            ' Create a new KeyInfo object
            Dim ki As New KeyInfo

            ' Add the X509Data object to the KeyInfo object.
            ki.AddClause(New KeyInfoX509Data(_CertificadoSelecionado))

            ' Add the KeyInfo object to the SignedXml object.
            _SignedXml.KeyInfo = ki

            ' Compute the signature.
            _SignedXml.ComputeSignature()

            ' Get the XML representation of the signature and save it to an XmlElement object.
            Dim xmlDigitalSignature As XmlElement
            xmlDigitalSignature = _SignedXml.GetXml()

            'Adiciona o bloco
            doc.DocumentElement.AppendChild(doc.ImportNode(xmlDigitalSignature, True))

            ' The result is serialized from the reparsed document. Because PreserveWhitespace is
            ' False, whitespace-only text between elements in the input is not kept.
            Return doc.OuterXml

        Catch ex As System.Security.Cryptography.CryptographicException
            MsgBox("Certificado ausente. Arquivo XML não será assinado.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
        End Try

        Return Tmp
    End Function

    ''' <summary>
    ''' Converts a key name to its virtual-key code, F1 → 112 up to F12 → 123. Any other text,
    ''' including lowercase "f1", returns the Byte default 0.
    ''' </summary>
    Public Function Busca_CodTecla(ByVal Tecla As String) As Byte

        Try

            Select Case Tecla
                Case "F1"
                    Return 112
                Case "F2"
                    Return 113
                Case "F3"
                    Return 114
                Case "F4"
                    Return 115
                Case "F5"
                    Return 116
                Case "F6"
                    Return 117
                Case "F7"
                    Return 118
                Case "F8"
                    Return 119
                Case "F9"
                    Return 120
                Case "F10"
                    Return 121
                Case "F11"
                    Return 122
                Case "F12"
                    Return 123
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Inverse of Busca_CodTecla: codes 112–123 give "F1"–"F12", and any other code gives "".
    ''' </summary>
    Public Function Busca_Descricao_Tecla(ByVal Cd_Tecla As Integer) As String

        Try

            Select Case Cd_Tecla
                Case 112
                    Return "F1"
                Case 113
                    Return "F2"
                Case 114
                    Return "F3"
                Case 115
                    Return "F4"
                Case 116
                    Return "F5"
                Case 117
                    Return "F6"
                Case 118
                    Return "F7"
                Case 119
                    Return "F8"
                Case 120
                    Return "F9"
                Case 121
                    Return "F10"
                Case 122
                    Return "F11"
                Case 123
                    Return "F12"

                Case Else
                    Return ""

            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Loads the user's shortcut-key codes into the Variaveis globals. If the user has no row yet,
    ''' Verifica_Teclas inserts the default row and the query is run again, so the field reads below
    ''' always find a record.
    ''' </summary>
    Public Sub Carrega_Teclas_Usuario(ByVal Cd_Usuario As Integer)

        Try
            Dim Tb_Teclas As Recordset
            Dim _SQL As String

            ' DoEvents lets the status bar repaint before the database call blocks the UI thread.
            Variaveis.st_Status.Text = "Aguarde... Carregando Teclas do Usuário."
            System.Windows.Forms.Application.DoEvents()
            Tb_Teclas = New Recordset
            With Tb_Teclas
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                _SQL = "SELECT * FROM DBO.TBL_TECLAS_USUARIO WHERE CD_USUARIO = " & Cd_Usuario

                .Open(_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                _SQL = String.Empty

                If (.RecordCount <= 0) Then

                    Call Verifica_Teclas(Cd_Usuario)
                    .Close()
                    _SQL = "SELECT * FROM DBO.TBL_TECLAS_USUARIO WHERE CD_USUARIO = " & Cd_Usuario
                    .Open(_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    _SQL = String.Empty

                End If

                ' Each value is a virtual-key code that Busca_Descricao_Tecla can turn into a
                ' name. With the defaults, Cd_Novo is 112 (F1) and Cd_Imprimir is 122 (F11).
                Variaveis.Cd_Novo = .Fields("CD_NOVO").Value
                Variaveis.Cd_Editar = .Fields("CD_EDITAR").Value
                Variaveis.Cd_Excluir = .Fields("CD_EXCLUIR").Value
                Variaveis.Cd_Pesquisar = .Fields("CD_PESQUISAR").Value
                Variaveis.Cd_Imprimir = .Fields("CD_IMPRIMIR").Value
                Variaveis.Cd_Salvar = .Fields("CD_SALVAR").Value
                Variaveis.Cd_Cancelar = .Fields("CD_CANCELAR").Value
                Variaveis.Cd_Ajuda = .Fields("CD_AJUDA").Value
                Variaveis.Cd_InfoTab = .Fields("CD_INFOTAB").Value
                Variaveis.Cd_Sair = .Fields("CD_SAIR").Value
                Variaveis.Cd_Campo_Pesq = .Fields("CD_CAMPO_PESQ").Value

                .Close()
            End With
            Tb_Teclas = Nothing

            Variaveis.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Inserts the default shortcut row only when the user has none. It counts the rows again
    ''' itself, so calling it for a user who already has keys changes nothing.
    ''' </summary>
    Private Sub Verifica_Teclas(ByVal Cd_Usuario)

        Try

            Dim Tb_Teclas As Recordset
            Dim _SQL As String

            Variaveis.st_Status.Text = "Aguarde... Verificando Teclas de Atalho."
            System.Windows.Forms.Application.DoEvents()
            Tb_Teclas = New Recordset
            With Tb_Teclas
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                _SQL = "SELECT * FROM DBO.TBL_TECLAS_USUARIO WHERE CD_USUARIO = " & Cd_Usuario

                .Open(_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                _SQL = String.Empty

                If .RecordCount = 0 Then
                    ' Default mapping: Novo F1, Editar F2, Excluir F3, Pesquisar F4, Imprimir F11,
                    ' Salvar F6, Cancelar F7, Ajuda F8, InfoTab F9, Sair F10 and Campo_Pesq F5.
                    ' The column order differs from the key order, so match values by position.
                    CnBanco.Execute("INSERT INTO DBO.TBL_TECLAS_USUARIO " _
                    & "(CD_USUARIO, CD_NOVO, CD_EDITAR, CD_EXCLUIR, CD_PESQUISAR, " _
                    & "CD_IMPRIMIR, CD_SALVAR, CD_CANCELAR, CD_AJUDA,  CD_INFOTAB, CD_SAIR, CD_CAMPO_PESQ) " _
                    & "VALUES (" & Cd_Usuario & ", 112, 113, 114, 115, 122, 117, 118, 119, 120, 121, 116)")
                End If


                .Close()
                Variaveis.st_Status.Text = "Pronto."
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try

    End Sub

    ''' <summary>
    ''' Named values of Busca_DataHora_Servidor's Comando: Completa (5) is the server's full date
    ''' and time.
    ''' </summary>
    Public Enum Enum_tipo_busca_DataHora_Servidor As Byte
        Completa = 5
    End Enum

    ''' <summary>
    ''' Reads GETDATE() from the database server, so the time does not depend on the client clock.
    ''' The formatted string is converted back with CDate under the current culture. Commands 1 and
    ''' 6 keep only the date, 2 keeps hours and minutes, and 3 keeps hours, minutes and seconds. On
    ''' error the function returns Nothing, which is the default Date.
    ''' </summary>
    Public Function Busca_DataHora_Servidor(ByVal Comando As Byte) As Date

        Try

            Dim Tb_Data As Recordset
            Dim _SQL As String
            Dim Dt_Servidor As String = ""

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Data e Hora do Servidor."
            System.Windows.Forms.Application.DoEvents()
            Tb_Data = New Recordset
            With Tb_Data
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                _SQL = "SELECT GETDATE() As DT_SERVIDOR"
                .Open(_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                _SQL = String.Empty

                Select Case Comando
                    Case 1 'Apenas Data no formato dd/MM/yyyy
                        Dt_Servidor = Format(.Fields("DT_SERVIDOR").Value, "dd/MM/yyyy")
                    Case 2 'Apenas Hora no formato HH:mm
                        Dt_Servidor = Format(.Fields("DT_SERVIDOR").Value, "HH:mm")
                    Case 3 'Apenas Hora no formato HH:mm:ss
                        Dt_Servidor = Format(.Fields("DT_SERVIDOR").Value, "HH:mm:ss")
                    Case 4 'Data e Hora no formato dd/MM/yyyy HH:mm:ss
                        Dt_Servidor = Format(.Fields("DT_SERVIDOR").Value, "dd/MM/yyyy HH:mm:ss")
                    Case 5 'Data e Hora completo do servidor
                        ' Command 5, named Completa in the enum above, and any unknown command
                        ' take the raw value. It still goes through a string before CDate rebuilds
                        ' the Date.
                        Dt_Servidor = .Fields("DT_SERVIDOR").Value
                    Case 6 'Apenas Data (o retorno em Date não guarda o formato dd_MM_yyyy)
                        Dt_Servidor = Format(.Fields("DT_SERVIDOR").Value, "dd/MM/yyyy")
                    Case Else
                        Dt_Servidor = .Fields("DT_SERVIDOR").Value
                End Select

                .Close()
            End With
            Tb_Data = Nothing
            frm_Principal.st_Status.Text = "Pronto."

            ' Converting back to Date drops the display format, so callers who need a formatted
            ' string format it again or use the _Return_String variant.
            Return CDate(Dt_Servidor)

        Catch ex As Exception
            Trata_Erros(ex.Message & Chr(13) & Chr(10) & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "")
        End Try

    End Function

    ''' <summary>
    ''' Returns the server date as text. Only command 1 is handled: it gives "dd_MM_yyyy", for
    ''' example "05_03_2024". Any other command, and any error, returns "".
    ''' </summary>
    Public Function Busca_DataHora_Servidor_Return_String(ByVal Comando As Byte) As String

        Try

            Dim Tb_Data As Recordset
            Dim _SQL As String
            Dim Dt_Servidor As String = ""

            Variaveis.st_Status.Text = "Aguarde... Pesquisando Data e Hora do Servidor."
            System.Windows.Forms.Application.DoEvents()
            Tb_Data = New Recordset
            With Tb_Data
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                _SQL = "SELECT GETDATE() As DT_SERVIDOR"
                .Open(_SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                _SQL = String.Empty

                Select Case Comando
                    Case 1 'Apenas Data no formato dd_MM_yyyy
                        Dt_Servidor = Format(.Fields("DT_SERVIDOR").Value, "dd_MM_yyyy")
                End Select

                .Close()
            End With
            Tb_Data = Nothing
            Variaveis.st_Status.Text = "Pronto."

            Return Dt_Servidor

        Catch
            Return ""
        End Try

    End Function

End Module
