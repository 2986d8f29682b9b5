' Point-of-sale helpers: deciding whether a customer CPF/CNPJ counts as given on a sale, reading
' per-product, per-state DIFAL and FCP rates, rounding decimals, asking the fiscal printer driver
' whether a Z reduction is pending, checking whether a note series is active, finding the branch's
' ST registration for an entity's state, and running a typed scalar query. The recordset readers
' share one pattern: build the SQL, open it on the shared CnBanco connection through
' Abrir_RecordSet, read only the first row and close. Errors are handed to Trata_Erros, and the
' function then returns its starting default.
Imports System.ComponentModel.DataAnnotations
Imports System.Data.SqlClient
Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Bibliotecas
Imports Mivorio.Empresarial.DBO
Imports System.IO.Ports

Partial Module Funcoes

#Region "PDV"

    ''' <summary>
    ''' Reads X_INFORMOU_CPFCNPJ_CUPOM for the coupon row. Only when that text is exactly "False"
    ''' does the sale's document number decide the result; an empty result or any other text gives
    ''' True.
    ''' </summary>
    Public Function InformouCpfCnpjNoCupom(ByVal Codigo_Cupom As Long) As Boolean

        Dim sRet As String
        sRet = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, "", "X_INFORMOU_CPFCNPJ_CUPOM", "TBL_PDV", "CD_PDV = " & Codigo_Cupom, "", "", False)
        If Not String.IsNullOrEmpty(sRet) Then
            If sRet.Equals("False") Then
                ' An empty value or one of the three listed masked values means no document yet,
                ' so the fallback from Informou_Nr_CNPJ_Termina_Venda_Cupom is tried.
                If String.IsNullOrEmpty(Nr_CNPJ_Inicia_Venda_Cupom) OrElse _
                Nr_CNPJ_Inicia_Venda_Cupom = "000.000.000-00" OrElse _
                Nr_CNPJ_Inicia_Venda_Cupom = "00.000.000/0000-00" OrElse _
                Nr_CNPJ_Inicia_Venda_Cupom = "000.000.001-91" Then
                    ' This overwrites the shared Nr_CNPJ_Inicia_Venda_Cupom, so later code sees
                    ' the replacement too.
                    Nr_CNPJ_Inicia_Venda_Cupom = Informou_Nr_CNPJ_Termina_Venda_Cupom
                End If
                ' The same test is run again on the value, which may have been replaced: True only
                ' when a real, non-placeholder number is now present.
                If Not String.IsNullOrEmpty(Nr_CNPJ_Inicia_Venda_Cupom) And _
                Nr_CNPJ_Inicia_Venda_Cupom <> "000.000.000-00" And _
                Nr_CNPJ_Inicia_Venda_Cupom <> "00.000.000/0000-00" And _
                Nr_CNPJ_Inicia_Venda_Cupom <> "000.000.001-91" Then
                    InformouCpfCnpjNoCupom = True
                Else
                    InformouCpfCnpjNoCupom = False
                End If
            Else
                InformouCpfCnpjNoCupom = True
            End If
        Else
            InformouCpfCnpjNoCupom = True
        End If
    End Function

#End Region


    ''' <summary>
    ''' Returns AL_ICMS_DIFAL_INTERNA as text with the decimal point turned into a comma, so "12.5"
    ''' becomes "12,5". With no row or on error it returns "0", the text of the Integer 0 assigned
    ''' below.
    ''' </summary>
    Public Function Get_Aliquota_ICMS_DIFAL_Detalhamento_Produto(ByVal CodProduto, ByVal dsUF) As String

        Dim Aliquota As String = 0
        Dim RS_Aliquotas_Materiais_DIFAL_FCP As New ADODB.Recordset

        Try

            Dim sSQL As String = String.Empty
            With RS_Aliquotas_Materiais_DIFAL_FCP
                .ActiveConnection = CnBanco
                ' In ADO, value 3 selects a client-side cursor, which lets RecordCount below give
                ' the real number of rows.
                .CursorLocation = 3 'aguarda 5 seg para o sql poder responder
                If .State = 1 Then .Close()

                sSQL = "SELECT AL_ICMS_DIFAL_INTERNA" +
                       " FROM dbo.SEL_MATERIAIS_ALIQUOTA_UF_DIFAL_FCP" +
                       " WHERE CD_MATERIAL = " & CodProduto &
                       " AND DS_UF = '" & Replace(Convert.ToString(dsUF), "'", "''") & "' "

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", RS_Aliquotas_Materiais_DIFAL_FCP, sSQL)
                sSQL = String.Empty

                If .RecordCount > 0 Then
                    Aliquota = Replace(.Fields("AL_ICMS_DIFAL_INTERNA").Value, ".", ",")
                End If

            End With

            ' Setting the variable to Nothing makes the Finally test skip it. If an exception
            ' occurs before this point, Finally closes a recordset that is still open.
            RS_Aliquotas_Materiais_DIFAL_FCP.Close()
            RS_Aliquotas_Materiais_DIFAL_FCP = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        Finally
            If RS_Aliquotas_Materiais_DIFAL_FCP IsNot Nothing AndAlso RS_Aliquotas_Materiais_DIFAL_FCP.State = 1 Then RS_Aliquotas_Materiais_DIFAL_FCP.Close()
        End Try
        Return Aliquota
    End Function

    ''' <summary>
    ''' Same lookup and "0" default as the DIFAL reader above, but it returns PR_FCP_MATERIAL.
    ''' </summary>
    Public Function Get_Aliquota_ICMS_DIFAL_FCP_Detalhamento_Produto(ByVal CodProduto, ByVal dsUF) As String

        Dim Aliquota As String = 0
        Dim RS_Aliquotas_Materiais_DIFAL_FCP As New ADODB.Recordset

        Try

            Dim sSQL As String = String.Empty
            With RS_Aliquotas_Materiais_DIFAL_FCP
                .ActiveConnection = CnBanco
                .CursorLocation = 3 'aguarda 5 seg para o sql poder responder
                If .State = 1 Then .Close()

                sSQL = "SELECT PR_FCP_MATERIAL" +
                       " FROM dbo.SEL_MATERIAIS_ALIQUOTA_UF_DIFAL_FCP" +
                       " WHERE CD_MATERIAL = " & CodProduto &
                       " AND DS_UF = '" & Replace(Convert.ToString(dsUF), "'", "''") & "' "

                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", RS_Aliquotas_Materiais_DIFAL_FCP, sSQL)
                sSQL = String.Empty

                If .RecordCount > 0 Then
                    Aliquota = Replace(.Fields("PR_FCP_MATERIAL").Value, ".", ",")
                End If

            End With

            RS_Aliquotas_Materiais_DIFAL_FCP.Close()
            RS_Aliquotas_Materiais_DIFAL_FCP = Nothing
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        Finally
            If RS_Aliquotas_Materiais_DIFAL_FCP IsNot Nothing AndAlso RS_Aliquotas_Materiais_DIFAL_FCP.State = 1 Then RS_Aliquotas_Materiais_DIFAL_FCP.Close()
        End Try
        Return Aliquota
    End Function

    ''' <summary>
    ''' The decimal separator is detected through ToString under the current culture, looking for a
    ''' comma. Values with no comma, or with exactly two fraction digits, come back unchanged.
    ''' </summary>
    Public Function ArredondarValor(ByVal valorArredondar As Decimal, ByVal precisao As Integer) As Decimal
        Dim valorRetorno As Decimal

        If valorArredondar = 0 Then
            Return valorArredondar
        Else
            If Not valorArredondar.ToString.Contains(",") Then
                Return valorArredondar
            Else
                If valorArredondar.ToString.Split(",")(1).Length = 2 Then
                    Return valorArredondar
                Else
                    ' 10 ^ precisao is a Double, so the product is converted back to Decimal. For
                    ' example, with precisao 3, 1,235 gives a = 1235.
                    Dim a As Decimal = valorArredondar * 10 ^ precisao
                    ' A last digit of exactly 5 gets 0.5 added before scaling back. For example,
                    ' 1235.5 / 1000 = 1,2355, which the "n2" format rounds to 1,24; the formatted
                    ' text is then converted back to Decimal.
                    If a Mod 10 = 5 Then
                        valorRetorno = Format(((a + 0.5) / 10 ^ precisao), "n2")
                    Else
                        valorRetorno = Format((a / 10 ^ precisao), "n2")
                    End If
                    Return valorRetorno
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Dispatches on the printer model code. Each branch asks that vendor's driver for its
    ''' pending-Z flag and maps it to a Boolean. An unmatched model, or an exception, leaves the
    ''' default result False.
    ''' </summary>
    Public Function Verifica_RZ_Pendente(ByVal Codigo_Modelo_Impressora As Integer) As Boolean

        Try

            Select Case Codigo_Modelo_Impressora

                Case Is = Variaveis.Codigo_Pririro '1       Pririro

                    Dim sRetorno As String = Space(1)
                    iRetorno = Pririro_FI_VerificaZPendente(sRetorno)
                    ' Pending only when the one-character result is exactly "1".
                    If sRetorno = "1" Then Verifica_RZ_Pendente = True Else Verifica_RZ_Pendente = False

                Case Is = Variaveis.Codigo_Daruma '3        Daruma

                    Dim Retorno As String = Space(2)
                    iRetorno = rVerificarReducaoZ_ECF_Daruma(Retorno)
                    If iRetorno <> 1 Then DarumaFramework_Mostrar_Retorno_ECF(iRetorno)
                    ' Comparing the text to the number 1 converts the returned text numerically
                    ' before the test.
                    If Retorno = 1 Then Verifica_RZ_Pendente = True Else Verifica_RZ_Pendente = False

                Case Is = Variaveis.Codigo_Urano, _
                    Variaveis.Codigo_SID '4, 8  Urano, SID

                    Dim Retorno As String = ""
                    Dim Data As String = ""
                    Dim DataAbertura As String = ""
                    'Nome Indicador, Índice, Descrição
                    'IsFechada, 			        22, 	É '1' se a gaveta está fechada. 
                    'DiaAberto, 			        23,  	É '1' se carga em aberto 
                    'Dia ja Fechado, 			    28,  	É '1' se dia ja fechado 
                    'DiaMovimentado, 		        42  	É '1' se dia teve alguma coisa além da Inicialização. 
                    FiscNet_Obtem_Retornos(Retorno, "Load Sistema", "LeIndicador", "NomeIndicador", "DiaAberto", 7, True)
                    FiscNet_Obtem_Retornos(Data, "Load Sistema", "LeData", "NomeData", "Data", 7, True)
                    FiscNet_Obtem_Retornos(DataAbertura, "Load Sistema", "LeData", "NomeData", "DataAbertura", 7, True)

                    ' Pending when the day is still open and the current date differs from the
                    ' date it was opened, meaning a day left open from an earlier date.
                    If Data <> DataAbertura And _
                        Retorno = "1" Then
                        Verifica_RZ_Pendente = True
                    Else
                        Verifica_RZ_Pendente = False
                    End If

                Case Is = Variaveis.Codigo_Epson '5      Epson

                    Dim sRetorno As String = Space(70)

                    iRetorno = EPSON_Obter_Dados_Jornada(sRetorno)

                    ' Character 66 of the 70-character journal data is the pending flag. When it
                    ' is set, the main form's product label also shows the warning.
                    If Mid(sRetorno, 66, 1) = 1 Then
                        frm_Principal.lbl_Produto.Text = "Redução Z Pendente!"
                        Verifica_RZ_Pendente = True
                    Else
                        Verifica_RZ_Pendente = False
                    End If


                Case Is = Variaveis.Codigo_Elgin '6        Elgin

                    Dim FlagZPendente As Long
                    iRetorno = Elgin_VerificaZPendente(FlagZPendente)
                    If iRetorno <> 1 Then Elgin_Verifica_iRetorno_Impressora("Get Verifica Z Pendente - Elgin_VerificaZPendente")
                    ' This driver reports the flag as a number through the ByRef argument rather
                    ' than as text.
                    If FlagZPendente = 1 Then
                        Verifica_RZ_Pendente = True
                    Else
                        Verifica_RZ_Pendente = False
                    End If


                Case Is = Variaveis.Codigo_Sweda '7  Sweda 

                    Dim sRetorno As String = Space(2)
                    iRetorno = ECF_VerificaZPendente(sRetorno)
                    If iRetorno <> 1 Then Sweda_Verifica_iRetorno_Impressora("Get Verifica Z Pendente - ECF_VerificaZPendente")
                    If sRetorno = 1 Then Verifica_RZ_Pendente = True Else Verifica_RZ_Pendente = False

                ' These models are non-fiscal and have no Z reduction, so the result is always
                ' False.
                Case ModeloImpressora.Nfce, ModeloImpressora.SatCfe, ModeloImpressora.MfeCfe 'não fiscal

                    Verifica_RZ_Pendente = False

                ' This model is queried through the Pririro calls.
                Case Is = Variaveis.Codigo_IBM '10   @math para IBM

                    Dim sRetorno As String = Space(1)
                    iRetorno = Pririro_FI_VerificaZPendente(sRetorno)
                    ' Unlike the first Pririro branch, this one reports a failed driver call
                    ' before reading the flag.
                    If iRetorno <> 1 Then Pririro_Verifica_iRetorno_Impressora("Get Verifica Z Pendente - Pririro_FI_VerificaZPendente", False)
                    If sRetorno = 1 Then Verifica_RZ_Pendente = True Else Verifica_RZ_Pendente = False

            End Select

        Catch ex As Exception
            ' After the error is reported, the function returns its default value, False.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try

    End Function

    ''' <summary>
    ''' True only when the series row exists for the current company and branch and X_ATIVO is True.
    ''' A missing row or any error gives False.
    ''' </summary>
    Public Function Valida_Serie_Inativa(ByVal codigoSerie As Integer) As Boolean
        Dim retorno As Boolean = False
        Try
            Dim sSQL As String = String.Empty
            Dim RsSerie As New ADODB.Recordset
            With RsSerie
                .ActiveConnection = CnBanco
                .CursorLocation = 3
                If .State = 1 Then .Close()
                ' Company and branch come from the globals Codigo_Empresa and Codigo_Filial, so
                ' only the series of the current branch can match.
                sSQL = "SELECT X_ATIVO FROM SEL_EMPRESAS_FILIAIS_SERIE_NOTAS WHERE CD_SERIE = " & codigoSerie & " AND CD_EMPRESA = " & Codigo_Empresa & " AND CD_FILIAL = " & Codigo_Filial
                Abrir_RecordSet(System.Reflection.MethodBase.GetCurrentMethod().Name, "", RsSerie, sSQL)
                sSQL = String.Empty
                If .RecordCount > 0 Then
                    If .Fields("X_ATIVO").Value = True Then
                        retorno = True
                    End If
                End If
                .Close()
                RsSerie = Nothing
            End With
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, "", Nothing)
        End Try
        Return retorno
    End Function

    ''' <summary>
    ''' Returns DBNull.Value, not Nothing, when no registration matches or the lookup fails;
    ''' otherwise returns Nr_IE of the first match.
    ''' </summary>
    Function Get_IE_ST_Entidade(ByVal Cd_Entidade As Integer, ByVal Cd_Empresa As Integer, ByVal Cd_Filial As Integer, ByVal Formulario As Form) As Object
        Dim objRet As Object = System.DBNull.Value
        Try
            ' The list holds the branch's ST registrations, one per state: the entity's state picks one.
            Dim Ds_UF_Entidade As String = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, "DS_UF", "SEL_ENTIDADES", "CD_ENTIDADE = " & Cd_Entidade, "", "", False)
            ' The match must also agree with the company and branch passed in, not only with the
            ' state.
            Dim objRetorno = _
                From c In Lista_Inscricao_Substituto_Tributario_Filial _
                Where c.Ds_UF = Ds_UF_Entidade _
                    And c.CD_EMPRESA = Cd_Empresa _
                    And c.CD_FILIAL = Cd_Filial
            ' The query is deferred: Count runs it, and indexing runs it again to take its first
            ' element.
            If objRetorno.Count > 0 Then
                objRet = objRetorno(0).Nr_IE
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Formulario.Name, Nothing)
        End Try
        Return objRet
    End Function

    ''' <summary>
    ''' Runs the SQL through the repository and substitutes ValorPadrao when the result is Nothing.
    ''' For a non-nullable value type such as Integer, the Is Nothing test is never true, so
    ''' ValorPadrao is then returned only when an exception occurs.
    ''' </summary>
    Public Function retornarValorConsulta(Of T)(ByVal Sql As String, Optional ByVal ValorPadrao As T = Nothing, Optional ByVal ExibirMensagemErro As Boolean = False) As T
        Try
            Dim retorno As T = RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of T)(Sql)
            Return If(retorno Is Nothing, ValorPadrao, retorno)
        Catch ex As Exception
            ' Errors are silent unless the caller asks for them to be shown; either way the
            ' default value is returned.
            If ExibirMensagemErro Then
                Trata_Erros(String.Format("{0}{1}Natureza do Evento: {2}", ex.Message, vbCrLf, System.Reflection.MethodBase.GetCurrentMethod().Name), "", Nothing)
            End If
            Return ValorPadrao
        End Try
    End Function

End Module
