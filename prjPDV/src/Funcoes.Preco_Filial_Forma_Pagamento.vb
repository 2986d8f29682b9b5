' Shared helpers for the point-of-sale module. They spell numbers out in Portuguese words, run
' small lookups against the shared CnBanco connection or the RepositorioBaseEmpresarial
' repository, resolve a product's selling price from the branch price table, check for pending TEF
' response files, and read payment-method flags. Several of them scope their queries with the
' module-wide Codigo_Empresa and Codigo_Filial values, and many write progress text to
' frm_Principal's status label. Exceptions are passed to Trata_Erros with the method name, and the
' function then falls back to its type's default value unless it sets another one.
Imports System.ComponentModel.DataAnnotations
Imports System.Drawing.Printing
Imports System.Net.Mail
Imports System.Threading
Imports ACBrMonitor
Imports ACBrNFeMonitor
Imports BemaFiscal
Imports ADODB
Imports prj_PDV.Procedures
Imports prj_PDV.Mensagens
Imports prj_PDV.Variaveis
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.Shared
Imports Mivorio.SuporteOnline.Classes.Helpers
Imports Mivorio.Empresarial.DBO
Imports System.Xml.Serialization
Imports Pririro.PDV
Imports Pririro.DeviceException
Imports Pririro.Device.RetornoSuprimentoDeProntoPapel
Imports Pririro.Device.RetornoEstadoGaveta
Imports Pririro.Device.RetornoEstadoImpressora
Imports Pririro.Device.RetornoModoDeOperacao
Imports Pririro.Daruma.BIB
Imports DirectShowLib
Imports Pririro.Device

Partial Module Funcoes
    ''' <summary>
    ''' Numero por extenso (compativel apenas em PT-BR)
    ''' </summary>
    ''' <param name="number">Numero a ser convertido</param>
    ''' <returns>Numero por extenso</returns>    
    Private Function getInteger(ByVal number As Decimal) As String
        ' Left unassigned if the Try fails, so the function then returns Nothing rather than text.
        Dim Result As String
        Try

            ' Int drops the fraction by rounding down, so 12.9 becomes 12, while -2.5 becomes -3
            ' and the negative branch then spells 3.
            number = Int(number)
            Select Case number
                Case Is < 0
                    ' The minus sign is prefixed to the spelled absolute value, for example -7
                    ' gives "-Sete ".
                    Return "-" & getInteger(-number)
                Case 0
                    ' Zero yields an empty string, which lets the larger ranges call this
                    ' recursively on an exact remainder without adding a word; a standalone zero
                    ' therefore returns no text.
                    Return ""
                Case 1 To 19
                    Dim arrInt() As String = _
                    {"Um", "Dois", "Três", "Quatro", "Cinco", _
                        "Seis", "Sete", "Oito", "Nove", "Dez", "Onze", _
                        "Doze", "Treze", "Quatorze", "Quinze", "Dezesseis", _
                        "Dezessete", "Dezoito", "Dezenove"}
                    ' Each word carries a trailing space so that recursive results can be
                    ' concatenated directly, for example 3 gives "Três ".
                    Result = arrInt(number - 1) & " "
                Case 20 To 99
                    Dim arrInt() As String = _
                    {"Vinte", "Trinta", "Quarenta", "Cinquenta", _
                        "Sessenta", "Setenta", "Oitenta", "Noventa"}
                    If number Mod 10 = 0 Then
                        ' number \ 10 - 2 maps the tens digit onto the array: 40 \ 10 - 2 = 2,
                        ' which gives "Quarenta".
                        Result = arrInt(number \ 10 - 2) & " "
                    Else
                        ' Units are joined with " e ": 47 gives "Quarenta e " plus getInteger(7),
                        ' which is "Quarenta e Sete ".
                        Result = arrInt(number \ 10 - 2) & " e " & getInteger(number Mod 10)
                    End If
                Case 100
                    ' Exactly 100 is "Cem", while 101 to 199 use "Cento" from the array below.
                    Result = "Cem "
                Case 101 To 999
                    Dim arrInt() As String = _
                    {"Cento", "Duzentos", "Trezentos", "Quatrocentos", _
                        "Quinhentos", "Seiscentos", "Setecentos", "Oitocentos", _
                        "Novecentos"}
                    If number Mod 100 = 0 Then
                        Result = arrInt(number \ 100 - 1) & " "
                    Else
                        ' 250 gives arrInt(1) = "Duzentos" plus " e " plus getInteger(50), which
                        ' is "Duzentos e Cinquenta ".
                        Result = arrInt(number \ 100 - 1) & " e " & getInteger(number Mod 100)
                    End If
                Case 1000 To 1999
                    ' The remainder chooses the joiner: none when it is zero, " e " when it is 1
                    ' to 100, and a comma when it is larger. For example, 1050 gives "Mil e
                    ' Cinquenta " and 1250 gives "Mil, Duzentos e Cinquenta ".
                    Select Case number Mod 1000
                        Case 0
                            Result = "Mil"
                        Case Is <= 100
                            Result = "Mil e " & getInteger(number Mod 1000)
                        Case Else
                            Result = "Mil, " & getInteger(number Mod 1000)
                    End Select
                Case 2000 To 999999
                    Select Case number Mod 1000
                        Case 0
                            ' The thousands count is spelled recursively and keeps its trailing
                            ' space, so 2000 gives "Dois Mil" and 2500 gives "Dois Mil, Quinhentos
                            ' ".
                            Result = getInteger(number \ 1000) & "Mil"
                        Case Is <= 100
                            Result = getInteger(number \ 1000) & "Mil e " & getInteger(number Mod 1000)
                        Case Else
                            Result = getInteger(number \ 1000) & "Mil, " & getInteger(number Mod 1000)
                    End Select
                Case 1000000 To 1999999
                    Select Case number Mod 1000000
                        Case 0
                            Result = "Um Milhão"
                        Case Is <= 100
                            ' This range reaches here only with a nonzero remainder, so number \
                            ' 1000000 is 1 and the text starts "Um Milhão".
                            Result = getInteger(number \ 1000000) & "Milhão e " & getInteger(number Mod 1000000)
                        Case Else
                            Result = getInteger(number \ 1000000) & "Milhão, " & getInteger(number Mod 1000000)
                    End Select
                Case 2000000 To 999999999
                    Select Case number Mod 1000000
                        Case 0
                            ' From two million upward the plural "Milhões" is used, for example
                            ' 3000000 gives "Três Milhões".
                            Result = getInteger(number \ 1000000) & "Milhões"
                        Case Is <= 100
                            Result = getInteger(number \ 1000000) & "Milhões e " & getInteger(number Mod 1000000)
                        Case Else
                            Result = getInteger(number \ 1000000) & "Milhões, " & getInteger(number Mod 1000000)
                    End Select
                Case 1000000000 To 1999999999
                    Select Case number Mod 1000000000
                        Case 0
                            Result = "Um Bilhão"
                        Case Is <= 100
                            Result = getInteger(number \ 1000000000) & "Bilhão e " & getInteger(number Mod 1000000000)
                        Case Else
                            Result = getInteger(number \ 1000000000) & "Bilhão, " & getInteger(number Mod 1000000000)
                    End Select
                Case Else
                    ' Case Else holds everything from 2,000,000,000 upward, with the billions
                    ' count spelled recursively and the plural "Bilhões".
                    Select Case number Mod 1000000000
                        Case 0
                            Result = getInteger(number \ 1000000000) & "Bilhões"
                        Case Is <= 100
                            Result = getInteger(number \ 1000000000) & "Bilhões e " & getInteger(number Mod 1000000000)
                        Case Else
                            Result = getInteger(number \ 1000000000) & "Bilhões, " & getInteger(number Mod 1000000000)
                    End Select
            End Select

        Catch ex As Exception

        End Try

        Return Result

    End Function

    ''' <summary>
    ''' Reads the company's automatic-accounting-account flag for Codigo_Empresa and returns False
    ''' when no company row exists.
    ''' </summary>
    Function Verifica_Empresa_Gera_Conta_Ctb_Automatica() As Boolean
        Dim Rst As New Recordset
        Try
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando dados da Empresa Logada."
            Dim Def_Campo As Boolean = False
            Dim Sql As String
            With Rst
                .ActiveConnection = CnBanco
                ' A client-side cursor lets RecordCount report the real row count, which the check
                ' below relies on.
                .CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT X_GERA_CONTA_CTB_AUTOMATICA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = " & Codigo_Empresa & ""

                ' The current method name is passed to Abrir_RecordSet together with the SQL text.
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst, Sql)
                Sql = String.Empty
                If .RecordCount > 0 Then
                    ' CBool converts the stored column value; a value that cannot be converted
                    ' raises an exception, and the Catch branch then handles it.
                    Def_Campo = CBool(.Fields("X_GERA_CONTA_CTB_AUTOMATICA").Value)
                Else
                    Def_Campo = False
                End If
                .Close()
            End With
            Rst = Nothing
            ' The status label is reset to "Pronto." only on the success path; after an error it
            ' keeps the waiting message.
            frm_Principal.st_Status.Text = "Pronto."
            Return Def_Campo
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            ' The recordset is closed on error only if its state still has the open bit set, which
            ' avoids closing one that never opened.
            If Rst IsNot Nothing AndAlso (Rst.State And ObjectStateEnum.adStateOpen) <> 0 Then Rst.Close()
        End Try
    End Function

    ''' <summary>
    ''' Returns the CPF/CNPJ text stored for the given entity code, or an empty string when the
    ''' entity has no row.
    ''' </summary>
    Function Get_CPFCNPJ(ByVal Cd_Entidade As Long) As String
        Try
            Dim Ds_Valor As String = String.Empty
            Dim Rst As New Recordset
            Dim Sql As String

            With Rst
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Cd_Entidade is a Long, so only a number is concatenated into the WHERE clause.
                Sql = "SELECT NR_CPFCNPJ FROM DBO.TBL_ENTIDADES WHERE CD_ENTIDADE = " & Cd_Entidade

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst, Sql)
                Sql = String.Empty

                If .RecordCount > 0 Then
                    Ds_Valor = .Fields("NR_CPFCNPJ").Value
                Else
                    Ds_Valor = ""
                End If

                .Close()
                Rst = Nothing
            End With

            Return Ds_Valor
        Catch ex As Exception
            ' Unlike the company lookup, this handler does not close the recordset, and the
            ' function returns Nothing.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Generic existence test: it checks whether any row of Tabela has Campo equal to Cd_Material,
    ''' optionally limited to one company.
    ''' </summary>
    Function Verifica_Localizar(ByVal Cd_Material As String, ByVal Tabela As String, ByVal Campo As String, ByVal Cd_Empresa As Integer) As Boolean
        Try
            Verifica_Localizar = False

            ' A non-numeric key stops the lookup before any SQL is built, because the value is
            ' concatenated unquoted as a number.
            If Not IsNumeric(Cd_Material) Then
                Verifica_Localizar = False
                Exit Function
            End If

            Dim Rst_Mat As New Recordset
            Dim Sql_Mat As String = String.Empty

            frm_Principal.st_Status.Text = "Aguarde... Pesquisando se o Registro Existe."
            With Rst_Mat
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                ' Any Cd_Empresa of zero or less drops the CD_EMPRESA filter, which lets the same
                ' routine check tables that have no company column.
                If Cd_Empresa > 0 Then '' Pesquisa com a Empresa
                    Sql_Mat = "SELECT " & Campo & " FROM DBO." & Tabela & " WHERE " & _
                              "(" & Campo & " = " & Cd_Material & ") AND (CD_EMPRESA = " & Cd_Empresa & ")"

                Else '' Pesquisa sem a Empresa
                    Sql_Mat = "SELECT " & Campo & " FROM DBO." & Tabela & " WHERE " & _
                              "(" & Campo & " = " & Cd_Material & ")"

                End If

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", Rst_Mat, Sql_Mat)
                Sql_Mat = String.Empty

                ' Any matching row counts as found; duplicates make no difference.
                If .RecordCount > 0 Then
                    Verifica_Localizar = True
                Else
                    Verifica_Localizar = False
                End If

                .Close()
                Rst_Mat = Nothing
            End With

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' Resolves the unit price to charge for a material, preferring the branch price table and
    ''' falling back to the registered price. Cod_Tabela is ByRef and is overwritten only when a
    ''' table price is used, so the caller must pre-set it for the fallback case.
    ''' </summary>
    Function Get_Tabela_Preco_Filial(ByVal Cd_Material As String, ByVal Vl_Unitario_Cadastro As String, ByRef Cod_Tabela As String, ByVal Cod_Forma_Pagamento As String, ByVal Dt_Emissao As String) As String
        Try
            '__________________________________________________________________________________________________
            'Verificar aqui se existe Tabela de Preço pra Filial do Usuário Logado com as seguintes condições
            'Regras a Serem Verificadas: 
            '1. Se a Forma de Pagamento Utilizado pelo Caixa está Vinculado Alguma Tabela de Preço da Filial,
            '   se nao achar ou se não estiver preenchido a Forma de Pagamento Vinculada.
            '2. Pegar o Preço de Venda da Tabela de Preço vinculada a Filial e a Forma de Pagamento.
            '3. Pegar a Tabele de Preço da Filial.
            '4. Pegar a Moeda da Tabela de Preço da Filial.
            '__________________________________________________________________________________________________
            If Not IsNumeric(Cd_Material) Then
                ' Invalid input returns the literal "0,00", which uses the pt-BR comma decimal
                ' format, instead of the registered price.
                Get_Tabela_Preco_Filial = "0,00"
                Exit Function
            End If

            If Not IsNumeric(Vl_Unitario_Cadastro) Then
                Get_Tabela_Preco_Filial = "0,00"
                Exit Function
            End If

            ' The registered price is the default result whenever no matching branch table price
            ' is found.
            Dim Vl_Retorno As String = Vl_Unitario_Cadastro

            '__________________________________________________________________________________________________
            '1. Verifica se a Forma de Pagamento Utilizado pelo Caixa está Vinculado Alguma Tabela de Preço da Filial
            If IsNumeric(Cod_Forma_Pagamento) Then
                Dim obj As Object

                ' The first attempt matches branch, company, material and the payment method
                ' together. For example, for payment method 3 with a row priced 4,50, the function
                ' returns "4,50" and that row's table code.
                obj = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT CD_MOEDA, CD_TABELA_PRECO, VL_UNITARIO " & _
                                                        "FROM DBO.SEL_TABELA_PRECOS_FILIAL_PESQUISA " & _
                                                        "WHERE (CD_FILIAL = " & Codigo_Filial & ") AND " & _
                                                        "(CD_EMPRESA = " & Codigo_Empresa & ") AND " & _
                                                        "(CD_MATERIAL = " & Cd_Material & ") AND (VL_UNITARIO > 0) AND " & _
                                                        "(CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento & ")")
                If obj IsNot Nothing Then
                    ' The query already keeps only rows with VL_UNITARIO greater than zero. If a
                    ' row is returned here, the generic lookup without payment method is not
                    ' tried.
                    If CDbl(obj.VL_UNITARIO) > 0 Then
                        Vl_Retorno = obj.VL_UNITARIO
                        Cod_Tabela = obj.CD_TABELA_PRECO

                        If IsNumeric(obj.CD_MOEDA) Then ''Verificacao Adicional para ver se Existe Alguma Moeda e Pegar o Valor Convertido
                            ' The table's currency is passed with Dt_Emissao, so any quotation is
                            ' looked up for the sale's issue date.
                            Get_Cotacao_Moeda_Tabela_Preco(obj.CD_MOEDA, Dt_Emissao, Vl_Retorno)
                        End If

                    End If
                Else
                    ' Fallback: when no table is tied to this payment method, any branch table row
                    ' for the material is used, still requiring a positive price.
                    obj = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT CD_MOEDA, CD_TABELA_PRECO, VL_UNITARIO " & _
                                                        "FROM DBO.SEL_TABELA_PRECOS_FILIAL_PESQUISA " & _
                                                        "WHERE (CD_FILIAL = " & Codigo_Filial & ") AND " & _
                                                        "(CD_EMPRESA = " & Codigo_Empresa & ") AND (VL_UNITARIO > 0) AND " & _
                                                        "(CD_MATERIAL = " & Cd_Material & ")")
                    If obj IsNot Nothing AndAlso CDbl(obj.VL_UNITARIO) > 0 Then
                        Vl_Retorno = obj.VL_UNITARIO
                        Cod_Tabela = obj.CD_TABELA_PRECO

                        If IsNumeric(obj.CD_MOEDA) Then ''Verificacao Adicional para ver se Existe Alguma Moeda e Pegar o Valor Convertido
                            Get_Cotacao_Moeda_Tabela_Preco(obj.CD_MOEDA, Dt_Emissao, Vl_Retorno)
                        End If
                    Else
                        ' With neither lookup matching, the registered price is kept and
                        ' Cod_Tabela is left as the caller passed it.
                        Vl_Retorno = Vl_Unitario_Cadastro
                    End If

                End If
            Else ''Se Não Houver Forma de Pagamento Definida então Procura Apenas pela Tabela de Preço da Filial
                Dim obj As Object
                ' Without a numeric payment method, only the branch/company/material lookup is
                ' done.
                obj = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery("SELECT CD_MOEDA, CD_TABELA_PRECO, VL_UNITARIO " & _
                                            "FROM DBO.SEL_TABELA_PRECOS_FILIAL_PESQUISA " & _
                                            "WHERE (CD_FILIAL = " & Codigo_Filial & ") AND (CD_EMPRESA = " & Codigo_Empresa & ") AND (CD_MATERIAL = " & Cd_Material & ") AND (VL_UNITARIO > 0)")
                If obj IsNot Nothing AndAlso CDbl(obj.VL_UNITARIO) > 0 Then
                    Vl_Retorno = obj.VL_UNITARIO
                    Cod_Tabela = obj.CD_TABELA_PRECO

                    If IsNumeric(obj.CD_MOEDA) Then ''Verificacao Adicional para ver se Existe Alguma Moeda e Pegar o Valor Convertido
                        Get_Cotacao_Moeda_Tabela_Preco(obj.CD_MOEDA, Dt_Emissao, Vl_Retorno)
                    End If
                Else
                    Vl_Retorno = Vl_Unitario_Cadastro
                End If
            End If

            Get_Tabela_Preco_Filial = Vl_Retorno

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
            ' On any error the registered price is returned, so the sale can continue with the
            ' registered price.
            Get_Tabela_Preco_Filial = Vl_Unitario_Cadastro
        End Try

    End Function

    ''' <summary>
    ''' Flags a pending TEF transaction when any of three fixed response folders holds an INTPOS.001
    ''' file, and prepares a working copy of a system-directory file in that case.
    ''' </summary>
    Sub Verifica_TEF_Pendente()
        ' The progress text goes to the product label rather than the status bar, and this routine
        ' never clears it.
        frm_Principal.lbl_Produto.Text = "Aguarde... Verificando Transações TEF."

        Dim TEFDisc_Pendente As Boolean = False

        'Verifica se Existe alguma transação TEF pendente
        If IO.File.Exists("C:\TEF_DIAL\RESP\INTPOS.001") Then
            TEFDisc_Pendente = True
        End If

        If IO.File.Exists("C:\TEF_DISC\RESP\INTPOS.001") Then
            TEFDisc_Pendente = True
        End If

        If IO.File.Exists("C:\HIPERTEF\RESP\INTPOS.001") Then
            TEFDisc_Pendente = True
        End If

        Try
            ' TransacoesTEF.xml is a relative path, resolved against the process working
            ' directory, and is deleted on every call whether or not anything is pending; deletion
            ' errors are swallowed.
            If IO.File.Exists("TransacoesTEF.xml") Then
                IO.File.Delete("TransacoesTEF.xml")
            End If
        Catch

        End Try

        'Verifica se Existe o arquivo nmivoriotef.bin na pasta do sistema
        If IO.File.Exists(Environment.SystemDirectory & "\nmivoriotef.bin") And TEFDisc_Pendente Then
            Try
                'Verifica se Existe o arquivo tefdisctmp.bin
                If Not IO.File.Exists("tefdisctmp.bin") Then
                    IO.File.Copy(Environment.SystemDirectory & "\nmivoriotef.bin", "tefdisctmp.bin")
                End If
            Catch

            End Try
            ' The one-second pause runs only on this pending branch, even when the copy was
            ' skipped or failed.
            Thread.Sleep(1000)
        End If
    End Sub

    ''' <summary>
    ''' Tells whether closing a sale with this payment method requires the supervisor password.
    ''' </summary>
    Function Get_Configuracao_Forma_Pagamento_Supervisor(ByVal Cod_Forma_Pagamento As String) As Boolean
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Exigência do Supervisor na Forma de Pagamento."

            If Not IsNumeric(Cod_Forma_Pagamento) Then Return False

            ' Only active payment methods enabled for the PDV (X_PDV = 1 and X_ATIVO = 1) are
            ' considered, and the field value is converted with CBool.
            If CBool(Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_OBRIGATORIO_SENHA_SUPERVISOR_FECHAMENTO_VENDA", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "X_PDV = 1 AND X_ATIVO = 1 AND CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento, "", "", False)) Then
                Return True
            End If

            Return False
        Catch ex As Exception
            ' After an error the function returns the Boolean default, False, so no supervisor is
            ' demanded.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when a non-TEF installment-type payment method is paired with the default
    ''' PDV customer; every other case, including a non-numeric code, returns True.
    ''' </summary>
    Function Get_Forma_Pagamento_APrazo(ByVal Cod_Forma_Pagamento As String) As Boolean
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Tipo de Pagamento."

            ' AndAlso skips the database lookup for non-numeric codes. Only methods with X_TEF and
            ' X_TEF_POS both zero are checked, and CD_TIPO_PAGAMENTO must read "1".
            If IsNumeric(Cod_Forma_Pagamento) AndAlso Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_TIPO_PAGAMENTO", "TBL_FINANCEIRO_FORMAS_PAGAMENTO", "X_TEF = 0 AND X_TEF_POS = 0 AND CD_FORMA_PAGAMENTO = " & Cod_Forma_Pagamento, "", "", False) = "1" Then
                frm_Principal.st_Status.Text = "Aguarde... Verificando se Cliente Padrão Venda PDV."
                ' The typed customer code is compared as text with the configured
                ' CD_CLIENTE_PADRAO, so a match must be exact.
                If frm_Principal.txt_Cliente.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "CD_CLIENTE_PADRAO", "TBL_PDV_CONFIGURACOES", "", "", "", False) Then ''' 1
                    MsgBox("Para Venda à Prazo o Cliente [ " & frm_Principal.txt_Cliente.Text & " - " & frm_Principal.lbl_Cliente.Text & " ] não pode ser Utilizado!" & vbCrLf & "Mude a Forma de Pagamento ou Altere o Cliente.", MsgBoxStyle.Exclamation, My.Application.Info.Title)
                    ' Focus is moved to the customer field so the operator can change the customer
                    ' right after the warning.
                    frm_Principal.txt_Cliente.Focus()
                    Return False
                End If
            End If

            Return True
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

    ''' <summary>
    ''' Pega o Código da Forma de Pagamento e Verifica se permite Controle de Parcelamento Avançado
    ''' </summary>
    Function Get_Forma_Pagamento_Parcelas(ByVal Ds_Forma_Pagamento As String) As Boolean
        Try
            frm_Principal.st_Status.Text = "Aguarde... Verificando Forma de Pagamento."
            Dim retorno As Boolean = False
            ' The argument is expected as "code - description", for example "12 - Boleto" gives
            ' "12". Text without the " - " separator is taken whole.
            Dim codigo() As String = Split(Ds_Forma_Pagamento, " - ")
            ' A non-numeric first part returns False before any query, because the code is
            ' formatted unquoted into the SQL.
            If Not (IsNumeric(codigo(0))) Then Return False
            retorno =
                RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Boolean)(String.Format("SELECT 1 FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE (X_ABRIR_DETALHAMENTO_PARCELAS_FECHAMENTO_VENDA_PDV = 1) AND (CD_FORMA_PAGAMENTO = {0})", codigo(0)))
            Return retorno

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
    End Function

End Module
