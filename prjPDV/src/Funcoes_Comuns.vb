Imports System.Security.Cryptography

''' <summary>
''' Lookups on CnBanco that every form of the PDV calls (one field, a count, the next item, the
''' server's date and time), the user's function keys, and small text and number helpers.
''' </summary>
Partial Module Funcoes

    ''' <summary>
    ''' The value of Campo in the first row of Tabela that Filtro selects, as text ("" when there
    ''' is none). Select_Campo replaces Campo in the SELECT list (for example "TOP 1 VL_COTACAO")
    ''' and Ordem is appended (" ORDER BY ..."). X_Sem_Uso is accepted for the callers that pass it.
    ''' </summary>
    Public Function Busca_Campo_Tabela(ByVal Ds_Natureza_Evento As String, ByVal Ds_Formulario As String, ByVal Campo As String, ByVal Tabela As String, ByVal Filtro As String,
                                       Optional ByVal Select_Campo As String = "", Optional ByVal Ordem As String = "", Optional ByVal X_Sem_Uso As Boolean = False) As String

        Try

            If Len(Tabela) = 0 Then Return ""

            Dim Rst As New ADODB.Recordset
            Dim sSql As String = "SELECT " & If(Select_Campo <> "", Select_Campo & " AS " & Campo, Campo) & " FROM " & Tabela
            If Trim(Filtro) <> "" Then sSql &= " WHERE " & Filtro
            sSql &= Ordem

            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Abrir_RecordSet(Ds_Natureza_Evento, Ds_Formulario, Rst, sSql)

                Dim Valor As String = ""
                If .State = 1 Then
                    If .RecordCount > 0 AndAlso Not IsDBNull(.Fields(0).Value) Then Valor = .Fields(0).Value.ToString
                    .Close()
                End If
                Return Valor
            End With

        Catch ex As Exception
            Return ""
        End Try

    End Function

    ''' <summary>
    ''' Number of rows of Tabela that Filtro selects.
    ''' </summary>
    Public Function Busca_Count(ByVal Tabela As String, ByVal Filtro As String) As Long

        Try

            If Len(Tabela) = 0 Then Return 0

            Dim Rst As New ADODB.Recordset
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .Open("SELECT COUNT(*) AS TOTAL FROM " & Tabela & If(Trim(Filtro) <> "", " WHERE " & Filtro, ""), , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Dim Total As Long = .Fields("TOTAL").Value
                .Close()
                Return Total
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Tabela, "", Nothing)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' The next item number: the highest Campo of the rows Filtro selects, plus one (1 when none).
    ''' </summary>
    Public Function Busca_MaxItem(ByVal Campo As String, ByVal Tabela As String, ByVal Filtro As String) As Long

        Try

            If Len(Tabela) = 0 Then Return 0

            Dim Rst As New ADODB.Recordset
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .Open("SELECT ISNULL(MAX(" & Campo & "),0) AS MAX FROM " & Tabela & If(Trim(Filtro) <> "", " WHERE " & Filtro, ""), , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Dim Item As Long = .Fields("MAX").Value + 1
                .Close()
                Return Item
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Tabela, "", Nothing)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' The code the last INSERT on this connection generated (@@IDENTITY).
    ''' </summary>
    Public Function Busca_Identity(ByVal Tabela As String) As Long

        Try

            If Len(Tabela) = 0 Then Return 0

            Dim Rst As New ADODB.Recordset
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .Open("SELECT @@IDENTITY AS CD_IDENTY", , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Dim Codigo As Long = .Fields("CD_IDENTY").Value
                .Close()
                Return Codigo
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name & " - " & Tabela, "", Nothing)
            Return 0
        End Try

    End Function

    ''' <summary>
    ''' The database server's date and time: 1 the date, 2 the time to the minute, 3 the time to
    ''' the second (on day 01/01/0001, which CStr shows as the time alone), 4 date and time to
    ''' the second; any other value the full value.
    ''' </summary>
    Public Function Busca_DataHora_Servidor(ByVal Comando As Byte) As Date

        Try

            Dim Rst As New ADODB.Recordset
            Dim Dt_Servidor As Date

            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .Open("SELECT GETDATE() AS DT_SERVIDOR", , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Dt_Servidor = CDate(.Fields("DT_SERVIDOR").Value)
                .Close()
            End With

            Select Case Comando
                Case 1 : Return Dt_Servidor.Date
                Case 2 : Return Date.MinValue.AddHours(Dt_Servidor.Hour).AddMinutes(Dt_Servidor.Minute)
                Case 3 : Return Date.MinValue.Add(New TimeSpan(Dt_Servidor.Hour, Dt_Servidor.Minute, Dt_Servidor.Second))
                Case 4 : Return Dt_Servidor.Date.Add(New TimeSpan(Dt_Servidor.Hour, Dt_Servidor.Minute, Dt_Servidor.Second))
                Case Else : Return Dt_Servidor
            End Select

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Name of a function key code (112 is F1 ... 123 is F12); "" for any other code.
    ''' </summary>
    Public Function Busca_Descricao_Tecla(ByVal Cd_Tecla As Integer) As String
        If Cd_Tecla >= Keys.F1 AndAlso Cd_Tecla <= Keys.F12 Then Return "F" & (Cd_Tecla - Keys.F1 + 1)
        Return ""
    End Function

    ''' <summary>
    ''' Loads the logged user's function keys (TBL_TECLAS_USUARIO) into Variaveis.
    ''' </summary>
    Public Sub Carrega_Teclas_Usuario()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Teclas do Usuário."
            Application.DoEvents()

            Dim Rst As New ADODB.Recordset
            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst, "SELECT * FROM DBO.TBL_TECLAS_USUARIO WHERE CD_USUARIO = " & CLng(Variaveis.Codigo_Usuario))

                If .State = 1 Then
                    If .RecordCount > 0 Then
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
                    End If
                    .Close()
                End If
            End With

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Sub

    ''' <summary>
    ''' Text without accents ("ção" gives "cao").
    ''' </summary>
    Public Function TirarAcento(ByVal Texto As String) As String
        If String.IsNullOrEmpty(Texto) Then Return Texto
        Dim Resultado As New System.Text.StringBuilder
        For Each Caractere As Char In Texto.Normalize(System.Text.NormalizationForm.FormD)
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(Caractere) <> Globalization.UnicodeCategory.NonSpacingMark Then Resultado.Append(Caractere)
        Next
        Return Resultado.ToString().Normalize(System.Text.NormalizationForm.FormC)
    End Function

    ''' <summary>
    ''' The value without binary floating-point noise (3 * 1.1 gives 3.3, not 3.3000000000000003),
    ''' by way of Decimal's 15 significant digits.
    ''' </summary>
    Public Function CalcularValorComPrecisao(ByVal Valor As Double) As Double
        Return Convert.ToDouble(Convert.ToDecimal(Valor))
    End Function

    ''' <summary>
    ''' MD5 of a file as upper-case hexadecimal; "" when the file cannot be read.
    ''' </summary>
    Public Function Get_MD5_Arquivo(ByVal Arquivo As String) As String
        Try
            Using Leitor As New IO.FileStream(Arquivo, IO.FileMode.Open, IO.FileAccess.Read), Md5 As MD5 = MD5.Create()
                Return BitConverter.ToString(Md5.ComputeHash(Leitor)).Replace("-", "")
            End Using
        Catch ex As Exception
            Return ""
        End Try
    End Function

End Module
