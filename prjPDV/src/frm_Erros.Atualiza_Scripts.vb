' Copies table structure from one database connection to another. It reads column, key, trigger,
' extended-property and view definitions through the recordset bound to CnBanco_Limpa, and runs
' the generated DDL on ConexaoBd.CnBanco. Each table in Vetor_Tabela goes through five passes in a
' fixed order: columns, primary keys, foreign keys, triggers, then column descriptions. The views
' in Vetor_View are handled last. Columns come first so that the later passes find the tables and
' columns they refer to. One recordset is reused by every pass and reopened for each query.
' Definicao_Sem_Create strips the CREATE keyword from stored module text so that it can be rerun
' as ALTER or CREATE.
Imports ADODB

Partial Public Class frm_Erros
    Inherits Form

#Region "Codigo para Atualizar Estrutura Local com Base na Remota"
    ''' <summary>
    ''' Busca_Count's result decides whether a table, column, constraint, trigger or view already
    ''' exists, and so which statement is built. A failed statement inside a pass is swallowed and
    ''' processing moves on, so one bad object does not stop the rest. Only errors outside those
    ''' inner handlers reach the outer Catch.
    ''' </summary>
    Private Sub Atualiza_Scripts()

        ' Declared outside the Try so that the outer Catch can still close the recordset if an
        ' error occurs partway through.
        Dim Rst_Excluir As Recordset = Nothing

        Try

            Dim Ch_Ate_View As String = ""
            Dim sColuna_Tipo As String = ""
            Dim sColuna_Nome As String = ""
            ' Identify and Restricao carry values between steps of the column pass. Identify holds
            ' the identity column found for the current table. Restricao is filled in by
            ' Get_DataType_Coluna_Tabela_Local.
            Dim Identify As String = ""
            Dim Restricao As String = ""

            Conectar_Remoto()

            ' The button stays disabled while the passes run, because every Application.DoEvents
            ' call lets the form process user input. It is re-enabled both on success and in the
            ' Catch.
            btn_OK.Enabled = False
            Me.Cursor = Cursors.WaitCursor
            st_Status.Text = "Aguarde... Verificando Estrutura da Tabela Remota."
            Application.DoEvents()

            Rst_Excluir = New Recordset

            Dim Ch_Sql As String

            Dim Ch_Tabela As String

            Rst_Excluir.ActiveConnection = CnBanco_Limpa
            ' A client-side cursor makes RecordCount return the real row count, which every pass
            ' tests before reading fields.
            Rst_Excluir.CursorLocation = CursorLocationEnum.adUseClient

            For I = 0 To Vetor_Tabela.Length - 1

                ' State 1 means the recordset is open. ADO refuses to Open a recordset that is
                ' already open, so each query closes it first.
                If Rst_Excluir.State = 1 Then
                    Rst_Excluir.Close()
                End If

                ' Finds the identity column of the current table. Only the first row is read,
                ' which matches SQL Server's limit of one identity column per table.
                Ch_Sql = "SELECT TABLE_NAME, COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMNPROPERTY(OBJECT_ID(QUOTENAME(TABLE_SCHEMA) + '.' + QUOTENAME(TABLE_NAME)), COLUMN_NAME, 'ISIDENTITY') = 1 AND TABLE_NAME ='" & Vetor_Tabela(I) & "'"
                Rst_Excluir.Open(Ch_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Ch_Sql = String.Empty

                If Rst_Excluir.RecordCount > 0 Then
                    Identify = Rst_Excluir.Fields("COLUMN_NAME").Value
                Else
                    Identify = ""
                End If

                st_Status.Text = "Aguarde... Buscando Estrutura da Tabela."
                Application.DoEvents()

                If Rst_Excluir.State = 1 Then
                    Rst_Excluir.Close()
                End If

                ' Lists every column of the table together with the parts needed to rebuild its
                ' type. IS_NULLABLE is already turned into the literal text NOT NULL or NULL, so
                ' it can be pasted straight into the DDL.
                Ch_Sql = "SELECT COLUMN_NAME, DATA_TYPE, CASE WHEN IS_NULLABLE = 'NO' THEN 'NOT NULL' ELSE 'NULL' END AS IS_NULLABLE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE, COLUMN_DEFAULT FROM INFORMATION_SCHEMA.COLUMNS WHERE INFORMATION_SCHEMA.COLUMNS.TABLE_NAME='" & Vetor_Tabela(I) & "'"
                Rst_Excluir.Open(Ch_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Ch_Sql = String.Empty

                Dim long_Count As Long = 0

                If Rst_Excluir.RecordCount > 0 Then

                    st_Status.Text = "Aguarde... Verificando se Tabela Existe."
                    Application.DoEvents()

                    ' Checked once per table. If the count is zero, the first column creates the
                    ' table, and the count is then forced to 1 further down.
                    long_Count = Busca_Count("INFORMATION_SCHEMA.TABLES", "INFORMATION_SCHEMA.TABLES.TABLE_NAME = '" & Vetor_Tabela(I) & "'")

                    Do While Not Rst_Excluir.EOF

                        Restricao = ""

                        Dim var_Data As Object

                        var_Data = Rst_Excluir.Fields("DATA_TYPE").Value

                        ' Length-based types get their size appended. For example, varchar with a
                        ' length of 50 gives varchar(50), and a length of -1 gives varchar(max).
                        If var_Data = "varchar" OrElse var_Data = "char" OrElse var_Data = "nvarchar" OrElse var_Data = "nchar" OrElse var_Data = "varbinary" OrElse var_Data = "binary" Then
                            sColuna_Tipo = Rst_Excluir.Fields("DATA_TYPE").Value & "(" & IIf(Rst_Excluir.Fields("CHARACTER_MAXIMUM_LENGTH").Value = -1, "max", Rst_Excluir.Fields("CHARACTER_MAXIMUM_LENGTH").Value) & ")"
                        ElseIf var_Data = "decimal" OrElse var_Data = "numeric" Then
                            ' Precision and scale are appended, so decimal with precision 18 and
                            ' scale 2 gives decimal(18, 2).
                            sColuna_Tipo = Rst_Excluir.Fields("DATA_TYPE").Value & "(" & Rst_Excluir.Fields("NUMERIC_PRECISION").Value & ", " & Rst_Excluir.Fields("NUMERIC_SCALE").Value & ")"
                        Else
                            sColuna_Tipo = Rst_Excluir.Fields("DATA_TYPE").Value
                        End If

                        ' The identity marker is only appended to the column whose name matches
                        ' the identity column found for this table.
                        If Identify <> "" Then
                            If Identify = Rst_Excluir.Fields("COLUMN_NAME").Value Then
                                sColuna_Tipo = sColuna_Tipo & " IDENTITY(1,1) "
                            End If
                        End If

                        st_Status.Text = "Aguarde... Montando Script de Atualização."
                        Application.DoEvents()

                        ' Cleared for each column, so an empty script means there is nothing to
                        ' run for that column.
                        Ch_Ate_View = String.Empty

                        If long_Count > 0 Then

                            Dim str_Coluna_Nome As String = Rst_Excluir.Fields("COLUMN_NAME").Value

                            st_Status.Text = "Aguarde... Verificando Estrutura da Coluna de Dados."
                            Application.DoEvents()

                            ' When the column is not found, it is added. Its default, if one
                            ' exists, is written inline as part of the ADD clause.
                            If Busca_Count("INFORMATION_SCHEMA.COLUMNS", "INFORMATION_SCHEMA.COLUMNS.TABLE_NAME = '" & Vetor_Tabela(I) & "' AND INFORMATION_SCHEMA.COLUMNS.COLUMN_NAME = '" & Rst_Excluir.Fields("COLUMN_NAME").Value & "'") <= 0 Then

                                Ch_Ate_View = Ch_Ate_View & "ALTER TABLE [dbo].[" & Vetor_Tabela(I) & "]" & vbNewLine

                                If IsDBNull(Rst_Excluir.Fields("COLUMN_DEFAULT").Value) Then
                                    Ch_Ate_View = Ch_Ate_View & "ADD [" & Rst_Excluir.Fields("COLUMN_NAME").Value & "] " & sColuna_Tipo & " " & Rst_Excluir.Fields("IS_NULLABLE").Value & vbNewLine
                                Else
                                    Ch_Ate_View = Ch_Ate_View & "ADD [" & Rst_Excluir.Fields("COLUMN_NAME").Value & "] " & sColuna_Tipo & " DEFAULT " & Rst_Excluir.Fields("COLUMN_DEFAULT").Value & " " & Rst_Excluir.Fields("IS_NULLABLE").Value & vbNewLine
                                End If

                            Else
                                ' When the column exists, Get_DataType_Coluna_Tabela_Local
                                ' compares its type, nullability and default with the source
                                ' values. A False result triggers ALTER COLUMN. Restricao is reset
                                ' to an empty string for each column, so a constraint name left
                                ' over from an earlier column is never reused.
                                If Not Get_DataType_Coluna_Tabela_Local(sColuna_Tipo, Rst_Excluir.Fields("IS_NULLABLE").Value, IIf(IsDBNull(Rst_Excluir.Fields("COLUMN_DEFAULT").Value), "", Rst_Excluir.Fields("COLUMN_DEFAULT").Value), Vetor_Tabela(I), Rst_Excluir.Fields("COLUMN_NAME").Value, Restricao) Then

                                    Ch_Ate_View = Ch_Ate_View & "ALTER TABLE [dbo].[" & Vetor_Tabela(I) & "]" & vbNewLine
                                    ' The identity marker is removed here because SQL Server
                                    ' cannot add IDENTITY through ALTER COLUMN.
                                    Ch_Ate_View = Ch_Ate_View & "ALTER COLUMN [" & Rst_Excluir.Fields("COLUMN_NAME").Value & "] " & Replace(sColuna_Tipo, " IDENTITY(1,1) ", "") & " " & Rst_Excluir.Fields("IS_NULLABLE").Value & vbNewLine

                                    ' A default constraint is only added when the comparison
                                    ' returned a constraint name in Restricao.
                                    If Trim(Restricao) <> "" Then
                                        Ch_Ate_View = Ch_Ate_View & "ALTER TABLE [dbo].[" & Vetor_Tabela(I) & "]" & vbNewLine
                                        Ch_Ate_View = Ch_Ate_View & "ADD CONSTRAINT " & Restricao & " DEFAULT " & Rst_Excluir.Fields("COLUMN_DEFAULT").Value & " FOR " & Rst_Excluir.Fields("COLUMN_NAME").Value & vbNewLine
                                    End If

                                End If
                            End If

                        Else

                            st_Status.Text = "Aguarde... Criando Script de Criação da Tabela."
                            Application.DoEvents()

                            ' The table is created holding only this one column. The remaining
                            ' columns of the same table then take the ALTER TABLE ADD path.
                            If Busca_Count("INFORMATION_SCHEMA.COLUMNS", "INFORMATION_SCHEMA.COLUMNS.TABLE_NAME = '" & Vetor_Tabela(I) & "' AND INFORMATION_SCHEMA.COLUMNS.COLUMN_NAME = '" & Rst_Excluir.Fields("COLUMN_NAME").Value & "'") <= 0 Then
                                Ch_Ate_View = Ch_Ate_View & "CREATE TABLE [dbo].[" & Vetor_Tabela(I) & "]" & vbNewLine
                                Ch_Ate_View = Ch_Ate_View & "(" & vbNewLine

                                If IsDBNull(Rst_Excluir.Fields("COLUMN_DEFAULT").Value) Then
                                    Ch_Ate_View = Ch_Ate_View & "[" & Rst_Excluir.Fields("COLUMN_NAME").Value & "] " & sColuna_Tipo & " " & Rst_Excluir.Fields("IS_NULLABLE").Value & vbNewLine
                                Else
                                    Ch_Ate_View = Ch_Ate_View & "[" & Rst_Excluir.Fields("COLUMN_NAME").Value & "] " & sColuna_Tipo & " DEFAULT " & Rst_Excluir.Fields("COLUMN_DEFAULT").Value & " " & Rst_Excluir.Fields("IS_NULLABLE").Value & vbNewLine
                                End If

                                Ch_Ate_View = Ch_Ate_View & ")" & vbNewLine
                            End If

                            ' Setting the count to 1 makes the next columns use the existing-table
                            ' path. For a table with columns A, B and C, A creates the table, and
                            ' B and C are then added one at a time.
                            long_Count = 1

                        End If

                        ' Every branch calls MoveNext, so the loop always advances, whether the
                        ' script is empty, succeeds or fails.
                        If Trim(Ch_Ate_View) <> "" Then

                            Try

                                st_Status.Text = "Aguarde... Atualizando Tabela Local - " & Vetor_Tabela(I)
                                Application.DoEvents()

                                ConexaoBd.CnBanco.Execute(Ch_Ate_View)

                                Rst_Excluir.MoveNext()

                            Catch ex As Exception

                                ' A failed DDL statement for one column is ignored, and the next
                                ' column is processed.
                                Rst_Excluir.MoveNext()

                            End Try

                        Else
                            Rst_Excluir.MoveNext()
                        End If

                    Loop
                End If

            Next I

            ' The primary key pass runs after every table's columns exist, because a key can only
            ' be built on columns that already exist.
            For I = 0 To Vetor_Tabela.Length - 1

                st_Status.Text = "Aguarde... Buscando Chaves [PKs]."
                Application.DoEvents()


                If Rst_Excluir.State = 1 Then
                    Rst_Excluir.Close()
                End If

                ' Rows come ordered by ORDINAL_POSITION, so the key columns are written in key
                ' order.
                Ch_Sql = "SELECT DISTINCT INFORMATION_SCHEMA.TABLE_CONSTRAINTS.TABLE_NAME, INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_NAME, INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_TYPE, INFORMATION_SCHEMA.KEY_COLUMN_USAGE.COLUMN_NAME, INFORMATION_SCHEMA.KEY_COLUMN_USAGE.ORDINAL_POSITION FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE ON INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_NAME = INFORMATION_SCHEMA.KEY_COLUMN_USAGE.CONSTRAINT_NAME WHERE INFORMATION_SCHEMA.TABLE_CONSTRAINTS.TABLE_NAME = '" & Vetor_Tabela(I) & "' AND INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_TYPE = 'PRIMARY KEY' ORDER BY INFORMATION_SCHEMA.KEY_COLUMN_USAGE.ORDINAL_POSITION"
                Rst_Excluir.Open(Ch_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Ch_Sql = String.Empty

                If Rst_Excluir.RecordCount > 0 Then

                    ' Only the constraint name on the first row is checked, since a table has a
                    ' single primary key.
                    If Busca_Count("INFORMATION_SCHEMA.TABLE_CONSTRAINTS", "INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_NAME = '" & Rst_Excluir.Fields("CONSTRAINT_NAME").Value & "'") <= 0 Then

                        st_Status.Text = "Aguarde... Criando Chaves da Tabela [PKs]."
                        Application.DoEvents()

                        Ch_Ate_View = String.Empty

                        Ch_Ate_View = Ch_Ate_View & "ALTER TABLE [dbo].[" & Vetor_Tabela(I) & "]" & vbNewLine
                        Ch_Ate_View = Ch_Ate_View & "ADD CONSTRAINT [" & Rst_Excluir.Fields("CONSTRAINT_NAME").Value & "]" & " PRIMARY KEY CLUSTERED " & vbNewLine
                        Ch_Ate_View = Ch_Ate_View & "(" & vbNewLine

                        ' Consumes every row of the key. For columns Id and Seq, this builds "[Id]
                        ' ASC,[Seq] ASC,".
                        Do While Not Rst_Excluir.EOF
                            Ch_Ate_View = Ch_Ate_View & "[" & Rst_Excluir.Fields("COLUMN_NAME").Value & "] ASC" & ","
                            Rst_Excluir.MoveNext()

                        Loop

                        ' Removes the trailing comma left by the loop before the list is closed.
                        If Microsoft.VisualBasic.Right(Ch_Ate_View, 1) = "," Then
                            Ch_Ate_View = Mid(Ch_Ate_View, 1, Len(Ch_Ate_View) - 1)
                        End If

                        Ch_Ate_View = Ch_Ate_View & ")" & vbNewLine

                        Try
                            ConexaoBd.CnBanco.Execute(Ch_Ate_View)
                        Catch ex As Exception

                        End Try

                    End If

                End If

            Next I

            ' Foreign keys come after primary keys, because a foreign key must reference a primary
            ' or unique key that already exists in the parent table.
            For I = 0 To Vetor_Tabela.Length - 1

                st_Status.Text = "Aguarde... Buscando Chaves [FKs]."
                Application.DoEvents()

                If Rst_Excluir.State = 1 Then
                    Rst_Excluir.Close()
                End If

                ' Each row pairs one child column with the parent column at the same ordinal
                ' position. Ordering by constraint name and then ordinal keeps the rows of one key
                ' together and in order.
                Ch_Sql = "SELECT TBL_FILHO.CONSTRAINT_NAME AS 'FK_NOME', TBL_FILHO.TABLE_NAME AS 'TBL_FILHO', TBL_PAI.TABLE_NAME AS 'TBL_PAI', TBL_FILHO.COLUMN_NAME AS 'TBL_FILHO_COLUNA', TBL_PAI.COLUMN_NAME AS 'TBL_PAI_COLUNA' FROM INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS CHAVE JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE TBL_FILHO ON TBL_FILHO.CONSTRAINT_CATALOG = CHAVE.CONSTRAINT_CATALOG AND TBL_FILHO.CONSTRAINT_SCHEMA = CHAVE.CONSTRAINT_SCHEMA AND TBL_FILHO.CONSTRAINT_NAME = CHAVE.CONSTRAINT_NAME JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE TBL_PAI ON TBL_PAI.CONSTRAINT_CATALOG = CHAVE.UNIQUE_CONSTRAINT_CATALOG AND TBL_PAI.CONSTRAINT_SCHEMA = CHAVE.UNIQUE_CONSTRAINT_SCHEMA AND TBL_PAI.CONSTRAINT_NAME = CHAVE.UNIQUE_CONSTRAINT_NAME AND TBL_PAI.ORDINAL_POSITION = TBL_FILHO.ORDINAL_POSITION WHERE TBL_FILHO.TABLE_NAME = '" & Vetor_Tabela(I) & "' ORDER BY TBL_FILHO.CONSTRAINT_NAME, TBL_FILHO.ORDINAL_POSITION"
                Rst_Excluir.Open(Ch_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Ch_Sql = String.Empty

                If Rst_Excluir.RecordCount > 0 Then

                    ' Neither branch rereads the current row. The inner loop moves past all rows
                    ' of a new key, and an existing key moves one row at a time.
                    Do While Not Rst_Excluir.EOF

                        If Busca_Count("INFORMATION_SCHEMA.TABLE_CONSTRAINTS", "INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_NAME = '" & Rst_Excluir.Fields("FK_NOME").Value & "'") <= 0 Then

                            st_Status.Text = "Aguarde... Criando Chaves da Tabela [FKs]."
                            Application.DoEvents()

                            Ch_Ate_View = String.Empty

                            ' For FK_X with pairs A to P1 and B to P2, the statement becomes
                            ' FOREIGN KEY ([A],[B]) REFERENCES [dbo].[Parent] ([P1],[P2]).
                            Dim str_FK_Nome As String = Rst_Excluir.Fields("FK_NOME").Value
                            Dim str_Tbl_Pai As String = Rst_Excluir.Fields("TBL_PAI").Value
                            Dim str_Colunas_Filho As String = ""
                            Dim str_Colunas_Pai As String = ""

                            ' All column pairs of this key are read together, in key order.
                            Do While Not Rst_Excluir.EOF AndAlso Rst_Excluir.Fields("FK_NOME").Value = str_FK_Nome
                                str_Colunas_Filho = str_Colunas_Filho & If(str_Colunas_Filho = "", "", ",") & "[" & Rst_Excluir.Fields("TBL_FILHO_COLUNA").Value & "]"
                                str_Colunas_Pai = str_Colunas_Pai & If(str_Colunas_Pai = "", "", ",") & "[" & Rst_Excluir.Fields("TBL_PAI_COLUNA").Value & "]"
                                Rst_Excluir.MoveNext()
                            Loop

                            Ch_Ate_View = Ch_Ate_View & "ALTER TABLE [dbo].[" & Vetor_Tabela(I) & "] WITH CHECK " & vbNewLine
                            Ch_Ate_View = Ch_Ate_View & "ADD CONSTRAINT [" & str_FK_Nome & "]" & " FOREIGN KEY " & "(" & str_Colunas_Filho & ")" & " REFERENCES [dbo].[" & str_Tbl_Pai & "]" & " (" & str_Colunas_Pai & ") ON UPDATE NO ACTION ON DELETE NO ACTION" & vbNewLine

                            Try
                                ConexaoBd.CnBanco.Execute(Ch_Ate_View)
                            Catch ex As Exception
                            End Try

                        Else
                            ' For an existing multi-column key, the name is checked again on each
                            ' of its rows. Each check again finds the key present, so no script is
                            ' built.
                            Rst_Excluir.MoveNext()
                        End If

                    Loop
                End If
            Next I

            For I = 0 To Vetor_Tabela.Length - 1

                ' The Try wraps the whole table, so a failing trigger skips the remaining triggers
                ' of that same table. Processing then continues with the next table.
                Try

                    st_Status.Text = "Aguarde... Buscando Gatilhos."
                    Application.DoEvents()

                    If Rst_Excluir.State = 1 Then
                        Rst_Excluir.Close()
                    End If

                    Ch_Sql = "SELECT OBJ.NAME AS NOME_TRIGGER, TRG.DEFINITION, TBL.NAME FROM SYS.SQL_MODULES TRG, SYS.TRIGGERS OBJ, SYS.TABLES TBL WHERE TRG.OBJECT_ID = OBJ.OBJECT_ID AND OBJ.PARENT_ID = TBL.OBJECT_ID AND TBL.NAME = '" & Vetor_Tabela(I) & "'"
                    Rst_Excluir.Open(Ch_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    Ch_Sql = String.Empty

                    Dim long_Trigger As Long = 0

                    If Rst_Excluir.RecordCount > 0 Then

                        Do While Not Rst_Excluir.EOF

                            ' An existing trigger with the same name is altered; otherwise the
                            ' trigger is created. Either way, its body comes from the stored
                            ' definition.
                            long_Trigger = Busca_Count("SYS.TRIGGERS", "NAME = '" & Rst_Excluir.Fields("NOME_TRIGGER").Value & "'")

                            If long_Trigger > 0 Then

                                st_Status.Text = "Aguarde... Atualizando Gatilho."
                                Application.DoEvents()

                                ' Leading whitespace and comments are skipped, then the six
                                ' characters of CREATE are dropped and replaced. For example, "CREATE
                                ' TRIGGER t ..." becomes "ALTER " + " TRIGGER t ...". The extra
                                ' space is harmless.
                                ConexaoBd.CnBanco.Execute("ALTER " & Definicao_Sem_Create(Rst_Excluir.Fields("DEFINITION").Value))

                            Else

                                st_Status.Text = "Aguarde... Criando Gatilho."
                                Application.DoEvents()

                                ' Re-adds CREATE in place of the stripped keyword, so the
                                ' definition runs unchanged apart from any leading comments.
                                ConexaoBd.CnBanco.Execute("CREATE " & Definicao_Sem_Create(Rst_Excluir.Fields("DEFINITION").Value))

                            End If

                            Rst_Excluir.MoveNext()
                        Loop

                    End If

                Catch ex As Exception

                End Try

            Next I

            ' Copies MS_Description texts. The query's filter on a non-null VALUE turns the outer
            ' join into an inner one, so only columns that have a description are returned.
            For I = 0 To Vetor_Tabela.Length - 1

                Try

                    st_Status.Text = "Aguarde... Buscando Properties."
                    Application.DoEvents()

                    If Rst_Excluir.State = 1 Then
                        Rst_Excluir.Close()
                    End If

                    Ch_Sql = "SELECT OBJECT_NAME(SYS.COLUMNS.OBJECT_ID) AS NOME_TABELA, SYS.COLUMNS.NAME AS NOME_COLUNA, SYS.EXTENDED_PROPERTIES.VALUE AS DESCRICAO FROM SYS.COLUMNS LEFT OUTER JOIN SYS.EXTENDED_PROPERTIES ON SYS.EXTENDED_PROPERTIES.MAJOR_ID = SYS.COLUMNS.OBJECT_ID AND SYS.EXTENDED_PROPERTIES.MINOR_ID = SYS.COLUMNS.COLUMN_ID AND SYS.EXTENDED_PROPERTIES.NAME = 'MS_DESCRIPTION' WHERE OBJECTPROPERTY(SYS.COLUMNS.OBJECT_ID, 'ISMSSHIPPED')=0 AND OBJECT_NAME(SYS.COLUMNS.OBJECT_ID) = '" & Vetor_Tabela(I) & "' AND SYS.EXTENDED_PROPERTIES.VALUE IS NOT NULL ORDER BY OBJECT_NAME(SYS.COLUMNS.OBJECT_ID), SYS.COLUMNS.COLUMN_ID"
                    Rst_Excluir.Open(Ch_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    Ch_Sql = String.Empty

                    If Rst_Excluir.RecordCount > 0 Then

                        Do While Not Rst_Excluir.EOF

                            st_Status.Text = "Aguarde... Criando Propriedades ."
                            Application.DoEvents()

                            Try
                                ' Single quotes in the description are doubled, so it's becomes
                                ' it''s inside the N'...' literal. If the call fails, for example
                                ' because the property already exists, that column is skipped.
                                ConexaoBd.CnBanco.Execute("EXEC sys.sp_addextendedproperty @name=N'MS_Description', @value=N'" & Replace(CStr(Rst_Excluir.Fields("DESCRICAO").Value), "'", "''") & "' , @level0type=N'SCHEMA',@level0name=N'dbo', @level1type=N'TABLE',@level1name=N'" & Vetor_Tabela(I) & "', @level2type=N'COLUMN',@level2name=N'" & Rst_Excluir.Fields("NOME_COLUNA").Value & "'")
                                Rst_Excluir.MoveNext()
                            Catch ex As Exception
                                Rst_Excluir.MoveNext()
                            End Try
                        Loop

                    End If

                Catch ex As Exception

                End Try

            Next I

            ' Views are processed last, after every table and key exists, because a view's
            ' definition refers to objects that must already be present.
            For I = 0 To Vetor_View.Length - 1

                Try

                    st_Status.Text = "Aguarde... Buscando Tabelas Views."
                    Application.DoEvents()

                    If Rst_Excluir.State = 1 Then
                        Rst_Excluir.Close()
                    End If

                    ' Only the first row returned is used, as the view name selects a single view.
                    Ch_Sql = "SELECT OBJ.NAME, TRG.DEFINITION FROM SYS.SQL_MODULES TRG, SYS.VIEWS OBJ WHERE TRG.OBJECT_ID = OBJ.OBJECT_ID AND OBJ.NAME = '" & Vetor_View(I) & "'"
                    Rst_Excluir.Open(Ch_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                    Ch_Sql = String.Empty

                    If Rst_Excluir.RecordCount > 0 Then

                        ' An existing view is altered from the stored definition; a missing one is
                        ' created from it.
                        If Busca_Count("INFORMATION_SCHEMA.VIEWS", "INFORMATION_SCHEMA.VIEWS.TABLE_NAME = '" & Vetor_View(I) & "'") > 0 Then
                            st_Status.Text = "Aguarde... Atualizando Tabela - Views."
                            Application.DoEvents()

                            ' The same CREATE replacement as for triggers. Any failure for
                            ' a view is caught and the next view is processed.
                            ConexaoBd.CnBanco.Execute("ALTER " & Definicao_Sem_Create(Rst_Excluir.Fields("DEFINITION").Value))
                        Else
                            st_Status.Text = "Aguarde... Criando Tabela - Views."
                            Application.DoEvents()

                            ConexaoBd.CnBanco.Execute("CREATE " & Definicao_Sem_Create(Rst_Excluir.Fields("DEFINITION").Value))
                        End If

                    End If

                Catch ex As Exception

                End Try

            Next I

            ' The recordset is closed and released only after the last pass has finished, because
            ' every pass shares it.
            If Rst_Excluir.State = 1 Then
                Rst_Excluir.Close()
            End If
            Rst_Excluir = Nothing

            btn_OK.Enabled = True
            Me.Cursor = Cursors.Default
            st_Status.Text = "Pronto."

        Catch ex As Exception
            ' The Catch restores the button and cursor just as the success path does, then reports
            ' the message together with the name of the current method.
            btn_OK.Enabled = True
            Me.Cursor = Cursors.Default
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            If Rst_Excluir IsNot Nothing AndAlso Rst_Excluir.State = 1 Then
                Rst_Excluir.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns a module definition without its leading whitespace, comments and CREATE keyword.
    ''' </summary>
    Private Function Definicao_Sem_Create(ByVal sDefinicao As String) As String
        ' p is a 1-based position, as used by Mid and InStr. Char.IsWhiteSpace takes a 0-based
        ' index, hence p - 1.
        Dim p As Integer = 1
        Do
            Do While p <= Len(sDefinicao) AndAlso Char.IsWhiteSpace(sDefinicao, p - 1)
                p += 1
            Loop
            ' A line comment jumps to its line feed, and the next pass of the outer loop skips
            ' that line feed as whitespace.
            If Mid(sDefinicao, p, 2) = "--" Then
                ' InStr returns 0 when there is no line feed, and the function then returns an
                ' empty string.
                p = InStr(p, sDefinicao, vbLf)
            ElseIf Mid(sDefinicao, p, 2) = "/*" Then
                ' The search starts after the opening marker, so the same characters cannot also
                ' count as the closing marker. Adding 2 moves past the closing marker.
                p = InStr(p + 2, sDefinicao, "*/")
                If p > 0 Then p += 2
            Else
                Exit Do
            End If
            ' An unterminated comment leaves p at 0, so there is no keyword left to strip.
            If p = 0 Then Return ""
        Loop
        ' Drops exactly six characters, the length of CREATE, from the first non-comment position.
        ' For example, in "  -- x" followed by a line feed and "CREATE VIEW v", the spaces, the
        ' comment and the line feed are skipped, and " VIEW v" is returned.
        Return Mid(sDefinicao, p + 6)
    End Function

#End Region


End Class
