' Checks whether a table column in the local database already matches an expected type text,
' nullability and default, and when it does not, drops the column's default constraint so the
' caller can alter the column. Get_DataType_Coluna_Tabela_Local reads INFORMATION_SCHEMA through
' CnBanco, then looks up default constraints through CnBanco_Limpa, so Conectar_Remoto must have
' opened that connection before any mismatch is found. The correction button hands the form name
' to Carrega_Vetor_Correcoes. Two classes at the end only hold settings and registration values in
' plain properties.
Partial Public Class frm_Erros
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns True only when all three expected values equal what the database reports. On a
    ''' mismatch it drops the default constraint and returns False. On any unhandled error it
    ''' reports through Trata_Erros and falls off the end, so the result is the Boolean default,
    ''' False. Constraint_Name_Default receives the constraint name found on CnBanco_Limpa, or ""
    ''' when none is found there or the drop fails.
    ''' </summary>
    Private Function Get_DataType_Coluna_Tabela_Local(ByVal Data_Type_Atualizao As String, ByVal Campo_Nulo As String, ByVal Dados_Padrao As String,
                                                      ByVal Tabela As String, ByVal Coluna_Tabela As String, ByRef Constraint_Name_Default As String) As Boolean

        Try
            Dim XDataType As String = ""
            Dim XTipoIdentity As String = ""
            Dim XCampo_Nulo As String = ""
            Dim XDados_Padrao As String = ""

            Dim Rst As New ADODB.Recordset
            Dim Sql As String = ""

            ' A client-side cursor makes RecordCount a real row count, which every "> 0" test
            ' below relies on.
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            st_Status.Text = "Aguarde... Verificando Tipo Dados Tabela Local."
            Application.DoEvents()

            If Rst.State = 1 Then Rst.Close()
            ' OBJECT_ID needs the schema-qualified, bracketed name built by QUOTENAME. Doubling
            ' single quotes keeps the table and column names inside their literals.
            Sql = "SELECT TABLE_NAME, COLUMN_NAME FROM INFORMATION_SCHEMA.COLUMNS WHERE COLUMNPROPERTY(OBJECT_ID(QUOTENAME(TABLE_SCHEMA) + '.' + QUOTENAME(TABLE_NAME)), COLUMN_NAME, 'ISIDENTITY') = 1 AND TABLE_NAME ='" & Replace(Tabela, "'", "''") & "' AND COLUMN_NAME = '" & Replace(Coluna_Tabela, "'", "''") & "'"
            Rst.Open(Sql, , 2, 1)
            Sql = String.Empty
            If Rst.RecordCount > 0 Then
                XTipoIdentity = Rst.Fields("COLUMN_NAME").Value
            Else
                XTipoIdentity = ""
            End If
            If Rst.State = 1 Then Rst.Close()

            ' Nullability is turned into the text 'NOT NULL' or 'NULL' so it can be compared
            ' directly with Campo_Nulo.
            Sql = "SELECT COLUMN_NAME, DATA_TYPE, CASE WHEN IS_NULLABLE = 'NO' THEN 'NOT NULL' ELSE 'NULL' END AS IS_NULLABLE, CHARACTER_MAXIMUM_LENGTH, NUMERIC_PRECISION, NUMERIC_SCALE, COLUMN_DEFAULT FROM INFORMATION_SCHEMA.COLUMNS WHERE INFORMATION_SCHEMA.COLUMNS.TABLE_NAME='" & Replace(Tabela, "'", "''") & "' AND INFORMATION_SCHEMA.COLUMNS.COLUMN_NAME = '" & Replace(Coluna_Tabela, "'", "''") & "'"
            Rst.Open(Sql, , 2, 1)
            Sql = String.Empty
            ' If the column does not exist, all three X values stay "", so any non-empty expected
            ' value leads to the mismatch branch.
            If Rst.RecordCount > 0 Then
                ' The built text must equal Data_Type_Atualizao character for character, for
                ' example "varchar(50)", "nvarchar(max)" or "decimal(18, 2)" with a space after
                ' the comma. Any other type is compared by bare name only.
                Select Case Rst.Fields("DATA_TYPE").Value
                    Case "varchar", "char", "nvarchar", "nchar", "varbinary", "binary"
                        ' A stored length of -1 means max, so an nvarchar column reporting -1
                        ' becomes "nvarchar(max)", and a varchar column of 50 becomes
                        ' "varchar(50)".
                        XDataType = Rst.Fields("DATA_TYPE").Value & "(" & IIf(Rst.Fields("CHARACTER_MAXIMUM_LENGTH").Value = -1, "max", Rst.Fields("CHARACTER_MAXIMUM_LENGTH").Value) & ")"

                    Case "decimal", "numeric"
                        XDataType = Rst.Fields("DATA_TYPE").Value & "(" & Rst.Fields("NUMERIC_PRECISION").Value & ", " & Rst.Fields("NUMERIC_SCALE").Value & ")"

                    Case Else
                        XDataType = Rst.Fields("DATA_TYPE").Value

                End Select

                If XTipoIdentity <> "" Then
                    If XTipoIdentity = Rst.Fields("COLUMN_NAME").Value Then
                        ' The suffix carries a leading and a trailing space, so an identity int
                        ' column yields "int IDENTITY(1,1) ", and the expected text must contain
                        ' both spaces to match.
                        XDataType = XDataType & " IDENTITY(1,1) "
                    End If
                End If

                XCampo_Nulo = Rst.Fields("IS_NULLABLE").Value

                ' A column with no default reads as DBNull and is turned into "", so the caller
                ' passes "" for "no default". Other defaults are compared in the exact text the
                ' server stores.
                If Not IsDBNull(Rst.Fields("COLUMN_DEFAULT").Value) Then
                    XDados_Padrao = Rst.Fields("COLUMN_DEFAULT").Value
                Else
                    XDados_Padrao = ""
                End If

            End If

            Coluna_Tabela = Coluna_Tabela

            ' Any single difference in type, nullability or default is enough to take this path.
            If (Data_Type_Atualizao <> XDataType Or Campo_Nulo <> XCampo_Nulo Or Dados_Padrao <> XDados_Padrao) Then
                Dim Rst_1 As New ADODB.Recordset

                With Rst_1
                    .ActiveConnection = CnBanco_Limpa
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                End With

                If Rst_1.State = 1 Then Rst_1.Close()
                Sql = "SELECT DFT.NAME AS CONSTRAINT_NAME, TBL.NAME AS TBL_NAME, COL.NAME AS COLUNA_NAME FROM SYS.DEFAULT_CONSTRAINTS DFT, SYS.TABLES TBL, SYS.COLUMNS COL WHERE DFT.PARENT_OBJECT_ID = TBL.OBJECT_ID AND DFT.PARENT_COLUMN_ID = COL.COLUMN_ID AND COL.OBJECT_ID = TBL.OBJECT_ID AND COL.NAME = '" & Replace(Coluna_Tabela, "'", "''") & "' AND TBL.NAME = '" & Replace(Tabela, "'", "''") & "'"
                Rst_1.Open(Sql, , 2, 1)
                Sql = String.Empty
                ' The constraint name returned to the caller comes from this lookup on
                ' CnBanco_Limpa, not from the local database.
                If Rst_1.RecordCount > 0 Then
                    Constraint_Name_Default = Rst_1.Fields("CONSTRAINT_NAME").Value

                    ' The same lookup is repeated on the local connection, and the drop is run
                    ' against the table there.
                    With Rst
                        If .State = 1 Then .Close()
                        Sql = "SELECT DFT.NAME AS CONSTRAINT_NAME, TBL.NAME AS TBL_NAME, COL.NAME AS COLUNA_NAME FROM SYS.DEFAULT_CONSTRAINTS DFT, SYS.TABLES TBL, SYS.COLUMNS COL WHERE DFT.PARENT_OBJECT_ID = TBL.OBJECT_ID AND DFT.PARENT_COLUMN_ID = COL.COLUMN_ID AND COL.OBJECT_ID = TBL.OBJECT_ID AND COL.NAME = '" & Replace(Coluna_Tabela, "'", "''") & "' AND TBL.NAME = '" & Replace(Tabela, "'", "''") & "'"
                        .Open(Sql, , 2, 1)
                        Sql = String.Empty
                        If .RecordCount > 0 Then
                            Dim XAtu As String = ""

                            st_Status.Text = "Aguarde... Excluindo Constraint " & .Fields("CONSTRAINT_NAME").Value & "."
                            Application.DoEvents()
                            ' The table is always addressed in the dbo schema. Closing brackets
                            ' are doubled so names containing "]" stay inside the delimiters.
                            XAtu = XAtu & "ALTER TABLE [dbo].[" & Replace(Tabela, "]", "]]") & "]" & vbCrLf
                            XAtu = XAtu & "DROP CONSTRAINT [" & Replace(.Fields("CONSTRAINT_NAME").Value, "]", "]]") & "]" & vbCrLf

                            ' A failed drop is not reported. It only clears
                            ' Constraint_Name_Default, so the caller can tell that no constraint
                            ' was removed.
                            Try
                                CnBanco.Execute(XAtu)

                            Catch ex As Exception
                                Constraint_Name_Default = ""

                            End Try

                        End If
                        .Close()
                        Rst = Nothing
                    End With

                Else
                    ' When no constraint is found on CnBanco_Limpa, the name is cleared, yet a
                    ' default found locally is still dropped below.
                    Constraint_Name_Default = ""

                    With Rst
                        If .State = 1 Then .Close()
                        Sql = "SELECT DFT.NAME AS CONSTRAINT_NAME, TBL.NAME AS TBL_NAME, COL.NAME AS COLUNA_NAME FROM SYS.DEFAULT_CONSTRAINTS DFT, SYS.TABLES TBL, SYS.COLUMNS COL WHERE DFT.PARENT_OBJECT_ID = TBL.OBJECT_ID AND DFT.PARENT_COLUMN_ID = COL.COLUMN_ID AND COL.OBJECT_ID = TBL.OBJECT_ID AND COL.NAME = '" & Replace(Coluna_Tabela, "'", "''") & "' AND TBL.NAME = '" & Replace(Tabela, "'", "''") & "'"
                        .Open(Sql, , 2, 1)
                        Sql = String.Empty
                        If .RecordCount > 0 Then
                            Dim XAtu As String = ""

                            st_Status.Text = "Aguarde... Excluindo Constraint " & .Fields("CONSTRAINT_NAME").Value & "."
                            Application.DoEvents()
                            XAtu = XAtu & "ALTER TABLE [dbo].[" & Replace(Tabela, "]", "]]") & "]" & vbCrLf
                            XAtu = XAtu & "DROP CONSTRAINT [" & Replace(.Fields("CONSTRAINT_NAME").Value, "]", "]]") & "]" & vbCrLf

                            Try
                                CnBanco.Execute(XAtu)

                            Catch ex As Exception
                                Constraint_Name_Default = ""

                            End Try

                        End If

                        .Close()
                        Rst = Nothing

                    End With

                End If

                Rst_1.Close()
                Rst_1 = Nothing

                ' False tells the caller that the column differs and still needs changing.
                Return False
            End If

            ' This is reached only when everything matched, with the first recordset possibly
            ' still open.
            If Rst.State = 1 Then Rst.Close()
            Return True

        Catch ex As Exception
            ' The method name is appended so the error report shows where the failure happened.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function

    Private Sub Conectar_Remoto()

        ' Failures, including a refused login, are only reported through Trata_Erros.
        ' CnBanco_Limpa then stays closed, and later code that uses it will fail in its own Try.
        Try
            Dim XConBan As String = ""

            XConBan = "Provider=SQLOLEDB.1;Password=SUA_SENHA;Persist Security Info = True; User ID = Limpo;Initial Catalog = Limpa; Data Source = licencas.servidor.example,391"

            st_Status.Text = "Aguarde... Abrindo Conexão Servidor Remoto."
            Application.DoEvents()

            ' An open connection is closed first, so the new connection string and timeouts take
            ' effect on Open.
            If CnBanco_Limpa.State = 1 Then CnBanco_Limpa.Close()

            With CnBanco_Limpa
                ' Both the connect and command timeouts are 120 seconds, applied before Open.
                .ConnectionTimeout = 120
                .CommandTimeout = 120
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .ConnectionString = XConBan
                .Open()

            End With

            ' The connection string is cleared after use so it is not kept in the local variable.
            XConBan = String.Empty

        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")

        End Try

    End Sub

    Private Sub btn_Corrigir_Problema_Click(sender As System.Object, e As System.EventArgs) Handles btn_Corrigir_Problema.Click

        ' The current form name decides which corrections are loaded.
        Carrega_Vetor_Correcoes(frm_Nome)

    End Sub

End Class

''' <summary>
''' Holds environment settings such as the webservice, company and branch codes, environment number,
''' schema, URL, file type and service. The properties are plain fields with no validation, and
''' numeric properties default to 0 and strings to Nothing until set.
''' </summary>
Public Class ConfiguracoesAmbiente

    Private _cod_Webservice As Integer
    Private _cod_Empresa As Integer
    Private _cod_Filial As Integer

    Private _nr_Ambiente As Integer
    Private _schema As String
    Private _uRL As String

    Private _tipoArquivo As Integer
    Private _servico As String

    Public Property Cod_Webservice() As Integer
        Get
            Return _cod_Webservice
        End Get
        Set(ByVal value As Integer)
            _cod_Webservice = value
        End Set
    End Property

    Public Property Cod_Empresa() As Integer
        Get
            Return _cod_Empresa
        End Get
        Set(ByVal value As Integer)
            _cod_Empresa = value
        End Set
    End Property

    Public Property Cod_Filial() As Integer
        Get
            Return _cod_Filial
        End Get
        Set(ByVal value As Integer)
            _cod_Filial = value
        End Set
    End Property

    Public Property Nr_Ambiente() As Integer
        Get
            Return _nr_Ambiente
        End Get
        Set(ByVal value As Integer)
            _nr_Ambiente = value
        End Set
    End Property

    Public Property Schema() As String
        Get
            Return _schema
        End Get
        Set(ByVal value As String)
            _schema = value
        End Set
    End Property

    Public Property URL() As String
        Get
            Return _uRL
        End Get
        Set(ByVal value As String)
            _uRL = value
        End Set
    End Property

    Public Property TipoArquivo() As Integer
        Get
            Return _tipoArquivo
        End Get
        Set(ByVal value As Integer)
            _tipoArquivo = value
        End Set
    End Property

    Public Property Servico() As String
        Get
            Return _servico
        End Get
        Set(ByVal value As String)
            _servico = value
        End Set
    End Property

End Class

''' <summary>
''' Holds registration data as plain string properties: the registration number, trade name, version
''' and developer details. Nothing is checked or formatted, and unset values stay Nothing.
''' </summary>
Public Class DadosCredenciamentoPAF

    Private _numeroCredenciamento As String
    Private _nomeComercial As String
    Private _versao As String
    Private _cNPJDesenvolvedor As String
    Private _nomeEmpresaDesenvolvedor As String

    Public Property NumeroCredenciamento() As String
        Get
            Return _numeroCredenciamento
        End Get
        Set(ByVal value As String)
            _numeroCredenciamento = value
        End Set
    End Property

    Public Property NomeComercial() As String
        Get
            Return _nomeComercial
        End Get
        Set(ByVal value As String)
            _nomeComercial = value
        End Set
    End Property

    Public Property Versao() As String
        Get
            Return _versao
        End Get
        Set(ByVal value As String)
            _versao = value
        End Set
    End Property

    Public Property CNPJDesenvolvedor() As String
        Get
            Return _cNPJDesenvolvedor
        End Get
        Set(ByVal value As String)
            _cNPJDesenvolvedor = value
        End Set
    End Property

    Public Property NomeEmpresaDesenvolvedor() As String
        Get
            Return _nomeEmpresaDesenvolvedor
        End Get
        Set(ByVal value As String)
            _nomeEmpresaDesenvolvedor = value
        End Set
    End Property

End Class
