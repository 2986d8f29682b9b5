' Shared helpers for a Windows Forms configuration tool: they log errors to a list box, style and
' filter keyboard input, show dialogs, trim process memory, open and close the ADO database
' connection, and hash files. Carrega_XML_Login reads the last-used connection name into
' Variaveis.Ds_Ultima_Conexao. Abre_Link then uses that name to pick a connection node from
' conexao.xml, so it must run afterwards. Most routines catch their own exceptions and send the
' message to Trata_Erros, so callers see no exceptions and get a default return value instead.
Imports System.Data.SqlClient.SqlException
Imports System.Security.Cryptography
Imports System.Text


Module Procedure
    Private Declare Function SetProcessWorkingSetSize Lib "kernel32.dll" (ByVal Process As IntPtr, ByVal minimumWorkingSetSize As Int32, ByVal maximumWorkingSetSize As Int32) As Int32
    Private Declare Function FreeLibrary Lib "kernel32.dll" (ByVal hModule As IntPtr) As Boolean

    ''' <summary>
    ''' Each entry is written as a blank line followed by the message and a timestamp, so entries
    ''' stay visually separated in lb_Log. If that write throws, the catch tries again with the
    ''' current Err.Description.
    ''' </summary>
    Public Sub Trata_Erros(ByVal Erro As String)

        Try
            frm_ConfigECF_PDV.lb_Log.Items.Add("")
            frm_ConfigECF_PDV.lb_Log.Items.Add(Erro + ControlChars.CrLf + " Data Ocorrencia: " + Format(Date.Now, "dd/MM/yyyy HH:mm:ss"))

        Catch
            frm_ConfigECF_PDV.lb_Log.Items.Add("")
            frm_ConfigECF_PDV.lb_Log.Items.Add(Err.Description + ControlChars.CrLf + " Data Ocorrencia: " + Format(Date.Now, "dd/MM/yyyy HH:mm:ss"))
        End Try

    End Sub

    ''' <summary>
    ''' Highlights the control that has gained focus. Only Comando 0 also shows Info in the status
    ''' bar; any other value changes only the colour.
    ''' </summary>
    Public Sub ComFocus(ByVal Campo As System.Windows.Forms.Control, ByVal Info As String, ByVal Comando As Integer)
        Try

            Campo.BackColor = Color.Lavender

            Select Case Comando

                Case 0
                    frm_ConfigECF_PDV.st_Status.Text = Info
            End Select


        Catch ex As Exception
            Trata_Erros(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the white background for Tipo 1 or 2; any other value leaves the colour as it is.
    ''' </summary>
    Public Sub SemFocus(ByVal Campo As System.Windows.Forms.Control, ByVal Tipo As Byte)

        Try

            Select Case Tipo

                Case 1

                    Campo.BackColor = Color.White

                Case 2

                    Campo.BackColor = Color.White

            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Meant for a form's KeyPress handler. Setting Handled stops the key from reaching the focused
    ''' control.
    ''' </summary>
    Public Sub Enter_Tab(ByVal Formulario As Form, ByVal e As System.Windows.Forms.KeyPressEventArgs)

        Try

            If e.KeyChar = Convert.ToChar(Keys.Enter) Then
                e.Handled = True
                ' Enter moves focus to the next control in tab order, as if Tab had been pressed.
                SendKeys.Send("{TAB}")
            End If

            If e.KeyChar = Convert.ToChar(Keys.Escape) Then
                e.Handled = True
                Formulario.Close()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' StartPosition and the box settings must be assigned before ShowDialog, which blocks until
    ''' the dialog closes. KeyPreview lets the form's KeyPress handler, such as Enter_Tab, see keys
    ''' before the focused control does.
    ''' </summary>
    Public Sub Centra_Pesquisa_Sem_Maximizar(ByVal Formulario As System.Windows.Forms.Form)

        ' Centraliza e Desabilita botão maximizar
        Try

            Formulario.StartPosition = FormStartPosition.CenterScreen

            Formulario.ShowInTaskbar = False

            Formulario.MinimizeBox = False

            Formulario.MaximizeBox = False

            Formulario.AutoScroll = True

            Formulario.KeyPreview = True

            Formulario.ShowDialog()

            Formulario.Dispose()

            ' Mono enables the windows ShowDialog disabled only when the dialog closes, which one
            ' that ends with Me.Dispose (the programming windows) never does.
            For Each Janela As Form In Application.OpenForms : Janela.Enabled = True : Next

        Catch ex As Exception

            Trata_Erros(ex.Message + ControlChars.CrLf + _
                                "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name)

        End Try

    End Sub

    ''' <summary>
    ''' Same as Centra_Pesquisa_Sem_Maximizar, but it keeps the form's own start position and does
    ''' not re-enable the other open windows afterwards.
    ''' </summary>
    Public Sub Centra_Detalhamento_Sem_Maximizar(ByVal Formulario As System.Windows.Forms.Form, Optional ByVal Cod_Modulo As Int64 = 0)
        Try

            Formulario.ShowInTaskbar = False

            Formulario.MinimizeBox = False

            Formulario.MaximizeBox = False

            Formulario.AutoScroll = True

            Formulario.KeyPreview = True


            Formulario.ShowDialog()

            Formulario.Dispose()

        Catch ex As Exception

            Trata_Erros(ex.Message + ControlChars.CrLf + _
                                "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' DoEvents lets the waiting message paint before the call. Any exception is swallowed without
    ''' logging.
    ''' </summary>
    Public Sub Libera_Memoria()


        Try

            frm_ECF_Teste.st_Status.Text = "Aguarde... Liberandos Dados da Memória"

            Application.DoEvents()

            Dim Processo As Process = Process.GetCurrentProcess()

            ' Passing -1 for both sizes asks Windows to trim the working set, paging out as much
            ' of the process as it can.
            SetProcessWorkingSetSize(Processo.Handle, -1, -1)

            frm_ECF_Teste.st_Status.Text = "Pronto."

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Keystroke filter: it returns the key code to keep the key, or 0 to reject it. Backspace (8),
    ''' Escape (27) and the digits '0' to '9' (48 to 57) pass. For example, 65 ('A') gives 0.
    ''' </summary>
    Public Function Numeros(ByVal Codigo As Integer) As Integer

        Try

            If Codigo = Keys.Back Then

                Numeros = Codigo

            ElseIf Codigo = Keys.Escape Then

                Numeros = Codigo

            ElseIf Codigo < 48 Or Codigo > 57 Then

                Numeros = 0

            Else

                Numeros = Codigo

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message + ControlChars.CrLf + _
                                "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Like Numeros, but it also accepts one comma as a decimal separator. NumerosD(44, "12")
    ''' returns 44, while NumerosD(44, "12,5") returns 0 because the text already holds a comma.
    ''' </summary>
    Public Function NumerosD(ByVal Codigo As Integer, ByVal Ds_Numero As String) As Integer

        Try
            If Codigo = Keys.Back Then
                NumerosD = Codigo

            ElseIf Codigo = Keys.Escape Then
                NumerosD = Codigo

            ElseIf Codigo = 44 Then

                If Ds_Numero.ToUpper.IndexOf(",") >= 0 Then
                    NumerosD = 0
                Else
                    NumerosD = Codigo
                End If

            ElseIf Codigo < 48 Or Codigo > 57 Then

                NumerosD = 0
            Else

                NumerosD = Codigo

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message + ControlChars.CrLf + _
                                "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    ''' <summary>
    ''' Like Numeros, but it also accepts the semicolon (59), so the field can hold a list of
    ''' numbers.
    ''' </summary>
    Public Function NumerosP(ByVal Codigo As Integer) As Integer

        Try

            If Codigo = Keys.Back Then

                NumerosP = Codigo

            ElseIf Codigo = Keys.Escape Then

                NumerosP = Codigo

            ElseIf Codigo = 59 Then

                NumerosP = Codigo

            ElseIf Codigo < 48 Or Codigo > 57 Then

                NumerosP = 0

            Else

                NumerosP = Codigo

            End If

        Catch ex As Exception

            Trata_Erros(ex.Message + ControlChars.CrLf + _
                                "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Function

    Public Sub Abrir_RecordSet(ByVal Ds_Natureza_Evento As String, ByVal Ds_Formulario As String, ByRef Tabela As ADODB.Recordset, ByVal SqlPesq As String)
        Try
            ' The NOLOCK hint is added only for single-table queries. Replace is case-sensitive,
            ' so only an uppercase " WHERE " is matched. For example, "SELECT * FROM T WHERE A=1"
            ' becomes "SELECT * FROM T WITH (NOLOCK) WHERE A=1".
            If SqlPesq.ToUpper.ToUpper.IndexOf(" JOIN ") < 0 Then
                SqlPesq = Replace(SqlPesq, " WHERE ", " WITH (NOLOCK) WHERE ")
            End If

            With Tabela

Abrir_Rs:
                Try

                    .Open(SqlPesq, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)

                Catch ex As Exception

                    ' Retries the open each time the failure message contains "deadlock". Any
                    ' other error is logged and the recordset stays closed.
                    If Get_DeadLock(Ds_Natureza_Evento, Ds_Formulario, ex.Message) = True Then
                        GoTo Abrir_Rs
                    End If

                End Try

            End With

        Catch ex As Exception

            Trata_Erros(ex.Message + ControlChars.CrLf + _
                                "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try

    End Sub

    ''' <summary>
    ''' Returns True only for deadlock messages, after waiting one second so the competing
    ''' transaction can finish. Other messages are logged under Ds_Natureza_Evento and return False.
    ''' </summary>
    Public Function Get_DeadLock(ByVal Ds_Natureza_Evento As String, ByVal Ds_Formulario As String, ByVal Erro As String) As Boolean
        Try
            If Trim(Erro.ToString.IndexOf("deadlock") < 0) Then

                Trata_Erros(Erro + ControlChars.CrLf + _
                                        "Natureza do Evento: " + Ds_Natureza_Evento)
                Return False

            Else

                System.Threading.Thread.Sleep(1000)
                Return True

            End If

        Catch

            Return False
        End Try

    End Function

    ''' <summary>
    ''' If conexao.xml is missing, it returns silently and leaves the current connection as it is.
    ''' </summary>
    Public Sub Abre_Link()
        Try
            Dim Servidor As String = ""
            Dim Banco As String = ""
            Dim cds As String = ""

            Dim Obj_Criptografia As New Cryptografia()

            Dim ArquivoXML As New System.Xml.XmlDocument()

            If Not IO.File.Exists(My.Application.Info.DirectoryPath + "\conexao.xml") = True Then

                Exit Sub
            End If

            ArquivoXML.Load(My.Application.Info.DirectoryPath + "\conexao.xml")

            Dim xmlTr As New System.Xml.XmlTextReader(My.Application.Info.DirectoryPath + "\conexao.xml")

            ' The node name depends on Ds_Ultima_Conexao, which Carrega_XML_Login sets. For
            ' example, a value of "2" selects //conection_2.
            Dim nPath As String = "//conection_" & Variaveis.Ds_Ultima_Conexao
            Dim nodeConn As System.Xml.XmlNode = ArquivoXML.SelectSingleNode(nPath)

            ' Children are read by position: server, database, user, then the encrypted password.
            ' If no node matches, Servidor and Banco stay empty, and User_DB and Senha_DB keep
            ' whatever values they held before.
            If Not nodeConn Is Nothing Then

                For i As Integer = 0 To nodeConn.ChildNodes.Count - 1
                    Servidor = nodeConn.ChildNodes.Item(0).InnerText.ToString() 'lê o Servidor
                    Banco = nodeConn.ChildNodes.Item(1).InnerText.ToString() 'lê o Banco Selecionado
                    ConexaoBd.User_DB = nodeConn.ChildNodes.Item(2).InnerText.ToString() 'lê o Usuario Critpografado
                    ConexaoBd.Senha_DB = Obj_Criptografia.clsCrypto(nodeConn.ChildNodes.Item(3).InnerText.ToString(), False) 'lê Senha Critpografada
                Next
            End If

            ' The password from ConexaoBd goes into the connection string as plain text, and cds
            ' is cleared once the connection is open.
            cds = "Provider=SQLOLEDB.1;" & _
                              "Password=" & ConexaoBd.Senha_DB & ";" & _
                              "Persist Security Info=True;" & _
                              "User ID=" & ConexaoBd.User_DB & " ;" & _
                              "Initial Catalog = " & Banco & "; " & _
                              "Data Source = " & Servidor

            'Fecha a connect se estiver aberta
            If ConexaoBd.CnBanco.State = ADODB.ObjectStateEnum.adStateOpen Then ConexaoBd.CnBanco.Close()

            'Ajusta o tempo de conexão
            ConexaoBd.CnBanco.ConnectionTimeout = 120
            ' In ADO, 0 means commands wait indefinitely rather than timing out.
            ConexaoBd.CnBanco.CommandTimeout = 0
            ' Client-side cursors make recordsets opened on this connection fetch their rows to
            ' the client.
            ConexaoBd.CnBanco.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            ConexaoBd.CnBanco.ConnectionString = cds

            'abre a conexão com string de cds que monta dinamicamente
            ConexaoBd.CnBanco.Open()
            cds = String.Empty

        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.CrLf + _
                        "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name)
        End Try
    End Sub

    ''' <summary>
    ''' Afterwards CnBanco is Nothing. Abre_Link reads CnBanco.State without checking for Nothing,
    ''' so a new connection object must be assigned before it is called again. Errors here go to the
    ''' status bar, not to the log.
    ''' </summary>
    Public Sub Fecha_Link()
        Try

            ConexaoBd.CnBanco.Close()

            ConexaoBd.CnBanco = Nothing


        Catch ex As Exception
            frm_ConfigECF_PDV.st_Status.Text = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' Retorna hash MD5 em formato de string HEX para um arquivo 
    ''' </summary>
    ''' <param name="filepath">Caminho do arquivo</param>
    Public Function Get_MD5_Arquivo(ByVal filepath As String) As String

        ' Any failure, such as a missing or locked file, returns an empty string and is not
        ' logged.
        Try

            ' Retorna um FileStream para fazer leitura do arquivo
            Using reader As New System.IO.FileStream(filepath, IO.FileMode.Open, IO.FileAccess.Read)

                ' Cria instancia do MD5CryptoServiceProvider
                Using cryptoProvider As New MD5CryptoServiceProvider()

                    ' Computa Hash
                    Dim hash() As Byte = cryptoProvider.ComputeHash(reader)

                    ' Converte resultado para o formato de string HEX
                    Return ByteArrayToString(hash)

                End Using

            End Using
        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Converte um vetor de bytes para o formato de string HEX
    ''' </summary>
    ''' <param name="arrInput">Array de bytes</param>
    Private Function ByteArrayToString(ByVal arrInput() As Byte) As String
        Try

            ' Each byte becomes two hex digits, so the capacity is exactly Length * 2. For
            ' example, {&H0A, &HFF} gives "0AFF", which is then lowercased to "0aff".
            Dim sb As New StringBuilder(arrInput.Length * 2)

            For i As Integer = 0 To arrInput.Length - 1

                sb.Append(arrInput(i).ToString("X2"))

            Next

            Return sb.ToString().ToLower()
        Catch ex As Exception
            Trata_Erros(ex.Message + ControlChars.CrLf + _
                       "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name)
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' If configuracao_inicial.xml or its UConexao node is missing, Ds_Ultima_Conexao keeps its
    ''' previous value, and the status still ends as "Pronto.".
    ''' </summary>
    Public Sub Carrega_XML_Login()
        Try

            frm_ConfigECF_PDV.st_Status.Text = "Aguarde... Buscando Configurações Iniciais."
            Application.DoEvents()

            If IO.File.Exists(My.Application.Info.DirectoryPath + "\configuracao_inicial.xml") Then

                Dim ARQUIVO_XML As String = My.Application.Info.DirectoryPath + "\configuracao_inicial.xml"

                ' Create an XmlDocument object.

                Dim ArquivoXML As New System.Xml.XmlDocument

                ' Load the XML file.

                ArquivoXML.Load(ARQUIVO_XML)

                Dim node As System.Xml.XmlNode = ArquivoXML.SelectSingleNode("/config/UConexao")

                ' Se o node não for nulo então...

                If Not node Is Nothing Then

                    ' Takes the text of UConexao's first child node.
                    Variaveis.Ds_Ultima_Conexao = node.ChildNodes.Item(0).InnerText

                End If

            End If

            frm_ConfigECF_PDV.st_Status.Text = "Pronto."

        Catch ex As Exception

            Trata_Erros(ex.Message + ControlChars.CrLf + _
                      "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod().Name)

        End Try

    End Sub

End Module
