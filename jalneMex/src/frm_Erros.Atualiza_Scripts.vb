' Copies table columns, primary keys, foreign keys, triggers, column descriptions and views for
' every name in Vetor_Tabela and Vetor_View. Catalog data is read through CnBanco_Limpa, and the
' generated DDL runs through CnBanco. Atualiza_Scripts works in six passes in a fixed order and
' reuses one ADODB recordset for each query, so columns exist before keys are added and primary
' keys exist before foreign keys refer to them. Definicao_Sem_Create turns a stored trigger or
' view definition into text that can be prefixed with ALTER or CREATE. Most failed statements are
' caught and skipped, and only an error outside those handlers reaches Trata_Erros.
Partial Public Class frm_Erros

    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each status change is followed by Application.DoEvents so the label repaints during the long
    ''' run. btn_OK stays disabled until the end of the method or the outer Catch, and both of those
    ''' enable it again.
    ''' </summary>
    Private Sub Atualiza_Scripts()

        ' Declared outside the Try so the outer Catch can still close it when a query fails
        ' partway through a pass.
        Dim Rst_Consulta As ADODB.Recordset = Nothing

        Try

            ' existeTabela holds the current catalog query and is cleared after each Open. comando
            ' collects one DDL batch. Chave holds the identity column of the current table, or ""
            ' when it has none.
            Dim existeTabela, comando As String
            Dim Tipo_Dado, Chave, Campos As String
            ' QT_Registros has two roles in the column pass: the Busca_Count result for the table
            ' name, and then a forced 1 once a CREATE TABLE has been built.
            Dim QT_Registros As Long

            comando = ""
            Tipo_Dado = ""
            Chave = ""
            Campos = ""

            Conectar_Remoto()

            btn_OK.Enabled = False

            Me.Cursor = Cursors.WaitCursor
            st_Status.Text = "Aguarde... Verificando Estrutura da Tabela Remota."
            System.Windows.Forms.Application.DoEvents()

            'Processar Tabelas.

            Rst_Consulta = New ADODB.Recordset
            With Rst_Consulta
                ' A client-side cursor makes RecordCount return the real row count, and every
                ' "RecordCount > 0" test below relies on that. With a server cursor ADO can report
                ' -1.
                .ActiveConnection = CnBanco_Limpa
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            Dim x As Integer

            ' Pass one: for each table, each source column is added, altered or used to create the
            ' table.
            For x = 0 To Vetor_Tabela.Length - 1

                With Rst_Consulta
                    ' ADO raises an error when Open is called on a recordset that is already open,
                    ' so every query is preceded by this close.
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If
                End With

                ' SQL Server allows at most one identity column per table, so only the first row's
                ' COLUMN_NAME is kept in Chave.
                existeTabela = "SELECT TABLE_NAME, COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMNPROPERTY(OBJECT_ID(QUOTENAME(TABLE_SCHEMA) + '.' + QUOTENAME(TABLE_NAME)), COLUMN_NAME, 'ISIDENTITY') = 1 AND TABLE_NAME ='" & Vetor_Tabela(x) & "'"
                Rst_Consulta.Open(existeTabela, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                existeTabela = String.Empty

                If Rst_Consulta.RecordCount > 0 Then
                    Chave = Rst_Consulta.Fields("COLUMN_NAME").Value
                Else
                    Chave = ""
                End If

                st_Status.Text = "Aguarde... Buscando Estrutura da Tabela."
                System.Windows.Forms.Application.DoEvents()

                With Rst_Consulta
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If
                End With

                ' IS_NULLABLE comes back already worded as NOT NULL or NULL, so it can be appended
                ' after the type in the DDL without translation.
                existeTabela = "SELECT COLUMN_NAME, DATA_TYPE, CASE WHEN IS_NULLABLE = 'NO' THEN 'NOT NULL' ELSE 'NULL' END AS IS_NULLABLE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE, COLUMN_DEFAULT FROM INFORMATION_SCHEMA.COLUMNS WHERE INFORMATION_SCHEMA.COLUMNS.TABLE_NAME='" & Vetor_Tabela(x) & "'"
                Rst_Consulta.Open(existeTabela, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                existeTabela = String.Empty
                QT_Registros = 0

                If Rst_Consulta.RecordCount > 0 Then

                    st_Status.Text = "Aguarde... Verificando se Tabela Existe."
                    System.Windows.Forms.Application.DoEvents()
                    ' This single result decides the path for every column of the table. When it
                    ' is positive, each column is added or altered. Otherwise the first column
                    ' creates the table.
                    QT_Registros = Busca_Count("INFORMATION_SCHEMA.TABLES", "INFORMATION_SCHEMA.TABLES.TABLE_NAME = '" & Vetor_Tabela(x) & "'")

                    While Not Rst_Consulta.EOF

                        Campos = ""

                        ' Worked values: varchar with length 50 gives "varchar(50)", and nvarchar
                        ' with length -1 gives "nvarchar(max)". decimal with precision 18 and
                        ' scale 2 gives "decimal(18, 2)", while int or datetime pass through
                        ' unchanged.
                        Select Case Rst_Consulta.Fields("DATA_TYPE").Value
                            Case "varchar", "char", "nvarchar", "nchar", "varbinary", "binary"
                                Tipo_Dado = Rst_Consulta.Fields("DATA_TYPE").Value & "(" & IIf(Rst_Consulta.Fields("CHARACTER_MAXIMUM_LENGTH").Value = -1, "max", Rst_Consulta.Fields("CHARACTER_MAXIMUM_LENGTH").Value) & ")"
                            Case "decimal", "numeric"
                                Tipo_Dado = Rst_Consulta.Fields("DATA_TYPE").Value & "(" & Rst_Consulta.Fields("NUMERIC_PRECISION").Value & ", " & Rst_Consulta.Fields("NUMERIC_SCALE").Value & ")"
                            Case Else
                                Tipo_Dado = Rst_Consulta.Fields("DATA_TYPE").Value
                        End Select

                        ' The identity column gets " IDENTITY(1,1) ", so the seed and increment
                        ' are written as 1 and 1 whatever the source table uses.
                        If Chave <> "" Then
                            If Chave = Rst_Consulta.Fields("COLUMN_NAME").Value Then
                                Tipo_Dado = Tipo_Dado & " IDENTITY(1,1) "
                            End If

                        End If

                        st_Status.Text = "Aguarde... Montando Script de Atualização."
                        System.Windows.Forms.Application.DoEvents()

                        comando = String.Empty

                        If QT_Registros > 0 Then

                            Dim Coluna_Tabela As String = Rst_Consulta.Fields("COLUMN_NAME").Value

                            st_Status.Text = "Aguarde... Verificando Estrutura da Coluna de Dados."
                            System.Windows.Forms.Application.DoEvents()
                            ' When the column name is not found, the column is added. For example,
                            ' a bit column Ativo with default ((1)) and NOT NULL produces "ADD
                            ' [Ativo] bit DEFAULT ((1)) NOT NULL".
                            If Busca_Count("INFORMATION_SCHEMA.COLUMNS", "INFORMATION_SCHEMA.COLUMNS.TABLE_NAME = '" & Vetor_Tabela(x) & "' AND INFORMATION_SCHEMA.COLUMNS.COLUMN_NAME = '" & Rst_Consulta.Fields("COLUMN_NAME").Value & "'") <= 0 Then

                                comando = comando & "ALTER TABLE [dbo].[" & Vetor_Tabela(x) & "]" & vbCrLf
                                If IsDBNull(Rst_Consulta.Fields("COLUMN_DEFAULT").Value) Then
                                    comando = comando & "ADD [" & Rst_Consulta.Fields("COLUMN_NAME").Value & "] " & Tipo_Dado & " " & Rst_Consulta.Fields("IS_NULLABLE").Value & vbCrLf
                                Else
                                    ' SQL Server stores COLUMN_DEFAULT with its own parentheses,
                                    ' for example ((0)), so it is pasted after DEFAULT as it is.
                                    comando = comando & "ADD [" & Rst_Consulta.Fields("COLUMN_NAME").Value & "] " & Tipo_Dado & " DEFAULT " & Rst_Consulta.Fields("COLUMN_DEFAULT").Value & " " & Rst_Consulta.Fields("IS_NULLABLE").Value & vbCrLf
                                End If

                            Else

                                ' A DBNull default is passed as "". When the call returns False,
                                ' the column is rewritten. When Campos is non-blank after the
                                ' call, its text becomes the name of a new DEFAULT constraint.
                                If Not Get_DataType_Coluna_Tabela_Local(Tipo_Dado, Rst_Consulta.Fields("IS_NULLABLE").Value, IIf(IsDBNull(Rst_Consulta.Fields("COLUMN_DEFAULT").Value), "", Rst_Consulta.Fields("COLUMN_DEFAULT").Value), Vetor_Tabela(x), Rst_Consulta.Fields("COLUMN_NAME").Value, Campos) Then
                                    comando = comando & "ALTER TABLE [dbo].[" & Vetor_Tabela(x) & "]" & vbCrLf
                                    ' ALTER COLUMN cannot carry the IDENTITY property, so the
                                    ' suffix is stripped. "int IDENTITY(1,1) " becomes "int".
                                    comando = comando & "ALTER COLUMN [" & Rst_Consulta.Fields("COLUMN_NAME").Value & "] " & Replace(Tipo_Dado, " IDENTITY(1,1) ", "") & " " & Rst_Consulta.Fields("IS_NULLABLE").Value & vbCrLf
                                    If Trim(Campos) <> "" Then
                                        comando = comando & "ALTER TABLE [dbo].[" & Vetor_Tabela(x) & "]" & vbCrLf
                                        comando = comando & "ADD CONSTRAINT " & Campos & " DEFAULT " & Rst_Consulta.Fields("COLUMN_DEFAULT").Value & " FOR " & Rst_Consulta.Fields("COLUMN_NAME").Value & vbCrLf
                                    End If
                                End If

                            End If

                        Else

                            ' When the table is missing, only the first column goes into CREATE
                            ' TABLE. Setting QT_Registros to 1 sends the remaining rows down the
                            ' ADD path. For example, Id, Nome and Ativo give CREATE TABLE with
                            ' [Id], then ADD [Nome], then ADD [Ativo]. QT_Registros is set to 1
                            ' even when no command was built or the CREATE fails.
                            st_Status.Text = "Aguarde... Criando Script de Criação da Tabela."
                            System.Windows.Forms.Application.DoEvents()

                            '--Processar RST_Geral Valendo - Verificar SE Existe Coluna

                            If Busca_Count("INFORMATION_SCHEMA.COLUMNS", "INFORMATION_SCHEMA.COLUMNS.TABLE_NAME = '" & Vetor_Tabela(x) & "' AND INFORMATION_SCHEMA.COLUMNS.COLUMN_NAME = '" & Rst_Consulta.Fields("COLUMN_NAME").Value & "'") <= 0 Then
                                comando = comando & "CREATE TABLE [dbo].[" & Vetor_Tabela(x) & "]" & vbCrLf
                                comando = comando & "(" & vbCrLf
                                If IsDBNull(Rst_Consulta.Fields("COLUMN_DEFAULT").Value) Then
                                    comando = comando & "[" & Rst_Consulta.Fields("COLUMN_NAME").Value & "] " & Tipo_Dado & " " & Rst_Consulta.Fields("IS_NULLABLE").Value & vbCrLf
                                Else
                                    comando = comando & "[" & Rst_Consulta.Fields("COLUMN_NAME").Value & "] " & Tipo_Dado & " DEFAULT " & Rst_Consulta.Fields("COLUMN_DEFAULT").Value & " " & Rst_Consulta.Fields("IS_NULLABLE").Value & vbCrLf
                                End If
                                comando = comando & ")" & vbCrLf
                            End If

                            ''Fim Processar RST_Geral Valendo.

                            QT_Registros = 1

                        End If

                        ' Each column's batch runs at once rather than at the end of the table, so
                        ' the table made by the first column exists before the later ALTERs run.
                        If Trim(comando) <> "" Then
                            Try
                                'Executa comando no banco de dados
                                st_Status.Text = "Aguarde... Atualizando Tabela Local - " & Vetor_Tabela(x)
                                System.Windows.Forms.Application.DoEvents()
                                CnBanco.Execute(comando)
                                ' MoveNext appears in both the Try and the Catch so a failing
                                ' statement still advances the loop. Without it, the same row
                                ' would be retried forever.
                                Rst_Consulta.MoveNext()
                            Catch ex As Exception
                                Rst_Consulta.MoveNext()
                            End Try
                        Else
                            Rst_Consulta.MoveNext()
                        End If

                    End While

                End If

            Next

            ''Processar as Chaves das Tabelas.

            For x = 0 To Vetor_Tabela.Length - 1

                ' Pass two: primary keys.
                st_Status.Text = "Aguarde... Buscando Chaves [PKs]."
                System.Windows.Forms.Application.DoEvents()

                With Rst_Consulta
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If
                End With

                ' Rows are ordered by ORDINAL_POSITION so the columns of a composite key are
                ' listed in key order.
                existeTabela = "SELECT DISTINCT INFORMATION_SCHEMA.TABLE_CONSTRAINTS.TABLE_NAME, INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_NAME, INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_TYPE, INFORMATION_SCHEMA.KEY_COLUMN_USAGE.COLUMN_NAME, INFORMATION_SCHEMA.KEY_COLUMN_USAGE.ORDINAL_POSITION FROM INFORMATION_SCHEMA.TABLE_CONSTRAINTS INNER JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE ON INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_NAME = INFORMATION_SCHEMA.KEY_COLUMN_USAGE.CONSTRAINT_NAME WHERE INFORMATION_SCHEMA.TABLE_CONSTRAINTS.TABLE_NAME = '" & Vetor_Tabela(x) & "' AND INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_TYPE = 'PRIMARY KEY' ORDER BY INFORMATION_SCHEMA.KEY_COLUMN_USAGE.ORDINAL_POSITION"

                Rst_Consulta.Open(existeTabela, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                existeTabela = String.Empty

                If Rst_Consulta.RecordCount > 0 Then

                    ' Only the first row's constraint name is checked, because a table has at most
                    ' one primary key and every row carries the same name.
                    If Busca_Count("INFORMATION_SCHEMA.TABLE_CONSTRAINTS", "INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_NAME = '" & Rst_Consulta.Fields("CONSTRAINT_NAME").Value & "'") <= 0 Then

                        st_Status.Text = "Aguarde... Criando Chaves da Tabela [PKs]."
                        System.Windows.Forms.Application.DoEvents()


                        comando = ""

                        comando = comando & "ALTER TABLE [dbo].[" & Vetor_Tabela(x) & "]" & vbCrLf
                        ' The key is always written as CLUSTERED with each column ASC, whatever
                        ' the source key uses.
                        comando = comando & "ADD CONSTRAINT [" & Rst_Consulta.Fields("CONSTRAINT_NAME").Value & "] PRIMARY KEY CLUSTERED " & vbCrLf
                        comando = comando & "(" & vbCrLf
                        While Not Rst_Consulta.EOF
                            comando = comando & "[" & Rst_Consulta.Fields("COLUMN_NAME").Value & "] ASC,"
                            Rst_Consulta.MoveNext()
                        End While
                        ' Each column ends with a comma, so the last one is trimmed. "[Id]
                        ' ASC,[Seq] ASC," becomes "[Id] ASC,[Seq] ASC" before the closing
                        ' parenthesis.
                        If Microsoft.VisualBasic.Right(comando, 1) = "," Then
                            comando = Mid(comando, 1, Len(comando) - 1)
                        End If
                        comando = comando & ")" & vbCrLf

                        Try
                            ' A failure here is ignored, and the next table is processed.
                            CnBanco.Execute(comando)
                        Catch ex As System.Exception

                        End Try

                    End If

                End If

            Next

            '' Processar FKs
            '' Montar Comando para Criar as Chaves

            For x = 0 To Vetor_Tabela.Length - 1

                ' Pass three: foreign keys.
                st_Status.Text = "Aguarde... Buscando Chaves [FKs]."
                System.Windows.Forms.Application.DoEvents()

                With Rst_Consulta
                    If .State = ADODB.ObjectStateEnum.adStateOpen Then
                        .Close()
                    End If
                End With

                ' Rows are sorted by constraint name and then by ordinal. The parent column is
                ' joined on the same ORDINAL_POSITION, so child and parent columns pair up in
                ' order.
                existeTabela = "SELECT TBL_FILHO.CONSTRAINT_NAME AS 'FK_NOME', TBL_FILHO.TABLE_NAME AS 'TBL_FILHO', TBL_PAI.TABLE_NAME AS 'TBL_PAI', TBL_FILHO.COLUMN_NAME AS 'TBL_FILHO_COLUNA', TBL_PAI.COLUMN_NAME AS 'TBL_PAI_COLUNA' FROM INFORMATION_SCHEMA.REFERENTIAL_CONSTRAINTS CHAVE JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE TBL_FILHO ON TBL_FILHO.CONSTRAINT_CATALOG = CHAVE.CONSTRAINT_CATALOG AND TBL_FILHO.CONSTRAINT_SCHEMA = CHAVE.CONSTRAINT_SCHEMA AND TBL_FILHO.CONSTRAINT_NAME = CHAVE.CONSTRAINT_NAME JOIN INFORMATION_SCHEMA.KEY_COLUMN_USAGE TBL_PAI ON TBL_PAI.CONSTRAINT_CATALOG = CHAVE.UNIQUE_CONSTRAINT_CATALOG AND TBL_PAI.CONSTRAINT_SCHEMA = CHAVE.UNIQUE_CONSTRAINT_SCHEMA AND TBL_PAI.CONSTRAINT_NAME = CHAVE.UNIQUE_CONSTRAINT_NAME AND TBL_PAI.ORDINAL_POSITION = TBL_FILHO.ORDINAL_POSITION WHERE TBL_FILHO.TABLE_NAME = '" & Vetor_Tabela(x) & "' ORDER BY TBL_FILHO.CONSTRAINT_NAME, TBL_FILHO.ORDINAL_POSITION"

                Rst_Consulta.Open(existeTabela, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                existeTabela = String.Empty

                If Rst_Consulta.RecordCount > 0 Then

                    While Not Rst_Consulta.EOF

                        ' When the key already exists, only one row is skipped. Any further rows
                        ' of the same key reach this check again and are skipped one at a time.
                        If Busca_Count("INFORMATION_SCHEMA.TABLE_CONSTRAINTS", "INFORMATION_SCHEMA.TABLE_CONSTRAINTS.CONSTRAINT_NAME = '" & Rst_Consulta.Fields("FK_NOME").Value & "'") <= 0 Then

                            st_Status.Text = "Aguarde... Criando Chaves da Tabela [FKs]."
                            System.Windows.Forms.Application.DoEvents()

                            comando = ""

                            Dim FK_Nome As String = Rst_Consulta.Fields("FK_NOME").Value
                            Dim Tabela_Pai As String = Rst_Consulta.Fields("TBL_PAI").Value
                            Dim Colunas_Filho As String = ""
                            Dim Colunas_Pai As String = ""

                            ' All column pairs of this key are read together, in key order.
                            While Not Rst_Consulta.EOF AndAlso Rst_Consulta.Fields("FK_NOME").Value = FK_Nome
                                ' For a key FK_X with rows (A→P1) and (B→P2), the lists become
                                ' "[A],[B]" and "[P1],[P2]".
                                Colunas_Filho = Colunas_Filho & If(Colunas_Filho = "", "", ",") & "[" & Rst_Consulta.Fields("TBL_FILHO_COLUNA").Value & "]"
                                Colunas_Pai = Colunas_Pai & If(Colunas_Pai = "", "", ",") & "[" & Rst_Consulta.Fields("TBL_PAI_COLUNA").Value & "]"
                                Rst_Consulta.MoveNext()
                            End While

                            ' WITH CHECK makes SQL Server test the existing rows. If any row
                            ' breaks the key, the Execute fails and the next key is processed.
                            comando = comando & "ALTER TABLE [dbo].[" & Vetor_Tabela(x) & "] WITH CHECK " & vbCrLf
                            comando = comando & "ADD CONSTRAINT [" & FK_Nome & "] FOREIGN KEY (" & Colunas_Filho & ") REFERENCES [dbo].[" & Tabela_Pai & "] (" & Colunas_Pai & ") ON UPDATE NO ACTION ON DELETE NO ACTION" & vbCrLf

                            Try
                                ' After the inner loop, the recordset already stands on the next
                                ' key's first row or at EOF, so this branch needs no MoveNext.
                                CnBanco.Execute(comando)
                            Catch ex As Exception
                            End Try

                        Else
                            Rst_Consulta.MoveNext()
                        End If

                    End While

                End If

            Next

            For x = 0 To Vetor_Tabela.Length - 1

                ' Pass four: triggers. The Try wraps the whole table, so an error in one trigger's
                ' Execute leaves the rest of that table's triggers unprocessed.
                Try

                    st_Status.Text = "Aguarde... Buscando Gatilhos."
                    System.Windows.Forms.Application.DoEvents()

                    With Rst_Consulta
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            .Close()
                        End If
                    End With
                    ' DEFINITION is the full stored text of the trigger, beginning with its CREATE
                    ' TRIGGER statement after any leading blanks or comments.
                    existeTabela = "SELECT OBJ.NAME AS NOME_TRIGGER, TRG.DEFINITION, TBL.NAME FROM SYS.SQL_MODULES TRG, SYS.TRIGGERS OBJ, SYS.TABLES TBL WHERE TRG.OBJECT_ID = OBJ.OBJECT_ID AND OBJ.PARENT_ID = TBL.OBJECT_ID AND TBL.NAME = '" & Vetor_Tabela(x) & "'"
                    Rst_Consulta.Open(existeTabela, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                    existeTabela = String.Empty
                    QT_Registros = 0

                    If Rst_Consulta.RecordCount > 0 Then

                        While Not Rst_Consulta.EOF

                            ' Each trigger's own name decides ALTER or CREATE.
                            QT_Registros = Busca_Count("SYS.TRIGGERS", "NAME = '" & Rst_Consulta.Fields("NOME_TRIGGER").Value & "'")

                            If QT_Registros > 0 Then
                                'Alterar Trigger.

                                st_Status.Text = "Aguarde... Atualizando Gatilho."
                                System.Windows.Forms.Application.DoEvents()
                                ' Leading blanks and comments are skipped, then the six
                                ' characters of CREATE are dropped. "CREATE TRIGGER T1 ON ..."
                                ' becomes "ALTER TRIGGER T1 ON ...".
                                CnBanco.Execute("ALTER " & Definicao_Sem_Create(Rst_Consulta.Fields("DEFINITION").Value))

                            Else
                                'Criar trigger novo.

                                st_Status.Text = "Aguarde... Criando Gatilho."
                                System.Windows.Forms.Application.DoEvents()
                                ' A new trigger goes through the same normalisation, so leading
                                ' blanks and comments are dropped before CREATE is put back.
                                CnBanco.Execute("CREATE " & Definicao_Sem_Create(Rst_Consulta.Fields("DEFINITION").Value))

                            End If

                            Rst_Consulta.MoveNext()

                        End While

                    End If

                Catch ex As System.Exception

                End Try

            Next

            'Propriedades das Tabelas.
            For x = 0 To Vetor_Tabela.Length - 1

                ' Pass five: column descriptions.
                Try

                    st_Status.Text = "Aguarde... Buscando Properties."
                    System.Windows.Forms.Application.DoEvents()

                    With Rst_Consulta
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            .Close()
                        End If
                    End With
                    ' The IS NOT NULL test on the joined value keeps only columns that have an
                    ' MS_Description property.
                    existeTabela = "SELECT OBJECT_NAME(SYS.COLUMNS.OBJECT_ID) AS NOME_TABELA, SYS.COLUMNS.NAME AS NOME_COLUNA, SYS.EXTENDED_PROPERTIES.VALUE AS DESCRICAO FROM SYS.COLUMNS LEFT OUTER JOIN SYS.EXTENDED_PROPERTIES ON SYS.EXTENDED_PROPERTIES.MAJOR_ID = SYS.COLUMNS.OBJECT_ID AND SYS.EXTENDED_PROPERTIES.MINOR_ID = SYS.COLUMNS.COLUMN_ID AND SYS.EXTENDED_PROPERTIES.NAME = 'MS_DESCRIPTION' WHERE OBJECTPROPERTY(SYS.COLUMNS.OBJECT_ID, 'ISMSSHIPPED')=0 AND OBJECT_NAME(SYS.COLUMNS.OBJECT_ID) = '" & Vetor_Tabela(x) & "' AND SYS.EXTENDED_PROPERTIES.VALUE IS NOT NULL ORDER BY OBJECT_NAME(SYS.COLUMNS.OBJECT_ID), SYS.COLUMNS.COLUMN_ID"
                    Rst_Consulta.Open(existeTabela, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                    existeTabela = String.Empty

                    If Rst_Consulta.RecordCount > 0 Then

                        While Not Rst_Consulta.EOF
                            'Inserir a Propriedade na Tabela local.

                            st_Status.Text = "Aguarde... Criando Propriedades ."
                            System.Windows.Forms.Application.DoEvents()

                            Try
                                ' Single quotes are doubled for the N'' literal, so "Cliente's
                                ' code" is sent as N'Cliente''s code'. sp_addextendedproperty
                                ' raises an error when the property already exists, and that error
                                ' is caught here.
                                CnBanco.Execute("EXEC sys.sp_addextendedproperty @name=N'MS_Description', @value=N'" & Replace(Rst_Consulta.Fields("DESCRICAO").Value, "'", "''") & "' , @level0type=N'SCHEMA',@level0name=N'dbo', @level1type=N'TABLE',@level1name=N'" & Vetor_Tabela(x) & "', @level2type=N'COLUMN',@level2name=N'" & Rst_Consulta.Fields("NOME_COLUNA").Value & "'")
                                Rst_Consulta.MoveNext()
                            Catch ex As Exception
                                Rst_Consulta.MoveNext()
                            End Try

                        End While

                    End If

                Catch ex As System.Exception

                End Try

            Next

            ' Pass six: views, run last so the tables they select from are already in place.
            For x = 0 To Vetor_View.Length - 1

                Try

                    st_Status.Text = "Aguarde... Buscando Tabelas Views."
                    System.Windows.Forms.Application.DoEvents()

                    With Rst_Consulta
                        If .State = ADODB.ObjectStateEnum.adStateOpen Then
                            .Close()
                        End If
                    End With
                    existeTabela = "SELECT OBJ.NAME, TRG.DEFINITION FROM SYS.SQL_MODULES TRG, SYS.VIEWS OBJ WHERE TRG.OBJECT_ID = OBJ.OBJECT_ID AND OBJ.NAME = '" & Vetor_View(x) & "'"
                    Rst_Consulta.Open(existeTabela, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                    existeTabela = String.Empty

                    If Rst_Consulta.RecordCount > 0 Then
                        ' This count on INFORMATION_SCHEMA.VIEWS decides between ALTER and CREATE
                        ' below.
                        QT_Registros = Busca_Count("INFORMATION_SCHEMA.VIEWS", "INFORMATION_SCHEMA.VIEWS.TABLE_NAME = '" & Vetor_View(x) & "'")
                        comando = ""
                        comando = Rst_Consulta.Fields("DEFINITION").Value
                        ' Only the brackets around the schema and the view name are removed, so
                        ' other bracketed identifiers stay valid. This lets the plain text
                        ' "CREATE VIEW DBO.<name>" be matched below.
                        comando = Replace(comando, "[dbo].", "dbo.", , , CompareMethod.Text)
                        ' Replace uses its default binary compare here, so the view name must
                        ' match in exact case to lose its brackets.
                        comando = Replace(comando, "[" & Rst_Consulta.Fields("NAME").Value & "]", Rst_Consulta.Fields("NAME").Value)
                        ' The match is case-sensitive and needs the exact text. "CREATE VIEW
                        ' DBO.vw_A AS SELECT 1" becomes "CREATE VIEW DBO.vw_A" followed by a line
                        ' with " WITH ENCRYPTION " and then "AS SELECT 1". Any other spelling is
                        ' left without the option.
                        comando = Replace(comando, "CREATE VIEW DBO." & Rst_Consulta.Fields("NAME").Value, "CREATE VIEW DBO." & Rst_Consulta.Fields("NAME").Value & vbCrLf & " WITH ENCRYPTION " & vbCrLf)

                        If QT_Registros > 0 Then
                            st_Status.Text = "Aguarde... Atualizando Tabela - Views."
                            System.Windows.Forms.Application.DoEvents()
                            ' Same as the triggers: CREATE is swapped for ALTER or CREATE.
                            CnBanco.Execute("ALTER " & Definicao_Sem_Create(comando))
                        Else
                            st_Status.Text = "Aguarde... Criando Tabela - Views."
                            System.Windows.Forms.Application.DoEvents()
                            CnBanco.Execute("CREATE " & Definicao_Sem_Create(comando))
                        End If
                    End If

                Catch ex As System.Exception

                End Try

            Next

            ' Normal end. The recordset is released, and the button, cursor and status are
            ' restored.
            With Rst_Consulta
                If .State = ADODB.ObjectStateEnum.adStateOpen Then
                    .Close()
                End If
            End With
            Rst_Consulta = Nothing
            btn_OK.Enabled = True

            Me.Cursor = Cursors.Default
            st_Status.Text = "Pronto."

        Catch ex As Exception

            btn_OK.Enabled = True
            Me.Cursor = Cursors.Default
            ' The method name from reflection is appended, so the message ends with "Natureza do
            ' Evento: Atualiza_Scripts".
            Call Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            ' The recordset can still be Nothing here if the failure came before it was created.
            ' st_Status keeps the last step's text rather than "Pronto.".
            If Rst_Consulta IsNot Nothing AndAlso Rst_Consulta.State = ADODB.ObjectStateEnum.adStateOpen Then
                Rst_Consulta.Close()
            End If

        End Try

    End Sub

    ''' <summary>
    ''' Returns a module definition without its leading blanks, comments and CREATE keyword.
    ''' </summary>
    Private Function Definicao_Sem_Create(ByVal sDefinicao As String) As String
        ' p is a 1-based position, as Mid and InStr use. Char.IsWhiteSpace takes a 0-based index,
        ' hence p - 1.
        Dim p As Integer = 1
        Do
            Do While p <= Len(sDefinicao) AndAlso Char.IsWhiteSpace(sDefinicao, p - 1)
                p += 1
            Loop
            ' For a line comment, p moves to the next line feed, which the next round skips as
            ' whitespace. With no line feed, InStr gives 0 and the function returns "".
            If Mid(sDefinicao, p, 2) = "--" Then
                p = InStr(p, sDefinicao, vbLf)
            ElseIf Mid(sDefinicao, p, 2) = "/*" Then
                p = InStr(p + 2, sDefinicao, "*/")
                If p > 0 Then p += 2
            Else
                ' Any other text is taken to be the start of the CREATE keyword.
                Exit Do
            End If
            If p = 0 Then Return ""
        Loop
        Return Mid(sDefinicao, p + 6)
    End Function

End Class
