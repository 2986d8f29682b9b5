' Shared helpers for forms and database lookups: one walks a form's control tree reading
' ErrorProvider messages, several run single-value or count queries through ADODB recordsets on
' the shared connection in Variaveis.CnBanco or on one the caller passes, and the rest filter
' keystrokes, normalise typed dates, build a CD_FILIAL filter for the current user and strip
' accents. The query helpers build SQL by joining the caller's column, table and filter text, open
' a client-side read-only recordset, read the first row and close it.
' Verifica_Permissao_Acesso_Filial depends on Busca_Count, and Format_Data reports through
' Provider_Erro into Variaveis.ErrorProvider. Most failures go to Trata_Erros with the method
' name, while the two field lookups instead return an empty string without a message.
Partial Public Module Funcoes
    ''' <summary>
    ''' Returns True when any TextBox reached by the walk below has non-blank error text in
    ''' Provider. The walk goes only a fixed number of levels down, so TextBoxes nested deeper, or
    ''' under container combinations not listed, are never examined. TypeName matches the exact
    ''' runtime class name, so a control of a class derived from TextBox, Panel or GroupBox is
    ''' skipped. If anything throws, the error goes to Trata_Erros and the function returns its
    ''' default False.
    ''' </summary>
    Public Function Verifica_ErrorProvider(ByVal Formulario As Form, ByVal Provider As System.Windows.Forms.ErrorProvider) As Boolean
        Try

            ' Nothing in this method restores the status text, so it stays until other code
            ' changes it.
            Variaveis.st_Status.Text = "Aguarde... Verificando Alterações."
            Application.DoEvents()

            ' These are declared as Object so that .Controls on whatever container is found is
            ' resolved by late binding, which only compiles with Option Strict Off.
            Dim omCampo As Object
            Dim omPanel As Object
            Dim omGroup As Object
            Dim omTab As Object
            Dim omGroupTab, omGroupPanel As Object

            '----------------------------------------------------------------------------------------
            'Percorre todos os objetos contidos no Formulário: TextBox, CoolButtons, CheckBox, combos
            '----------------------------------------------------------------------------------------
            Dim X_Erro As Boolean = False

            ' Level one is each direct child of the form. X_Erro is only ever set to True, so the
            ' scan goes on after the first error and the result is true if any visited TextBox has
            ' an error.
            For Each omCampo In Formulario.Controls
                '---------------------------------------------------------
                'Se o Objeto em questão for caixa TextBox Normal
                '---------------------------------------------------------
                If TypeName(omCampo) = "TextBox" AndAlso Trim(Provider.GetError(omCampo)) <> "" Then
                    ' Trim makes an error text made only of spaces count as no error.
                    X_Erro = True
                End If
                '---------------------------------------------------------
                'Se o Objeto em questão for Panel
                '---------------------------------------------------------
                If TypeName(omCampo) = "Panel" Then
                    ' Inside a Panel the walk reads its own TextBoxes, plus the children of any
                    ' GroupBox or Panel directly inside it, and goes no deeper.
                    For Each omPanel In omCampo.Controls
                        '--------------------------------------------------
                        'Se o Objeto  dentro do Panel for caixa de Texto
                        '--------------------------------------------------
                        If TypeName(omPanel) = "TextBox" AndAlso Trim(Provider.GetError(omPanel)) <> "" Then
                            X_Erro = True
                        End If

                        '--------------------------------------------------------------------------------------
                        'Caso tenha objeto GroupBox ou Panel dentro de Panel->Percorre todos os objetos contidos nele
                        '--------------------------------------------------------------------------------------
                        If TypeName(omPanel) = "GroupBox" OrElse TypeName(omPanel) = "Panel" Then
                            For Each omGroup In omPanel.Controls
                                '--------------------------------------------------
                                'Se o Objeto  dentro do group for caixa de Texto
                                '--------------------------------------------------
                                If TypeName(omGroup) = "TextBox" AndAlso Trim(Provider.GetError(omGroup)) <> "" Then
                                    X_Erro = True
                                End If
                            Next
                        End If

                    Next
                End If
                '---------------------------------------------------------
                'Se o Objeto em questão for GroupBox
                '---------------------------------------------------------
                If TypeName(omCampo) = "GroupBox" Then
                    ' Inside a GroupBox only a nested GroupBox is opened one level further; a
                    ' Panel placed in a GroupBox is not entered, unlike the Panel branch above.
                    For Each omGroupPanel In omCampo.Controls
                        '--------------------------------------------------
                        'Se o Objeto  dentro do GroupBox for caixa de Texto
                        '--------------------------------------------------
                        If TypeName(omGroupPanel) = "TextBox" AndAlso Trim(Provider.GetError(omGroupPanel)) <> "" Then
                            X_Erro = True
                        End If
                        '--------------------------------------------------------------------------------------
                        'Caso tenha objeto GroupBox dentro de GroupBox->Percorre todos os objetos contidos nele
                        '--------------------------------------------------------------------------------------
                        If TypeName(omGroupPanel) = "GroupBox" Then
                            For Each omGroup In omGroupPanel.Controls
                                '--------------------------------------------------
                                'Se o Objeto  dentro do GroupBox interno for caixa de Texto
                                '--------------------------------------------------
                                If TypeName(omGroup) = "TextBox" AndAlso Trim(Provider.GetError(omGroup)) <> "" Then
                                    X_Erro = True
                                End If
                            Next
                        End If
                    Next
                End If

                '---------------------------------------------------------
                'Se o Objeto em questão for TabControl
                '---------------------------------------------------------
                If TypeName(omCampo) = "TabControl" Then
                    ' A TabControl's children are normally its TabPages, so the TabPage branch
                    ' does most of the work: TextBoxes on the page, and inside any Panel or
                    ' GroupBox on the page, one level down.
                    For Each omTab In omCampo.Controls
                        '--------------------------------------------------
                        'Se o Objeto for caixa de Texto dentro do TabControl
                        '--------------------------------------------------
                        If TypeName(omTab) = "TextBox" AndAlso Trim(Provider.GetError(omTab)) <> "" Then
                            X_Erro = True
                        End If
                        '-------------------------------------------------------
                        'Se o Objeto em questão for TabPage -> Aba do TabControl
                        '-------------------------------------------------------
                        If TypeName(omTab) = "TabPage" Then
                            For Each omPanel In omTab.Controls
                                '--------------------------------------------------
                                'Se o Objeto for caixa de Texto dentro da TabPage do TabControl
                                '--------------------------------------------------
                                If TypeName(omPanel) = "TextBox" AndAlso Trim(Provider.GetError(omPanel)) <> "" Then
                                    X_Erro = True
                                End If
                                '-------------------------------------------------------------------------------------------------
                                'Se o Objeto em questão for Panel->Percorre todos os objetos contidos no Panel dentro do TabPage
                                '-------------------------------------------------------------------------------------------------
                                If TypeName(omPanel) = "Panel" OrElse TypeName(omPanel) = "GroupBox" Then
                                    For Each omGroup In omPanel.Controls
                                        '--------------------------------------------------
                                        'Se o Objeto dentro do Panel for caixa de Texto
                                        '--------------------------------------------------
                                        If TypeName(omGroup) = "TextBox" AndAlso Trim(Provider.GetError(omGroup)) <> "" Then
                                            X_Erro = True
                                        End If

                                    Next
                                End If
                            Next
                        End If

                        '------------------------------------------------------------------------------------------------
                        'Se o Objeto em questão for GroupBox->Percorre todos os objetos contidos no GroupBox dentro do TabControl
                        '------------------------------------------------------------------------------------------------
                        If TypeName(omTab) = "GroupBox" Then
                            ' This GroupBox branch and the Panel branch below only match a control
                            ' that is a direct child of the TabControl itself, not of a TabPage.
                            For Each omGroupTab In omTab.Controls
                                '--------------------------------------------------
                                'Se o Objeto dentro do GroupBox for caixa de Texto
                                '--------------------------------------------------
                                If TypeName(omGroupTab) = "TextBox" AndAlso Trim(Provider.GetError(omGroupTab)) <> "" Then
                                    X_Erro = True
                                End If
                            Next
                        End If

                        '-----------------------------------------------------------------------------------
                        'Caso tenha objeto Panel dentro do TabControl->Percorre todos os objetos contidos no Panel
                        '-----------------------------------------------------------------------------------
                        If TypeName(omTab) = "Panel" Then
                            For Each omGroupTab In omTab.Controls
                                '--------------------------------------------------
                                'Se o Objeto for caixa de Texto dentro do Panel
                                '--------------------------------------------------
                                If TypeName(omGroupTab) = "TextBox" AndAlso Trim(Provider.GetError(omGroupTab)) <> "" Then
                                    X_Erro = True
                                End If
                            Next
                        End If

                    Next
                End If

            Next
            ' Assigning to the function name sets the return value; this line is reached only when
            ' no exception occurred.
            Verifica_ErrorProvider = X_Erro

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try

    End Function
    ''' <summary>
    ''' Returns as text the Chave value of the first row of SELECT Chave FROM Tabela, with WHERE
    ''' Filtro when Filtro is not empty. The result is an empty string when Tabela is empty, no row
    ''' matches, the value is DBNull, or any step throws. All three texts go into the SQL verbatim,
    ''' so Filtro must be a complete SQL condition and Chave a single column whose returned name can
    ''' also be used to read the field. With several matching rows, which comes first is up to the
    ''' database, as no ORDER BY is added.
    ''' </summary>
    Public Function Busca_Campo_Tabela(ByVal Formulario As String, ByVal Chave As String, ByVal Tabela As String, ByVal Filtro As String, Optional ByVal Ds_Status_Bar As String = "") As String
        Try
            If Len(Tabela) = 0 Then
                Busca_Campo_Tabela = ""
                Exit Function
            End If

            Dim tbTemp As New ADODB.Recordset
            Dim DsSql As String
            Dim Dt_Temp As String = ""

            With tbTemp
                .ActiveConnection = Variaveis.CnBanco
                ' A client-side cursor makes RecordCount a real row count, which the check below
                ' relies on; a server-side cursor can report -1, which would fail the
                ' greater-than-zero test.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            If Filtro <> "" Then
                ' Example: Chave = "NM", Tabela = "T" and Filtro = "ID = 5" give SELECT NM FROM T
                ' WHERE ID = 5.
                DsSql = "SELECT " & Chave & " FROM " & Tabela & " WHERE " & Filtro
            Else
                DsSql = "SELECT " & Chave & " FROM " & Tabela
            End If

            tbTemp.Open(DsSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            DsSql = String.Empty

            If tbTemp.RecordCount > 0 Then
                If Not IsDBNull(tbTemp.Fields(Chave).Value) Then
                    ' Assigning the field value to a String converts a number or date to text
                    ' under the current culture.
                    Dt_Temp = tbTemp.Fields(Chave).Value
                Else
                    Dt_Temp = ""
                End If
            Else
                Dt_Temp = ""
            End If
            '--------------------------------------------------
            tbTemp.Close()
            tbTemp = Nothing

            Busca_Campo_Tabela = Dt_Temp

        Catch ex As Exception
            Busca_Campo_Tabela = ""
        End Try
    End Function
    ''' <summary>
    ''' Same lookup and same empty-string results as Busca_Campo_Tabela, but run on the connection
    ''' the caller passes, which is neither opened nor closed here. When Ds_Status_Bar is not empty
    ''' it is shown in the status bar first and left there afterwards.
    ''' </summary>
    Public Function Busca_Campo_Tabela_Externo(ByVal Formulario As String, ByVal Chave As String, ByVal Tabela As String, ByVal Filtro As String, ByVal cnBanco_Externo As ADODB.Connection, Optional ByVal Ds_Status_Bar As String = "") As String
        Try
            If Len(Tabela) = 0 Then
                Busca_Campo_Tabela_Externo = ""
                Exit Function
            End If

            Dim tbTemp As New ADODB.Recordset
            Dim DsSql As String
            Dim Dt_Temp As String = ""

            If Ds_Status_Bar <> "" Then
                Variaveis.st_Status.Text = Ds_Status_Bar
                ' DoEvents lets the status bar repaint before the query blocks the window.
                Application.DoEvents()
            End If

            With tbTemp
                .ActiveConnection = cnBanco_Externo
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With
            If Filtro <> "" Then
                DsSql = "SELECT " & Chave & " FROM " & Tabela & " WHERE " & Filtro
            Else
                DsSql = "SELECT " & Chave & " FROM " & Tabela
            End If

            tbTemp.Open(DsSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            DsSql = String.Empty

            If tbTemp.RecordCount > 0 Then
                If Not IsDBNull(tbTemp.Fields(Chave).Value) Then
                    Dt_Temp = tbTemp.Fields(Chave).Value
                Else
                    Dt_Temp = ""
                End If
            Else
                Dt_Temp = ""
            End If
            '--------------------------------------------------
            tbTemp.Close()
            tbTemp = Nothing

            Busca_Campo_Tabela_Externo = Dt_Temp

        Catch ex As Exception
            Busca_Campo_Tabela_Externo = ""
        End Try
    End Function
    ''' <summary>
    ''' Filters one character: returns an empty string for an apostrophe, and for a comma when
    ''' X_Remove_Virgula is True; any other character comes back upper-cased under the current
    ''' culture, so "a" gives "A" and a digit is unchanged.
    ''' </summary>
    Public Function Letras(ByVal Texto As Char, Optional X_Remove_Virgula As Boolean = False) As String
        Try
            If Texto.ToString.IndexOf("'") >= 0 Then
                Letras = ""
            ElseIf X_Remove_Virgula AndAlso Texto.ToString.IndexOf(",") >= 0 Then
                Letras = ""
            Else
                ' Char.ToUpper returns a Char, which is converted implicitly to the one-character
                ' String result.
                Letras = Char.ToUpper(Texto)
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Letras = ""
        End Try
    End Function
    ''' <summary>
    ''' Maps a code to itself when it is 8, 27 or from 48 to 57, and to 0 otherwise, so the caller
    ''' can treat 0 as rejected; for example 53 returns 53 and 65 returns 0.
    ''' </summary>
    Public Function Numeros(ByVal Codigo As Integer) As Integer
        Try
            If Codigo = 8 Then '8 = BackSpace
                Numeros = Codigo
            ElseIf Codigo = 27 Then
                Numeros = Codigo
            ElseIf Codigo < 48 Or Codigo > 57 Then
                Numeros = 0
            Else
                Numeros = Codigo
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
    ''' <summary>
    ''' Same filter as Numeros plus code 44, which passes only while Ds_Numero contains no comma, so
    ''' a caller that appends each accepted key can get at most one; with a comma already in
    ''' Ds_Numero, 44 returns 0.
    ''' </summary>
    Public Function NumerosD(ByVal Codigo As Integer, ByVal Ds_Numero As String) As Integer
        Try
            If Codigo = 8 Then '8 = BackSpace
                NumerosD = Codigo
            ElseIf Codigo = 27 Then
                NumerosD = Codigo
            ElseIf Codigo = 44 Then
                ' ToUpper does not change the comma test; only the presence of a comma anywhere in
                ' Ds_Numero matters.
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
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
    ''' <summary>
    ''' Same filter as Numeros but also lets code 59 through; unlike code 44 in NumerosD, it passes
    ''' however many times it has been typed before.
    ''' </summary>
    Public Function NumerosP(ByVal Codigo As Integer) As Integer
        Try
            If Codigo = 8 Then '8 = BackSpace
                NumerosP = Codigo
            ElseIf Codigo = 27 Then
                NumerosP = Codigo
            ElseIf Codigo = 59 Then
                NumerosP = Codigo
            ElseIf Codigo < 48 Or Codigo > 57 Then
                NumerosP = 0
            Else
                NumerosP = Codigo
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
    ''' <summary>
    ''' Turns typed date text into dd/MM/yyyy in CP_Data and returns True, or puts a message on
    ''' CP_Data through Provider_Erro and returns False. The text is first reshaped by its length:
    ''' four characters are read as day and month with a year added, six as day, month and two-digit
    ''' year, eight either already has slashes at positions 3 and 6 or is split as day, month and
    ''' four-digit year, and longer text must already have those slashes. Seven characters match no
    ''' branch and reach IsDate unchanged.
    ''' </summary>
    Public Function Format_Data(ByVal CP_Data As Control, ByVal Data As String) As Boolean
        Try
            Dim nrCampo As Integer = Len(Data)

            If nrCampo < 4 Then
                Call Provider_Erro(Variaveis.ErrorProvider, CP_Data, "Digite pelo menos o dia e mês desejado.")
                Format_Data = False
                Exit Function
            ElseIf nrCampo = 4 Then
                ' For ddMM input this yields dd/MM/ followed by the year of the value
                ' Busca_DataHora_Servidor(1) returns.
                Data = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & Year(Busca_DataHora_Servidor(1))
            ElseIf nrCampo = 5 Then
                Call Provider_Erro(Variaveis.ErrorProvider, CP_Data, "Digite pelo menos o dia e mês desejado.")
                Format_Data = False
                Exit Function
            ElseIf nrCampo = 6 Then
                ' Six characters become dd/MM/yy, and CDate then decides the century of the
                ' two-digit year.
                Data = Mid(Data, 1, 2) & "/" & Mid(Data, 3, 2) & "/" & Mid(Data, 5, 2)
            ElseIf nrCampo = 8 Then
                ' Eight characters with slashes at positions 3 and 6 are already dd/MM/yy, so the
                ' empty Then branch leaves them as they are.
                If Mid(Data, 3, 1) = "/" And Mid(Data, 6, 1) = "/" Then
                Else
                    Data = Left(Data, 2) & "/" & Mid(Data, 3, 2) & "/" & Right(Data, 4)
                End If
            ElseIf nrCampo > 8 Then
                If Mid(Data, 3, 1) = "/" And Mid(Data, 6, 1) = "/" Then
                Else
                    Call Provider_Erro(Variaveis.ErrorProvider, CP_Data, "Digite pelo menos o dia e mês desejado.")
                    Format_Data = False
                    Exit Function
                End If
            End If

            ' IsDate and CDate parse with the current culture, so the day-before-month order built
            ' above is read that way only where the culture expects it; the accepted date is
            ' always written back as dd/MM/yyyy.
            If IsDate(Data) Then
                CP_Data.Text = Format(CDate(Data), "dd/MM/yyyy")
                ' On success Provider_Erro gets an empty message in place of an error text.
                Call Provider_Erro(Variaveis.ErrorProvider, CP_Data, "")
                Format_Data = True
            Else
                Call Provider_Erro(Variaveis.ErrorProvider, CP_Data, "A Data Informada é Inválida.")
                Format_Data = False
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Format_Data = False
        End Try
    End Function
    ''' <summary>
    ''' Builds a filter over CD_FILIAL from the current user's rows in TBL_USUARIOS_ACESSOS_FILIAIS:
    ''' rows with CD_FILIAL values 1 and 4 give (CD_FILIAL = 1 OR CD_FILIAL = 4). A user with no
    ''' rows gets an empty string, and so does any error. If the count finds rows but the query
    ''' below returns none, the user is warned and the result is CD_FILIAL = -999.
    ''' </summary>
    Public Function Verifica_Permissao_Acesso_Filial() As String
        Dim tbTemp As New ADODB.Recordset
        Try

            ' Busca_Count returns 0 after its own errors too, so a failed count also ends here
            ' with an empty result; Exit Function inside Try still runs Finally.
            If Busca_Count("TBL_USUARIOS_ACESSOS_FILIAIS", "CD_USUARIO = " & Variaveis.Codigo_Usuario) <= 0 Then
                Variaveis.st_Status.Text = "Pronto."
                Verifica_Permissao_Acesso_Filial = ""
                Exit Function
            End If

            Variaveis.st_Status.Text = "Aguarde... Verificando Acesso a Filiais."
            Application.DoEvents()

            Dim DsSql As String = ""

            With tbTemp
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            ' SELECT * brings every column, but only CD_FILIAL is read below.
            DsSql = "SELECT * FROM DBO.TBL_USUARIOS_ACESSOS_FILIAIS WHERE CD_USUARIO = " & Variaveis.Codigo_Usuario

            tbTemp.Open(DsSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            DsSql = String.Empty

            If tbTemp.RecordCount <= 0 Then
                MsgBox("Usuário não possui Acesso a Nenhuma Filial.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                Variaveis.st_Status.Text = "Pronto."
                Verifica_Permissao_Acesso_Filial = "CD_FILIAL = -999"
                Exit Function
            Else
                Dim DsFilial As String = ""
                ' DsFilial was just set to empty, so this line always runs: it opens the
                ' parenthesis with the first row and moves past it, and the loop then adds one OR
                ' term for each remaining row.
                If DsFilial = "" Then DsFilial = "(CD_FILIAL = " & tbTemp.Fields("CD_FILIAL").Value : tbTemp.MoveNext()

                Do While tbTemp.EOF = False
                    DsFilial &= " OR CD_FILIAL = " & tbTemp.Fields("CD_FILIAL").Value
                    tbTemp.MoveNext()
                Loop
                ' The closing parenthesis lets a caller join the whole list to other conditions
                ' with AND without the ORs leaking out.
                DsFilial &= ")"


                Variaveis.st_Status.Text = "Pronto."
                Verifica_Permissao_Acesso_Filial = DsFilial
            End If
            '--------------------------------------------------

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
            Verifica_Permissao_Acesso_Filial = ""
        Finally
            ' Finally runs on every exit path, including the Exit Function branches, and closes
            ' the recordset only when it is open (State 1).
            If tbTemp.State = 1 Then tbTemp.Close()
        End Try
    End Function
    ''' <summary>
    ''' Returns the value of SELECT COUNT(*) over Tabela, adding WHERE Filtro when Filtro is not
    ''' blank after trimming. An empty Tabela, or any error, which is also sent to Trata_Erros,
    ''' leaves the result at the Long default of 0, the same value as an empty match.
    ''' </summary>
    Public Function Busca_Count(ByVal Tabela As String, ByVal Filtro As String) As Long
        Try
            If Len(Tabela) = 0 Then Exit Function

            Dim tbTemp As New ADODB.Recordset
            Dim DsSql As String
            Dim Total As Long = 0

            With tbTemp
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            End With

            If Trim(Filtro) <> "" Then
                DsSql = "SELECT COUNT(*) AS TOTAL FROM " & Tabela & " WHERE " & Filtro
            Else
                DsSql = "SELECT COUNT(*) AS TOTAL FROM " & Tabela
            End If

            tbTemp.Open(DsSql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

            DsSql = String.Empty
            ' COUNT(*) without GROUP BY always returns exactly one row, so the field is read
            ' without checking RecordCount.
            Total = tbTemp.Fields("TOTAL").Value
            '--------------------------------------------------
            tbTemp.Close()

            Busca_Count = Total

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function
    ''' <summary>
    ''' Returns the text with its accented letters in plain form: "Ação" becomes "Acao".
    ''' </summary>
    Public Function TirarAcento(ByVal Texto As String) As String
        ' Nothing and the empty string are returned as they were passed.
        If String.IsNullOrEmpty(Texto) Then Return Texto
        Dim Resultado As New System.Text.StringBuilder
        ' FormD splits each accented letter into its base letter followed by combining marks, such
        ' as ç into c plus a combining cedilla; those marks are NonSpacingMark and are left out.
        For Each Caractere As Char In Texto.Normalize(System.Text.NormalizationForm.FormD)
            If Globalization.CharUnicodeInfo.GetUnicodeCategory(Caractere) <> Globalization.UnicodeCategory.NonSpacingMark Then
                Resultado.Append(Caractere)
            End If
        Next
        ' FormC recombines whatever is left into composed form, so the characters that were kept
        ' come back in their usual single-character form.
        Return Resultado.ToString().Normalize(System.Text.NormalizationForm.FormC)
    End Function
End Module
