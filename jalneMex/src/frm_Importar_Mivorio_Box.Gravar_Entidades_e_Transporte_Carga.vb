' Upserts imported records into SQL Server tables through ADO, one method per table. Each method
' walks a list held by the form and opens a client-side recordset filtered on the item's key. It
' adds a row when none matches, overwrites the remaining columns and calls Update. All methods
' share the form's TbGravar_Dados recordset and CnBanco connection, replacing the recordset on
' entry and releasing it on success, so they must run one after another. The three methods that
' build their query with the True flag also switch IDENTITY_INSERT off for their table after the
' loop, and again on failure.
Imports ADODB
Partial Public Class frm_Importar_Mivorio_Box


#Region "Listas e Dictionaries"

    ''' <summary>
    ''' Writes each entry of Lista_Entidades to TBL_ENTIDADES keyed by CD_ENTIDADE. Only a new row
    ''' gets DT_CADASTRO, set to the server date, so an existing row keeps its original registration
    ''' date while DT_ATUALIZACAO moves forward on every write. Optional numeric and text columns
    ''' are assigned only when the item holds a usable value, so an existing row keeps what it
    ''' stored for them.
    ''' </summary>
    Private Sub Gravar_Entidades()
        Try
            TbGravar_Dados = New RecordsetClass
            Variaveis.st_Status.Text = "Aguarde... Gravando Entidades."
            ' Lets the form repaint the status text before the loop holds the UI thread. It also
            ' processes other pending UI events, so nothing triggered here may start another
            ' method that uses TbGravar_Dados.
            Application.DoEvents()
            Dim strSQL_Recordset As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = CnBanco
                ' A client-side cursor gives an exact RecordCount, which the new-or-existing test
                ' below relies on.
                .CursorLocation = CursorLocationEnum.adUseClient
                For Each PL_Entidade As Entidades_QE In Lista_Entidades
                    ' ADO refuses to Open a recordset that is already open (State 1 is
                    ' adStateOpen), so the previous item's result is closed first; on the first
                    ' pass it is still closed.
                    If TbGravar_Dados.State = 1 Then TbGravar_Dados.Close()
                    ' The key is concatenated as a bare value, so CD_ENTIDADE must be numeric text
                    ' for the filter to parse. The True flag is the one used by every method here
                    ' that later issues IDENTITY_INSERT OFF.
                    strSQL_Recordset = Montar_SQL_Gravar("TBL_ENTIDADES", "CD_ENTIDADE = " & PL_Entidade.CD_ENTIDADE, True)
                    .Open(strSQL_Recordset, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    strSQL_Recordset = String.Empty
                    ' Zero rows means the key is new, and AddNew starts an insert carrying the
                    ' key. If the filter matched several rows, only the current one, the first, is
                    ' overwritten.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_ENTIDADE").Value = PL_Entidade.CD_ENTIDADE
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor
                    End If
                    ' Both user codes are forced to 0 on every write, insert or update alike.
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("CD_CIDADE").Value = PL_Entidade.CD_CIDADE
                    .Fields("CD_FILIAL").Value = PL_Entidade.CD_FILIAL
                    .Fields("DS_ENTIDADE").Value = PL_Entidade.DS_ENTIDADE
                    .Fields("DS_FANTASIA").Value = PL_Entidade.DS_FANTASIA
                    .Fields("DS_ENDERECO").Value = PL_Entidade.DS_ENDERECO
                    .Fields("DS_BAIRRO").Value = PL_Entidade.DS_BAIRRO
                    .Fields("NR_CEP").Value = PL_Entidade.NR_CEP
                    ' Non-numeric text such as "" or "abc" is skipped, and IsNumeric(Nothing) is
                    ' False. On an update the column keeps its stored value; on an insert it stays
                    ' unset.
                    If IsNumeric(PL_Entidade.CD_FRETE) Then .Fields("CD_FRETE").Value = PL_Entidade.CD_FRETE
                    If IsNumeric(PL_Entidade.NR_NUMERO) Then .Fields("NR_NUMERO").Value = PL_Entidade.NR_NUMERO
                    If IsNumeric(PL_Entidade.CD_CARTEIRA) Then .Fields("CD_CARTEIRA").Value = PL_Entidade.CD_CARTEIRA
                    If IsNumeric(PL_Entidade.CD_FORMA_PAGAMENTO) Then .Fields("CD_FORMA_PAGAMENTO").Value = PL_Entidade.CD_FORMA_PAGAMENTO
                    ' Blank or whitespace-only text is skipped, and Trim(Nothing) returns "", so
                    ' Nothing is skipped too. When written, the value goes in untrimmed.
                    If Trim(PL_Entidade.DS_LETRA) <> "" Then .Fields("DS_LETRA").Value = PL_Entidade.DS_LETRA
                    If Trim(PL_Entidade.DS_COMPLEMENTO) <> "" Then .Fields("DS_COMPLEMENTO").Value = PL_Entidade.DS_COMPLEMENTO
                    If Trim(PL_Entidade.DS_HOME_PAGE) <> "" Then .Fields("DS_HOME_PAGE").Value = PL_Entidade.DS_HOME_PAGE
                    If Trim(PL_Entidade.DS_EMAIL) <> "" Then .Fields("DS_EMAIL").Value = PL_Entidade.DS_EMAIL
                    If Trim(PL_Entidade.DS_OBS) <> "" Then .Fields("DS_OBS").Value = PL_Entidade.DS_OBS
                    If Trim(PL_Entidade.NR_DDD) <> "" Then .Fields("NR_DDD").Value = PL_Entidade.NR_DDD
                    If Trim(PL_Entidade.NR_TELEFONE) <> "" Then .Fields("NR_TELEFONE").Value = PL_Entidade.NR_TELEFONE
                    If Trim(PL_Entidade.NR_DDD_FAX) <> "" Then .Fields("NR_DDD_FAX").Value = PL_Entidade.NR_DDD_FAX
                    If Trim(PL_Entidade.NR_FAX) <> "" Then .Fields("NR_FAX").Value = PL_Entidade.NR_FAX
                    If Trim(PL_Entidade.NR_DDD_CELULAR) <> "" Then .Fields("NR_DDD_CELULAR").Value = PL_Entidade.NR_DDD_CELULAR
                    If Trim(PL_Entidade.NR_CELULAR) <> "" Then .Fields("NR_CELULAR").Value = PL_Entidade.NR_CELULAR
                    ' Unlike the guarded columns above, these are always assigned, so an empty
                    ' value here replaces the stored one.
                    .Fields("NR_CPFCNPJ").Value = PL_Entidade.NR_CPFCNPJ
                    .Fields("NR_IE").Value = PL_Entidade.NR_IE
                    .Fields("X_CLIENTE").Value = PL_Entidade.X_CLIENTE
                    .Fields("X_FORNECEDOR").Value = PL_Entidade.X_FORNECEDOR
                    .Fields("X_TRANSPORTADOR").Value = PL_Entidade.X_TRANSPORTADOR
                    .Fields("X_VENDEDOR").Value = PL_Entidade.X_VENDEDOR
                    .Fields("X_FUNCIONARIO").Value = PL_Entidade.X_FUNCIONARIO
                    ' Update writes this row at once. If a later item fails, rows already written
                    ' stay as written, because nothing here rolls them back.
                    .Update()
                Next
                ' SQL Server lets only one table per session have IDENTITY_INSERT ON, so a table
                ' left ON would block the setting for the next table.
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_ENTIDADES OFF")

                If TbGravar_Dados.State = 1 Then TbGravar_Dados.Close()
                ' Drops the reference on success; the next method creates its own recordset
                ' anyway.
                TbGravar_Dados = Nothing
            End With
        Catch ex As Exception
            ' Any exception lands here, including a Nothing list in For Each.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                ' ADO raises an error when Close is called with an edit in progress. CancelUpdate
                ' discards the half-filled AddNew or changed fields first so the Close below
                ' succeeds.
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            ' The inner Catch swallows a failure of this statement, so the original exception is
            ' still the one reported.
            Try
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_ENTIDADES OFF")
            Catch
            End Try
            ' The report carries the exception text plus this method's name, taken by reflection,
            ' and the form name. The exception is not raised further, so the caller continues with
            ' its next step.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#Region "Conhecimento Transporte Carga"
    ''' <summary>
    ''' Upserts complementary-freight rows keyed by CD_CONHECIMENTO plus CD_ITEM. Unlike entities,
    ''' DT_CADASTRO and DT_ATUALIZACAO are copied from the item on every write, and monetary and
    ''' rate values pass through a decimal-separator normalisation.
    ''' </summary>
    Private Sub Gravar_Conhecimento_Transporte_Carga_Frete_Complementar()
        Try
            TbGravar_Dados = New RecordsetClass
            Variaveis.st_Status.Text = "Aguarde... Gravando Conhecimento de Transporte - Frete Complementar."
            Application.DoEvents()
            Dim strSQL_Recordset As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                For Each PL_Conhecimento As Conhecimento_Transporte_Carga_Frete_Complementar_QE In Lista_Conhecimento_Transporte_Carga_Frete_Complementar
                    If TbGravar_Dados.State = 1 Then TbGravar_Dados.Close()
                    ' Both key parts are concatenated unquoted, so each must be numeric text. The
                    ' True flag pairs with the IDENTITY_INSERT OFF statement after the loop.
                    strSQL_Recordset = Montar_SQL_Gravar("TBL_TRANSPORTES_CONHECIMENTO_FRETE_COMPLEMENTAR", "CD_CONHECIMENTO = " & PL_Conhecimento.CD_CONHECIMENTO & " AND CD_ITEM = " & PL_Conhecimento.CD_ITEM, True)
                    .Open(strSQL_Recordset, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    strSQL_Recordset = String.Empty
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CONHECIMENTO").Value = PL_Conhecimento.CD_CONHECIMENTO
                        .Fields("CD_ITEM").Value = PL_Conhecimento.CD_ITEM
                    End If
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("NR_CHAVE_CTE_COMPLEMENTAR").Value = PL_Conhecimento.NR_CHAVE_CTE_COMPLEMENTAR
                    ' CDbl parses with the current culture and CStr formats with it. Under a
                    ' comma-decimal culture, "1234,56" becomes 1234.56, then "1234,56", and the
                    ' Replace yields "1234.56". Under a dot culture the Replace changes nothing.
                    ' Empty or non-numeric text makes CDbl throw, ending the whole loop in the
                    ' Catch.
                    .Fields("VL_PRESTACAO").Value = Replace(CStr(CDbl(PL_Conhecimento.VL_PRESTACAO)), ",", ".")
                    ' DS_OBS is replaced only by non-blank text; otherwise an existing row keeps
                    ' its stored note.
                    If Trim(PL_Conhecimento.DS_OBS) <> "" Then .Fields("DS_OBS").Value = PL_Conhecimento.DS_OBS
                    .Fields("PR_REDUCAO_BC_ICMS").Value = Replace(CStr(CDbl(PL_Conhecimento.PR_REDUCAO_BC_ICMS)), ",", ".")
                    .Fields("VL_BASE_ICMS").Value = Replace(CStr(CDbl(PL_Conhecimento.VL_BASE_ICMS)), ",", ".")
                    .Fields("VL_ICMS").Value = Replace(CStr(CDbl(PL_Conhecimento.VL_ICMS)), ",", ".")
                    .Fields("VL_CREDITO_OUTORGADO").Value = Replace(CStr(CDbl(PL_Conhecimento.VL_CREDITO_OUTORGADO)), ",", ".")
                    .Fields("DS_SITTRIBUTARIA").Value = PL_Conhecimento.DS_SITTRIBUTARIA
                    .Fields("X_SIMPLES_NACIONAL").Value = PL_Conhecimento.X_SIMPLES_NACIONAL
                    .Fields("CD_CONHECIMENTO_COMPLEMENTAR").Value = PL_Conhecimento.CD_CONHECIMENTO_COMPLEMENTAR
                    .Fields("AL_ICMS").Value = Replace(CStr(CDbl(PL_Conhecimento.AL_ICMS)), ",", ".")
                    .Fields("DT_CADASTRO").Value = PL_Conhecimento.DT_CADASTRO
                    .Fields("DT_ATUALIZACAO").Value = PL_Conhecimento.DT_ATUALIZACAO
                    .Fields("CD_ID").Value = PL_Conhecimento.CD_ID
                    .Update()
                Next
                ' Switched off for this table only, for the same one-table-per-session reason as
                ' in Gravar_Entidades.
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_COMPLEMENTAR OFF")

                If TbGravar_Dados.State = 1 Then TbGravar_Dados.Close()
                TbGravar_Dados = Nothing
            End With
        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Try
                ' Errors are swallowed so the original exception reaches Trata_Erros unchanged.
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_COMPLEMENTAR OFF")
            Catch
            End Try
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Upserts component name and value rows under the same two-part key. It writes no user
    ''' columns, and its dates are copied from the item.
    ''' </summary>
    Private Sub Gravar_Conhecimento_Transporte_Carga_Frete_Complementar_Valores()
        Try
            TbGravar_Dados = New RecordsetClass
            Variaveis.st_Status.Text = "Aguarde... Gravando Conhecimento de Transporte - Componentes/Valor."
            Application.DoEvents()
            Dim strSQL_Recordset As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                For Each PL_Conhecimento As Conhecimento_Transporte_Carga_Frete_Complementar_Valores_QE In Lista_Conhecimento_Transporte_Carga_Frete_Complementar_Valores
                    If TbGravar_Dados.State = 1 Then TbGravar_Dados.Close()
                    strSQL_Recordset = Montar_SQL_Gravar("TBL_TRANSPORTES_CONHECIMENTO_FRETE_COMPLEMENTAR_VALORES", "CD_CONHECIMENTO = " & PL_Conhecimento.CD_CONHECIMENTO & " AND CD_ITEM = " & PL_Conhecimento.CD_ITEM, True)
                    .Open(strSQL_Recordset, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    strSQL_Recordset = String.Empty
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CONHECIMENTO").Value = PL_Conhecimento.CD_CONHECIMENTO
                        .Fields("CD_ITEM").Value = PL_Conhecimento.CD_ITEM
                    End If
                    .Fields("DS_COMPONENTE").Value = PL_Conhecimento.DS_COMPONENTE
                    ' Same culture round-trip as the other value fields; for example, 15,5 is
                    ' written as "15.5", and unparsable text aborts the loop.
                    .Fields("VL_COMPONENTE").Value = Replace(CStr(CDbl(PL_Conhecimento.VL_COMPONENTE)), ",", ".")
                    .Fields("CD_ID").Value = PL_Conhecimento.CD_ID
                    .Fields("DT_CADASTRO").Value = PL_Conhecimento.DT_CADASTRO
                    .Fields("DT_ATUALIZACAO").Value = PL_Conhecimento.DT_ATUALIZACAO
                    .Update()
                Next
                ' IDENTITY_INSERT is switched off for this table, matching the True flag passed
                ' above.
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_COMPLEMENTAR_VALORES OFF")

                If TbGravar_Dados.State = 1 Then TbGravar_Dados.Close()
                TbGravar_Dados = Nothing
            End With
        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Try
                CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_TRANSPORTES_CONHECIMENTO_FRETE_COMPLEMENTAR_VALORES OFF")
            Catch
            End Try
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Upserts quantity rows under the two-part key. It passes False to Montar_SQL_Gravar and
    ''' issues no IDENTITY_INSERT statement at all, neither after the loop nor on failure.
    ''' </summary>
    Private Sub Gravar_Conhecimento_Transporte_Carga_Qtd()
        Try
            TbGravar_Dados = New RecordsetClass
            Variaveis.st_Status.Text = "Aguarde... Gravando Conhecimento de Transporte - Componentes/Valor."
            Application.DoEvents()
            Dim strSQL_Recordset As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                For Each PL_Conhecimento As Conhecimento_Transporte_Carga_Qtd_QE In Lista_Conhecimento_Transporte_Carga_Qtd
                    If TbGravar_Dados.State = 1 Then TbGravar_Dados.Close()
                    strSQL_Recordset = Montar_SQL_Gravar("TBL_TRANSPORTES_CONHECIMENTO_FRETE_CARGA_QUANTIDADES", "CD_CONHECIMENTO = " & PL_Conhecimento.CD_CONHECIMENTO & " AND CD_ITEM = " & PL_Conhecimento.CD_ITEM, False)
                    .Open(strSQL_Recordset, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    strSQL_Recordset = String.Empty
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CONHECIMENTO").Value = PL_Conhecimento.CD_CONHECIMENTO
                        .Fields("CD_ITEM").Value = PL_Conhecimento.CD_ITEM
                    End If
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("CD_UNIDADE").Value = PL_Conhecimento.CD_UNIDADE
                    .Fields("DS_MEDIDA").Value = PL_Conhecimento.DS_MEDIDA
                    .Fields("DT_CADASTRO").Value = PL_Conhecimento.DT_CADASTRO
                    .Fields("DT_ATUALIZACAO").Value = PL_Conhecimento.DT_ATUALIZACAO
                    ' The quantity goes through the same CDbl, CStr and Replace round-trip, so 2,5
                    ' under a comma culture is stored from "2.5".
                    .Fields("NR_QUANTIDADE").Value = Replace(CStr(CDbl(PL_Conhecimento.NR_QUANTIDADE)), ",", ".")
                    .Update()
                Next

                If TbGravar_Dados.State = 1 Then TbGravar_Dados.Close()
                TbGravar_Dados = Nothing
            End With
        Catch ex As Exception
            ' Cleanup matches the other methods, with no IDENTITY_INSERT step to undo.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Upserts component/value rows into the freight components table. Like the quantities method,
    ''' it passes False and never touches IDENTITY_INSERT, while still stamping both user codes with
    ''' 0.
    ''' </summary>
    Private Sub Gravar_Conhecimento_Transporte_Componentes_Valor()
        Try
            TbGravar_Dados = New RecordsetClass
            Variaveis.st_Status.Text = "Aguarde... Gravando Conhecimento de Transporte - Componentes/Valor."
            Application.DoEvents()
            Dim strSQL_Recordset As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                For Each PL_Conhecimento As Conhecimento_Transporte_Componentes_Valor_QE In Lista_Conhecimento_Transporte_Componentes_Valor
                    If TbGravar_Dados.State = 1 Then TbGravar_Dados.Close()
                    strSQL_Recordset = Montar_SQL_Gravar("TBL_TRANSPORTES_CONHECIMENTO_FRETE_COMPONENTES_VALOR", "CD_CONHECIMENTO = " & PL_Conhecimento.CD_CONHECIMENTO & " AND CD_ITEM = " & PL_Conhecimento.CD_ITEM, False)
                    .Open(strSQL_Recordset, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    strSQL_Recordset = String.Empty
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CONHECIMENTO").Value = PL_Conhecimento.CD_CONHECIMENTO
                        .Fields("CD_ITEM").Value = PL_Conhecimento.CD_ITEM
                    End If
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_CADASTRO").Value = PL_Conhecimento.DT_CADASTRO
                    .Fields("DT_ATUALIZACAO").Value = PL_Conhecimento.DT_ATUALIZACAO
                    .Fields("DS_COMPONENTE").Value = PL_Conhecimento.DS_COMPONENTE
                    ' A blank VL_COMPONENTE makes CDbl throw. Every later item in
                    ' Lista_Conhecimento_Transporte_Componentes_Valor is then left unwritten.
                    .Fields("VL_COMPONENTE").Value = Replace(CStr(CDbl(PL_Conhecimento.VL_COMPONENTE)), ",", ".")
                    .Update()
                Next

                If TbGravar_Dados.State = 1 Then TbGravar_Dados.Close()
                TbGravar_Dados = Nothing
            End With
        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            ' Reported with this method's name so the failing table can be told apart from the
            ' others.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub
#End Region

#End Region


End Class
