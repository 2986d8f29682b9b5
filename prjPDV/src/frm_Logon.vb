' Runs the login window of the point-of-sale client: it lists the connection profiles found in
' conexao.xml, fills in the last login and profile from configuracao_inicial.xml, and on Conectar
' opens the shared CnBanco connection for the chosen profile. After connecting it runs a fixed
' chain of gates: duplicate-session check, license checksum, concurrent-access count,
' application-server presence, then the user's credentials. Each failed gate returns early with a
' message. On success it loads system and user parameters into global variables, prepares printer
' settings, compares versions, records the chosen profile and opens the main form.
' cmb_Conexao.Text is the profile key that several methods re-read from the XML. Ds_Dateformat,
' set by Verifica_DateFormat, must be known before the session-tracking queries build their SQL.
Imports ADODB
Imports System.IO
Imports System.Configuration
Imports TalneTix.Bibliotecas.Criptografias
Imports System.Xml

Public Class frm_Logon

    ''' <summary>
    ''' Text built by Busca_Numero_Usuarios with the count of logged sessions, appended to the
    ''' message shown when the access limit is exceeded.
    ''' </summary>
    Dim User_Logados As String
    ''' <summary>
    ''' Reset to 0 and then summed from the decoded license rows on each call to
    ''' Verifica_Numero_Acessos.
    ''' </summary>
    Dim Nr_Acessos_Liberados As Long         ' Número de Acessos Disponível em sua Personalização
    Dim Nr_Acessos_Computador As Long
    ''' <summary>
    ''' Loaded from the user's X_ATUALIZACAO column during Conectar; Verifica_Versao reads it to
    ''' clear that column once the versions match.
    ''' </summary>
    Dim X_ATUALIZACAO As Boolean             ' Verifica a ultima Atualização
    ''' <summary>
    ''' Filled one digit at a time by frm_Logon_KeyDown and cleared by Ctrl+Backspace. Conectar
    ''' compares it with a fixed literal; a match skips the access-count, application-server and
    ''' version checks.
    ''' </summary>
    Dim Senha_Liberar_Acessos As String      ' UTILIZADA PARA LIBERAR MAIS ACESSOS DO QUE O PERMITIDO PELO SEU SISTEMA POR UM PERIODO DE UM DIA
    ''' <summary>
    ''' Defaults to "1" and is overwritten by Verifica_Licenca with the last character of the
    ''' decoded CD_TIPO_EMPRESA. The values "3" and "4" exempt the login from the access-count check
    ''' in Conectar.
    ''' </summary>
    Dim Nr_Tipo_Empresa As String = "1"
    ''' <summary>
    ''' Together with Y_Mouse, only contributes digits to Sessao_ID in cmd_Conectar_Click.
    ''' </summary>
    Dim X_Mouse As Long
    Dim Y_Mouse As Long

    ''' <summary>
    ''' Rebuilds the profile list from the element names of conexao.xml, so a profile exists as soon
    ''' as an element named with the conection_ prefix is added to that file. Conectar and the
    ''' session-count queries later look the profile up again by this exact name.
    ''' </summary>
    Private Sub Carrega_Combo()

        Try

            ' A missing file leaves the combo empty without a message. The Load handler has
            ' already refused to start in that case.
            If Not File.Exists(My.Application.Info.DirectoryPath + "\" & "conexao.xml") Then Exit Sub

            Dim X_XML As New XmlTextReader(My.Application.Info.DirectoryPath + "\" & "conexao.XML")
            ' Stops the reader from resolving external DTDs or entities referenced by the file, so
            ' reading it never goes beyond the local file.
            X_XML.XmlResolver = Nothing

            cmb_Conexao.Items.Clear()

            Do While X_XML.Read

                If X_XML.NodeType = Xml.XmlNodeType.Element Then

                    ' Mid is 1-based. An element named conection_Loja1 matches on its first 10
                    ' characters, and Mid from position 11 yields "Loja1" as the combo item.
                    If Mid(X_XML.Name, 1, 10) = "conection_" Then
                        cmb_Conexao.Items.Add(Mid(X_XML.Name, 11, Len(X_XML.Name)))
                    End If

                End If

            Loop

            X_XML.Close()

            ' Selects the first profile by default. With no matching elements the list is empty,
            ' this assignment raises, and the error goes to Trata_Erros instead of stopping the
            ' form.
            cmb_Conexao.SelectedIndex = 0

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Pre-fills the login box and the profile choice from the values saved by
    ''' Salva_Ultima_Conexao. Load calls it after Carrega_Combo so that the profile name assigned to
    ''' the combo can match a loaded item.
    ''' </summary>
    Private Sub Carrega_XML_Login()

        Try

            ' The status bar lives on the main form. DoEvents lets it repaint before the
            ' synchronous file work.
            prj_PDV.frm_Principal.st_Status.Text = "Buscando Configurações Iniciais."
            Application.DoEvents()


            If File.Exists(My.Application.Info.DirectoryPath & "\configuracao_inicial.xml") Then

                Dim Arquivo As String = My.Application.Info.DirectoryPath & "\configuracao_inicial.xml"

                Dim XmlDoc As XmlDocument = New XmlDocument()

                XmlDoc.Load(Arquivo)

                Dim Nodo As XmlNode

                Nodo = XmlDoc.SelectSingleNode("//config_padrao")

                ' Selecionamos todos os nodos filhos de Nodo
                If Nodo IsNot Nothing Then
                    ' The login is taken by position, as the fifth child of config_padrao. With
                    ' fewer children Item returns Nothing, InnerText raises, and the saved profile
                    ' below is not applied either.
                    txt_Usuario.Text = Nodo.ChildNodes.Item(4).InnerText
                    txt_Senha.Focus()
                End If

                '3 Procurar no XML das Conexões a Chave certa -------------------------------------
                Dim Nodo_conection As XmlNode
                Nodo_conection = XmlDoc.SelectSingleNode("/config/UConexao")

                ' Selecionamos todos os nodos filhos de Nodo
                If Nodo_conection IsNot Nothing Then
                    ' Only the first child of UConexao is read. Salva_Ultima_Conexao writes it as
                    ' a Nome element.
                    cmb_Conexao.Text = Nodo_conection.ChildNodes.Item(0).InnerText
                End If

            End If
            prj_PDV.frm_Principal.st_Status.Text = "Pronto."

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Persists the chosen profile name so the next start preselects it. Conectar calls this only
    ''' after every check has passed, so a failed login leaves the stored choice unchanged.
    ''' </summary>
    Private Sub Salva_Ultima_Conexao()

        Try

            prj_PDV.frm_Principal.st_Status.Text = "Aguarde.. Salvando Última Conexão."
            Application.DoEvents()

            If File.Exists(My.Application.Info.DirectoryPath & "\configuracao_inicial.xml") Then
                Dim Arquivo As String = My.Application.Info.DirectoryPath & "\configuracao_inicial.xml"

                Dim XmlDoc As XmlDocument = New XmlDocument()

                XmlDoc.Load(Arquivo)

                '3 Procurar no XML das Conexões a Chave certa -------------------------------------
                Dim Nodo_conection As XmlNode
                ' Selecionamos o NOD C do que tem atributo
                Nodo_conection = XmlDoc.SelectSingleNode("/config/UConexao")

                ' Selecionamos todos os nodos filhos de Nodo
                If Nodo_conection IsNot Nothing Then
                    ' Updates the existing entry in place, keeping whatever element name its first
                    ' child already has.
                    Nodo_conection.ChildNodes(0).InnerText = Me.cmb_Conexao.Text
                Else

                    ' Creating a temporary fragment
                    Dim Fragmento As String = ""

                    ' When no UConexao exists yet, a new one is built as raw XML and appended
                    ' under the document's root element, which is the shape Carrega_XML_Login
                    ' reads back.
                    Fragmento = Fragmento + "<UConexao>"
                    Fragmento = Fragmento + "<Nome>" & Me.cmb_Conexao.Text & "</Nome>"
                    Fragmento = Fragmento + "</UConexao>"

                    Dim frag As XmlDocumentFragment = XmlDoc.CreateDocumentFragment()

                    ' assign the raw XML to the document fragment
                    frag.InnerXml = Fragmento

                    ' add the child fragment to the document    
                    XmlDoc.DocumentElement.AppendChild(frag)

                End If

                ' The file is only rewritten when it already existed; this method never creates
                ' configuracao_inicial.xml.
                XmlDoc.Save(My.Application.Info.DirectoryPath & "\configuracao_inicial.xml")

            End If
            prj_PDV.frm_Principal.st_Status.Text = "Pronto."

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Validates the license stored in TBL_CONFIGURACOES_PERSONALIZACAO. Only the current (first)
    ''' row is examined, and the result feeds the license gate in Conectar. As a side effect it sets
    ''' Nr_Tipo_Empresa, which decides whether the access-count check runs.
    ''' </summary>
    Private Function Verifica_Licenca() As Boolean

        Try

            Dim X_Status As Boolean = False
            Dim Criptografia As New Cryptografia

            prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Verificando Licença do Sistema."
            Application.DoEvents()

            Dim Tabela As New ADODB.Recordset
            Dim sSQL As String = ""

            With Tabela
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' VERIFY -- FATURAMENTO -- VENCIMENTO__________________________________________________________
                sSQL = "SELECT * FROM DBO.TBL_CONFIGURACOES_PERSONALIZACAO"
                ' Abrir_RecordSet opens the query on the recordset prepared above with a
                ' client-side cursor, so RecordCount holds a real count.
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Tabela, sSQL)
                sSQL = String.Empty

                ' The license is valid only if a row exists, CHECKSUM is not blank, and
                ' Funcoes.VerificarCheckSum of NR_CNPJCPF equals the stored CHECKSUM. OrElse stops
                ' at the first true condition, so the fields are never read on an empty recordset.
                If .RecordCount <= 0 OrElse
                 String.IsNullOrWhiteSpace(Tabela.Fields("CHECKSUM").Value.ToString) OrElse
                 Not Funcoes.VerificarCheckSum(Tabela.Fields("NR_CNPJCPF").Value).Equals(Tabela.Fields("CHECKSUM").Value) Then

                    X_Status = False

                Else

                    X_Status = True

                    If Not IsDBNull(.Fields("CD_TIPO_EMPRESA").Value) Then

                        ' The stored value is passed through clsCrypto with False, the same call
                        ' used to read the database password from conexao.xml. Only its last
                        ' character is kept as the company type.
                        Nr_Tipo_Empresa = Strings.Right(Criptografia.clsCrypto(.Fields("CD_TIPO_EMPRESA").Value, False), 1)

                    Else

                        Nr_Tipo_Empresa = "1"

                    End If

                End If

            End With

            prj_PDV.frm_Principal.st_Status.Text = "Pronto."

            Return X_Status

        Catch Err As Exception : Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        ' Any exception counts as an invalid license, so Conectar closes the connection and
        ' refuses the login.
        Return False
        End Try

    End Function

    ''' <summary>
    ''' Compares the version stored in TBL_CONFIGURACOES_SERVER_APP with the running assembly
    ''' version. On a mismatch it offers to launch the updater configured in conexao.xml and asks
    ''' the application to exit. Conectar calls it only for ordinary users without the unlock
    ''' sequence.
    ''' </summary>
    Private Sub Verifica_Versao()

        Try

            prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Verificando Versão."
            Application.DoEvents()

            Dim Tabela As New ADODB.Recordset
            Dim sSQL As String = ""

            With Tabela
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' VERIFY -- VERSAO ____________________________________________________________________
                sSQL = "SELECT DS_VERSAO FROM DBO.TBL_CONFIGURACOES_SERVER_APP"
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Tabela, sSQL)
                sSQL = String.Empty

                ' A NULL version is first seeded with a fixed value and then re-read, so the
                ' comparison below always works on a non-null field.
                If IsDBNull(.Fields("DS_VERSAO").Value) Then

                    CnBanco.Execute("UPDATE TBL_CONFIGURACOES_SERVER_APP SET DS_VERSAO = '1.1.10.0'")
                    Tabela.Close()

                    sSQL = "SELECT DS_VERSAO FROM DBO.TBL_CONFIGURACOES_SERVER_APP"
                    Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Tabela, sSQL)
                    sSQL = String.Empty

                End If

                Dim Nm_Versao_Atual As String = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & "." & My.Application.Info.Version.Revision
                Dim Verif_Atualizador As String = ""

                If .Fields("DS_VERSAO").Value <> Nm_Versao_Atual Then

                    '2 Verifica se Versão está no XML---------------------------------------------------
                    If Not File.Exists(My.Application.Info.DirectoryPath + "\" & "conexao.xml") Then Exit Sub

                    Dim XmlDoc As XmlDocument = New XmlDocument()

                    XmlDoc.Load(My.Application.Info.DirectoryPath + "\" & "Conexao.XML")

                    Dim Nodo As XmlNode

                    ' Selecionamos o NOD C do que tem atributo
                    Nodo = XmlDoc.SelectSingleNode("//extras")

                    ' Selecionamos todos os nodos filhos de Nodo
                    If Nodo IsNot Nothing Then

                        ' Each pass reads Item(0), so the updater path is always the first child
                        ' of the extras element, whatever the child count.
                        For X As Integer = 0 To Nodo.ChildNodes.Count - 1
                            Verif_Atualizador = Nodo.ChildNodes.Item(0).InnerText.ToString
                        Next

                    End If

                    If Trim(Verif_Atualizador) <> "" Then

                        If MsgBox("Versão Diferente da Atual! A APLICAÇÃO SERÁ ENCERRADA." & vbCrLf & vbCrLf & _
                            "Confirma Atualização do Sistema?", MsgBoxStyle.Question + _
                            MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, My.Application.Info.Title) = vbNo Then

                            ' Application.Exit asks the message loop to end and returns. Exit Sub
                            ' hands control back to Conectar, which continues with its remaining
                            ' steps.
                            Application.Exit()
                            Exit Sub

                        Else

                            ' The updater path is checked on disk before Process.Start, so a
                            ' misconfigured path ends the application with a message instead of an
                            ' exception.
                            If Not File.Exists(Verif_Atualizador) Then

                                MsgBox("O Caminho do Executável do Atualizador não Existe." & vbCrLf & vbCrLf & _
                                    "Verifique o Arquivo [conexao.xml] <TAG -dir_nAtualizador>" & vbCrLf & "A APLICAÇÃO SERÁ ENCERRADA.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                                Application.Exit()
                                Exit Sub

                            Else

                                Process.Start(Verif_Atualizador)
                                Application.Exit()
                                Exit Sub

                            End If

                        End If

                    Else

                        ' With no updater configured, the user is only warned; the method returns
                        ' and the login still completes with the mismatched version.
                        MsgBox("Caminho do nAtualizador não configurado no [conexao.xml].", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    End If

                    .Close()
                    Tabela = Nothing

                    Exit Sub

                Else

                    .Close()
                    Tabela = Nothing

                End If

            End With

            ' Clears the user's update flag once they log in on the matching version.
            ' Codigo_Usuario was already set by Conectar before this call.
            If X_ATUALIZACAO Then

                CnBanco.Execute("UPDATE DBO.TBL_USUARIOS SET X_ATUALIZACAO = 0 WHERE CD_CODUSUARIO = " & Codigo_Usuario)

            End If

            prj_PDV.frm_Principal.st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch Err As Exception : Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Counts sessions on the selected database that have this application's title as program name
    ''' and this machine as host. The running instance's own CnBanco session is one of them, so 0 or
    ''' 1 rows give True.
    ''' </summary>
    Private Function Busca_Programa_Aberto() As Boolean

        Try

            Dim Nr_Banco_Dados As String = ""

            Dim XmlDoc As XmlDocument = New XmlDocument()
            XmlDoc.Load(My.Application.Info.DirectoryPath + "\" & "Conexao.XML")

            Dim Nodo As XmlNode
            Nodo = XmlDoc.SelectSingleNode("//conection_" & cmb_Conexao.Text)

            If Nodo IsNot Nothing Then
                ' The database name is the profile's second child, the same position Conectar
                ' reads. An unknown profile leaves it empty and the query finds no rows.
                Nr_Banco_Dados = Nodo.ChildNodes.Item(1).InnerText.ToString  ' Database
            End If

            Dim Tabela As New ADODB.Recordset
            Dim sSQL As String

            With Tabela
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                prj_PDV.frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE O SISTEMA ESTA ABERTO."
                Application.DoEvents()

                sSQL = "SELECT HOSTNAME, NAME, PROGRAM_NAME, NET_ADDRESS " & _
                                "FROM MASTER.DBO.SYSPROCESSES P JOIN MASTER.DBO.SYSDATABASES  D " & _
                                "ON P.DBID = D.DBID " & _
                                "WHERE D.NAME = '" & Nr_Banco_Dados & "' AND PROGRAM_NAME = '" & My.Application.Info.Title & "' AND HOSTNAME = '" & My.Computer.Name & "' "

                .Open(sSQL, , CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                sSQL = String.Empty

                ' For example, this instance plus another copy on the same host returns 2 rows and
                ' therefore False.
                If .RecordCount > 1 Then
                    Return False
                Else
                    Return True
                End If

            End With

        Catch Err As Exception : Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        Return False
        End Try

    End Function

    ''' <summary>
    ''' Detects whether the application server is connected to the selected database. It looks for
    ''' at least one sysprocesses row whose program name equals the fixed name in the query.
    ''' </summary>
    Private Function Busca_Gerenciador_Aberto() As Boolean

        Try

            Dim Nr_Banco_Dados As String = ""

            Dim XmlDoc As XmlDocument = New XmlDocument()
            XmlDoc.Load(My.Application.Info.DirectoryPath + "\" & "Conexao.XML")

            Dim Nodo As XmlNode
            Nodo = XmlDoc.SelectSingleNode("//conection_" & cmb_Conexao.Text)

            If Nodo IsNot Nothing Then
                Nr_Banco_Dados = Nodo.ChildNodes.Item(1).InnerText.ToString  ' Database
            End If

            Dim Tabela As New ADODB.Recordset
            Dim sSQL As String

            With Tabela
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                prj_PDV.frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO SE O SISTEMA ESTA ABERTO."
                Application.DoEvents()

                sSQL = "SELECT HOSTNAME, NAME, PROGRAM_NAME, NET_ADDRESS " & _
                                "FROM MASTER.DBO.SYSPROCESSES P JOIN MASTER.DBO.SYSDATABASES  D " & _
                                "ON P.DBID = D.DBID " & _
                                "WHERE D.NAME = '" & Nr_Banco_Dados & "' AND PROGRAM_NAME = 'NSERVERAPP'"

                .Open(sSQL, , CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                sSQL = String.Empty

                ' Zero rows means no server session on this database. Conectar then refuses the
                ' login unless the unlock sequence or the master pair is in use.
                If .RecordCount <= 0 Then
                    .Close()
                    Return False
                Else
                    .Close()
                    Return True
                End If

            End With

        Catch Err As Exception : Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        ' An error is treated like an absent server, so the login is refused in that case too.
        Return False
        End Try

    End Function

    ''' <summary>
    ''' Reads the printer model code from the first child of the pdv element in config_pdv.xml into
    ''' the global Codigo_Modelo_Impressora and returns it. For some models it also writes a default
    ''' OutrasConfig.xml.
    ''' </summary>
    Private Function Get_Impressora() As Long

        Try

            '1 Verifica se Versão está no XML---------------------------------------------------
            If Not File.Exists(My.Application.Info.DirectoryPath + "\" & "config_pdv.xml") Then Exit Function

            Dim XmlDoc As XmlDocument = New XmlDocument()

            XmlDoc.Load(My.Application.Info.DirectoryPath + "\" & "config_pdv.xml")

            Dim Nodo As XmlNode

            ' Selecionamos o NOD C do que tem atributo
            Nodo = XmlDoc.SelectSingleNode("//pdv")

            ' Selecionamos todos os nodos filhos de Nodo
            If Nodo IsNot Nothing Then

                For X As Integer = 0 To Nodo.ChildNodes.Count - 1
                    Codigo_Modelo_Impressora = Nodo.ChildNodes.Item(0).InnerText.ToString
                Next

            End If

            Select Case Codigo_Modelo_Impressora

                ' These models share one default file with a fiscnet root, 38400 bits and COM1. An
                ' existing OutrasConfig.xml is never overwritten, so local edits survive.
                Case ModeloImpressora.Urano, ModeloImpressora.ElginFitPadraoFiscnet

                    If Not File.Exists(My.Application.Info.DirectoryPath + "\" & "OutrasConfig.xml") Then

                        Dim FSO As StreamWriter
                        FSO = File.CreateText(My.Application.Info.DirectoryPath + "\" & "OutrasConfig.xml")

                        FSO.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-8" & Chr(34) & "?>")
                        FSO.WriteLine("<fiscnet>")
                        FSO.WriteLine("<bits>38400</bits>")
                        FSO.WriteLine("<porta>COM1</porta>")
                        FSO.WriteLine("</fiscnet>")

                        FSO.Close()

                    End If

                ' The Epson variant writes an epson root, where the port is given as the number 1
                ' instead of a COM name.
                Case ModeloImpressora.Epson

                    If Not File.Exists(My.Application.Info.DirectoryPath + "\" & "OutrasConfig.xml") Then

                        Dim FSO As StreamWriter
                        FSO = File.CreateText(My.Application.Info.DirectoryPath + "\" & "OutrasConfig.xml")

                        FSO.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-8" & Chr(34) & "?>")
                        FSO.WriteLine("<epson>")
                        FSO.WriteLine("<bits>38400</bits>")
                        FSO.WriteLine("<porta>1</porta>")
                        FSO.WriteLine("</epson>")

                        FSO.Close()

                    End If

            End Select

            Return Codigo_Modelo_Impressora

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
            Return Codigo_Modelo_Impressora
        End Try

    End Function

    ''' <summary>
    ''' Performs the whole login in a fixed order. It reads the chosen profile, opens CnBanco,
    ''' publishes a SqlClient connection string in the exe's config, then checks sessions, license,
    ''' access count, application server and password. Next it loads parameters into globals,
    ''' prepares the printer, checks the version and opens the main form. Every refusal exits early,
    ''' leaving this form open so the user can retry.
    ''' </summary>
    Private Sub Conectar()

        Try

            ' Nr_Erros_Login is a global counter, reset at every attempt.
            Nr_Erros_Login = 0

            Dim Nr_Banco_Dados As String = ""
            Dim sConexao As String = ""
            Dim Criptografia As New Cryptografia

            '03 Pegar Configuração do XML -----------------------------------------------------------
            Dim XmlDoc As XmlDocument = New XmlDocument()
            XmlDoc.Load(My.Application.Info.DirectoryPath + "\" & "Conexao.XML")

            Dim Nodo As XmlNode
            ' The profile element's children are read by position: 0 data source, 1 database, 2
            ' user, 3 encoded password. The loop assigns the same four values on each pass. A
            ' missing profile leaves the ConexaoBd fields as they were and the database name
            ' empty.
            Nodo = XmlDoc.SelectSingleNode("//conection_" & Me.cmb_Conexao.Text)

            If Nodo IsNot Nothing Then

                For X As Integer = 0 To Nodo.ChildNodes.Count - 1

                    ConexaoBd.Endereco_Conexao = Nodo.ChildNodes.Item(0).InnerText.ToString ' Datasource
                    Nr_Banco_Dados = Nodo.ChildNodes.Item(1).InnerText.ToString             ' Database
                    ConexaoBd.User_DB = Nodo.ChildNodes.Item(2).InnerText.ToString          ' Userid
                    ConexaoBd.Senha_DB = Criptografia.clsCrypto(Nodo.ChildNodes.Item(3).InnerText.ToString, False) ' Senha

                Next

            End If

            ' For example, data source SRV01, database LOJA and user pdv give
            ' "Provider=SQLOLEDB.1;Password = …;Persist Security Info = True; User ID = pdv
            ' ;Initial Catalog = LOJA; Data Source = SRV01".
            sConexao = "Provider=SQLOLEDB.1;" & _
                                "Password = " & ConexaoBd.Senha_DB & ";" & _
                                "Persist Security Info = True; " & _
                                "User ID = " & ConexaoBd.User_DB & " ;" & _
                                "Initial Catalog = " & Nr_Banco_Dados & "; Data Source = " & ConexaoBd.Endereco_Conexao

            ' The report connection string and the server and database globals are stored for
            ' report generation elsewhere. They are set before CnBanco opens, so they hold the
            ' chosen profile even if the open below fails.
            ConexaoBd.CnRelatorio = "DSN = " & ConexaoBd.Endereco_Conexao & " ;UID = " & ConexaoBd.User_DB & _
                     ";PWD = " & ConexaoBd.Senha_DB & ";DSQ = " & Nr_Banco_Dados
            Ds_DatabaseName_Relatorio = Nr_Banco_Dados
            Ds_ServerName_Relatorio = ConexaoBd.Endereco_Conexao

            '--------------------------------------
            ' QUADRO COM TODAS AS CONEXÕES
            '--------------------------------------
            If CnBanco.State = 1 Then CnBanco.Close()
            ' State 1 is adStateOpen. Closing first lets a second attempt switch profiles on the
            ' same shared connection. Both timeouts are in seconds.
            CnBanco.ConnectionTimeout = 120
            CnBanco.CommandTimeout = 120
            CnBanco.CursorLocation = ADODB.CursorLocationEnum.adUseClient
            CnBanco.ConnectionString = sConexao
            CnBanco.Open()



            'cache connection
            Dim strDbConn As String
            ' Second connection string in SqlClient syntax for components that read the
            ' Empresarial entry from the config file. The password is passed through
            ' CriptografiaServico.Cifra before it is stored there.
            strDbConn = String.Format("Server={0};Database={1};User Id= {2}; Password={3};timeout=120000;MultipleActiveResultSets=True;",
                                      ConexaoBd.Endereco_Conexao,
                                      Nr_Banco_Dados,
                                      ConexaoBd.User_DB,
                                      (New CriptografiaServico()).Cifra(ConexaoBd.Senha_DB))

            ' OpenExeConfiguration(None) edits the application's own .config file. Save writes it
            ' to disk. RefreshSection drops the cached section, so ConfigurationManager returns
            ' the new string in this same process.
            Dim Configuration As Configuration = System.Configuration.ConfigurationManager.OpenExeConfiguration(ConfigurationUserLevel.None)
            Dim ConnectionStringsSection As ConnectionStringsSection = Configuration.GetSection("connectionStrings")

            If ConnectionStringsSection.ConnectionStrings("Empresarial") Is Nothing Then
                ConnectionStringsSection.ConnectionStrings.Add(New System.Configuration.ConnectionStringSettings("Empresarial", strDbConn, "System.Data.SqlClient"))
            Else
                ConnectionStringsSection.ConnectionStrings("Empresarial").ConnectionString = strDbConn
                ConnectionStringsSection.ConnectionStrings("Empresarial").ProviderName = "System.Data.SqlClient"
            End If
            Configuration.Save()
            ConfigurationManager.RefreshSection("connectionStrings")

            Nr_Banco_Dados = String.Empty
            sConexao = String.Empty

            ' The master credential pair skips session tracking entirely. For everyone else
            ' Verifica_DateFormat must run first, because Usuario_Logado, Busca_Dados_SPID and
            ' Gravar_Usuario_Login build different SQL when Ds_Dateformat is "dmy".
            If Not ((txt_Usuario.Text = Ds_Usuario_Master) And (txt_Senha.Text = Ds_Senha_Master)) Then

                Call Verifica_DateFormat()

                ' Buscando Código Usuários Usuário
                Dim Cd_Usuario As String = String.Empty

                ' A numeric entry is used directly as the user code. Otherwise the code is looked
                ' up by DS_LOGIN, with single quotes doubled so a quote in the login stays inside
                ' the SQL literal.
                If IsNumeric(txt_Usuario.Text) Then
                    Cd_Usuario = txt_Usuario.Text
                Else
                    Cd_Usuario = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "CD_CODUSUARIO", "TBL_USUARIOS", "DS_LOGIN = '" & txt_Usuario.Text.Replace("'", "''") & "'", "", "", False)
                End If

                Dim Ds_Host As String = String.Empty
                ' Usuario_Logado also sets Cd_SPID_BD and Ds_Host when it finds a live session,
                ' which the message shows. It returns True on any error, so a failed check also
                ' refuses the login.
                If Usuario_Logado(Cd_Usuario, Ds_Host) Then

                    MsgBox("Sitema não permite o mesmo usuário logado mais do que uma vez no sistema." & _
                           vbCrLf & "Logado em: " & _
                           vbCrLf & "Máquina: " & Trim(Ds_Host) & _
                           vbCrLf & " IP: " & Busca_Ip_Id(Cd_SPID_BD) &
                           vbCrLf & " Id: " & Cd_SPID_BD, _
                           MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    Exit Sub

                Else

                    ' Command 0 records a new open login row for this connection's SPID. Later
                    ' runs of Usuario_Logado use that row to detect this session.
                    Gravar_Usuario_Login(0, Cd_Usuario)
                    X_Saiu_Logoff = False

                End If

            End If

            ' A failed license closes CnBanco, so nothing later in the program runs on a
            ' connection that was opened without a valid license.
            If Not Verifica_Licenca() Then

                MsgBox("Licença não encontrada ou não confere com os dados de registro." & vbCrLf & vbCrLf & _
                       "Solicite sua licença novamente no seu servidor de aplicação.", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                CnBanco.Close()
                Exit Sub

            End If

            ' Condicoes que Permite acesso ilimitada as Licenças
            If Not Nr_Tipo_Empresa = "3" And Not Nr_Tipo_Empresa = "4" And _
               Not (Senha_Liberar_Acessos = "012369") And Not ((txt_Usuario.Text = Ds_Usuario_Master) And (txt_Senha.Text = Ds_Senha_Master)) Then

                If Not Verifica_Numero_Acessos() Then

                    MsgBox("Numero de Usuários Logados Excedeu o Limite da Personalização." & vbCrLf & _
                           "Número de Acessos Disponível em sua Personalização: " & Nr_Acessos_Liberados & vbCrLf & vbCrLf & _
                           User_Logados, MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    CnBanco.Close()
                    Exit Sub

                End If

            End If

            ' The application-server requirement has fewer exemptions: only the unlock sequence
            ' and the master pair skip it. Refusing here does not close CnBanco.
            If Not (Senha_Liberar_Acessos = "012369") And Not ((txt_Usuario.Text = Ds_Usuario_Master) And (txt_Senha.Text = Ds_Senha_Master)) Then

                If Not Busca_Gerenciador_Aberto() Then

                    MsgBox("O Servidor de Aplicação não está Ativo.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    Exit Sub

                End If

            End If

            Dim Tabela As New ADODB.Recordset
            With Tabela
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                Dim sSQL As String
                ' The master pair always loads user code 0 without the X_ATIVO filter. Other users
                ' must be active and are matched by code when the entry is numeric, otherwise by
                ' login.
                If (txt_Usuario.Text = Ds_Usuario_Master) And (txt_Senha.Text = Ds_Senha_Master) Then
                    sSQL = "SELECT CD_CODUSUARIO, DS_LOGIN, DS_SENHA, DS_USUARIO, X_ATUALIZACAO, CD_ENTIDADE, X_VENDEDOR FROM DBO.TBL_USUARIOS WHERE (CD_CODUSUARIO = 0)"
                Else
                    If IsNumeric(txt_Usuario.Text) Then
                        sSQL = "SELECT CD_CODUSUARIO, DS_LOGIN, DS_SENHA, DS_USUARIO, X_ATUALIZACAO, CD_ENTIDADE, X_VENDEDOR FROM DBO.TBL_USUARIOS WHERE (CD_CODUSUARIO = " & txt_Usuario.Text & ") AND (X_ATIVO = 1)"
                    Else
                        sSQL = "SELECT CD_CODUSUARIO, DS_LOGIN, DS_SENHA, DS_USUARIO, X_ATUALIZACAO, CD_ENTIDADE, X_VENDEDOR FROM DBO.TBL_USUARIOS WHERE (DS_LOGIN = '" & txt_Usuario.Text.Replace("'", "''") & "') AND (X_ATIVO = 1)"
                    End If
                End If

                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Tabela, sSQL)
                sSQL = String.Empty

                ' Verifico o Número de Registro do Usuário
                If .RecordCount = 0 Then

                    MsgBox("Nenhum Usuário com está Identificação.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                    txt_Usuario.Focus()
                    .Close()
                    Tabela = Nothing
                    Exit Sub

                End If

                Dim X_Verifica_Usuario_Master As Boolean = False
                ' For the master pair the box temporarily holds the stored DS_SENHA while the
                ' comparison below runs. It is restored afterwards because the version check
                ' further down compares the box with Ds_Senha_Master again.
                If (txt_Usuario.Text = Ds_Usuario_Master) And (txt_Senha.Text = Ds_Senha_Master) Then
                    txt_Senha.Text = .Fields("DS_SENHA").Value
                    X_Verifica_Usuario_Master = True
                End If
                ' Verificando a senha do usuário
                If .Fields("DS_SENHA").Value <> Criptografia.clsCrypto(txt_Senha.Text, True) Then

                    MsgBox("Senha do Usuário Inválida.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)

                    txt_Senha.Focus()
                    .Close()
                    Tabela = Nothing
                    Exit Sub

                End If

                If X_Verifica_Usuario_Master Then
                    txt_Senha.Text = Ds_Senha_Master
                End If

                ' Verificar a ultima Atualização
                X_ATUALIZACAO = .Fields("X_ATUALIZACAO").Value

                ' Lendo o Número de Rergistro do Usuário
                Codigo_Usuario = .Fields("CD_CODUSUARIO").Value
                prj_PDV.frm_Principal.st_Usuario.Text = .Fields("DS_LOGIN").Value
                Call Carrega_Teclas_Usuario()


                ' Parâmetros Gerais do Sisrtema
                Dim Tab_Param As New System.Data.DataSet
                ' Only the first row of the system configuration is copied, each value as text,
                ' into globals used across the application. An empty DataSet leaves all of these
                ' globals with their previous values.
                Tab_Param = Funcoes.Get_Configuracoes_Padrao_Sistema()

                If Tab_Param.Tables.Count > 0 AndAlso
                    Tab_Param.Tables(0).Rows.Count > 0 Then

                    Nr_Formato_Letras = Tab_Param.Tables(0).Rows(0).Item("NR_FORMATO_LETRAS").ToString
                    X_Novo_Registro_Item = Tab_Param.Tables(0).Rows(0).Item("X_NOVO_REGISTRO_GRAVAR_DETALHAMENTO").ToString
                    X_Permitir_Item_Duplicado = Tab_Param.Tables(0).Rows(0).Item("X_PERMITIR_ITEM_DUPLICADO").ToString
                    X_Bloquear_Desconto_Cabecalho_Item = Tab_Param.Tables(0).Rows(0).Item("X_BLOQUEAR_DESCONTO_CABECALHO_ITEM").ToString
                    X_Zerar_Desconto_Item = Tab_Param.Tables(0).Rows(0).Item("X_ZERAR_DECONTO_ITEM").ToString
                    Nr_Configuracao_Colunas_Pesquisas = Tab_Param.Tables(0).Rows(0).Item("NR_PADRAO_CONFIGURACAO_COLUNAS_PESQUISAS").ToString
                    X_Validar_Clientes_Filial = Tab_Param.Tables(0).Rows(0).Item("X_VALIDAR_CLIENTES_FILIAL").ToString
                    X_Bloquear_Registros_Edicao = Tab_Param.Tables(0).Rows(0).Item("X_BLOQUEAR_REGISTROS_EM_EDICAO").ToString
                    X_Contabilizar = Tab_Param.Tables(0).Rows(0).Item("X_CONTABILIZAR").ToString
                    X_Permitir_Alterar_Entidade_Saidas = Tab_Param.Tables(0).Rows(0).Item("X_PERMITIR_ALTERAR_CLIENTE_LANCAMENTOS_SAIDA").ToString
                    X_Utiliza_Desconto_Quantidade = Tab_Param.Tables(0).Rows(0).Item("X_UTILIZAR_DESCONTO_QUANTIDADE").ToString
                    X_Validar_Natureza_Saida_Grade_Tributaria = Tab_Param.Tables(0).Rows(0).Item("X_VALIDAR_NATUREZA_SAIDA_GRADE_TRIBUTARIA").ToString
                    X_Validar_Pessoas_Autorizadas = Tab_Param.Tables(0).Rows(0).Item("X_VALIDAR_PESSOAS_AUTORIZADAS").ToString
                    X_Permitir_Item_Duplicado_Entrada = Tab_Param.Tables(0).Rows(0).Item("X_PERMITIR_ITEM_DUPLICADO_ENTRADAS").ToString
                    X_Exibir_Adiantamentos_Todas_Filiais = Tab_Param.Tables(0).Rows(0).Item("X_EXIBIR_ADIANTAMENTO_TODAS_FILIAIS").ToString
                    X_Permitir_Entidade_Duplicada = Tab_Param.Tables(0).Rows(0).Item("X_PERMITIR_ENTIDADE_DUPLICADA").ToString
                    X_Controlar_Estoque_Servicos = Tab_Param.Tables(0).Rows(0).Item("X_CONTROLAR_ESTOQUE_SERVICOS").ToString
                    X_Enviar_Email_NFe_Transportador = Tab_Param.Tables(0).Rows(0).Item("X_ENVIAR_EMAIL_TRANSPORTADOR").ToString
                    X_Configura_Coluna_Pesquisa = Tab_Param.Tables(0).Rows(0).Item("X_CONFIGURA_COLUNA_GRID_PESQUISA").ToString
                    X_Atualizar_Conta_Contabil = Tab_Param.Tables(0).Rows(0).Item("X_ATUALIZAR_CONTA_CONTABIL_ATUALIZAR_ENTIDADE").ToString
                    X_Validar_Desconto_Marca = Tab_Param.Tables(0).Rows(0).Item("X_VALIDAR_DESCONTO_MARCA").ToString
                    X_Bloquear_Visualizar_Pedidos_Outros_Vendedores = Tab_Param.Tables(0).Rows(0).Item("X_VENDEDOR_VISUALIZA_SOMENTE_PEDIDOS_PROPRIOS").ToString
                    X_Bloquear_Visualizar_Orcamentos_Outros_Vendedores = Tab_Param.Tables(0).Rows(0).Item("X_VENDEDOR_VISUALIZA_SOMENTE_ORCAMENTOS_PROPRIOS").ToString
                    X_Bloquear_Visualizar_NF_Outros_Vendedores = Tab_Param.Tables(0).Rows(0).Item("X_VENDEDOR_VISUALIZA_SOMENTE_NOTA_VENDA_PROPRIOS").ToString
                    X_Permissoes_Usuario_por_Filial = Tab_Param.Tables(0).Rows(0).Item("X_PERMISSAO_USUARIO_FILIAL").ToString
                    Nr_Copias_Danfe = Tab_Param.Tables(0).Rows(0).Item("NR_COPIAS_GERAR_DANFE").ToString
                    Nr_Padrao_Ordenacao_Estoque_Pesquisa_Materiais = Tab_Param.Tables(0).Rows(0).Item("NR_PADRAO_ORDENACAO_ESTOQUE_PESQUISA_MATERIAIS").ToString
                    X_Criar_Conta_Contabil_Plano_Todas_Empresas = Tab_Param.Tables(0).Rows(0).Item("X_CRIAR_CONTA_CONTABIL_PLANO_TODAS_EMPRESAS").ToString
                    X_Validar_Entidades_Especificas_Material = Tab_Param.Tables(0).Rows(0).Item("X_VALIDAR_ENTIDADES_ESPECIFICAS_MATERIAL").ToString
                    X_Verificar_Limite_Produto_PF_Antes_Data_Vencimento_PF = Tab_Param.Tables(0).Rows(0).Item("X_VERIFICAR_LIMITE_PRODUTO_PF_ANTES_DT_VENCIMENTO_PF").ToString
                    X_Permite_Alterar_Veiculos_Novos = Tab_Param.Tables(0).Rows(0).Item("X_PERMITE_ALTERAR_VEICULOS_NOVOS").ToString
                    Nr_Metodo_Periodo_Contabil = Tab_Param.Tables(0).Rows(0).Item("NR_METODO_PERIODO_CONTABIL").ToString
                    X_Sugerir_Almoxarifado_Consulta_Estoque = Tab_Param.Tables(0).Rows(0).Item("X_SUGERIR_ALMOXARIFADO_CONSULTA_ESTOQUE").ToString

                End If

                ' Configuração do Usuário Logado
                Dim Tab_Param_Usuario As New System.Data.DataSet
                ' Per-user settings are applied the same way, from the first row only. A missing
                ' row keeps the previous values.
                Tab_Param_Usuario = Funcoes.Get_Configuracoes_Usuario()

                If Tab_Param_Usuario.Tables.Count > 0 AndAlso
                    Tab_Param_Usuario.Tables(0).Rows.Count > 0 Then

                    X_Permitir_Baixar_Adto = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_PERMITIR_BAIXAR_ADIANTAMENTO_ENTIDADE").ToString
                    Nr_Minimo_Caracter_Pesquisas = Tab_Param_Usuario.Tables(0).Rows(0).Item("NR_MINIMO_CARACTER_PESQUISAS").ToString
                    X_Bloquear_Janela_Orcamento = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_BLOQUEAR_TELA_AUTORIZACAO_PENDENTE").ToString
                    X_Configurar_Impressao = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_EXIBIR_CONFIGURAR_IMPRESSAO").ToString
                    X_Permite_Alterar_Valor_Unitario_SAT = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_PERMITE_ALTERAR_VALOR_UNITARIO_SAT").ToString
                    X_Altera_Orcamento_Vencido = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_ALTERA_ORCAMENTO_VENCIDO").ToString
                    X_Utilizar_Valor_Promocao = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_PERMITIR_SELECIONAR_PROMOCAO").ToString
                    X_Permitir_Venda_Abaixo_Minimo_Condicoes_Especiais = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_PERMITIR_VALOR_ABAIXO_MINIMO_CONDICOES_ESPECIAIS").ToString
                    X_Controla_Impressao = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_CONTROLA_IMPRESSAO_NOTA_FISCAL").ToString
                    Ds_Impressora_Padrao = Tab_Param_Usuario.Tables(0).Rows(0).Item("DS_IMPRESSORA_PADRAO_DANFE").ToString
                    X_Permitir_Reimpressao_Danfe = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_PERMITIR_REIMPRIMIR_NOTA_FISCAL").ToString
                    X_Permitir_Configurar_Colunas = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_PERMITIR_CONFIGURAR_COLUNAS").ToString
                    Nr_Dias_Alterar = Tab_Param_Usuario.Tables(0).Rows(0).Item("NR_DIAS_ALTERAR_LANCAMENTOS").ToString
                    Imp_Estilo_Usuario = Tab_Param_Usuario.Tables(0).Rows(0).Item("NR_ESTILO_IMPRESSAO").ToString
                    Imp_Destino_Usuario = Tab_Param_Usuario.Tables(0).Rows(0).Item("NR_DESTINO_IMPRESSAO").ToString
                    X_Permitir_Usuario_Desbloquear_Registro = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_PERMITIR_DESBLOQUEAR_REGISTRO").ToString
                    X_Permitir_Usuario_Editar_Markupt = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_PERMITIR_EDITAR_VALOR_MARKUP_CALCULADO").ToString
                    X_Sugerir_Data_Atual = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_SUGERIR_DATA_ATUAL_LOGIN").ToString
                    X_Visualiza_Produtos_Inativos = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_VISUALIZA_PRODUTO_INATIVOS").ToString
                    X_Exibir_Compromissos_Pendentes = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_EXIBIR_COMPROMISSOS_PENDENTE").ToString
                    X_EDoc = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_EDOC").ToString
                    Vl_Maximo_Avancar_Situacao_Orcamentos = Tab_Param_Usuario.Tables(0).Rows(0).Item("VL_MAXIMO_AVANCAR_SITUACAO_ORCAMENTOS").ToString
                    Nr_Permissao_Gerar_Markup = Tab_Param_Usuario.Tables(0).Rows(0).Item("NR_PERMISSAO_GERAR_MARKUP").ToString
                    ' A non-numeric CD_GRUPO becomes an empty group code, while a non-numeric
                    ' NR_DIAS_LOGAR_SISTEMA leaves the previous day count untouched.
                    If IsNumeric(Tab_Param_Usuario.Tables(0).Rows(0).Item("CD_GRUPO").ToString) Then
                        Cod_Grupo_Usuario = Tab_Param_Usuario.Tables(0).Rows(0).Item("CD_GRUPO").ToString
                    Else
                        Cod_Grupo_Usuario = ""
                    End If
                    If IsNumeric(Tab_Param_Usuario.Tables(0).Rows(0).Item("NR_DIAS_LOGAR_SISTEMA").ToString) Then
                        Nr_Dias_Logar_Sistema = Tab_Param_Usuario.Tables(0).Rows(0).Item("NR_DIAS_LOGAR_SISTEMA").ToString
                    End If
                    X_Permite_Impressao_Danfe_Cancelado = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_PERMITE_IMPRIMIR_DANFE_CANCELADA").ToString
                    ' X_ADMINISTRADOR can only lower an administrator flag that is already set. If
                    ' the global starts out false, this login never raises it.
                    If X_Usuario_Administrador Then
                        X_Usuario_Administrador = Tab_Param_Usuario.Tables(0).Rows(0).Item("X_ADMINISTRADOR").ToString
                    End If
                End If

                ' Any failure reading NR_SEGUNDOS is swallowed here, so the global keeps its
                ' earlier value and the login goes on.
                Try

                    prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Verificando Configuração Calculo de Estoque."
                    Application.DoEvents()

                    Nr_Segundos_Servidor_Aplicacao = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, "NR_SEGUNDOS",
                                                                        "TBL_CONFIGURACOES_SERVER_APP", "", "", "", False)

                Catch

                End Try

                prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Verificando se Utiliza Comissão por Meta."
                Application.DoEvents()
                ' Any row in the goals table turns commission by goal on. This code never sets the
                ' flag back to False.
                If Busca_Count("TBL_EMPRESAS_FILIAIS_METAS_COMISSAO", "") > 0 Then
                    X_Usa_Comissao_Meta = True
                End If

                ' Editing the unit price is enabled only when the user's SAT permission is set and
                ' the current model code is SatCfe; every other case disables it.
                If X_Permite_Alterar_Valor_Unitario_SAT And Codigo_Modelo_Impressora = ModeloImpressora.SatCfe Then
                    prj_PDV.frm_Principal.txt_VlUnitario.Enabled = True
                Else
                    prj_PDV.frm_Principal.txt_VlUnitario.Enabled = False
                End If

                ' Records the server's date and time at login. The argument selects a format
                ' inside Busca_DataHora_Servidor.
                Dt_Servidor_Login = Busca_DataHora_Servidor(1)

                ' Refreshes Codigo_Modelo_Impressora from config_pdv.xml and, for some models,
                ' creates OutrasConfig.xml.
                Call Get_Impressora()

                ' Same exemptions as the application-server check: the unlock sequence or the
                ' master pair skips the version check.
                If Not Senha_Liberar_Acessos = "012369" And Not ((txt_Usuario.Text = Ds_Usuario_Master) And (txt_Senha.Text = Ds_Senha_Master)) Then

                    Call Verifica_Versao()

                End If

                ' Saved only here, after every gate has passed, so the next start preselects a
                ' profile that actually worked.
                Call Salva_Ultima_Conexao()

                If .State = 1 Then .Close()
            End With
            Tabela = Nothing

            ' The main form is shown before this form is disposed, so the application keeps an
            ' open window throughout.
            prj_PDV.frm_Principal.Show()
            Call Me.Dispose()

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Handles two key combinations. Alt+F4 is marked as handled. Ctrl together with a digit, from
    ''' the top row or the keypad, appends that digit to Senha_Liberar_Acessos.
    ''' </summary>
    Private Sub frm_Logon_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.Modifiers = Keys.Alt Then

            If e.KeyCode = Keys.F4 Then
                e.Handled = True
            End If

        ElseIf Control.ModifierKeys = Keys.Control Then

            Select Case e.KeyCode

                Case Keys.NumPad0, Keys.D0
                    ' Digits only accumulate and are never trimmed. Ctrl+1 then Ctrl+2 gives "12",
                    ' and after a wrong digit the text can no longer match until Ctrl+Backspace
                    ' clears it.
                    Senha_Liberar_Acessos = Senha_Liberar_Acessos + "0"
                    Exit Sub
                Case Keys.NumPad1, Keys.D1
                    Senha_Liberar_Acessos = Senha_Liberar_Acessos + "1"
                    Exit Sub
                Case Keys.NumPad2, Keys.D2
                    Senha_Liberar_Acessos = Senha_Liberar_Acessos + "2"
                    Exit Sub
                Case Keys.NumPad3, Keys.D3
                    Senha_Liberar_Acessos = Senha_Liberar_Acessos + "3"
                    Exit Sub
                Case Keys.NumPad4, Keys.D4
                    Senha_Liberar_Acessos = Senha_Liberar_Acessos + "4"
                    Exit Sub
                Case Keys.NumPad5, Keys.D5
                    Senha_Liberar_Acessos = Senha_Liberar_Acessos + "5"
                    Exit Sub
                Case Keys.NumPad6, Keys.D6
                    Senha_Liberar_Acessos = Senha_Liberar_Acessos + "6"
                    Exit Sub
                Case Keys.NumPad7, Keys.D7
                    Senha_Liberar_Acessos = Senha_Liberar_Acessos + "7"
                    Exit Sub
                Case Keys.NumPad8, Keys.D8
                    Senha_Liberar_Acessos = Senha_Liberar_Acessos + "8"
                    Exit Sub
                Case Keys.NumPad9, Keys.D9
                    Senha_Liberar_Acessos = Senha_Liberar_Acessos + "9"
                    Exit Sub
                ' Ctrl+Backspace resets the sequence so it can be typed again from the start.
                Case Keys.Back
                    Senha_Liberar_Acessos = ""

            End Select

        End If

    End Sub

    ''' <summary>
    ''' Passes typed characters on to Enter_Tab. Characters equal to Escape or to the F4 key code
    ''' return first.
    ''' </summary>
    Private Sub frm_Logon_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Me.KeyPress

        Try

            If e.KeyChar = Convert.ToChar(Keys.Escape) Then Exit Sub
            If e.KeyChar = Convert.ToChar(Keys.F4) Then Exit Sub

            Call Enter_Tab(Me, e)

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Refuses to start without conexao.xml. It then fills the profile list before
    ''' Carrega_XML_Login assigns the saved profile name to the combo, and shows two version labels.
    ''' </summary>
    Private Sub frm_Logon_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load

        Try

            If Not File.Exists(My.Application.Info.DirectoryPath + "\" & "conexao.xml") AndAlso
               Not File.Exists(My.Application.Info.DirectoryPath + "\" & "conexao.xml") Then

                MsgBox("O Arquivo de Inicialização não foi Configurado. A Aplicação será Encerrada.", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly, My.Application.Info.Title)
                Application.Exit()

                Exit Sub
            End If

            Call Carrega_Combo()
            Call Carrega_XML_Login()

            'Verifica os dados da versão do sistema! ( Procedimento usado em toda a aplicação )
            Dim FV_Sistema As FileVersionInfo
            ' Reads the file version of the file in the application folder whose name equals
            ' ProductName. A missing file raises, and Trata_Erros reports it.
            FV_Sistema = FileVersionInfo.GetVersionInfo(My.Application.Info.DirectoryPath + "\" & My.Application.Info.ProductName)

            ' The first label shows three parts of the file version. The second shows the
            ' four-part assembly version, the same text Verifica_Versao compares with the
            ' database.
            lbl_Versao_PAF_ECF.Text = FV_Sistema.FileMajorPart & "." & FV_Sistema.FileMinorPart & "." & FV_Sistema.FileBuildPart
            lbl_Versao.Text = My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & "." & My.Application.Info.Version.Revision

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Runs the login, then builds Sessao_ID whether or not Conectar succeeded.
    ''' </summary>
    Private Sub cmd_Conectar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Conectar.Click

        Try

            Call Conectar()

            ' Concatenates the user code, both mouse values and the time without colons. Code 7,
            ' mouse values 0 and 0 and time 14:05:09 give "700140509".
            Sessao_ID = Codigo_Usuario & X_Mouse.ToString & Y_Mouse & Replace(TimeString, ":", "")

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub cmd_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmd_Sair.Click

        Application.Exit()

    End Sub

    Private Sub txt_Usuario_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txt_Usuario.GotFocus

        Try
            ' ComFocus receives the help text for the focused field; the LostFocus handlers below
            ' undo it through SemFocus.
            Call ComFocus(Me.txt_Usuario, "Nome de Usuário.", 0)
        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    Private Sub txt_Usuario_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Usuario.LostFocus

        Call SemFocus(Me.txt_Usuario, 1)

    End Sub

    Private Sub txt_Senha_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Senha.GotFocus

        Call ComFocus(Me.txt_Senha, "Digite sua Senha.", 0)

    End Sub

    Private Sub txt_Senha_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Senha.LostFocus

        Call SemFocus(Me.txt_Senha, 1)

    End Sub

    Private Sub cmb_Conexao_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmb_Conexao.GotFocus

        Call ComFocus(Me.cmb_Conexao, "Conexão com o Servidor.", 0)

    End Sub

    Private Sub cmb_Conexao_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmb_Conexao.LostFocus

        Call SemFocus(Me.cmb_Conexao, 1)

    End Sub

    Private Sub frm_Logon_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Move

        Try

            Me.StartPosition = FormStartPosition.CenterScreen

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Decides whether one more session fits the licensed number of accesses. It sums the licensed
    ''' counts from the personalization rows and compares them with the live count from
    ''' Busca_Numero_Usuarios.
    ''' </summary>
    Private Function Verifica_Numero_Acessos() As Boolean

        Dim X_Status As Boolean = False

        Try

            prj_PDV.frm_Principal.st_Status.Text = "Aguarde... Verificando Número de Licenças."
            Application.DoEvents()
            Dim Criptografia As New Cryptografia

            Nr_Acessos_Liberados = 0

            Dim Tabela As New ADODB.Recordset
            Dim sSQL As String = ""

            With Tabela
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                sSQL = "SELECT NR_ACESSOS_LIBERADOS FROM DBO.TBL_CONFIGURACOES_PERSONALIZACAO"
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Tabela, sSQL)
                sSQL = String.Empty

                If .RecordCount > 0 Then

                    While Not .EOF
                        ' Only the first three characters of each decoded value are summed,
                        ' through implicit conversion to a number. Rows decoding to "005…" and
                        ' "010…" give 15 licensed accesses.
                        Nr_Acessos_Liberados = Nr_Acessos_Liberados + Mid(Criptografia.clsCrypto(.Fields("NR_ACESSOS_LIBERADOS").Value, False), 1, 3)
                        .MoveNext()
                    End While

                End If

                .Close()
                Tabela = Nothing

            End With

            Dim Nr_Acessos_Autorizados = Busca_Numero_Usuarios()

            ' Equality still passes: with 15 licensed, 15 live sessions return True and 16 return
            ' False. The current connection, already open on CnBanco, is part of the live count.
            If Nr_Acessos_Autorizados > Nr_Acessos_Liberados Then

                X_Status = False

            Else

                X_Status = True

            End If

            prj_PDV.frm_Principal.st_Status.Text = "Pronto."

            Return X_Status

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        Return False
        End Try

    End Function

    ''' <summary>
    ''' Counts live client processes on the selected database, grouped by program name. Only the
    ''' program names listed in the Select Case are summed, so other tools connected to the same
    ''' database do not use licenses.
    ''' </summary>
    Private Function Busca_Numero_Usuarios() As Long

        Try

            Dim Nr_Banco_Dados As String = ""

            Dim XmlDoc As XmlDocument = New XmlDocument()
            XmlDoc.Load(My.Application.Info.DirectoryPath + "\" & "Conexao.XML")

            Dim Nodo As XmlNode
            Nodo = XmlDoc.SelectSingleNode("//conection_" & cmb_Conexao.Text)

            If Nodo IsNot Nothing Then
                Nr_Banco_Dados = Nodo.ChildNodes.Item(1).InnerText.ToString  ' Database
            End If

            Dim Tabela As New ADODB.Recordset
            Dim sSQL As String

            With Tabela
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                prj_PDV.frm_Principal.st_Status.Text = "AGUARDE... VERIFICANDO NÚMERO DE USUÁRIOS LOGADOS."
                Application.DoEvents()

                ' COUNT(DISTINCT HOSTPROCESS) counts client processes, not connections, so one
                ' program holding several connections counts once.
                sSQL = "SELECT ISNULL(COUNT(DISTINCT HOSTPROCESS),0) AS TOTAL, PROGRAM_NAME " & _
                   "FROM MASTER.DBO.SYSPROCESSES P JOIN MASTER.DBO.SYSDATABASES  D " & _
                   "ON P.DBID = D.DBID " & _
                   "WHERE D.NAME = '" & Nr_Banco_Dados & "' " & _
                   "GROUP BY PROGRAM_NAME " & _
                   "ORDER BY PROGRAM_NAME"

                .Open(sSQL, , CursorTypeEnum.adOpenForwardOnly, LockTypeEnum.adLockReadOnly)
                sSQL = String.Empty

                Dim Nr_Acessos_Validos As Integer = 0
                Dim Ds_Programa As String

                If .RecordCount > 0 Then

                    While Not .EOF

                        Ds_Programa = Trim(.Fields("PROGRAM_NAME").Value)

                        Select Case Ds_Programa

                            Case "dalroLor_PDV.exe",
                                 "prj_PDV.exe"
                                ' For example, two processes of the first listed program and three
                                ' of another listed program add up to 5 used accesses.
                                Nr_Acessos_Validos += .Fields("TOTAL").Value

                            Case "TalneTix"
                                Nr_Acessos_Validos += .Fields("TOTAL").Value

                            Case "dalroLorCTE"
                                Nr_Acessos_Validos += .Fields("TOTAL").Value

                            Case "TalneTix Cereais"
                                Nr_Acessos_Validos += .Fields("TOTAL").Value

                        End Select

                        .MoveNext()

                    End While

                End If

                ' Stored for the limit-exceeded message in Conectar, which shows it after the
                ' licensed number.
                User_Logados = "Número de Usuários Logados: " & Nr_Acessos_Validos & vbCrLf & vbCrLf

                .Close()

                Return Nr_Acessos_Validos

            End With

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        ' On error, 0 is returned, which is never above the licensed count, so the access check
        ' passes.
        Return 0
        End Try

    End Function

    ''' <summary>
    ''' Decides whether the user already has a live session of this application. It checks each open
    ''' login row against master.dbo.sysprocesses, and it closes rows whose SPID has ended or now
    ''' belongs to another connection. On a live match it sets Ds_Host and the global Cd_SPID_BD.
    ''' </summary>
    Private Function Usuario_Logado(Cd_User As String, ByRef Ds_Host As String) As Boolean

        Try

            Dim X_Situacao As Boolean = False

            Dim Rst_SysProcess As New ADODB.Recordset
            Dim sSQL As String = String.Empty

            Dim X_AchouSpid As Boolean = False
            Dim LoginTime As String = String.Empty
            Dim LoginTime_From_Sysprocess As String = String.Empty
            Dim Rst_SysProcess_Local As Recordset

            With Rst_SysProcess

                If .State = 1 Then .Close()

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' The subquery finds the latest open login for this user and application, and the
                ' outer query returns every row from that moment on. Without any open row, MAX is
                ' NULL, nothing matches, and the method returns False.
                sSQL = "SELECT * FROM dbo.TBL_USUARIOS_LOGIN WHERE CD_USUARIO = " & Cd_User & " AND DS_APLICATIVO = '" & My.Application.Info.Title & "' AND DT_LOGIN >= (SELECT MAX(DT_LOGIN) FROM DBO.TBL_USUARIOS_LOGIN WHERE CD_USUARIO = " & Cd_User & " AND DS_APLICATIVO = '" & My.Application.Info.Title & "' AND DT_LOGOUT IS NULL)"
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_SysProcess, sSQL)
                sSQL = String.Empty

                If .RecordCount > 0 Then

                    ' Buscar a Última Sessão Aberta do Usuário
                    .MoveFirst()

                    While Not .EOF

                        Rst_SysProcess_Local = New ADODB.Recordset
                        Rst_SysProcess_Local.ActiveConnection = CnBanco
                        Rst_SysProcess_Local.CursorLocation = CursorLocationEnum.adUseClient

                        With Rst_SysProcess_Local

                            ' Excluir se ja estiver aberta
                            If .State = 1 Then
                                .Close()
                            End If

                            ' Looks up the SPID recorded in the login row, restricted to this
                            ' application's program name. The dmy variant returns login_time
                            ' through CONVERT style 13 and keeps the raw value in
                            ' login_time_compare for the comparison below.
                            sSQL = "SELECT *, login_time AS login_time_compare, datediff(minute, last_batch, getdate()) as time_stop " &
                            "FROM MASTER.DBO.SYSPROCESSES P JOIN MASTER.DBO.SYSDATABASES D " &
                            "ON P.DBID = D.DBID " &
                            "WHERE PROGRAM_NAME = '" & My.Application.Info.Title & "' AND P.SPID = " & Rst_SysProcess.Fields("CD_SPID").Value

                            If Ds_Dateformat = "dmy" Then

                                sSQL = "SELECT spid, hostname, CONVERT(CHAR(24), login_time, 13) AS login_time, login_time AS login_time_compare, datediff(minute, last_batch, getdate()) as time_stop " &
                                "FROM MASTER.DBO.SYSPROCESSES P JOIN MASTER.DBO.SYSDATABASES D " &
                                "ON P.DBID = D.DBID " &
                                "WHERE PROGRAM_NAME = '" & My.Application.Info.Title & "' AND P.SPID = " & Rst_SysProcess.Fields("CD_SPID").Value

                            End If

                            Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_SysProcess_Local, sSQL)
                            sSQL = String.Empty

                            If .RecordCount > 0 Then

                                X_AchouSpid = False
                                ' ja encontrou o SPID, Avalia se o LOGIN_TIME está batendo
                                .MoveFirst()

                                While Not .EOF

                                    LoginTime = Rst_SysProcess.Fields("DT_LOGIN").Value
                                    LoginTime_From_Sysprocess = .Fields("login_time_compare").Value

                                    ' A row counts as the same session only when the SPID and the
                                    ' login time text both match. The same SPID with a different
                                    ' login time means the number was reused by a new connection.
                                    If (Rst_SysProcess.Fields("CD_SPID").Value = .Fields("spid").Value) Then

                                        If Trim(LoginTime) = Trim(LoginTime_From_Sysprocess) Then
                                            X_AchouSpid = True
                                            Cd_SPID_BD = Rst_SysProcess.Fields("CD_SPID").Value
                                            Ds_Host = .Fields("hostname").Value
                                            X_Situacao = True
                                        End If

                                    End If

                                    .MoveNext()

                                End While

                                ' The SPID exists but belongs to a newer connection, so the stored
                                ' login is closed as finished.
                                If Not X_AchouSpid Then
                                    Call Gravar_Usuario_Login(1, Cd_User, Rst_SysProcess.Fields("CD_SPID").Value, Rst_SysProcess.Fields("DT_LOGIN").Value, Rst_SysProcess.Fields("DS_APLICATIVO").Value)
                                End If

                            Else

                                ' Outro usuário está no mesmo computador do usuário que está saindo
                                ' SPID já Finalizou Anteriormente
                                Call Gravar_Usuario_Login(1, Cd_User, Rst_SysProcess.Fields("CD_SPID").Value, Rst_SysProcess.Fields("DT_LOGIN").Value, Rst_SysProcess.Fields("DS_APLICATIVO").Value)

                            End If

                            .Close()

                        End With

                        Rst_SysProcess_Local = Nothing

                        .MoveNext()

                    End While


                Else

                    X_Situacao = False

                End If

                Rst_SysProcess.Close()

            End With

            Rst_SysProcess = Nothing

            Return X_Situacao

        Catch Err As Exception
            Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
            ' Returning True on failure makes Conectar refuse the login rather than allow a second
            ' one.
            Return True
        End Try

    End Function

    ''' <summary>
    ''' Writes session rows in TBL_USUARIOS_LOGIN. Command 0 inserts an open row for the current
    ''' connection. Command 1 sets DT_LOGOUT on the row for a given user, SPID, login time and
    ''' application. Other command values do nothing.
    ''' </summary>
    Private Sub Gravar_Usuario_Login(Comando As Integer, Cd_User As String, Optional Cd_Spid As Integer = 0, Optional Dt_Login As String = "", Optional Ds_Aplicativo As String = "")

        Try

            Select Case Comando

                Case 0

                    Dim Dt_Login_Time As String = String.Empty

                    ' Buscando Dados do SPID
                    Call Busca_Dados_SPID(Dt_Login_Time)

                    ' When no matching sysprocesses row is found, the server's current time in
                    ' yyyyMMdd HH:mm:ss is stored as the login time instead.
                    If Dt_Login_Time = "" Then
                        Dt_Login_Time = Format(Busca_DataHora_Servidor(5), "yyyyMMdd HH:mm:ss")
                    End If

                    ' Cd_SPID_BD comes from Busca_Dados_SPID just above. If that found nothing,
                    ' the global keeps its earlier value.
                    CnBanco.Execute("INSERT INTO dbo.TBL_USUARIOS_LOGIN (CD_USUARIO,             CD_SPID,             DT_LOGIN,                DS_APLICATIVO)VALUES (                        " & _
                                                       Cd_User & ", " & _
                                                       Cd_SPID_BD & ", '" & _
                                                       Dt_Login_Time & "', '" & _
                                                       My.Application.Info.Title & "')")

                Case 1

                    Dim Dt_Login_Time As String = String.Empty

                    ' Under dmy the exact stored DT_LOGIN is re-read with CONVERT style 113, so
                    ' the WHERE below compares against text the server itself produced rather than
                    ' a client-formatted date.
                    If Ds_Dateformat = "dmy" Then
                        Dt_Login = Busca_Campo_Tabela(System.Reflection.MethodInfo.GetCurrentMethod().Name, "", "DT_LOGIN", "TBL_USUARIOS_LOGIN",
                                                       "CD_USUARIO = " & Cd_User & " AND " &
                                                       "CD_SPID = " & Cd_Spid & " AND " &
                                                       "DS_APLICATIVO = '" & My.Application.Info.Title & "' AND DT_LOGOUT IS NULL",
                                                       "CONVERT(CHAR(24), DT_LOGIN, 113)", "", False)
                        ' None is left open when an earlier one of the same second closed it too (two logins
                        ' refused within a second): there is nothing to close.
                        If Dt_Login = "" Then Exit Sub
                        CnBanco.Execute("UPDATE dbo.TBL_USUARIOS_LOGIN SET DT_LOGOUT = CONVERT(CHAR(24), GETDATE(), 13) WHERE CD_USUARIO = " & Cd_User & " AND CD_SPID = " & Cd_Spid & " AND DT_LOGIN = '" & Dt_Login & "' AND DS_APLICATIVO = '" & Ds_Aplicativo & "'")
                    Else
                        ' For other date formats, both the logout time and the login key are sent
                        ' as yyyy-MM-dd HH:mm:ss text. Dt_Login must therefore be convertible by
                        ' CDate.
                        CnBanco.Execute("UPDATE dbo.TBL_USUARIOS_LOGIN SET DT_LOGOUT = '" & Format(Busca_DataHora_Servidor(5), "yyyy-MM-dd HH:mm:ss") & "' WHERE CD_USUARIO = " & Cd_User & " AND CD_SPID = " & Cd_Spid & " AND DT_LOGIN = '" & Format(CDate(Dt_Login), "yyyy-MM-dd HH:mm:ss") & "' AND DS_APLICATIVO = '" & Ds_Aplicativo & "'")
                    End If

            End Select

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns through Dt_Login_Time the login time of the newest connection of this application
    ''' from this machine, and sets Cd_SPID_BD to its SPID. That connection is taken to be the one
    ''' just opened by Conectar.
    ''' </summary>
    Private Sub Busca_Dados_SPID(ByRef Dt_Login_Time As String)

        Dim sSQL As String = String.Empty

        Try

            Dim Rst_SysProcess As New ADODB.Recordset
            With Rst_SysProcess

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                sSQL = "SELECT spid, login_time FROM MASTER.DBO.SYSPROCESSES P JOIN MASTER.DBO.SYSDATABASES D " &
                       "ON P.DBID = D.DBID " &
                       "WHERE PROGRAM_NAME = '" & My.Application.Info.Title & "' AND HOSTNAME = '" & My.Computer.Name & "' " &
                       "ORDER BY LOGIN_TIME DESC"

                ' Under dmy the login time is returned as CONVERT style 13 text. Otherwise the raw
                ' value is reformatted on the client below.
                If Ds_Dateformat = "dmy" Then
                    sSQL = "SELECT spid, CONVERT(CHAR(24), login_time, 13) AS login_time FROM MASTER.DBO.SYSPROCESSES P JOIN MASTER.DBO.SYSDATABASES D " &
                       "ON P.DBID = D.DBID " &
                       "WHERE PROGRAM_NAME = '" & My.Application.Info.Title & "' AND HOSTNAME = '" & My.Computer.Name & "' " &
                       "ORDER BY LOGIN_TIME DESC"
                End If

                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_SysProcess, sSQL)
                sSQL = String.Empty

                ' With no row, both Dt_Login_Time and Cd_SPID_BD are left unchanged, which lets
                ' the caller fall back to server time.
                If .RecordCount > 0 Then
                    If Ds_Dateformat = "dmy" Then
                        Dt_Login_Time = Rst_SysProcess.Fields("login_time").Value
                    Else
                        Dt_Login_Time = Format(CDate(Rst_SysProcess.Fields("login_time").Value), "yyyy-MM-dd HH:mm:ss")
                    End If
                    Cd_SPID_BD = Rst_SysProcess.Fields("spid").Value
                End If

                .Close()

            End With

            Rst_SysProcess = Nothing

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the session's date format from DBCC USEROPTIONS, which returns one row per option with
    ''' Set Option and Value columns. Typical values are "mdy" or "dmy". If no dateformat row
    ''' appears, Ds_Dateformat keeps its earlier value.
    ''' </summary>
    Private Sub Verifica_DateFormat()

        Dim sSQL As String = String.Empty

        Try

            Dim Rst_Dateforamt As New ADODB.Recordset
            With Rst_Dateforamt

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                sSQL = "dbcc useroptions"
                Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Rst_Dateforamt, sSQL)
                sSQL = String.Empty

                If .RecordCount > 0 Then
                    .MoveFirst()

                    While Not .EOF
                        ' Stops at the first dateformat row, closing the recordset before leaving.
                        If .Fields("Set Option").Value = "dateformat" Then
                            Ds_Dateformat = .Fields("Value").Value
                            .Close()
                            Rst_Dateforamt = Nothing
                            Exit Sub
                        End If

                        .MoveNext()

                    End While

                End If

                .Close()

            End With

            Rst_Dateforamt = Nothing

        Catch Err As Exception : Call Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Returns the client network address of the given session id from sys.dm_exec_connections,
    ''' used in the duplicate-login message. An unknown session or an error gives the empty string.
    ''' </summary>
    Private Function Busca_Ip_Id(id As String) As String

        Dim sSQL As String = String.Empty, Ds_Ip As String = String.Empty

        Try

            Dim Tabela As New ADODB.Recordset

            With Tabela

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                sSQL = "SELECT CLIENT_NET_ADDRESS FROM SYS.DM_EXEC_CONNECTIONS WHERE SESSION_ID = " & id
                Call Abrir_RecordSet(System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Tabela, sSQL)
                sSQL = String.Empty

                If .RecordCount > 0 Then
                    Ds_Ip = .Fields("CLIENT_NET_ADDRESS").Value
                End If

                .Close()

            End With

            Tabela = Nothing

            Return Ds_Ip

        Catch Err As Exception : Trata_Erros(Err.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Me.Name, Nothing)
            Return Ds_Ip
        End Try

    End Function

End Class
