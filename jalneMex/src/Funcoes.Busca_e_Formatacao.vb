' Query helpers and text formatters shared across the module. The database helpers build SQL text
' from the caller's table, field and filter pieces. They open a client-side ADODB recordset on a
' shared connection (CnBanco, CnBanco_PedidosWeb or CnBanco_Log), then read one aggregate value or
' copy the rows into a DataSet, and close the recordset. Most of them send exceptions to
' Trata_Erros and then return their type's default. Get_Materiais and Get_PDV both load through
' Set_Data_Pesquisa and write failures as nodes in the import form's TreeView, while the string
' helpers check or format document numbers and remove accents or symbols.
Imports System
Imports System.Linq
Imports System.Data
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Security.Cryptography
Imports System.Data.SqlClient
Imports System.Text
Imports ADODB
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports System.Text.RegularExpressions
Imports System.ComponentModel
Imports System.Reflection
Imports nMivorio.Configuracoes


Partial Public Module Funcoes

    ''' <summary>
    ''' Função que pesquisa as transações web.
    ''' </summary>
    Public Function Busca_Count_PedidoWeb(ByVal Tabela As String, ByVal Filtro As String) As Long
        Try

            ' An empty table name leaves the function with its default, 0, without touching the
            ' database.
            If Len(Tabela) = 0 Then Exit Function

            Dim Tbl As New ADODB.RecordsetClass
            Dim Ln_Sql As String
            Dim Ln_Id As Long = 0

            With Tbl
                .ActiveConnection = CnBanco_PedidosWeb
                .CursorLocation = CursorLocationEnum.adUseClient

                ' A blank or whitespace-only filter drops the WHERE clause, so the count covers
                ' the whole table.
                If Trim(Filtro) <> "" Then
                    Ln_Sql = "SELECT COUNT(*) AS TOTAL FROM " & Tabela & " WHERE " & Filtro
                Else
                    Ln_Sql = "SELECT COUNT(*) AS TOTAL FROM " & Tabela
                End If

                .Open(Ln_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Ln_Sql = String.Empty

                ' COUNT(*) always returns exactly one row, so the field is read without checking
                ' RecordCount.
                Ln_Id = .Fields("TOTAL").Value
                .Close()
            End With

            Return Ln_Id

        Catch Ex As Exception
            ' After the error is reported the function falls off its end and returns 0.
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    Public Function CPF_Valido(ByVal CPF As String) As Boolean
        Dim vloNum1 As String
        Dim vloNum2 As String
        Dim vloSoma As Long
        Dim vloPeso As Long
        Dim vlcPosi As Long
        Dim vlnValor As Long
        Dim vlnDigit As Long
        Dim vlcDigito As String

        CPF = Trim(CPF)
        ' Only an 11-character value after trimming is checked; every other length is False.
        If Len(CPF) = 11 Then
            vloNum1 = Left(CPF, 9)
            vloNum2 = Right(CPF, 2)
            ' Two passes compute the two check digits; the second pass runs over the nine base
            ' digits plus the first computed digit.
            For vlcPosi = 1 To 2
                vloSoma = 0
                vloPeso = 2
                ' Weights start at 2 on the rightmost digit and grow by 1 leftward. Example:
                ' 111444777 sums to 162, 162 Mod 11 is 8, and 11 - 8 gives 3; the second pass over
                ' 1114447773 sums to 204, giving 5, so "11144477735" is valid.
                For vlnValor = Len(vloNum1) To 1 Step -1
                    ' Val turns a non-digit character into 0, so it adds nothing to the sum.
                    vloSoma = vloSoma + Val(Mid(vloNum1, vlnValor, 1)) * vloPeso
                    vloPeso = vloPeso + 1
                Next
                vlnDigit = 11 - (vloSoma Mod 11)
                ' Results of 10 or 11 become 0. Str puts a leading space before positive numbers,
                ' which Trim removes before the first character is taken.
                vlcDigito = Left(Trim(Str(IIf(vlnDigit >= 10, 0, vlnDigit))), 1)
                vloNum1 = vloNum1 & vlcDigito
            Next
            ' The two computed digits are compared as text with the last two characters of the
            ' input.
            If Right(vloNum1, 2) = vloNum2 Then
                CPF_Valido = True
            Else
                CPF_Valido = False
            End If
        Else
            CPF_Valido = False
        End If
    End Function
    Public Function Formata_CNPJ_CPF(ByVal Formulario As Form, ByVal Nr_CPFCNPJ As String) As String
        Dim obj As MaskedTextProvider

        ' The input is the fallback result, so an exception returns it unchanged.
        Formata_CNPJ_CPF = Nr_CPFCNPJ
        Try
            ' Fourteen or more characters use the 14-position mask with alphanumeric slots;
            ' anything shorter uses the 11-digit mask.
            If Len(Nr_CPFCNPJ) >= 14 Then
                obj = New MaskedTextProvider("AA\.AAA\.AAA\/AAAA\-AA")
            Else
                obj = New MaskedTextProvider("999\.999\.999\-99")
            End If
            ' Set fills the editable positions in order, and ToString adds the mask's literals.
            ' Example: "12345678901" gives "123.456.789-01".
            obj.Set(Formata_CNPJ_CPF)
            Formata_CNPJ_CPF = obj.ToString

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Formulario.Name)
        End Try
    End Function

    Public Function Sum_Campo_Tabela(ByVal Campo As String, ByVal Tabela As String, ByVal Filtro As String) As String
        Dim Tbl As New ADODB.Recordset
        Dim Ln_Sql As String

        Try
            ' The function returns String, so the numeric 0 here comes back as "0".
            If Len(Tabela) = 0 Then
                Return 0
            End If

            With Tbl
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                ' The WHERE clause is always added, so Filtro must be a non-empty condition.
                Ln_Sql = "SELECT SUM(" & Campo & ") AS SOMA FROM " & Tabela & " WHERE " & Filtro
                .Open(Ln_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                Ln_Sql = String.Empty


                ' SUM over no matching rows still returns one row with a null value, which is
                ' turned into 0 here.
                If .RecordCount > 0 Then
                    If Not IsDBNull(.Fields("SOMA").Value) Then
                        Return .Fields("SOMA").Value
                    Else
                        Return 0
                    End If
                Else
                    Return 0
                End If
            End With

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
            Return 0
        Finally
            ' The Finally block closes the recordset even after the Return statements inside the
            ' With block.
            If Tbl.State = ObjectStateEnum.adStateOpen Then Tbl.Close()
        End Try
    End Function
    ''' <summary>
    ''' Esta função busca o recordcount da tabela na consulta.
    ''' </summary>
    Public Function Busca_RecordCount(ByVal Tabela As String, ByVal Filtro As String) As Boolean
        Try
            ' An empty table name returns False, the Boolean default.
            If Len(Tabela) = 0 Then Exit Function

            Dim Tbl As New ADODB.Recordset
            Dim Ln_Sql As String

            With Tbl
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                Ln_Sql = "SELECT COUNT(*) AS TOTAL FROM " & Tabela & " WHERE " & Filtro
                .Open(Ln_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                Ln_Sql = String.Empty

                Dim Ln_Total As Long = .Fields("TOTAL").Value
                .Close()

                ' The function returns True only when at least one row matches; on zero rows it
                ' warns the user first.
                If Ln_Total = 0 Then
                    MsgBox("Não Existem Dados a Serem Listados." & Chr(13) & "Verifique seus critérios de pesquisa.", MsgBoxStyle.Critical, My.Application.Info.Title)
                    Return False
                Else
                    Return True
                End If
            End With
        Catch Ex As Exception
            ' After an error the function falls through and returns False.
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    Public Function Busca_Identity(ByVal Tabela As String) As Long
        Dim Tbl As New ADODB.RecordsetClass
        Dim Ln_Sql As String
        Dim Ln_Id As Long

        Try
            If Len(Tabela) = 0 Then Exit Function

            ' The status text is set and DoEvents lets the form repaint before the query blocks.
            st_Status.Text = "Aguarde... Buscando Código da Tabela."
            Application.DoEvents()

            With Tbl
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' @@IDENTITY is the last identity value generated in the connection's session for
                ' any table, so this must run right after the insert on the same CnBanco.
                Ln_Sql = "SELECT @@IDENTITY AS CD_IDENTY "

                .Open(Ln_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Ln_Sql = String.Empty

                ' Any error here, including a null value, is swallowed by the empty Catch and the
                ' function returns 0.
                Ln_Id = .Fields("CD_IDENTY").Value
                .Close()

            End With

            Return Ln_Id

        Catch Ex As Exception
        End Try

    End Function
    Public Function Busca_MaxItem(ByVal Campo As String, ByVal Tabela As String, Optional ByVal Filtro As String = "") As Long
        Dim Tbl As New ADODB.Recordset
        Dim Ln_Sql As String
        Dim Ln_Item As Long

        Try
            If Len(Tabela) = 0 Then Exit Function

            With Tbl
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Without a filter the maximum is taken over the whole table. Example: a maximum
                ' of 7 gives 8.
                If Trim(Filtro) <> "" Then
                    Ln_Sql = "SELECT ISNULL(MAX(" & Campo & "),0) AS MAX FROM " & Tabela & " WHERE " & Filtro
                Else
                    Ln_Sql = "SELECT ISNULL(MAX(" & Campo & "),0) AS MAX FROM " & Tabela
                End If
                .Open(Ln_Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)

                Ln_Sql = String.Empty

                'Traz o próximo item, se não trouxer traz 1
                Ln_Item = .Fields("MAX").Value + 1
                .Close()
            End With
            Tbl = Nothing
            Return Ln_Item
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    Public Function Tira_CaracteresEspeciais(ByVal des As String) As String

        Tira_CaracteresEspeciais = des
        Dim ch As Char
        Dim strB As New System.Text.StringBuilder
        For Each ch In Tira_CaracteresEspeciais
            ' Char.IsLetterOrDigit accepts Unicode letters, so accented letters are kept. Example:
            ' "Ação-12!" gives "Ação12".
            If Char.IsLetterOrDigit(ch) OrElse ch = " "c Then
                strB.Append(ch)
            End If
        Next
        Tira_CaracteresEspeciais = strB.ToString


    End Function

    Public Function RemoveAcentosECaracteresEspeciais(ByVal Palavra As String) As String
        Try
            Dim Temp As String = ""
            ' From and To1 are paired by position: each accented letter maps to its plain letter,
            ' and the trailing spaces of To1 turn the listed symbols into spaces.
            Dim From As String = "áàãâäéèêëíìîïóòõôöúùûüçñÁÀÃÂÄÉÈÊËÍÌÎÏÓÒÕÖÔÚÙÛÜÇÑ#@!*%$/+=()¨><:;?§ªº°"
            Dim To1 As String = "aaaaaeeeeiiiiooooouuuucnAAAAAEEEEIIIIOOOOOUUUUCN                     "
            Dim i As Integer

            ' Blank or whitespace-only input returns "", not the original text.
            If Trim(Palavra) <> "" Then
                For i = 0 To Palavra.Length - 1
                    If From.IndexOf(Convert.ToChar(Palavra.Substring(i, 1))) >= 0 Then
                        Dim pos As Integer = From.IndexOf(Convert.ToChar(Palavra.Substring(i, 1)))
                        Temp += To1.Substring(pos, 1)
                    Else
                        Temp += Palavra.Substring(i, 1)
                    End If
                Next
            End If

            Return Temp
        Catch
            ' Any exception returns the input unchanged.
            Return Palavra
        End Try
    End Function

    Private Function RemeverCaracteresEspeciaisInicio(ByVal palavra As String) As String
        ' Null and empty input both return "".
        If palavra = "" OrElse String.IsNullOrEmpty(palavra) Then
            Return String.Empty
        End If

        ' Leading spaces are trimmed on every recursive call, so spaces between leading symbols
        ' are removed too.
        palavra = palavra.TrimStart()
        If palavra = "" Then
            Return String.Empty
        End If

        ' This list has "%", ")" and "." but not "(", so a leading "(" is kept.
        Dim caracteresEspeciais As String() = {"!", "@", "#", "$", "%", "¨", "&", "*", ")", "_", "+",
                                              "[", "]", "{", "   ", "", "}", "~", "^", ";", ":",
                                              "/", "?", "°", ",", ".", "<", ">", "º", "\", "|",
                                              "'", "£", "¢", "¬", "§", "=", "-"}

        ' The String overload of Contains needs an exact match of the one-character string.
        ' Example: "-- abc" loses "-", then "-", then the space, and gives "abc".
        If Contains(palavra(0).ToString(), caracteresEspeciais) Then
            Return RemeverCaracteresEspeciaisInicio(palavra.Substring(1, palavra.Length - 1))
        Else
            Return palavra
        End If
    End Function

    Private Function RemeverCaracteresEspeciaisFinal(ByVal palavra As String) As String
        If palavra = "" Then
            Return String.Empty
        End If

        ' Both ends are trimmed on every pass, so spaces mixed with trailing symbols are removed
        ' as well.
        palavra = palavra.TrimStart().TrimEnd()
        If palavra = "" Then
            Return String.Empty
        End If

        ' Unlike the start list, this one has "(" but not ")", "%" or ".", so a trailing ")" or
        ' "." is kept.
        Dim caracteresEspeciais As String() = {"!", "@", "#", "$", "¨", "&", "*", "(", "_", "+",
                                               "[", "]", "{", "    ", "", "}", "~", "^", ";", ":",
                                               "/", "?", "°", ",", "<", ">", "º", "\", "|",
                                               "'", "£", "¢", "¬", "§", "=", "-"}

        ' Example: "abc;!" drops "!", then ";", and gives "abc".
        If Contains(palavra(palavra.Length - 1).ToString(), caracteresEspeciais) Then
            Return RemeverCaracteresEspeciaisFinal(palavra.Substring(0, palavra.Length - 1))
        Else
            Return palavra
        End If
    End Function

    Public Function RemoveCaracteresEspecieiasInicioFim(ByVal Palavra As String) As String
        ' Remove caracteres especiais no inicio e fim da palavra
        Palavra = RemeverCaracteresEspeciaisInicio(Palavra)
        Palavra = RemeverCaracteresEspeciaisFinal(Palavra)

        Return Palavra
    End Function

    Public Function Remove_Caracteres_Especiais(ByVal valor As String) As String

        Dim palavra As New StringBuilder

        For Each letra As Char In valor.ToCharArray
            ' Each single character is tested, and the pattern accepts only ASCII letters and the
            ' space, so digits and accented letters are dropped. Example: "Ação 12" gives "Ao ".
            If Regex.IsMatch(letra.ToString, "^[a-zA-Z ]+$?") Then
                palavra.Append(letra)
            End If
        Next

        Return palavra.ToString
    End Function

    Public Function Get_Materiais() As DataSet
        Dim Ds_Dados As DataSet = New DataSet
        Dim Ln_Sql As String
        Dim Trv_Node As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode

        Try
            st_Status.Text = "Aguarde... Carregando Produtos."
            Application.DoEvents()

            'comando sel da conexão
            Ln_Sql = "SELECT CD_MATERIAL, CD_CODBARRA FROM DBO.TBL_MATERIAIS"
            ' Set_Data_Pesquisa reports its own query errors through Trata_Erros, so a failed
            ' query still reaches the Return below.
            Set_Data_Pesquisa(Ln_Sql, Ds_Dados, "TBL_MATERIAIS")
            Ln_Sql = String.Empty

            st_Status.Text = "Pronto."

            Return Ds_Dados

        Catch Ex As Exception
            ' On failure a blank line, the message, the method name and another blank line are
            ' added to the import form's tree, and each new node is selected in turn.
            Trv_Node = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = Trv_Node

            Trv_Node = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Falha Carregar Materiais: " & Ex.Message)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = Trv_Node

            Trv_Node = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Natureza do Evento: " & MethodBase.GetCurrentMethod().Name)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = Trv_Node

            Trv_Node = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = Trv_Node

            ' The DataSet that comes back may be empty.
            Return Ds_Dados
        End Try
    End Function

    Public Function Formata_RegistroInternacional(ByVal NumeroRegistroInternacional As String) As String
        Try
            ' Non-numeric input is returned unchanged.
            If IsNumeric(Trim(NumeroRegistroInternacional)) Then
                ' Eleven characters become "ddd.ddd.ddd-dd"; any other length uses the 14-position
                ' layout, for example "12345678000195" gives "12.345.678/0001-95". Mid returns ""
                ' past the end, so shorter text keeps only the separators that fall inside its
                ' length.
                If Len(NumeroRegistroInternacional) = 11 Then
                    NumeroRegistroInternacional = Mid(NumeroRegistroInternacional, 1, 3) & "." & Mid(NumeroRegistroInternacional, 4, 3) & "." & Mid(NumeroRegistroInternacional, 7, 3) & "-" & Mid(NumeroRegistroInternacional, 10, 2)
                Else
                    NumeroRegistroInternacional = Mid(NumeroRegistroInternacional, 1, 2) & "." & Mid(NumeroRegistroInternacional, 3, 3) & "." & Mid(NumeroRegistroInternacional, 6, 3) & "/" & Mid(NumeroRegistroInternacional, 9, 4) & "-" & Mid(NumeroRegistroInternacional, 13, 2)
                End If
                Formata_RegistroInternacional = NumeroRegistroInternacional
            Else
                Formata_RegistroInternacional = NumeroRegistroInternacional
            End If

        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Function

    Public Function verificaEntidadeEstrangeira(ByVal cdEntidade As Integer) As Boolean
        Dim SQL As New Text.StringBuilder

        SQL.Append("SELECT TBL_ENDERECO_CIDADES.X_ESTRANGEIRA FROM TBL_ENDERECO_CIDADES ")
        SQL.Append("INNER JOIN TBL_ENTIDADES ON TBL_ENDERECO_CIDADES.CD_CIDADE = TBL_ENTIDADES.CD_CIDADE ")
        SQL.Append($"WHERE TBL_ENTIDADES.CD_ENTIDADE = {cdEntidade}")

        ' Passing False as the default makes T Boolean, so no matching row or any error yields
        ' False.
        Return retornarValorConsulta(SQL.ToString(), False, False)
    End Function

    Public Function retornarValorConsulta(Of T)(ByVal Sql As String, Optional ValorPadrao As T = Nothing, Optional ExibirMensagemErro As Boolean = False) As T
        Dim Tbl As New Recordset

        retornarValorConsulta = ValorPadrao
        Try
            ' The whole statement is upper-cased, including any literal text inside it.
            Sql = Sql.ToUpper

            ' The text before the first "FROM", minus the separating space, is taken as the single
            ' select expression. Example: "SELECT X FROM T" becomes "SELECT X AS RETORNO FROM T".
            Dim iIndexFrom As Long = Sql.IndexOf("FROM")
            ' With no "FROM", IndexOf returns -1, Substring throws, and ValorPadrao is returned.
            Dim campoRetorno As String = Sql.Substring(0, iIndexFrom - 1).Trim()

            If campoRetorno.Contains(" AS RETORNO") = False Then
                Sql = $"{campoRetorno} AS RETORNO {Sql.Substring(iIndexFrom)}"
            End If

            Tbl.ActiveConnection = CnBanco
            Tbl.CursorLocation = CursorLocationEnum.adUseClient
            Tbl.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
            If Tbl.RecordCount > 0 Then
                ' Only the first row's RETORNO value is used.
                retornarValorConsulta = Tbl.Fields("RETORNO").Value
            End If
        Catch Ex As Exception
            ' Errors are reported only when the caller asks for it; otherwise the default comes
            ' back silently.
            If ExibirMensagemErro Then
                Trata_Erros($"{Ex.Message}{vbCrLf}Natureza do Evento: {MethodBase.GetCurrentMethod().Name}", "")
            End If
        Finally
            If Tbl.State = ObjectStateEnum.adStateOpen Then Tbl.Close()
            Tbl = Nothing
        End Try
    End Function

    Public Function retornarValorConsultaString(ByVal Sql As String, ByVal nomeCampo As String) As String
        Dim Tbl As New Recordset

        Try

            ' The connection is passed straight to Open, and no client cursor location is set
            ' here.
            Tbl.Open(Sql, CnBanco, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
            If Tbl.RecordCount > 0 Then
                retornarValorConsultaString = Tbl.Fields(nomeCampo).Value
                ' Exit Function skips the final assignment, but the Finally block still closes the
                ' recordset.
                Exit Function
            End If

        Catch Ex As Exception
            Trata_Erros($"{Ex.Message}{vbCrLf}Natureza do Evento: {MethodBase.GetCurrentMethod().Name}", "")
        Finally
            If Tbl.State = ObjectStateEnum.adStateOpen Then Tbl.Close()
            Tbl = Nothing
        End Try

        ' Reached when no row comes back or after an error, so both cases return "".
        retornarValorConsultaString = ""
    End Function
    Public Sub Set_Data_Pesquisa(ByVal SqlPesq As String, ByRef Ds_Dados As DataSet, ByVal Ds_Tabela As String, Optional ByVal Cod_Origem As Long = 0)
        Dim Tbl As New ADODB.Recordset

        Try
            With Tbl
                ' Cod_Origem 0 uses the main connection and 1 the log connection; any other value
                ' leaves the connection unset.
                Select Case Cod_Origem
                    Case 0
                        .ActiveConnection = CnBanco
                    Case 1
                        .ActiveConnection = CnBanco_Log
                End Select

                .CursorLocation = CursorLocationEnum.adUseClient
                .Open(SqlPesq, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SqlPesq = String.Empty

                Dim Oledb As New OleDb.OleDbDataAdapter
                ' The OleDbDataAdapter copies the ADODB recordset's rows into a DataSet table
                ' named Ds_Tabela, adding them to the DataSet the caller passed in.
                Oledb.Fill(Ds_Dados, Tbl, Ds_Tabela)

                If .State = ObjectStateEnum.adStateOpen Then
                    .Close()
                End If
                Tbl = Nothing

            End With
        Catch Ex As Exception
            Trata_Erros(Ex.Message & vbCrLf & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

    Public Function Get_PDV(ByVal Filtro As String) As DataSet
        Dim Ds_Dados As DataSet = New DataSet
        Dim Ln_Sql As String
        Dim Trv_Node As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode
        ' This connection is opened before the Try, so a failure to open reaches the caller
        ' instead of the tree.
        Dim bCon = New SqlConnection("Data Source=" & Ds_Server_Name & ";Initial Catalog=" & CnBanco.DefaultDatabase & ";User ID=" & User_DB & ";Password=" & Senha_DB & "")
        bCon.Open()

        Try
            st_Status.Text = "Aguarde... Carregando Cupom Fiscal."
            Application.DoEvents()

            'comando sel da conexão
            Ln_Sql = "SELECT CD_IMPRESSORA, CD_PDV, NR_CUPOM_FISCAL, VL_DESCONTO, VL_ACRESCIMO, CD_REDUCAO_Z, DT_CUPOM_FISCAL FROM DBO.SEL_PDV WHERE " & Filtro
            Set_Data_Pesquisa(Ln_Sql, Ds_Dados, "SEL_PDV")
            Ln_Sql = String.Empty

            st_Status.Text = "Pronto."

            Return Ds_Dados

        Catch Ex As Exception
            Trv_Node = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = Trv_Node

            Trv_Node = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Falha Carregar Cupom: " & Ex.Message)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = Trv_Node

            Trv_Node = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("Natureza do Evento: " & MethodBase.GetCurrentMethod().Name)
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = Trv_Node

            Trv_Node = frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.Nodes.Add("")
            frm_Importar_Arquivo_MFD_PDV_Cotepe.TreeView.SelectedNode = Trv_Node

            ' A failed load also hands the form's NomeArquivos to Copia_Arquivo_Invalido.
            Copia_Arquivo_Invalido(frm_Importar_Arquivo_MFD_PDV_Cotepe.NomeArquivos)

            Return Ds_Dados
        Finally
            ' The Finally block closes the separate SqlConnection on both the success and failure
            ' paths.
            bCon.Close()
        End Try
    End Function


End Module
