' Imports pending customer registrations from the SGV staging tables into the main entity tables,
' using the shared connection CnBanco. Importar_Bluelynx_Dados walks each row of SGV_CADASTRO_CLIE
' and inserts or updates the TBL_ENTIDADES row whose formatted CPF/CNPJ matches. It then passes
' that entity code and the request number to Importar_Bluelynx_Contato, which does the same for
' the request's contacts in TBL_ENTIDADES_CONTATOS. Staging rows are deleted once written, and
' Importar_Bluelynx_Pedidos runs after the last client. Cadastrar_Unidade is a separate
' find-or-create for a unit of measure that returns its CD_UNIDADE, and st_Status with
' Application.DoEvents keeps the form repainting during the long loops.
Imports System.Data.OleDb
Imports System.EventArgs
Imports System.Object
Imports Microsoft.VisualBasic.FileIO
Imports System.Security.Cryptography
Imports Mivorio.Funcoes.Modulo
Imports nMivorio.Utils.String
Imports nMivorio.Desenvolvimento.BD
Imports jalneMex.Procedures
Imports System.Net.Mail


Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Looks up the unit by its trimmed abbreviation. If none is found, it inserts one with the
    ''' abbreviation as both name and abbreviation. Either way it returns that row's CD_UNIDADE.
    ''' </summary>
    Private Function Cadastrar_Unidade(ByVal Ds_Abreviatura As String) As String

        Dim rs_Cadastro As ADODB.Recordset = New ADODB.Recordset
        With rs_Cadastro
            .ActiveConnection = CnBanco
            ' A client-side cursor makes RecordCount an actual row count instead of -1, which the
            ' RecordCount checks below depend on.
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
        End With

        Dim Id_Unidade As String

        Dim ST As String = ""

        With rs_Cadastro

            st_Status.Text = "Aguarde... Pesquisando Unidade de Medida - " & Ds_Abreviatura
            Application.DoEvents()
            If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
            ' Doubling single quotes keeps the value inside the SQL literal, so O'Brien becomes
            ' 'O''Brien'.
            ST = "SELECT * FROM DBO.TBL_MATERIAIS_UNIDADE WHERE (DS_ABREVIATURA = '" & Replace(Trim(Ds_Abreviatura), "'", "''") & "')"
            .Open(ST, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
            ST = String.Empty

            If .RecordCount <= 0 Then

                st_Status.Text = "Aguarde... Gravando Unidade de Medida - " & Ds_Abreviatura
                Application.DoEvents()
                .AddNew()
                .Fields("DS_UNIDADE").Value = Ds_Abreviatura
                .Fields("DS_ABREVIATURA").Value = Ds_Abreviatura
                ' The new code comes from Busca_MaxItem over CD_UNIDADE, not from the database, so
                ' it is assigned before Update.
                .Fields("CD_UNIDADE").Value = Busca_MaxItem("CD_UNIDADE", "TBL_MATERIAIS_UNIDADE", "")
                .Fields("DT_ATUALIZACAO").Value = Busca_DataHora_Servidor(4)
                .Fields("CD_USUARIO").Value = Codigo_Usuario
                .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                .Update()

                ' After Update the field still holds the code assigned above, so both branches
                ' return a value read from the same column.
                Id_Unidade = .Fields("CD_UNIDADE").Value

            Else

                Id_Unidade = .Fields("CD_UNIDADE").Value

            End If

            .Close()

        End With

        rs_Cadastro = Nothing

        Return Id_Unidade

    End Function

    ''' <summary>
    ''' Drives the whole import: clients and their contacts first, then orders, then the
    ''' elapsed-time and success entries in TreeView. Any exception stops the run, so later staging
    ''' rows stay in place.
    ''' </summary>
    Private Sub Importar_Bluelynx_Dados()

        Try

            st_Status.Text = "Aguarde... Iniciando Upload."
            Application.DoEvents()

            ' Start time, used at the end to report how long the import took.
            Dim DataI = Now

            Dim rs_Clientes As ADODB.Recordset = New ADODB.Recordset

            Dim rs_Contatos As ADODB.Recordset = New ADODB.Recordset


            With rs_Clientes
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            Dim ST As String = String.Empty

            Dim Node As New TreeNode

            Node = TreeView.Nodes.Add("Informações Arquivo: " & txt_Caminho_Arquivo.Text)
            TreeView.SelectedNode = Node

            Loading_Inicia()

            '----------------------------------------CLIENTES---------------------------------------------------------------------------------------
            With rs_Clientes

                st_Status.Text = "Aguarde... Carregando Clientes."
                Application.DoEvents()
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                ST = "SELECT * FROM dbo.SGV_CADASTRO_CLIE"
                .Open(ST, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                ST = String.Empty

                ' With an empty staging table the loop is skipped, but the orders import and
                ' success message still run.
                If .RecordCount > 0 Then

                    Dim Is_CPFCNPJ As String = String.Empty
                    Dim Ds_Telefone As String = String.Empty
                    Dim Ds_Obs As String = String.Empty
                    Dim nr_Codigo As Long = 0

                    ' One recordset is reused for every staging row and closed before each new
                    ' query; State = 1 is adStateOpen.
                    Dim rsCliente As New ADODB.Recordset
                    With rsCliente
                        .ActiveConnection = CnBanco
                        .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    End With

                    .MoveFirst()

                    Do While Not .EOF

                        Is_CPFCNPJ = rs_Clientes.Fields("IDENT_CLIE").Value
                        ' The raw document and TP_CLIE go through AdicionaZeros, then
                        ' Formata_CNPJ_CPF. The formatted result is both the lookup key and the
                        ' value stored in NR_CPFCNPJ.
                        AdicionaZeros(Is_CPFCNPJ, rs_Clientes.Fields("TP_CLIE").Value)
                        Is_CPFCNPJ = Formata_CNPJ_CPF(Me, Is_CPFCNPJ)

                        With rsCliente

                            If .State = 1 Then .Close()
                            ST = "SELECT * FROM dbo.TBL_ENTIDADES WHERE NR_CPFCNPJ = '" & Replace(Is_CPFCNPJ, "'", "''") & "'"
                            .Open(ST, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                            ST = String.Empty

                            ' No match starts a new entity with the creating user and city 4701. A
                            ' match keeps its CD_ENTIDADE. When several rows share the document,
                            ' only the first is updated.
                            If .RecordCount <= 0 Then

                                st_Status.Text = "Aguarde... Gravando Cliente."
                                Application.DoEvents()
                                .AddNew()
                                .Fields("CD_USUARIO").Value = Codigo_Usuario
                                .Fields("CD_CIDADE").Value = 4701

                            ElseIf .RecordCount > 0 Then

                                st_Status.Text = "Aguarde... Atualizando Cliente."
                                Application.DoEvents()
                                nr_Codigo = .Fields("CD_ENTIDADE").Value

                            End If

                            ' These assignments run for new and existing entities alike, so an
                            ' update overwrites every listed column with the staging values.
                            .Fields("CD_FILIAL").Value = rs_Clientes.Fields("CD_UNIDADE").Value
                            ' The seller is the CD_ENTIDADE of the TBL_USUARIOS row whose
                            ' CD_CODUSUARIO equals LOGIN. The value is placed in the condition
                            ' unquoted.
                            .Fields("CD_VENDEDOR").Value = Busca_Campo_Tabela(Name, "CD_ENTIDADE", "TBL_USUARIOS", "CD_CODUSUARIO = " & rs_Clientes.Fields("LOGIN").Value, "")
                            .Fields("NR_CPFCNPJ").Value = Is_CPFCNPJ
                            .Fields("DS_ENTIDADE").Value = rs_Clientes.Fields("NOME_CLIE").Value
                            .Fields("DS_FANTASIA").Value = rs_Clientes.Fields("NOME_CLIE").Value
                            .Fields("NR_IE").Value = rs_Clientes.Fields("INSCRI_CLIE").Value
                            ' Strips brackets, dashes and spaces, then keeps at most 15
                            ' characters, e.g. "(11) 9999-0000" becomes "1199990000".
                            Ds_Telefone = rs_Clientes.Fields("FONE_CLIE").Value
                            Ds_Telefone = Replace(Ds_Telefone, "(", "")
                            Ds_Telefone = Replace(Ds_Telefone, ")", "")
                            Ds_Telefone = Replace(Ds_Telefone, "-", "")
                            Ds_Telefone = Replace(Ds_Telefone, " ", "")
                            If Ds_Telefone.Length > 15 Then
                                Ds_Telefone = Ds_Telefone.Substring(0, 15)
                            End If
                            .Fields("NR_TELEFONE").Value = Ds_Telefone
                            .Fields("DS_EMAIL").Value = rs_Clientes.Fields("EMAIL_1_CLIE").Value
                            .Fields("DS_ENDERECO").Value = rs_Clientes.Fields("ENDER_CLIE").Value
                            .Fields("NR_NUMERO").Value = rs_Clientes.Fields("NRO_ENDER_CLIE").Value
                            .Fields("DS_BAIRRO").Value = rs_Clientes.Fields("BAIRRO_ENDER_CLIE").Value
                            .Fields("NR_CEP").Value = rs_Clientes.Fields("CEP_ENDER_CLIE").Value
                            .Fields("DS_COMPLEMENTO").Value = rs_Clientes.Fields("COMPL_ENDER_CLIE").Value
                            ' Reset for each client so a null OBS_CADASTRO stores empty text
                            ' rather than the previous client's note; notes are cut to 500
                            ' characters.
                            Ds_Obs = String.Empty
                            If Not IsDBNull(rs_Clientes.Fields("OBS_CADASTRO").Value) Then
                                Ds_Obs = rs_Clientes.Fields("OBS_CADASTRO").Value
                                If Ds_Obs.Length > 500 Then
                                    Ds_Obs = Ds_Obs.Substring(0, 500)
                                End If
                            End If
                            .Fields("DS_OBS").Value = Ds_Obs
                            .Fields("X_CLIENTE").Value = 1
                            .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                            .Update()

                        End With

                        ' A new entity has no code until saved, so it is read back by the same
                        ' CPF/CNPJ. Resetting to 0 afterwards stops the next client from reusing
                        ' it.
                        If nr_Codigo = 0 Then
                            nr_Codigo = Busca_Campo_Tabela(Name, "CD_ENTIDADE", "TBL_ENTIDADES", "NR_CPFCNPJ = '" & Replace(Is_CPFCNPJ, "'", "''") & "'", "")
                        End If
                        Importar_Bluelynx_Contato(nr_Codigo, rs_Clientes.Fields("NRO_SOLIC").Value)
                        nr_Codigo = 0

                        Dim rsExec As ADODB.Connection
                        rsExec = CnBanco
                        ' The staging row is removed only after its entity and contacts were
                        ' written. Because Importar_Bluelynx_Contato handles its own errors, this
                        ' delete still runs when a contact fails.
                        Dim SQL As String = "DELETE FROM dbo.SGV_CADASTRO_CLIE WHERE NRO_SOLIC = " & rs_Clientes.Fields("NRO_SOLIC").Value
                        rsExec.Execute(SQL)

                        ' Advances rs_Clientes, the recordset of the outer With, not rsCliente.
                        .MoveNext()

                    Loop
                    rsCliente.Close()
                    rsCliente = Nothing

                End If

                .Close()

            End With

            rs_Clientes = Nothing
            rs_Contatos = Nothing

            ' Orders are imported only after every client row has been processed.
            Importar_Bluelynx_Pedidos()

            TreeView.Nodes.Add($"Tempo decorrido: {ObterTempoDecorridoDescritivo(DataI)}")
            Node = TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            Loading_Fim()

            MsgBox("IMPORTAÇÃO REALIZADA COM SUCESSO!", MsgBoxStyle.Information, My.Application.Info.Title)

            st_Status.Text = "Pronto."
            Application.DoEvents()

        Catch Ex As Exception
            ' Reports the message with the method name and stops the loading indicator; the
            ' success message and the TreeView entries are skipped.
            Trata_Erros(Ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
            Loading_Fim()
        End Try

    End Sub

    ''' <summary>
    ''' Copies the contacts of one staging request to the given entity. codCliente is only read, and
    ''' both arguments are placed in SQL unquoted, so they must be numeric.
    ''' </summary>
    Public Sub Importar_Bluelynx_Contato(ByRef codCliente, nrSolicitacao)

        Try

            Dim ST As String = String.Empty
            Dim vs_Contato As String = String.Empty

            Dim rsContOri As ADODB.Recordset = New ADODB.Recordset
            Dim rs_Contatos_Dest As New ADODB.Recordset


            With rs_Contatos_Dest
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            With rsContOri
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            With rsContOri

                st_Status.Text = "Aguarde... Carregando Contatos."
                Application.DoEvents()
                If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                ' Only contacts belonging to this request number are loaded.
                ST = "SELECT * FROM dbo.SGV_CADASTRO_CONT WHERE NRO_SOLIC = " & nrSolicitacao
                .Open(ST, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                ST = String.Empty

                If .RecordCount > 0 Then

                    .MoveFirst()

                    Do While Not .EOF

                    ' Cleared for each contact so a null OBS_CONT stores empty text instead of the
                    ' previous contact's note.
                    vs_Contato = String.Empty

                    With rs_Contatos_Dest

                        st_Status.Text = "Aguarde... Carregando Contatos."
                        Application.DoEvents()
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then .Close()
                        ' Appending "" turns a null name into empty text before the quotes are
                        ' doubled. The name is matched exactly, so only an existing contact with
                        ' the same name is updated.
                        ST = "SELECT * FROM dbo.TBL_ENTIDADES_CONTATOS WHERE CD_ENTIDADE = " & codCliente & " AND DS_CONTATO = '" & Replace(rsContOri.Fields("NOME_CONT").Value & "", "'", "''") & "'"
                        .Open(ST, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)
                        ST = String.Empty

                        ' No match inserts a new contact stamped with the creating user; a match
                        ' is updated in place.
                        If .RecordCount <= 0 Then

                            st_Status.Text = "Aguarde... Gravando Contato."
                            Application.DoEvents()
                            .AddNew()
                            .Fields("CD_USUARIO").Value = Codigo_Usuario

                        ElseIf .RecordCount > 0 Then

                            st_Status.Text = "Aguarde... Atualizando Contato."
                            Application.DoEvents()

                        End If

                        ' Written on both paths, so an existing contact has these fields replaced
                        ' by the staging values.
                        .Fields("CD_ENTIDADE").Value = codCliente
                        .Fields("DS_CONTATO").Value = rsContOri.Fields("NOME_CONT").Value
                        If Not IsDBNull(rsContOri.Fields("OBS_CONT").Value) Then vs_Contato = rsContOri.Fields("OBS_CONT").Value
                        ' Notes are cut to 1000 characters.
                        If vs_Contato.Length > 1000 Then
                            vs_Contato = vs_Contato.Substring(0, 1000)
                        End If
                        .Fields("DS_OBS").Value = vs_Contato
                        .Fields("DS_GRUPO_CONTATO").Value = rsContOri.Fields("DEPTO_CONT").Value
                        .Fields("CD_USUARIOAT").Value = Codigo_Usuario
                        .Update()

                    End With

                    .MoveNext()

                    Loop
                    ' The destination recordset is opened only inside the loop, so it is closed
                    ' here, within the branch that had contacts.
                    rs_Contatos_Dest.Close()
                    rs_Contatos_Dest = Nothing
                    Dim rsExec As ADODB.Connection
                    rsExec = CnBanco
                    ' All staging contacts for the request are deleted in one statement after
                    ' every one has been saved. A failure midway leaves them all for a rerun.
                    Dim SQL As String = "DELETE FROM dbo.SGV_CADASTRO_CONT WHERE NRO_SOLIC = " & nrSolicitacao
                    rsExec.Execute(SQL)

                End If

                ' Closed whether or not the request had contacts.
                .Close()

            End With

            rsContOri = Nothing


        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbNewLine &
                        "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try

    End Sub

End Class
