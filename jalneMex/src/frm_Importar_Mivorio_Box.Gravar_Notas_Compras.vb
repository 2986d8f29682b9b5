' Copies purchase invoice data from three in-memory lists into the header, item and installment
' tables, with one insert-or-update per list entry. Each Gravar method reuses the form's shared
' TbGravar_Dados recordset on the connection in Variaveis.CnBanco. It opens the row matching the
' entry's key, adds a new row when none is found, overwrites the audit columns and the filled-in
' columns, and saves. The item writer also calls two stored procedures through Executar_Comando
' after each saved row. An exception stops the current list at the failing entry and is reported
' through Procedures.Trata_Erros; rows saved before it remain.
Imports nMivorio.TabOrder.TabTestController
Imports QAssinador.assinadorv14
Imports TalneTix.BD
Imports TalneTix.Entities
Imports TalneTix.Negocios
Imports TalneTix.Repositorio

Imports ADODB


Partial Public Class frm_Importar_Mivorio_Box

#Region "Compras"

    ''' <summary>
    ''' Runs a statement on the shared connection, binding each value in order to the next ?
    ''' placeholder as a trimmed varchar input parameter.
    ''' </summary>
    Private Sub Executar_Comando(ByVal Sql As String, ByVal ParamArray Valores() As Object)
        Dim Comando As New ADODB.Command
        Comando.ActiveConnection = Variaveis.CnBanco
        Comando.CommandType = CommandTypeEnum.adCmdText
        Comando.CommandText = Sql
        For Each Valor As Object In Valores
            ' Every value, including numeric keys, is passed as text after CStr and Trim.
            Dim Texto As String = Trim(CStr(Valor))
            ' The declared size is the trimmed length, kept at 1 or more so an empty value still
            ' has a positive size. For example, " 42 " is sent as "42" with size 2, and an empty
            ' value is sent as "" with size 1.
            Comando.Parameters.Append(Comando.CreateParameter(, DataTypeEnum.adVarChar, ParameterDirectionEnum.adParamInput, Math.Max(1, Texto.Length), Texto))
        Next
        ' Results are not read, and any error raised by the statement propagates to the caller's
        ' Catch.
        Comando.Execute()
    End Sub

    ''' <summary>
    ''' Inserts or updates one header row per entry of Lista_Notas_Compras, keyed by CD_ENTRADA.
    ''' </summary>
    Private Sub Gravar_Notas_Compras()
        Try

            TbGravar_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Notas Emitidas."
            ' DoEvents lets the status bar repaint before the loop keeps the UI thread busy.
            System.Windows.Forms.Application.DoEvents()

            Dim Campos As String = String.Empty

            With TbGravar_Dados

                .ActiveConnection = Variaveis.CnBanco

                ' A client-side cursor makes RecordCount return the real number of rows, and the
                ' insert-or-update test below depends on that count.
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each Registro In Lista_Notas_Compras

                    ' State 1 is adStateOpen, and the recordset from the previous entry must be
                    ' closed before Open can run again.
                    If .State = 1 Then
                        .Close()
                    End If

                    ' CLng turns the key into a number before it is concatenated into the filter.
                    ' A value such as "0042" becomes CD_ENTRADA = 42, and non-numeric text raises
                    ' an error instead of entering the SQL.
                    Campos = Me.Montar_SQL_Gravar("TBL_COMPRAS_NOTAFISCAL_ENTRADA", "CD_ENTRADA = " & CLng(Registro.CD_ENTRADA), True)

                    .Open(Campos, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    Campos = String.Empty

                    ' A count of 0 means no row has this key, so a new row is started. The key and
                    ' creation date are set only here, so an existing row keeps its original
                    ' DT_CADASTRO.
                    If .RecordCount <= 0 Then

                        .AddNew()

                        .Fields("CD_ENTRADA").Value = Registro.CD_ENTRADA
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor

                    End If

                    ' The user codes are always written as 0 and DT_ATUALIZACAO as the server
                    ' date, for new and existing rows alike.
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0

                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("CD_EMPRESA").Value = Variaveis.Codigo_Empresa
                    .Fields("CD_FILIAL").Value = Variaveis.Codigo_Filial

                    ' Each optional column is written only when the source text is not blank, so
                    ' an existing row keeps its stored value for any field the import leaves
                    ' empty.
                    If Trim(Registro.CD_ENTIDADE) <> "" Then
                        .Fields("CD_FORNECEDOR").Value = Registro.CD_ENTIDADE
                    End If

                    If Trim(Registro.CD_TRANSPORTADOR) <> "" Then
                        .Fields("CD_TRANSPORTADOR").Value = Registro.CD_TRANSPORTADOR
                    End If

                    If Trim(Registro.CD_CARTEIRA) <> "" Then
                        .Fields("CD_CARTEIRA").Value = Registro.CD_CARTEIRA
                    End If

                    If Trim(Registro.CD_FORMA_PAGAMENTO) <> "" Then
                        .Fields("CD_FORMA_PAGAMENTO").Value = Registro.CD_FORMA_PAGAMENTO
                    End If

                    If Trim(Registro.CD_FRETE) <> "" Then
                        .Fields("CD_FRETE").Value = Registro.CD_FRETE
                    End If

                    If Trim(Registro.CD_STATUS) <> "" Then
                        .Fields("CD_STATUS").Value = Registro.CD_STATUS
                    End If

                    If Trim(Registro.DT_ENTRADA) <> "" Then
                        .Fields("DT_ENTRADA").Value = Registro.DT_ENTRADA
                    End If

                    If Trim(Registro.DT_EMISSAO) <> "" Then
                        .Fields("DT_EMISSAO").Value = Registro.DT_EMISSAO
                    End If

                    If Trim(Registro.DS_ESPECIE) <> "" Then
                        .Fields("DS_ESPECIE").Value = Registro.DS_ESPECIE
                    End If

                    If Trim(Registro.DS_OBS) <> "" Then
                        .Fields("DS_OBS").Value = Registro.DS_OBS
                    End If

                    If Trim(Registro.NR_DOCUMENTO) <> "" Then
                        .Fields("NR_DOCUMENTO").Value = Registro.NR_DOCUMENTO
                    End If

                    If Trim(Registro.DS_SUBSERIE) <> "" Then
                        .Fields("DS_SUBSERIE").Value = Registro.DS_SUBSERIE
                    End If

                    If Trim(Registro.DS_SERIE) <> "" Then
                        .Fields("DS_SERIE").Value = Registro.DS_SERIE
                    End If

                    If Trim(Registro.NR_PLACA) <> "" Then
                        .Fields("NR_PLACA").Value = Registro.NR_PLACA
                    End If

                    If Trim(Registro.NR_CHAVE_NFE) <> "" Then
                        .Fields("NR_CHAVE_NFE").Value = Registro.NR_CHAVE_NFE
                    End If

                    ' Money values go through CDbl, which follows the current culture's number
                    ' format. Text that does not convert raises an error, and the rest of the list
                    ' is not processed.
                    If Trim(Registro.VL_FRETEAP) <> "" Then
                        .Fields("VL_FRETEAP").Value = CDbl(Registro.VL_FRETEAP)
                    End If

                    If Trim(Registro.VL_FRETENF) <> "" Then
                        .Fields("VL_FRETENF").Value = CDbl(Registro.VL_FRETENF)
                    End If

                    If Trim(Registro.VL_SEGURO) <> "" Then
                        .Fields("VL_SEGURO").Value = CDbl(Registro.VL_SEGURO)
                    End If

                    If Trim(Registro.VL_OUTRAS) <> "" Then
                        .Fields("VL_OUTRAS").Value = CDbl(Registro.VL_OUTRAS)
                    End If

                    If Trim(Registro.VL_DESCONTO) <> "" Then
                        .Fields("VL_DESCONTO").Value = CDbl(Registro.VL_DESCONTO)
                    End If

                    ' CD_SINTEGRA is also stored as a number through CDbl.
                    If Trim(Registro.CD_SINTEGRA) <> "" Then
                        .Fields("CD_SINTEGRA").Value = CDbl(Registro.CD_SINTEGRA)
                    End If

                    ' Update writes the new or changed row before the next entry closes and
                    ' reopens the recordset.
                    .Update()

                    ' IDENTITY_INSERT is switched off for the header table after every row. SQL
                    ' Server allows it on for only one table per session, so leaving it on would
                    ' block the same setting for other tables on this connection.
                    Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA OFF")

                Next

                ' Closes the last recordset opened in the loop. With an empty list the recordset
                ' was never opened, so State is not 1.
                If .State = 1 Then
                    .Close()
                End If

                TbGravar_Dados = Nothing
            End With
        Catch ex As Exception
            ' Reports the message together with the method's name, and no further entries are
            ' processed.
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                ' CancelUpdate discards a row left half-edited by the failing entry, so Close does
                ' not run with a pending AddNew or edit.
                If TbGravar_Dados.EditMode <> EditModeEnum.adEditNone Then
                    TbGravar_Dados.CancelUpdate()
                End If
                TbGravar_Dados.Close()
            End If
            TbGravar_Dados = Nothing
            ' IDENTITY_INSERT is turned off here too, inside its own Try whose errors are ignored,
            ' so a failure at this point cannot escape the handler.
            Try
                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_COMPRAS_NOTAFISCAL_ENTRADA OFF")
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' Inserts or updates one item row per entry of Lista_Notas_Compras_Itens, keyed by CD_ENTRADA
    ''' and CD_ITEM, and then recomputes taxes and totals through stored procedures.
    ''' </summary>
    Private Sub Gravar_Notas_Compras_Itens()
        Try

            TbGravar_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Notas Emitidas Itens."
            System.Windows.Forms.Application.DoEvents()

            Dim Campos As String = String.Empty

            With TbGravar_Dados

                .ActiveConnection = Variaveis.CnBanco

                .CursorLocation = CursorLocationEnum.adUseClient

                For Each Registro In Lista_Notas_Compras_Itens

                    If .State = 1 Then
                        .Close()
                    End If

                    ' The composite key is built the same way as the header's, but False is passed
                    ' to Montar_SQL_Gravar here, unlike the header call.
                    Campos = Me.Montar_SQL_Gravar("TBL_COMPRAS_NOTAFISCAL_ENTRADA_ITENS", "CD_ENTRADA = " & CLng(Registro.CD_ENTRADA) & " AND CD_ITEM = " & CLng(Registro.CD_ITEM), False)

                    .Open(Campos, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    Campos = String.Empty

                    If .RecordCount <= 0 Then

                        .AddNew()
                        ' Only DT_CADASTRO is set for new rows. CD_ENTRADA is written below for
                        ' every row, and CD_ITEM is written whenever it is not blank.
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor

                    End If

                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0

                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("CD_ENTRADA").Value = Registro.CD_ENTRADA

                    If Trim(Registro.CD_ITEM) <> "" Then
                        .Fields("CD_ITEM").Value = Registro.CD_ITEM
                    End If

                    If Trim(Registro.CD_MATERIAL) <> "" Then
                        .Fields("CD_MATERIAL").Value = Registro.CD_MATERIAL
                    End If

                    If Trim(Registro.CD_NATUREZA) <> "" Then
                        ' CD_NATUREZA and DS_NATUREZA from the source go into the CD_CME and
                        ' DS_CME columns.
                        .Fields("CD_CME").Value = Registro.CD_NATUREZA
                    End If

                    If Trim(Registro.DS_MATERIAL) <> "" Then
                        .Fields("DS_MATERIAL").Value = Registro.DS_MATERIAL
                    End If

                    ' DS_UNIDADE has no blank check, so an empty unit replaces any stored value.
                    .Fields("DS_UNIDADE").Value = Registro.DS_UNIDADE

                    If Trim(Registro.DS_NATUREZA) <> "" Then
                        .Fields("DS_CME").Value = Registro.DS_NATUREZA
                    End If

                    If Trim(Registro.DS_OBS) <> "" Then
                        .Fields("DS_OBS").Value = Registro.DS_OBS
                    End If

                    If Trim(Registro.NR_QUANTIDADE) <> "" Then
                        .Fields("NR_QUANTIDADE").Value = CDbl(Registro.NR_QUANTIDADE)
                    End If

                    If Trim(Registro.VL_UNITARIO) <> "" Then
                        .Fields("VL_UNITARIO").Value = CDbl(Registro.VL_UNITARIO)
                    End If

                    If Trim(Registro.VL_TOTAL) <> "" Then
                        .Fields("VL_TOTAL").Value = CDbl(Registro.VL_TOTAL)
                    End If

                    If Trim(Registro.AL_ICMS) <> "" Then
                        .Fields("AL_ICMS").Value = CDbl(Registro.AL_ICMS)
                    End If

                    If Trim(Registro.AL_ICMS_SUBST) <> "" Then
                        .Fields("AL_ICMS_SUBST").Value = CDbl(Registro.AL_ICMS_SUBST)
                    End If

                    If Trim(Registro.AL_MARGEM_SUBST) <> "" Then
                        .Fields("AL_MARGEM_SUBST").Value = CDbl(Registro.AL_MARGEM_SUBST)
                    End If

                    If Trim(Registro.AL_IPI) <> "" Then
                        .Fields("AL_IPI").Value = CDbl(Registro.AL_IPI)
                    End If

                    If Trim(Registro.AL_PIS) <> "" Then
                        .Fields("AL_PIS").Value = CDbl(Registro.AL_PIS)
                    End If

                    If Trim(Registro.AL_COFINS) <> "" Then
                        .Fields("AL_COFINS").Value = CDbl(Registro.AL_COFINS)
                    End If

                    If Trim(Registro.PR_REDUCAO) <> "" Then
                        .Fields("PR_REDUCAO").Value = CDbl(Registro.PR_REDUCAO)
                    End If

                    .Update()

                    ' Both procedures run once per item after its row is saved, with values bound
                    ' in placeholder order: entry, item, nature and material codes for the tax
                    ' step. The total also runs for each item, so a note with three items is
                    ' totaled three times, the last time after its final item in the list.
                    Me.Executar_Comando("EXEC SP_CALCULA_IMPOSTOS_COMPRAS_NOTA_ENTRADA ?, ?, ?, ?", Registro.CD_ENTRADA, Registro.CD_ITEM, Registro.CD_NATUREZA, Registro.CD_MATERIAL)
                    Me.Executar_Comando("EXEC SP_TOTAL_COMPRAS_NOTAFISCAL_ENTRADA ?", Registro.CD_ENTRADA)

                Next

                If .State = 1 Then
                    .Close()
                End If

                TbGravar_Dados = Nothing
            End With
        Catch ex As Exception
            ' Unlike the header handler, this one leaves TbGravar_Dados assigned after closing it,
            ' and no IDENTITY_INSERT statement runs.
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Inserts or updates one installment row per entry of Lista_Notas_Compras_Parcelas, keyed by
    ''' CD_ENTRADA and NR_PARCELA, with no procedures run afterwards.
    ''' </summary>
    Private Sub Gravar_Notas_Compras_Parcelas()
        Try

            TbGravar_Dados = New ADODB.Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Notas Emitidas Parcelas."
            System.Windows.Forms.Application.DoEvents()

            Dim Campos As String = String.Empty

            With TbGravar_Dados

                .ActiveConnection = Variaveis.CnBanco

                .CursorLocation = CursorLocationEnum.adUseClient

                For Each Registro In Lista_Notas_Compras_Parcelas

                    If .State = 1 Then
                        .Close()
                    End If

                    ' For example, entry 10 and installment 2 give the filter CD_ENTRADA = 10 AND
                    ' NR_PARCELA = 2, passed with False as in the items method.
                    Campos = Me.Montar_SQL_Gravar("TBL_COMPRAS_NOTAFISCAL_ENTRADA_PARCELAS", "CD_ENTRADA = " & CLng(Registro.CD_ENTRADA) & " AND NR_PARCELA = " & CLng(Registro.NR_PARCELA), False)

                    .Open(Campos, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    Campos = String.Empty

                    If .RecordCount <= 0 Then

                        .AddNew()
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor

                    End If

                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0

                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("CD_ENTRADA").Value = Registro.CD_ENTRADA

                    If Trim(Registro.NR_PARCELA) <> "" Then
                        .Fields("NR_PARCELA").Value = Registro.NR_PARCELA
                    End If

                    ' DT_VENCIMENTO is assigned as given, while VL_PARCELA below goes through
                    ' CDbl.
                    If Trim(Registro.DT_VENCIMENTO) <> "" Then
                        .Fields("DT_VENCIMENTO").Value = Registro.DT_VENCIMENTO
                    End If

                    If Trim(Registro.VL_PARCELA) <> "" Then
                        .Fields("VL_PARCELA").Value = CDbl(Registro.VL_PARCELA)
                    End If

                    .Update()

                Next

                If .State = 1 Then
                    .Close()
                End If

                TbGravar_Dados = Nothing
            End With
        Catch ex As Exception
            ' Uses the same cleanup as the items method: any pending edit is cancelled and the
            ' recordset is closed.
            Procedures.Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
        End Try

    End Sub

#End Region

End Class
