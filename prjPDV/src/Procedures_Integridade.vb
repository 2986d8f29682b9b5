Imports System.Security.Cryptography
Imports System.Text

Partial Module Procedures

    ''' <summary>
    ''' Writes the integrity hash (DS_MD5_INTEGRIDADE) of each row of Tabela that Filtro selects,
    ''' or of the rows that Sql selects when it is given: the MD5, in hexadecimal, of every other
    ''' column's value in order. A row edited outside the program no longer matches its hash. Sql
    ''' reads Tabela's columns first (SELECT * FROM Tabela JOIN ...): the hash covers those alone.
    ''' </summary>
    Public Sub GravarMD5(ByVal Filtro As String, ByVal Tabela As String, Optional ByVal Sql As String = "")

        Dim Rst As New ADODB.Recordset

        Try

            If String.IsNullOrEmpty(Sql) Then Sql = "SELECT * FROM " & Tabela & " WHERE " & Filtro
            Dim Colunas As Integer = CnBanco.Execute("SELECT * FROM " & Tabela & " WHERE 1 = 0").Fields.Count

            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockOptimistic)

                Using Md5 As MD5 = MD5.Create()

                    Do While Not .EOF

                        Dim Dados As New StringBuilder
                        For I As Integer = 0 To Colunas - 1
                            If Not .Fields(I).Name.Equals("DS_MD5_INTEGRIDADE", StringComparison.OrdinalIgnoreCase) Then
                                Dados.Append(Convert.ToString(.Fields(I).Value))
                            End If
                        Next

                        Dim Hash As New StringBuilder
                        For Each B As Byte In Md5.ComputeHash(Encoding.UTF8.GetBytes(Dados.ToString))
                            Hash.Append(B.ToString("X2"))
                        Next

                        .Fields("DS_MD5_INTEGRIDADE").Value = Hash.ToString
                        .Update()
                        .MoveNext()

                    Loop

                End Using

                .Close()
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name & " - " & Tabela, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Comando 1 opens every input field of the form for typing; 2 locks them (read-only
    ''' screen). Buttons, menus, grids and the containers themselves are left as they are: each
    ''' form sets its buttons after this call.
    ''' </summary>
    Public Sub Habilita_Campo(ByVal Comando As Integer, ByVal Formulario As Control)

        Try

            For Each Campo As Control In Formulario.Controls

                If TypeOf Campo Is TextBoxBase OrElse TypeOf Campo Is ComboBox OrElse
                   TypeOf Campo Is CheckBox OrElse TypeOf Campo Is RadioButton OrElse
                   TypeOf Campo Is DateTimePicker OrElse TypeOf Campo Is NumericUpDown Then

                    Campo.Enabled = (Comando = 1)

                ElseIf Campo.HasChildren Then

                    Habilita_Campo(Comando, Campo)

                End If

            Next

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

End Module
