' Part of the error form that checks one column of the local database against reference definition
' text and, when they differ, removes the column's local default constraint so the column can be
' changed. Get_DataType_Coluna_Tabela_Local reads metadata through CnBanco and the remote default
' constraint name through CnBanco_Limpa, so Conectar_Remoto must have opened CnBanco_Limpa before
' it runs. Progress text goes to st_Status, followed by Application.DoEvents so the label repaints
' during the blocking database calls. The rest of the file shows exception details in a message
' box and starts the correction routine from a button.
Imports ADODB
Imports Componentes = Pririro.Fiscal.Componentes
Imports System.Text
Imports Mivorio.Empresarial
Imports System.Environment
Partial Public Class frm_Erros
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Doubles each single quote so the value can sit inside a quoted SQL literal: O'Brien becomes
    ''' O''Brien.
    ''' </summary>
    Private Function Sql_Texto(ByVal Valor As String) As String
        Return Replace(Valor, "'", "''")
    End Function

    ''' <summary>
    ''' Doubles each closing bracket so the value can sit inside a [bracketed] SQL identifier: a]b
    ''' becomes a]]b.
    ''' </summary>
    Private Function Sql_Identificador(ByVal Valor As String) As String
        Return Replace(Valor, "]", "]]")
    End Function

    ''' <summary>
    ''' Returns True when the local column's type text, nullability text and default text all equal
    ''' the three reference values. Otherwise it returns False, and Constraint_Name_Default holds
    ''' the remote default constraint's name, or "" when the remote has none or the local drop
    ''' failed. In that False case it has also tried to drop the local default constraint.
    ''' </summary>
    Private Function Get_DataType_Coluna_Tabela_Local(ByVal Data_Type_Atualizao As System.String,
                                                      ByVal Campo_Nulo As System.String,
                                                      ByVal Dados_Padrao As System.String,
                                                      ByVal Tabela As System.String,
                                                      ByVal Coluna_Tabela As String,
                                                      ByRef Constraint_Name_Default As System.String) As System.Boolean

        Dim sComando As String
        Dim Data_Type As String
        Dim Identidade_Coluna As String
        Dim Campo_Nulo_Nome As String
        Dim Dados_Padrao_Nome As String
        Dim TmpPosicao As Integer
        Dim Rst_Dados_Tabela As Recordset
        Dim c_comando As String

        Try
            sComando = ""
            Data_Type = ""
            Identidade_Coluna = ""
            Campo_Nulo_Nome = ""
            Dados_Padrao_Nome = ""


            ' One recordset on the local connection serves the identity query and the metadata
            ' query. It must be closed before each new Open.
            Rst_Dados_Tabela = New Recordset
            With Rst_Dados_Tabela

                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                st_Status.Text = ("Aguarde... Verificando Tipo Dados Tabela Local.")
                Application.DoEvents()


                If .State = 1 Then
                    .Close()
                End If


                ' Returns a row only when the column is an identity column. The table is matched
                ' by name in any schema.
                c_comando = "SELECT TABLE_NAME, COLUMN_NAME " & _
                        "FROM INFORMATION_SCHEMA.COLUMNS " & _
                        "WHERE COLUMNPROPERTY(OBJECT_ID(QUOTENAME(TABLE_SCHEMA) + '.' + QUOTENAME(TABLE_NAME)), COLUMN_NAME, 'ISIDENTITY') = 1 " & _
                        "AND TABLE_NAME ='" & Sql_Texto(Tabela) & "' AND COLUMN_NAME = '" & Sql_Texto(Coluna_Tabela) & "'"


                .Open(c_comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                c_comando = String.Empty


                ' With a client-side cursor, ADO fills RecordCount, so it can be trusted as a row
                ' count here.
                If .RecordCount > 0 Then
                    Identidade_Coluna = .Fields("COLUMN_NAME").Value
                Else
                    Identidade_Coluna = ""
                End If

                ' State 1 is adStateOpen. Reopening an open recordset would raise an error.
                If .State = 1 Then
                    .Close()
                End If


                ' IS_NULLABLE is turned into the text 'NOT NULL' or 'NULL', so Campo_Nulo must use
                ' that same wording to match.
                c_comando = "SELECT COLUMN_NAME, DATA_TYPE, " & _
                        "CASE WHEN IS_NULLABLE = 'NO' THEN 'NOT NULL' ELSE 'NULL' END AS IS_NULLABLE, " & _
                        "CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE, COLUMN_DEFAULT" & _
                        " FROM INFORMATION_SCHEMA.COLUMNS" & _
                        " WHERE INFORMATION_SCHEMA.COLUMNS.TABLE_NAME='" & Sql_Texto(Tabela) & "' AND INFORMATION_SCHEMA.COLUMNS.COLUMN_NAME = '" & Sql_Texto(Coluna_Tabela) & "'"

                .Open(c_comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                c_comando = String.Empty


                ' If the column does not exist locally, no row comes back and the type,
                ' nullability and default stay "". The comparison below then runs against empty
                ' strings.
                If .RecordCount > 0 Then
                    ' The same text Atualiza_Scripts builds for the reference column: the
                    ' character and binary types and decimal/numeric get a size suffix, and a
                    ' length of -1 is written as max.
                    Select Case .Fields("DATA_TYPE").Value
                        Case "varchar", "char", "nvarchar", "nchar", "varbinary", "binary"
                            sComando = .Fields("DATA_TYPE").Value & "(" & IIf(.Fields("CHARACTER_MAXIMUM_LENGTH").Value = -1, "max", .Fields("CHARACTER_MAXIMUM_LENGTH").Value) & ")"

                        Case "decimal", "numeric"
                            sComando = .Fields("DATA_TYPE").Value & "(" & .Fields("NUMERIC_PRECISION").Value & ", " & .Fields("NUMERIC_SCALE").Value & ")"

                        Case Else
                            sComando = .Fields("DATA_TYPE").Value
                    End Select


                    ' Both queries filter on the same column, so a non-empty identity name marks
                    ' it as identity. For example, an int identity column becomes "int
                    ' IDENTITY(1,1) " with a trailing space, and the reference text must match
                    ' that exactly.
                    If Identidade_Coluna <> "" Then
                        If Identidade_Coluna = .Fields("COLUMN_NAME").Value Then
                            sComando = sComando & " IDENTITY(1,1) "
                        End If
                    End If

                    Campo_Nulo_Nome = .Fields("IS_NULLABLE").Value

                    ' A NULL default is compared as "".
                    If Not IsDBNull(.Fields("COLUMN_DEFAULT").Value) Then
                        Dados_Padrao_Nome = .Fields("COLUMN_DEFAULT").Value
                    Else
                        Dados_Padrao_Nome = ""
                    End If
                End If

                Coluna_Tabela = Coluna_Tabela

                ' All three are exact, case-sensitive string comparisons. Any single difference
                ' leads to the constraint removal below and a False result.
                If Data_Type_Atualizao <> sComando Or Campo_Nulo <> Campo_Nulo_Nome Or Dados_Padrao <> Dados_Padrao_Nome Then

                    Dim rst_Constraint_Name As Recordset
                    rst_Constraint_Name = New Recordset

                    With rst_Constraint_Name

                        ' This query runs on the remote connection, so the name handed back is the
                        ' remote database's constraint name, not the local one.
                        .ActiveConnection = CnBanco_Limpa
                        .CursorLocation = CursorLocationEnum.adUseClient

                        If .State = 1 Then
                            .Close()
                        End If

                        c_comando = "SELECT DFT.NAME AS CONSTRAINT_NAME, TBL.NAME AS TBL_NAME, COL.NAME AS COLUNA_NAME " & _
                                    "FROM SYS.DEFAULT_CONSTRAINTS DFT, " & _
                                    "SYS.TABLES TBL, " & _
                                    "SYS.COLUMNS COL " & _
                                    "WHERE DFT.PARENT_OBJECT_ID = TBL.OBJECT_ID " & _
                                    "AND DFT.PARENT_COLUMN_ID = COL.COLUMN_ID " & _
                                    "AND COL.OBJECT_ID = TBL.OBJECT_ID " & _
                                    "AND COL.NAME = '" & Sql_Texto(Coluna_Tabela) & "' AND TBL.NAME = '" & Sql_Texto(Tabela) & "'"

                        .Open(c_comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                        c_comando = String.Empty

                        If .RecordCount > 0 Then

                            Constraint_Name_Default = .Fields("CONSTRAINT_NAME").Value

                            ' VB names are case-insensitive, so this is the same Rst_Dados_Tabela
                            ' on CnBanco. The lookup and the drop therefore act on the local
                            ' database.
                            With rst_Dados_Tabela

                                If .State = 1 Then
                                    .Close()
                                End If

                                c_comando = "SELECT DFT.NAME AS CONSTRAINT_NAME, TBL.NAME AS TBL_NAME, COL.NAME AS COLUNA_NAME " & _
                                            "FROM SYS.DEFAULT_CONSTRAINTS DFT, " & _
                                            "SYS.TABLES TBL, " & _
                                            "SYS.COLUMNS COL " & _
                                            "WHERE DFT.PARENT_OBJECT_ID = TBL.OBJECT_ID " & _
                                            "AND DFT.PARENT_COLUMN_ID = COL.COLUMN_ID " & _
                                            "AND COL.OBJECT_ID = TBL.OBJECT_ID " & _
                                            "AND COL.NAME = '" & Sql_Texto(Coluna_Tabela) & "' AND TBL.NAME = '" & Sql_Texto(Tabela) & "'"

                                .Open(c_comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                c_comando = String.Empty

                                If .RecordCount > 0 Then

                                    Dim sComando_Delete As String

                                    sComando_Delete = ""
                                    st_Status.Text = ("Aguarde... Excluindo Constraint " & .Fields("CONSTRAINT_NAME").Value & ".")
                                    Application.DoEvents()
                                    ' Builds, for example, "ALTER TABLE [dbo].[Produto]" and then
                                    ' "DROP CONSTRAINT [DF_X]" on two CRLF-separated lines. The
                                    ' schema is always dbo here, whatever schema the lookup
                                    ' matched.
                                    sComando_Delete = sComando_Delete & "ALTER TABLE [dbo].[" & Sql_Identificador(Tabela) & "]" & Chr(13) & Chr(10)
                                    sComando_Delete = sComando_Delete & "DROP CONSTRAINT [" & Sql_Identificador(.Fields("CONSTRAINT_NAME").Value) & "]" & Chr(13) & Chr(10)

                                    ' A failed drop is swallowed, and the cleared name tells the
                                    ' caller no constraint should be recreated.
                                    Try
                                        CnBanco.Execute(sComando_Delete)
                                    Catch ex As Exception
                                        Constraint_Name_Default = ""


                                    End Try

                                End If

                                .Close()

                                rst_Dados_Tabela = Nothing
                            End With

                        Else
                            ' The remote has no default constraint, so the name stays "". The
                            ' local one is still dropped if present.
                            Constraint_Name_Default = ""

                            With rst_Dados_Tabela

                                If .State = 1 Then
                                    .Close()
                                End If

                                c_comando = "SELECT DFT.NAME AS CONSTRAINT_NAME, TBL.NAME AS TBL_NAME, COL.NAME AS COLUNA_NAME " & _
                                            "FROM SYS.DEFAULT_CONSTRAINTS DFT, " & _
                                            "SYS.TABLES TBL, " & _
                                            "SYS.COLUMNS COL " & _
                                            "WHERE DFT.PARENT_OBJECT_ID = TBL.OBJECT_ID " & _
                                            "AND DFT.PARENT_COLUMN_ID = COL.COLUMN_ID " & _
                                            "AND COL.OBJECT_ID = TBL.OBJECT_ID " & _
                                            "AND COL.NAME = '" & Sql_Texto(Coluna_Tabela) & "' AND TBL.NAME = '" & Sql_Texto(Tabela) & "'"

                                .Open(c_comando, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                                c_comando = String.Empty

                                If .RecordCount > 0 Then

                                    Dim sComando_Delete As String

                                    sComando_Delete = ""
                                    st_Status.Text = ("Aguarde... Excluindo Constraint " & .Fields("CONSTRAINT_NAME").Value & ".")
                                    Application.DoEvents()
                                    sComando_Delete = sComando_Delete & "ALTER TABLE [dbo].[" & Sql_Identificador(Tabela) & "]" & Chr(13) & Chr(10)
                                    sComando_Delete = sComando_Delete & "DROP CONSTRAINT [" & Sql_Identificador(.Fields("CONSTRAINT_NAME").Value) & "]" & Chr(13) & Chr(10)


                                    Try
                                        CnBanco.Execute(sComando_Delete)
                                    Catch ex As Exception
                                        Constraint_Name_Default = ""
                                    End Try


                                End If

                                .Close()

                                rst_Dados_Tabela = Nothing

                            End With
                        End If
                    End With

                    rst_Constraint_Name.Close()
                    rst_Constraint_Name = Nothing

                    ' False means the column differs from the reference, whatever happened to the
                    ' constraint.
                    Return False

                Else
                    ' Everything matched, so no constraint is touched.
                    .Close()
                    Return True
                End If
            End With

        Catch ex As Exception
            ' After the error is reported, the function ends without a Return, so the caller
            ' receives the Boolean default False.
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try


    End Function

    ''' <summary>
    ''' Opens CnBanco_Limpa against the fixed remote catalog Limpa, closing it first if it is
    ''' already open so the connection string can be replaced. If the open fails, the error goes to
    ''' Trata_Erros and the connection stays closed.
    ''' </summary>
    Private Sub Conectar_Remoto()
        Try

            Dim ConnectionStr As String = ""


            ConnectionStr = ("Provider=SQLOLEDB.1;Password = <senha>;Persist Security Info = True; User ID = <usuario>;Initial Catalog = Limpa; Data Source = db-remoto.example,391")

            st_Status.Text = ("Aguarde... Abrindo Conexão Servidor Remoto.")
            Application.DoEvents()

            If CnBanco_Limpa.State = 1 Then
                CnBanco_Limpa.Close()
            End If

            ' ADO timeouts are in seconds, giving two minutes to connect and two minutes per
            ' command.
            CnBanco_Limpa.ConnectionTimeout = 120
            CnBanco_Limpa.CommandTimeout = 120
            ' A client-side cursor location on the connection lets recordsets opened on it report
            ' RecordCount.
            CnBanco_Limpa.CursorLocation = CursorLocationEnum.adUseClient
            CnBanco_Limpa.ConnectionString = ConnectionStr
            CnBanco_Limpa.Open()

            ConnectionStr = String.Empty

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    Private Sub btn_Corrigir_Problema_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Corrigir_Problema.Click
        ' Hands this form's frm_Nome to the correction routine.
        Carrega_Vetor_Correcoes(frm_Nome)
    End Sub

    Private Sub btnDetalhesErro_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnDetalhesErro.Click
        ' Shows the details of the stored exception, or a notice when none is stored.
        If Not IsNothing(exception) Then
            Dim sb As New StringBuilder()

            sb.AppendLine(String.Format("Tipo da Exceção: {0}", exception.GetType().FullName))
            sb.AppendLine(String.Format("Mensagem: {0}", exception.Message))
            ' Only the last five stack frames are shown, to keep the message box short.
            sb.AppendLine(String.Format("StackTrace: {0}", ObterUltimasLinhasStackTrace(exception, 5)))
            sb.AppendLine(String.Format("Source: {0}", exception.Source))
            ' TargetSite can be Nothing; the null-conditional operator and If fall back to "N/A".
            sb.AppendLine(String.Format("TargetSite: {0}", If(exception.TargetSite?.ToString(), "N/A")))
            sb.AppendLine(String.Format("HelpLink: {0}", If(exception.HelpLink, "N/A")))
            ' Formats the HResult as eight hex digits, so a negative code shows its full 32-bit
            ' pattern: -1 prints as 0xFFFFFFFF.
            sb.AppendLine(String.Format("HResult: 0x{0}", exception.HResult.ToString("X8")))

            MessageBox.Show(sb.ToString(), Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        Else
            MessageBox.Show("Não há detalhes a ser exibido!", Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Returns the last quantidadeLinhas lines of the stack trace in their original order, or "N/A"
    ''' when the exception was never thrown and has no trace.
    ''' </summary>
    Public Function ObterUltimasLinhasStackTrace(ex As Exception, quantidadeLinhas As Integer) As String
        Dim stackTrace As String = ex.StackTrace

        If stackTrace Is Nothing Then
            Return "N/A"
        End If

        ' Blank lines are dropped before counting, so they never use up a slot.
        Dim linhas As IEnumerable(Of String) = stackTrace.Split({Environment.NewLine}, StringSplitOptions.RemoveEmptyEntries)
        Dim ultimasLinhas As IEnumerable(Of String) = linhas.Reverse().Take(quantidadeLinhas).Reverse()

        Return String.Join(Environment.NewLine, ultimasLinhas)
    End Function

End Class
