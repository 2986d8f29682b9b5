' Saves four in-memory lists of transport freight document data (container/seal, invoices, other
' documents and installments) into matching database tables through ADODB. Each method inserts a
' row or updates the existing one. All four methods use the form-level recordset TbGravar_Dados on
' the connection CnBanco. Each one creates the recordset, then closes and reopens it for every
' item with a key query built by Montar_SQL_Gravar, and finally releases it. On failure the
' pending edit is cancelled, the recordset is closed and the message, with the method name, goes
' to Trata_Erros.
Imports ADODB

Partial Public Class frm_Importar_Mivorio_Box
    Inherits Form


#Region "Importções Transportes"

    ''' <summary>
    ''' Inserts or updates container/seal rows keyed by the pair CD_CONHECIMENTO and CD_ITEM, one
    ''' row per item of Lista_Conhecimento_Transporte_Container_Lacre.
    ''' </summary>
    Private Sub Gravar_Conhecimento_Transporte_Container_Lacre()

        Try
            ' A new recordset is created on each call, so nothing left over from another save
            ' method carries into this loop.
            TbGravar_Dados = New Recordset
            st_Status.Text = "Aguarde... Gravando Conhecimento de Transporte - Container/Lacre."
            ' DoEvents lets the status label repaint before the loop holds the UI thread for the
            ' whole list.
            Application.DoEvents()

            Dim SQL_Prod As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount return the real number of matched rows,
                ' which the insert-or-update test below depends on.
                .CursorLocation = CursorLocationEnum.adUseClient
                For Each This_Itm In Lista_Conhecimento_Transporte_Container_Lacre
                    ' State 1 is adStateOpen, so the previous item's result is closed before the
                    ' recordset is reopened with a new query.
                    If .State = 1 Then .Close()

                    ' Key values are joined straight into the filter text. For example,
                    ' CD_CONHECIMENTO 15 and CD_ITEM 2 give "CD_CONHECIMENTO = 15 AND CD_ITEM =
                    ' 2".
                    SQL_Prod = Montar_SQL_Gravar("TBL_TRANSPORTES_CONHECIMENTO_FRETE_CONTAINER_LACRE", "CD_CONHECIMENTO = " & This_Itm.CD_CONHECIMENTO & " AND " & "CD_ITEM = " & This_Itm.CD_ITEM, False)
                    .Open(SQL_Prod, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    SQL_Prod = String.Empty
                    ' No matching row means AddNew, and only then are the key columns set.
                    ' Otherwise the cursor sits on the first matched row and its columns are
                    ' overwritten, leaving the keys unchanged.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CONHECIMENTO").Value = This_Itm.CD_CONHECIMENTO
                        .Fields("CD_ITEM").Value = This_Itm.CD_ITEM
                    End If
                    ' Both user columns are set to 0 on inserts and updates alike.
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    ' Blank or whitespace-only text is skipped. An update then keeps the stored
                    ' value, and an insert leaves the column to the database default.
                    If Trim(This_Itm.NR_CONTAINER) <> "" Then
                        .Fields("NR_CONTAINER").Value = This_Itm.NR_CONTAINER
                    End If
                    If Trim(This_Itm.NR_LACRE) <> "" Then
                        .Fields("NR_LACRE").Value = This_Itm.NR_LACRE
                    End If
                    ' Only values that IsDate accepts are written, so an empty or malformed date
                    ' never reaches the column.
                    If IsDate(This_Itm.DT_ENTREGA_PREVISTA) Then
                        .Fields("DT_ENTREGA_PREVISTA").Value = This_Itm.DT_ENTREGA_PREVISTA
                    End If
                    .Fields("DT_CADASTRO").Value = This_Itm.DT_CADASTRO
                    .Fields("DT_ATUALIZACAO").Value = This_Itm.DT_ATUALIZACAO
                    ' Each item is committed on its own. An exception later in the list leaves the
                    ' earlier rows saved and skips the rest.
                    .Update()
                Next This_Itm
                If .State = 1 Then .Close()
            End With

            ' The shared field is cleared so the catch block of a later call does not find a stale
            ' recordset.
            TbGravar_Dados = Nothing

        Catch ex As Exception
            ' CancelUpdate discards a half-filled AddNew or edit before Close, because closing
            ' with a pending change would raise another error inside the handler.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            ' The handler receives the exception text plus the current method's name, so the log
            ' shows which save stage failed.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates invoice rows keyed by CD_CONHECIMENTO and CD_ITEM, following the same
    ''' open-test-fill-update cycle as the container/seal save.
    ''' </summary>
    Private Sub Gravar_Conhecimento_Transporte_Notas_Fiscais()

        Try
            TbGravar_Dados = New Recordset
            st_Status.Text = "Aguarde... Gravando Conhecimento de Transporte - Notas-Fiscais."
            Application.DoEvents()

            Dim SQL_Prod As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                For Each This_Itm In Lista_Conhecimento_Transporte_Notas_Fiscais
                    If .State = 1 Then .Close()

                    SQL_Prod = Montar_SQL_Gravar("TBL_TRANSPORTES_CONHECIMENTO_FRETE_NOTAS_FISCAIS", "CD_CONHECIMENTO = " & This_Itm.CD_CONHECIMENTO & " AND " & "CD_ITEM = " & This_Itm.CD_ITEM, False)
                    .Open(SQL_Prod, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    SQL_Prod = String.Empty
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CONHECIMENTO").Value = This_Itm.CD_CONHECIMENTO
                        .Fields("CD_ITEM").Value = This_Itm.CD_ITEM
                    End If
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    ' CD_ORIGEM is written on every pass, with no blank check, unlike most of the
                    ' text columns here.
                    .Fields("CD_ORIGEM").Value = This_Itm.CD_ORIGEM
                    If Trim(This_Itm.CD_UNIDADE) <> "" Then
                        .Fields("CD_UNIDADE").Value = This_Itm.CD_UNIDADE
                    End If
                    If Trim(This_Itm.DS_ENTIDADE) <> "" Then
                        .Fields("DS_ENTIDADE").Value = This_Itm.DS_ENTIDADE
                    End If
                    If Trim(This_Itm.DS_CFOP) <> "" Then
                        .Fields("DS_CFOP").Value = This_Itm.DS_CFOP
                    End If
                    If Trim(This_Itm.DS_MEDIDA) <> "" Then
                        .Fields("DS_MEDIDA").Value = This_Itm.DS_MEDIDA
                    End If
                    If Trim(This_Itm.DS_MARCA) <> "" Then
                        .Fields("DS_MARCA").Value = This_Itm.DS_MARCA
                    End If
                    If Trim(This_Itm.DS_LOCAL) <> "" Then
                        .Fields("DS_LOCAL").Value = This_Itm.DS_LOCAL
                    End If
                    If Trim(This_Itm.DS_UF) <> "" Then
                        .Fields("DS_UF").Value = This_Itm.DS_UF
                    End If
                    If Trim(This_Itm.DS_PRODUTO_PREDOMINANTE) <> "" Then
                        .Fields("DS_PRODUTO_PREDOMINANTE").Value = This_Itm.DS_PRODUTO_PREDOMINANTE
                    End If
                    ' Emission date follows the same IsDate rule, while DT_CADASTRO and
                    ' DT_ATUALIZACAO below are assigned as they come.
                    If IsDate(This_Itm.DT_EMISSAO) Then
                        .Fields("DT_EMISSAO").Value = This_Itm.DT_EMISSAO
                    End If
                    .Fields("DT_CADASTRO").Value = This_Itm.DT_CADASTRO
                    .Fields("DT_ATUALIZACAO").Value = This_Itm.DT_ATUALIZACAO
                    If Trim(This_Itm.NR_DOCUMENTO) <> "" Then
                        .Fields("NR_DOCUMENTO").Value = This_Itm.NR_DOCUMENTO
                    End If
                    ' CDbl parses the value, and the result is turned back into text in the
                    ' current culture before each comma becomes a dot. Under a comma-decimal
                    ' culture, 12.5 becomes "12,5" and then "12.5". A value that CDbl can't
                    ' convert throws, which ends the whole loop in the catch block.
                    .Fields("NR_PESO").Value = Replace(CDbl(This_Itm.NR_PESO), ",", ".")
                    .Fields("NR_QUANTIDADE").Value = Replace(CDbl(This_Itm.NR_QUANTIDADE), ",", ".")
                    If Trim(This_Itm.NR_ROMANEIO) <> "" Then
                        .Fields("NR_ROMANEIO").Value = This_Itm.NR_ROMANEIO
                    End If
                    If Trim(This_Itm.NR_PEDIDO) <> "" Then
                        .Fields("NR_PEDIDO").Value = This_Itm.NR_PEDIDO
                    End If
                    If Trim(This_Itm.NR_CHAVE_NFE) <> "" Then
                        .Fields("NR_CHAVE_NFE").Value = This_Itm.NR_CHAVE_NFE
                    End If
                    If Trim(This_Itm.NR_CPFCNPJ) <> "" Then
                        .Fields("NR_CPFCNPJ").Value = This_Itm.NR_CPFCNPJ
                    End If
                    If Trim(This_Itm.NR_PLACA) <> "" Then
                        .Fields("NR_PLACA").Value = This_Itm.NR_PLACA
                    End If
                    If Trim(This_Itm.PIN_SUFRAMA) <> "" Then
                        .Fields("PIN_SUFRAMA").Value = This_Itm.PIN_SUFRAMA
                    End If
                    ' All six tax and total amounts go through the same CDbl-then-dot conversion
                    ' and are written on every pass, so zero values overwrite stored ones.
                    .Fields("VL_BASE_ICMS").Value = Replace(CDbl(This_Itm.VL_BASE_ICMS), ",", ".")
                    .Fields("VL_BASE_ICMS_SUBST").Value = Replace(CDbl(This_Itm.VL_BASE_ICMS_SUBST), ",", ".")
                    .Fields("Vl_ICMS").Value = Replace(CDbl(This_Itm.Vl_ICMS), ",", ".")
                    .Fields("Vl_ICMS_SUBST").Value = Replace(CDbl(This_Itm.Vl_ICMS_SUBST), ",", ".")
                    .Fields("VL_PRODUTOS").Value = Replace(CDbl(This_Itm.VL_PRODUTOS), ",", ".")
                    .Fields("VL_TOTAL").Value = Replace(CDbl(This_Itm.VL_TOTAL), ",", ".")
                    If Trim(This_Itm.NR_IE) <> "" Then
                        .Fields("NR_IE").Value = This_Itm.NR_IE
                    End If
                    ' CD_SINTEGRA is written on every pass, with no blank check.
                    .Fields("CD_SINTEGRA").Value = This_Itm.CD_SINTEGRA
                    If Trim(This_Itm.NR_CPFCNPJ_DESTINATARIO) <> "" Then
                        .Fields("NR_CPFCNPJ_DESTINATARIO").Value = This_Itm.NR_CPFCNPJ_DESTINATARIO
                    End If
                    ' Commits this invoice row before the next item reopens the recordset.
                    .Update()
                Next This_Itm
                If .State = 1 Then .Close()
            End With

            TbGravar_Dados = Nothing

        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates other-document rows keyed by CD_CONHECIMENTO and CD_ITEM from
    ''' Lista_Conhecimento_Transporte_Outros_Doc.
    ''' </summary>
    Private Sub Gravar_Conhecimento_Transporte_Outros_Doc()

        Try
            TbGravar_Dados = New Recordset
            st_Status.Text = "Aguarde... Gravando Conhecimento de Transporte - Outros Documentos."
            Application.DoEvents()

            Dim SQL_Prod As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                For Each This_Itm In Lista_Conhecimento_Transporte_Outros_Doc
                    If .State = 1 Then .Close()

                    SQL_Prod = Montar_SQL_Gravar("TBL_TRANSPORTES_CONHECIMENTO_FRETE_OUTROS_DOCUMENTOS", "CD_CONHECIMENTO = " & This_Itm.CD_CONHECIMENTO & " AND " & "CD_ITEM = " & This_Itm.CD_ITEM, False)
                    .Open(SQL_Prod, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    SQL_Prod = String.Empty
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CONHECIMENTO").Value = This_Itm.CD_CONHECIMENTO
                        .Fields("CD_ITEM").Value = This_Itm.CD_ITEM
                    End If
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    ' The document type is always written, while the two text columns below are
                    ' skipped when blank.
                    .Fields("CD_TIPO_DOCUMENTO").Value = This_Itm.CD_TIPO_DOCUMENTO
                    If Trim(This_Itm.DS_OUTROS) <> "" Then
                        .Fields("DS_OUTROS").Value = This_Itm.DS_OUTROS
                    End If
                    If Trim(This_Itm.NR_DOCUMENTO) <> "" Then
                        .Fields("NR_DOCUMENTO").Value = This_Itm.NR_DOCUMENTO
                    End If
                    ' Here the emission date is assigned as it comes, without the IsDate test used
                    ' in the invoice save.
                    .Fields("DT_EMISSAO").Value = This_Itm.DT_EMISSAO
                    ' The fiscal value uses the same CDbl and comma-to-dot conversion, so a value
                    ' that can't be parsed ends the loop through the catch block.
                    .Fields("VL_FISCAL").Value = Replace(CDbl(This_Itm.VL_FISCAL), ",", ".")
                    .Fields("DT_CADASTRO").Value = This_Itm.DT_CADASTRO
                    .Fields("DT_ATUALIZACAO").Value = This_Itm.DT_ATUALIZACAO
                    .Update()
                Next This_Itm
                If .State = 1 Then .Close()
            End With

            TbGravar_Dados = Nothing

        Catch ex As Exception
            ' Same cleanup as the other save methods: a pending change is cancelled before the
            ' recordset is closed.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates installment rows. The second key column is NR_PARCELA instead of CD_ITEM.
    ''' </summary>
    Private Sub Gravar_Conhecimento_Transporte_Parcelas()

        Try
            TbGravar_Dados = New Recordset
            st_Status.Text = "Aguarde... Gravando Conhecimento de Transporte - Parcelas."
            Application.DoEvents()

            Dim SQL_Prod As String = String.Empty
            With TbGravar_Dados
                .ActiveConnection = CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient
                For Each This_Itm In Lista_Conhecimento_Transporte_Parcelas
                    If .State = 1 Then .Close()

                    ' For example, CD_CONHECIMENTO 15 and NR_PARCELA 3 select with
                    ' "CD_CONHECIMENTO = 15 AND NR_PARCELA = 3", and a new row gets both values
                    ' set.
                    SQL_Prod = Montar_SQL_Gravar("TBL_TRANSPORTES_CONHECIMENTO_FRETE_PARCELAS", "CD_CONHECIMENTO = " & This_Itm.CD_CONHECIMENTO & " AND " & "NR_PARCELA = " & This_Itm.NR_PARCELA, False)
                    .Open(SQL_Prod, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)
                    SQL_Prod = String.Empty
                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_CONHECIMENTO").Value = This_Itm.CD_CONHECIMENTO
                        .Fields("NR_PARCELA").Value = This_Itm.NR_PARCELA
                    End If
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    ' Due date and amount are written on every pass, and the amount gets the same
                    ' culture-to-dot conversion as the other numeric columns.
                    .Fields("DT_VENCIMENTO").Value = This_Itm.DT_VENCIMENTO
                    .Fields("VL_PARCELA").Value = Replace(CDbl(This_Itm.VL_PARCELA), ",", ".")
                    .Fields("DT_CADASTRO").Value = This_Itm.DT_CADASTRO
                    .Fields("DT_ATUALIZACAO").Value = This_Itm.DT_ATUALIZACAO
                    ' Both description columns keep their stored values on update when the
                    ' incoming text is blank.
                    If Trim(This_Itm.DS_PARCELA_EXTENSO) <> "" Then
                        .Fields("DS_PARCELA_EXTENSO").Value = This_Itm.DS_PARCELA_EXTENSO
                    End If
                    If Trim(This_Itm.DS_INTERVALOS_VENCIMENTOS) <> "" Then
                        .Fields("DS_INTERVALOS_VENCIMENTOS").Value = This_Itm.DS_INTERVALOS_VENCIMENTOS
                    End If
                    .Update()
                Next This_Itm
                If .State = 1 Then .Close()
            End With

            TbGravar_Dados = Nothing

        Catch ex As Exception
            ' A pending installment edit is discarded before the error is reported, and the rows
            ' already committed in this loop stay saved.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub
#End Region

End Class
