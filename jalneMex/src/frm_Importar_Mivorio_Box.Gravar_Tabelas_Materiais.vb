' Copies lists of imported material codes (genders, units, brands, classifications, groups,
' subgroups) and invoice series into SQL Server tables through ADODB, one row at a time. Each
' Gravar_ method follows the same upsert pattern: it opens the form's shared TbGravar_Dados
' recordset filtered by the item's code, adds a row when none matches, overwrites the columns and
' calls Update. Because every method creates, uses and finally clears that one shared recordset
' field, the methods must run one after another and never interleave. Failures are caught per
' method: the open recordset is closed, any pending edit is cancelled and the message goes to
' Trata_Erros, so the caller is not told that the method stopped.
Imports System.Reflection
Imports ADODB

Partial Public Class frm_Importar_Mivorio_Box
    Inherits Form

#Region "TBL_MATERIAIS_GRUPO"

    ''' <summary>
    ''' Upserts each entry of Lista_Produtos_Genero into TBL_MATERIAIS_GENERO, keyed by CD_GENERO;
    ''' an empty list just opens and clears the recordset without touching the table.
    ''' </summary>
    Private Sub Gravar_Materiais_Genero()

        Try

            ' A new Recordset is created on every call, so a previous method's recordset left in
            ' the shared field is replaced rather than reused.
            TbGravar_Dados = New Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Generos Materiais."
            ' Processes pending window messages so the status text is painted before the loop
            ' occupies the UI thread.
            Application.DoEvents()

            Dim Sql As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                ' A client-side cursor is needed for RecordCount to hold the real row count; a
                ' server cursor can report -1, which the <= 0 test below would treat as "no row"
                ' and insert a duplicate.
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each item_grupos As Materiais_QE_Generos In Lista_Produtos_Generos

                    ' State 1 is adStateOpen; the previous item's result must be closed because
                    ' Open on an already open recordset raises an error.
                    If .State = 1 Then .Close()

                    ' Single quotes in the code are doubled so the value stays one SQL string
                    ' literal, e.g. O'X becomes 'O''X'. The last argument is False here; True is
                    ' passed only by the two methods that later run SET IDENTITY_INSERT ... OFF.
                    Sql = Montar_SQL_Gravar("TBL_MATERIAIS_GENERO", "CD_GENERO = '" & Replace(item_grupos.CD_GENERO, "'", "''") & "'", False)

                    ' Dynamic cursor with pessimistic locking, so the matched row is locked for
                    ' editing until Update.
                    .Open(Sql, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    Sql = String.Empty

                    ' Zero rows means the code is new, so a blank row is appended; otherwise the
                    ' first matching row is edited in place.
                    If .RecordCount <= 0 Then
                        .AddNew()
                        ' DT_CADASTRO is written only for new rows, so an existing row keeps its
                        ' original registration date while DT_ATUALIZACAO changes on every import.
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor
                    End If

                    ' The key is written on both paths; for an existing row it is the same value
                    ' the filter matched on.
                    .Fields("CD_GENERO").Value = item_grupos.CD_GENERO
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("DS_GENERO").Value = item_grupos.DS_GENERO
                    ' Blank or whitespace-only notes (Trim of Nothing also yields "") leave DS_OBS
                    ' untouched, so an existing note survives a re-import with no note.
                    If Trim(item_grupos.DS_OBS) <> "" Then
                        .Fields("DS_OBS").Value = item_grupos.DS_OBS
                    End If
                    ' Each item is written individually; an exception here jumps to the Catch,
                    ' skipping all remaining items in the list.
                    .Update()


                Next

                ' Closes the last item's recordset; with an empty list the recordset was never
                ' opened and this does nothing.
                If .State = 1 Then .Close()

            End With


            ' Clearing the shared field marks that no recordset is in use, which the Catch blocks
            ' rely on through their IsNot Nothing test.
            TbGravar_Dados = Nothing

        Catch ex As Exception
            ' The recordset is open only if the failure happened after Open; a failure before that
            ' skips straight to reporting.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                ' Discards the half-filled row of the failing item so Close does not try to keep
                ' an unfinished edit.
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            ' The reported text combines the exception message with this method's name, taken at
            ' run time by reflection.
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Upserts Lista_Produtos_Unidade into TBL_MATERIAIS_UNIDADE by CD_UNIDADE; unlike the gender
    ''' method it never sets DT_CADASTRO, even on new rows.
    ''' </summary>
    Private Sub Gravar_Materiais_Unidade()

        Try

            TbGravar_Dados = New Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Unidade Materiais."
            Application.DoEvents()

            Dim Sql As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each item_grupos As Materiais_QE_Unidade In Lista_Produtos_Unidade


                    If .State = 1 Then .Close()

                    Sql = Montar_SQL_Gravar("TBL_MATERIAIS_UNIDADE", "CD_UNIDADE = '" & Replace(CStr(item_grupos.CD_UNIDADE), "'", "''") & "'", False)

                    .Open(Sql, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    Sql = String.Empty

                    ' New rows get no DT_CADASTRO here, so that column is left to whatever the
                    ' table gives new rows.
                    If .RecordCount <= 0 Then
                        .AddNew()
                    End If

                    .Fields("CD_UNIDADE").Value = item_grupos.CD_UNIDADE

                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("DS_UNIDADE").Value = item_grupos.DS_UNIDADE
                    .Fields("DS_ABREVIATURA").Value = item_grupos.DS_ABREVIATURA

                    If Trim(item_grupos.DS_OBS) <> "" Then
                        .Fields("DS_OBS").Value = item_grupos.DS_OBS
                    End If

                    If Trim(item_grupos.DS_UNIDADE_CTE) <> "" Then
                        .Fields("DS_UNIDADE_CTE").Value = item_grupos.DS_UNIDADE_CTE
                    End If

                    ' The numeric fields arrive as text; blank values are skipped and others go
                    ' through CDbl, which parses with the current culture, e.g. "0,65" becomes
                    ' 0.65 under a comma-decimal culture. Text that does not parse throws and ends
                    ' the whole import of units at this item.
                    If Trim(item_grupos.NR_DOSAGEM) <> "" Then
                        .Fields("NR_DOSAGEM").Value = CDbl(item_grupos.NR_DOSAGEM)
                    End If

                    If Trim(item_grupos.NR_CAPACIDADE) <> "" Then
                        .Fields("NR_CAPACIDADE").Value = CDbl(item_grupos.NR_CAPACIDADE)
                    End If

                    If Trim(item_grupos.NR_FATOR_CONVERSAO) <> "" Then
                        .Fields("NR_FATOR_CONVERSAO").Value = CDbl(item_grupos.NR_FATOR_CONVERSAO)
                    End If

                    If Trim(item_grupos.AL_PIS) <> "" Then
                        .Fields("AL_PIS").Value = CDbl(item_grupos.AL_PIS)
                    End If

                    If Trim(item_grupos.AL_COFINS) <> "" Then
                        .Fields("AL_COFINS").Value = CDbl(item_grupos.AL_COFINS)
                    End If

                    ' X_INTEIRA is copied unconditionally, with no blank check like the optional
                    ' fields above.
                    .Fields("X_INTEIRA").Value = item_grupos.X_INTEIRA

                    .Update()

                Next

                If .State = 1 Then .Close()

            End With


            TbGravar_Dados = Nothing

        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Upserts Lista_Produtos_Marca into TBL_MATERIAIS_MARCA by CD_MARCA, using the same open,
    ''' add-if-missing, overwrite and update cycle.
    ''' </summary>
    Private Sub Gravar_Materiais_Marca()

        Try

            TbGravar_Dados = New Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Marca Materiais."
            Application.DoEvents()

            Dim Sql As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each item_grupos As Materiais_QE_Marca In Lista_Produtos_Marca

                    If .State = 1 Then .Close()

                    Sql = Montar_SQL_Gravar("TBL_MATERIAIS_MARCA", "CD_MARCA = '" & Replace(CStr(item_grupos.CD_MARCA), "'", "''") & "'", False)

                    .Open(Sql, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    Sql = String.Empty

                    ' No DT_CADASTRO is written for new brands; only DT_ATUALIZACAO is stamped
                    ' with the server date.
                    If .RecordCount <= 0 Then
                        .AddNew()
                    End If

                    .Fields("CD_MARCA").Value = item_grupos.CD_MARCA

                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("DS_MARCA").Value = item_grupos.DS_MARCA

                    If Trim(item_grupos.DS_OBS) <> "" Then
                        .Fields("DS_OBS").Value = item_grupos.DS_OBS
                    End If

                    .Update()

                Next

                If .State = 1 Then .Close()

            End With


            TbGravar_Dados = Nothing

        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Upserts Lista_Produtos_Classificacao into TBL_MATERIAIS_CLASSIFICACAO, passing True to
    ''' Montar_SQL_Gravar and closing with SET IDENTITY_INSERT OFF on both the normal and the error
    ''' path.
    ''' </summary>
    Private Sub Gravar_Materiais_Classificacao()

        Try

            TbGravar_Dados = New Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Classificação Materiais."
            Application.DoEvents()

            Dim Sql As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each item_grupos As Materiais_QE_Classificacao In Lista_Produtos_Classificacao

                    If .State = 1 Then .Close()

                    ' True is passed here, unlike the material tables above, and IDENTITY_INSERT
                    ' is switched off once the loop ends.
                    Sql = Montar_SQL_Gravar("TBL_MATERIAIS_CLASSIFICACAO", "CD_CLASSIFICACAO = '" & Replace(CStr(item_grupos.CD_CLASSIFICACAO), "'", "''") & "'", True)

                    .Open(Sql, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    Sql = String.Empty

                    If .RecordCount <= 0 Then
                        .AddNew()
                        ' The code column and DT_CADASTRO are written only when adding, since an
                        ' existing row already carries the matched code.
                        .Fields("CD_CLASSIFICACAO").Value = item_grupos.CD_CLASSIFICACAO
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor
                    End If

                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("DS_CLASSIFICACAO").Value = item_grupos.DS_CLASSIFICACAO

                    If Trim(item_grupos.DS_OBS) <> "" Then
                        .Fields("DS_OBS").Value = item_grupos.DS_OBS
                    End If

                    .Update()

                Next

                ' Runs once after all items, before the recordset is closed; SQL Server allows
                ' IDENTITY_INSERT ON for only one table per session, so leaving it on would block
                ' the same setting for the series table.
                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_MATERIAIS_CLASSIFICACAO OFF")
                If .State = 1 Then .Close()

            End With


            TbGravar_Dados = Nothing

        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            ' Switching IDENTITY_INSERT off is retried after a failure; its own error is swallowed
            ' so that the original exception is still the one reported.
            Try
                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_MATERIAIS_CLASSIFICACAO OFF")
            Catch
            End Try
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Upserts Lista_Produtos_Grupos into TBL_MATERIAIS_GRUPO by CD_GRUPO, overwriting the
    ''' description and stamping DT_ATUALIZACAO each time.
    ''' </summary>
    Private Sub Gravar_Materiais_Grupo()

        Try

            TbGravar_Dados = New Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Grupo Materiais."
            Application.DoEvents()

            Dim Sql As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each item_grupos As Materiais_QE_Grupos In Lista_Produtos_Grupos

                    If .State = 1 Then .Close()

                    ' The filter and the written key both come from CD_GRUPO, so a group whose
                    ' code already exists is updated, never duplicated.
                    Sql = Montar_SQL_Gravar("TBL_MATERIAIS_GRUPO", "CD_GRUPO = '" & Replace(CStr(item_grupos.CD_GRUPO), "'", "''") & "'", False)

                    .Open(Sql, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    Sql = String.Empty

                    If .RecordCount <= 0 Then
                        .AddNew()
                    End If

                    .Fields("CD_GRUPO").Value = item_grupos.CD_GRUPO
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("DS_GRUPO").Value = item_grupos.DS_GRUPO
                    If Trim(item_grupos.DS_OBS) <> "" Then
                        .Fields("DS_OBS").Value = item_grupos.DS_OBS
                    End If
                    .Update()


                Next

                If .State = 1 Then .Close()

            End With


            TbGravar_Dados = Nothing

        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub
    ''' <summary>
    ''' Upserts Lista_Produtos_SubGrupos into TBL_MATERIAIS_SUBGRUPO by CD_SUBGRUPO, including the
    ''' link to its group when one is given.
    ''' </summary>
    Private Sub Gravar_Materiais_SubGrupo()

        Try

            TbGravar_Dados = New Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando SubGrupo Materiais."
            Application.DoEvents()

            Dim Sql As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each item_subgrupos As Materiais_QE_SubGrupo In Lista_Produtos_SubGrupos


                    If .State = 1 Then .Close()

                    Sql = Montar_SQL_Gravar("TBL_MATERIAIS_SUBGRUPO", "CD_SUBGRUPO = '" & Replace(CStr(item_subgrupos.CD_SUBGRUPO), "'", "''") & "'", False)

                    .Open(Sql, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    Sql = String.Empty

                    If .RecordCount <= 0 Then
                        .AddNew()
                    End If

                    .Fields("CD_SUBGRUPO").Value = item_subgrupos.CD_SUBGRUPO
                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    ' A blank CD_GRUPO leaves the existing group link unchanged; on a new row the
                    ' column keeps its default.
                    If Trim(item_subgrupos.CD_GRUPO) <> "" Then
                        .Fields("CD_GRUPO").Value = item_subgrupos.CD_GRUPO
                    End If
                    ' The two CD_CME_ codes follow the same rule: written only when non-blank,
                    ' otherwise the stored values stay.
                    If Trim(item_subgrupos.CD_CME_DUF) <> "" Then
                        .Fields("CD_CME_DUF").Value = item_subgrupos.CD_CME_DUF
                    End If
                    If Trim(item_subgrupos.CD_CME_FUF) <> "" Then
                        .Fields("CD_CME_FUF").Value = item_subgrupos.CD_CME_FUF
                    End If
                    .Fields("DS_SUBGRUPO").Value = item_subgrupos.DS_SUBGRUPO
                    If Trim(item_subgrupos.DS_OBS) <> "" Then
                        .Fields("DS_OBS").Value = item_subgrupos.DS_OBS
                    End If
                    .Update()


                Next

                If .State = 1 Then .Close()

            End With


            TbGravar_Dados = Nothing

        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Upserts Lista_Serie_NF into TBL_EMPRESAS_FILIAIS_SERIE_NOTAS for the current company and
    ''' branch, using True and the IDENTITY_INSERT OFF clean-up like the classification method.
    ''' </summary>
    Private Sub Gravar_Serie_NF()

        Try

            TbGravar_Dados = New Recordset

            Variaveis.st_Status.Text = "Aguarde... Gravando Série NF."
            Application.DoEvents()

            Dim Sql As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = CursorLocationEnum.adUseClient

                For Each item_grupos As Serie_NF_QE In Lista_Serie_NF

                    If .State = 1 Then .Close()

                    ' The row is matched by CD_SERIE alone, not by company or branch, so one
                    ' series code maps to a single row.
                    Sql = Montar_SQL_Gravar("TBL_EMPRESAS_FILIAIS_SERIE_NOTAS", "CD_SERIE = '" & Replace(CStr(item_grupos.CD_SERIE), "'", "''") & "'", True)

                    .Open(Sql, Missing.Value, CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockPessimistic)

                    Sql = String.Empty

                    If .RecordCount <= 0 Then
                        .AddNew()
                        .Fields("CD_SERIE").Value = item_grupos.CD_SERIE
                        .Fields("DT_CADASTRO").Value = Variaveis.Dt_Servidor
                    End If

                    .Fields("CD_USUARIO").Value = 0
                    .Fields("CD_USUARIOAT").Value = 0
                    .Fields("DT_ATUALIZACAO").Value = Variaveis.Dt_Servidor
                    .Fields("DS_SERIE").Value = item_grupos.DS_SERIE

                    ' Company and branch are overwritten on every item, so a matched row ends up
                    ' assigned to the current Variaveis.Codigo_Empresa and Codigo_Filial.
                    .Fields("CD_EMPRESA").Value = Variaveis.Codigo_Empresa
                    .Fields("CD_FILIAL").Value = Variaveis.Codigo_Filial

                    If Trim(item_grupos.DS_SPED) <> "" Then
                        .Fields("DS_SPED").Value = item_grupos.DS_SPED
                    End If

                    If Trim(item_grupos.DS_ESPECIE_NF) <> "" Then
                        .Fields("DS_ESPECIE_NF").Value = item_grupos.DS_ESPECIE_NF
                    End If

                    ' Numbering fields are assigned as text, without CDbl; any conversion is left
                    ' to ADO and the column type, and a failure aborts the remaining series.
                    If Trim(item_grupos.NR_ULTIMA_NOTA) <> "" Then
                        .Fields("NR_ULTIMA_NOTA").Value = item_grupos.NR_ULTIMA_NOTA
                    End If

                    If Trim(item_grupos.NR_SERIE_DANFE) <> "" Then
                        .Fields("NR_SERIE_DANFE").Value = item_grupos.NR_SERIE_DANFE
                    End If

                    If Trim(item_grupos.NR_LOTE_NFSE) <> "" Then
                        .Fields("NR_LOTE_NFSE").Value = item_grupos.NR_LOTE_NFSE
                    End If

                    .Update()

                Next

                ' Same clean-up as for classifications: IDENTITY_INSERT for this table is switched
                ' off once, after the last series.
                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS OFF")

                If .State = 1 Then .Close()

            End With


            TbGravar_Dados = Nothing

        Catch ex As Exception
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            ' Error path repeats the IDENTITY_INSERT OFF, ignoring its failure so the original
            ' error still reaches Trata_Erros.
            Try
                Variaveis.CnBanco.Execute("SET IDENTITY_INSERT DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS OFF")
            Catch
            End Try
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

#End Region

End Class
