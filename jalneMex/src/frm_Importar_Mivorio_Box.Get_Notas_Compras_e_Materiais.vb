' Five loaders copy whole source tables, read through the form's shared ADO connection
' CnBanco_Box, into list fields that the rest of the import uses: purchase note headers, their
' items, their installments, material classifications and material brands. Each loader points the
' shared TbPesquisa_Dados recordset at one query, walks every row and copies it into a new entity
' object, then closes and releases the recordset. Because they all share that one recordset field,
' the loaders must run one after another and not overlap. Errors go to Trata_Erros with the method
' name and are not rethrown, so a caller may receive a list that is empty or only partly filled.
Imports ADODB
Imports FirebirdSql.Data.FirebirdClient

Imports Mivorio.Empresarial
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.BD
Imports Mivorio.Empresarial.Repositorio
Imports Mivorio.Empresarial.Negocios

Partial Public Class frm_Importar_Mivorio_Box
    Inherits Form


    ''' <summary>
    ''' Loads every purchase note header from TBL_NOTAS_ENTRADAS into Lista_Notas_Compras.
    ''' CD_EMPRESA and CD_FILIAL are not read from the row; each header is stamped with the form's
    ''' current Codigo_Empresa and Codigo_Filial instead.
    ''' </summary>
    Private Sub Get_Notas_Compras()
        Try
            Dim Tabela_QE As New Notas_Compras_QE
            ' The list is replaced on every call, so earlier results are discarded; if a row fails
            ' partway through, the list keeps only the rows added before the failure.
            Lista_Notas_Compras = New List(Of Notas_Compras_QE)
            TbPesquisa_Dados = New Recordset
            Variaveis.st_Status.Text = "Aguarde... Carregando Notas Emitidas - PE."
            ' DoEvents lets the status label repaint before the query blocks the UI thread; it
            ' also lets other queued form events run at this point.
            Application.DoEvents()
            Dim SQL As String = ""
            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                ' With a client-side cursor ADO supplies a static cursor whatever type Open
                ' requests, and RecordCount returns the real row count instead of -1, which the
                ' guard below depends on.
                .CursorLocation = CursorLocationEnum.adUseClient
                SQL = "SELECT * FROM DBO.TBL_NOTAS_ENTRADAS"
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
                ' An empty table skips the loop, leaving an empty but non-null list.
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' CD_ENTRADA is the only column here copied without an IsDBNull check;
                        ' items and installments carry the same column to link back to their
                        ' header.
                        Tabela_QE.CD_ENTRADA = .Fields("CD_ENTRADA").Value
                        Tabela_QE.CD_EMPRESA = Codigo_Empresa
                        Tabela_QE.CD_FILIAL = Codigo_Filial
                        ' For a nullable column that is DBNull, the property keeps whatever
                        ' default a freshly constructed Notas_Compras_QE gives it.
                        If Not IsDBNull(.Fields("CD_ENTIDADE").Value) Then Tabela_QE.CD_ENTIDADE = .Fields("CD_ENTIDADE").Value
                        If Not IsDBNull(.Fields("CD_TRANSPORTADOR").Value) Then Tabela_QE.CD_TRANSPORTADOR = .Fields("CD_TRANSPORTADOR").Value
                        If Not IsDBNull(.Fields("CD_CARTEIRA").Value) Then Tabela_QE.CD_CARTEIRA = .Fields("CD_CARTEIRA").Value
                        If Not IsDBNull(.Fields("CD_FORMA_PAGAMENTO").Value) Then Tabela_QE.CD_FORMA_PAGAMENTO = .Fields("CD_FORMA_PAGAMENTO").Value
                        If Not IsDBNull(.Fields("CD_FRETE").Value) Then Tabela_QE.CD_FRETE = .Fields("CD_FRETE").Value
                        If Not IsDBNull(.Fields("CD_STATUS").Value) Then Tabela_QE.CD_STATUS = .Fields("CD_STATUS").Value
                        If Not IsDBNull(.Fields("DT_EMISSAO").Value) Then Tabela_QE.DT_EMISSAO = .Fields("DT_EMISSAO").Value
                        If Not IsDBNull(.Fields("DT_ENTRADA").Value) Then Tabela_QE.DT_ENTRADA = .Fields("DT_ENTRADA").Value
                        If Not IsDBNull(.Fields("DS_ESPECIE").Value) Then Tabela_QE.DS_ESPECIE = .Fields("DS_ESPECIE").Value
                        If Not IsDBNull(.Fields("DS_OBS").Value) Then Tabela_QE.DS_OBS = .Fields("DS_OBS").Value
                        If Not IsDBNull(.Fields("NR_DOCUMENTO").Value) Then Tabela_QE.NR_DOCUMENTO = .Fields("NR_DOCUMENTO").Value
                        If Not IsDBNull(.Fields("DS_SERIE").Value) Then Tabela_QE.DS_SERIE = .Fields("DS_SERIE").Value
                        If Not IsDBNull(.Fields("DS_SUBSERIE").Value) Then Tabela_QE.DS_SUBSERIE = .Fields("DS_SUBSERIE").Value
                        If Not IsDBNull(.Fields("NR_PLACA").Value) Then Tabela_QE.NR_PLACA = .Fields("NR_PLACA").Value
                        If Not IsDBNull(.Fields("NR_CHAVE_NFE").Value) Then Tabela_QE.NR_CHAVE_NFE = .Fields("NR_CHAVE_NFE").Value
                        If Not IsDBNull(.Fields("VL_FRETENF").Value) Then Tabela_QE.VL_FRETENF = .Fields("VL_FRETENF").Value
                        If Not IsDBNull(.Fields("VL_FRETEAP").Value) Then Tabela_QE.VL_FRETEAP = .Fields("VL_FRETEAP").Value
                        If Not IsDBNull(.Fields("VL_SEGURO").Value) Then Tabela_QE.VL_SEGURO = .Fields("VL_SEGURO").Value
                        If Not IsDBNull(.Fields("VL_OUTRAS").Value) Then Tabela_QE.VL_OUTRAS = .Fields("VL_OUTRAS").Value
                        If Not IsDBNull(.Fields("VL_DESCONTO").Value) Then Tabela_QE.VL_DESCONTO = .Fields("VL_DESCONTO").Value
                        If Not IsDBNull(.Fields("CD_SINTEGRA").Value) Then Tabela_QE.CD_SINTEGRA = .Fields("CD_SINTEGRA").Value
                        ' The object is added first and only then replaced, so each list entry
                        ' holds one row's values and the next row starts from clean defaults
                        ' instead of inheriting values from the previous row.
                        Lista_Notas_Compras.Add(Tabela_QE)
                        Tabela_QE = New Notas_Compras_QE
                        ' MoveNext advances the cursor until EOF; without it the loop would add
                        ' the same row forever.
                        .MoveNext()
                    Loop
                End If
                ' Closing and clearing the shared field leaves TbPesquisa_Dados free for the next
                ' loader to create its own recordset.
                .Close()
                TbPesquisa_Dados = Nothing
            End With
        Catch ex As Exception
            ' Here the error is reported first and the recordset is cleaned up afterward, the
            ' reverse of the order in the other loaders.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
            ' State is tested as a bit mask because ADO can combine adStateOpen with other flags
            ' such as fetching or executing.
            If TbPesquisa_Dados IsNot Nothing AndAlso (TbPesquisa_Dados.State And ObjectStateEnum.adStateOpen) <> 0 Then TbPesquisa_Dados.Close()
            TbPesquisa_Dados = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Loads note items into Lista_Notas_Compras_Itens; each item is tied to its header only
    ''' through CD_ENTRADA, and no link to the header list is built here.
    ''' </summary>
    Private Sub Get_Notas_Compras_Itens()
        Try
            Dim Tabela_QE As New Notas_Compras_Itens_QE
            Lista_Notas_Compras_Itens = New List(Of Notas_Compras_Itens_QE)
            TbPesquisa_Dados = New Recordset
            Variaveis.st_Status.Text = "Aguarde... Carregando Notas Emitidas Itens - PE."
            Application.DoEvents()
            Dim SQL As String = String.Empty
            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Only rows whose X_REGISTRO_EXCLUIDO is 0 are loaded.
                SQL = "SELECT * FROM DBO.TBL_NOTAS_ENTRADAS_ITENS WHERE X_REGISTRO_EXCLUIDO = 0"
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' As with headers, CD_ENTRADA is copied unconditionally while every other
                        ' column is copied only when it is not DBNull.
                        Tabela_QE.CD_ENTRADA = .Fields("CD_ENTRADA").Value
                        If Not IsDBNull(.Fields("CD_ITEM").Value) Then Tabela_QE.CD_ITEM = .Fields("CD_ITEM").Value
                        If Not IsDBNull(.Fields("CD_MATERIAL").Value) Then Tabela_QE.CD_MATERIAL = .Fields("CD_MATERIAL").Value
                        If Not IsDBNull(.Fields("CD_NATUREZA").Value) Then Tabela_QE.CD_NATUREZA = .Fields("CD_NATUREZA").Value
                        If Not IsDBNull(.Fields("DS_MATERIAL").Value) Then Tabela_QE.DS_MATERIAL = .Fields("DS_MATERIAL").Value
                        If Not IsDBNull(.Fields("DS_UNIDADE").Value) Then Tabela_QE.DS_UNIDADE = .Fields("DS_UNIDADE").Value
                        If Not IsDBNull(.Fields("DS_NATUREZA").Value) Then Tabela_QE.DS_NATUREZA = .Fields("DS_NATUREZA").Value
                        If Not IsDBNull(.Fields("DS_OBS").Value) Then Tabela_QE.DS_OBS = .Fields("DS_OBS").Value
                        ' Quantity, unit price and total are each copied as stored; VL_TOTAL is
                        ' not recomputed from NR_QUANTIDADE and VL_UNITARIO.
                        If Not IsDBNull(.Fields("NR_QUANTIDADE").Value) Then Tabela_QE.NR_QUANTIDADE = .Fields("NR_QUANTIDADE").Value
                        If Not IsDBNull(.Fields("VL_UNITARIO").Value) Then Tabela_QE.VL_UNITARIO = .Fields("VL_UNITARIO").Value
                        If Not IsDBNull(.Fields("VL_TOTAL").Value) Then Tabela_QE.VL_TOTAL = .Fields("VL_TOTAL").Value
                        ' The AL_ rate columns and the PR_ percentage columns are likewise copied
                        ' as they are; a null rate leaves the entity's default in place rather
                        ' than a zero read from the source.
                        If Not IsDBNull(.Fields("AL_ICMS").Value) Then Tabela_QE.AL_ICMS = .Fields("AL_ICMS").Value
                        If Not IsDBNull(.Fields("AL_ICMS_SUBST").Value) Then Tabela_QE.AL_ICMS_SUBST = .Fields("AL_ICMS_SUBST").Value
                        If Not IsDBNull(.Fields("AL_MARGEM_SUBST").Value) Then Tabela_QE.AL_MARGEM_SUBST = .Fields("AL_MARGEM_SUBST").Value
                        If Not IsDBNull(.Fields("AL_IPI").Value) Then Tabela_QE.AL_IPI = .Fields("AL_IPI").Value
                        If Not IsDBNull(.Fields("AL_PIS").Value) Then Tabela_QE.AL_PIS = .Fields("AL_PIS").Value
                        If Not IsDBNull(.Fields("AL_COFINS").Value) Then Tabela_QE.AL_COFINS = .Fields("AL_COFINS").Value
                        If Not IsDBNull(.Fields("PR_REDUCAO").Value) Then Tabela_QE.PR_REDUCAO = .Fields("PR_REDUCAO").Value
                        If Not IsDBNull(.Fields("PR_DESCONTO").Value) Then Tabela_QE.PR_DESCONTO = .Fields("PR_DESCONTO").Value
                        ' Each row gets its own object, as in the header loader, so list entries
                        ' do not share field values.
                        Lista_Notas_Compras_Itens.Add(Tabela_QE)
                        Tabela_QE = New Notas_Compras_Itens_QE
                        .MoveNext()
                    Loop
                End If
                .Close()
                TbPesquisa_Dados = Nothing
            End With
        Catch ex As Exception
            ' This cleanup closes the recordset but does not set the field to Nothing; the next
            ' loader replaces it with a new Recordset anyway.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ADODB.ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Loads installments into Lista_Notas_Compras_Parcelas, one object per row with its number,
    ''' due date and amount, linked to the header by CD_ENTRADA.
    ''' </summary>
    Private Sub Get_Notas_Compras_Parcelas()
        Try
            Dim Tabela_QE As New Notas_Compras_Parcelas_QE
            Lista_Notas_Compras_Parcelas = New List(Of Notas_Compras_Parcelas_QE)
            TbPesquisa_Dados = New Recordset
            Variaveis.st_Status.Text = "Aguarde... Carregando Notas Emitidas Parcelas - PE."
            Application.DoEvents()
            Dim SQL As String = String.Empty
            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient
                ' Installments use the same X_REGISTRO_EXCLUIDO = 0 filter as items.
                SQL = "SELECT * FROM DBO.TBL_NOTAS_ENTRADAS_PARCELAS WHERE X_REGISTRO_EXCLUIDO = 0"
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        Tabela_QE.CD_ENTRADA = .Fields("CD_ENTRADA").Value
                        ' A null NR_PARCELA or DT_VENCIMENTO leaves the entity default, so
                        ' installments cannot be assumed to be numbered or dated.
                        If Not IsDBNull(.Fields("NR_PARCELA").Value) Then Tabela_QE.NR_PARCELA = .Fields("NR_PARCELA").Value
                        If Not IsDBNull(.Fields("DT_VENCIMENTO").Value) Then Tabela_QE.DT_VENCIMENTO = .Fields("DT_VENCIMENTO").Value
                        If Not IsDBNull(.Fields("VL_PARCELA").Value) Then Tabela_QE.VL_PARCELA = .Fields("VL_PARCELA").Value
                        ' No ordering is applied in the query, so installments arrive in whatever
                        ' order the source returns them.
                        Lista_Notas_Compras_Parcelas.Add(Tabela_QE)
                        Tabela_QE = New Notas_Compras_Parcelas_QE
                        .MoveNext()
                    Loop
                End If
                .Close()
                TbPesquisa_Dados = Nothing
            End With
        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ADODB.ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the material classification lookup into Lista_Produtos_Classificacao, with code,
    ''' description and optional notes.
    ''' </summary>
    Private Sub Get_Materiais_Classificacao()
        Try
            Dim Tabela_QE As New Materiais_QE_Classificacao
            Lista_Produtos_Classificacao = New List(Of Materiais_QE_Classificacao)
            TbPesquisa_Dados = New Recordset
            Variaveis.st_Status.Text = "Aguarde... Carregando Classificação - PE."
            Application.DoEvents()
            Dim SQL As String = String.Empty
            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient
                SQL = "SELECT * FROM DBO.TBL_MATERIAIS_CLASSIFICACAO"
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' Code and description are copied without IsDBNull checks; only DS_OBS is
                        ' treated as optional.
                        Tabela_QE.CD_CLASSIFICACAO = .Fields("CD_CLASSIFICACAO").Value
                        Tabela_QE.DS_CLASSIFICACAO = .Fields("DS_CLASSIFICACAO").Value
                        If Not IsDBNull(.Fields("DS_OBS").Value) Then Tabela_QE.DS_OBS = .Fields("DS_OBS").Value
                        ' Adding and then creating a new object keeps each classification
                        ' separate, and a null DS_OBS stays at the new object's default.
                        Lista_Produtos_Classificacao.Add(Tabela_QE)
                        Tabela_QE = New Materiais_QE_Classificacao
                        .MoveNext()
                    Loop
                End If
                .Close()
                TbPesquisa_Dados = Nothing
            End With
        Catch ex As Exception
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ADODB.ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Loads the material brand lookup into Lista_Produtos_Marca; it follows the same shape as the
    ''' classification loader.
    ''' </summary>
    Private Sub Get_Materiais_Marca()
        Try
            Dim Tabela_QE As New Materiais_QE_Marca
            Lista_Produtos_Marca = New List(Of Materiais_QE_Marca)
            TbPesquisa_Dados = New Recordset
            Variaveis.st_Status.Text = "Aguarde... Carregando Marca - PE."
            Application.DoEvents()
            Dim SQL As String = String.Empty
            With TbPesquisa_Dados
                .ActiveConnection = CnBanco_Box
                .CursorLocation = CursorLocationEnum.adUseClient
                SQL = "SELECT * FROM DBO.TBL_MATERIAIS_MARCA"
                .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                SQL = String.Empty
                If .RecordCount > 0 Then
                    Do While Not .EOF
                        ' CD_MARCA and DS_MARCA are copied unconditionally, while DS_OBS is
                        ' optional.
                        Tabela_QE.CD_MARCA = .Fields("CD_MARCA").Value
                        Tabela_QE.DS_MARCA = .Fields("DS_MARCA").Value
                        If Not IsDBNull(.Fields("DS_OBS").Value) Then Tabela_QE.DS_OBS = .Fields("DS_OBS").Value
                        Lista_Produtos_Marca.Add(Tabela_QE)
                        Tabela_QE = New Materiais_QE_Marca
                        .MoveNext()
                    Loop
                End If
                ' As in every loader, the recordset is closed inside the Try so the shared field
                ' is released before the next loader runs.
                .Close()
                TbPesquisa_Dados = Nothing
            End With
        Catch ex As Exception
            ' On failure the recordset is closed only if it opened, and the error is reported
            ' under this method's name.
            If TbPesquisa_Dados IsNot Nothing AndAlso TbPesquisa_Dados.State = ADODB.ObjectStateEnum.adStateOpen Then TbPesquisa_Dados.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

End Class
