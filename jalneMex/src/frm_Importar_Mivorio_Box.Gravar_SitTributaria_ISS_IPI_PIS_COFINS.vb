' Copies three lists of tax situation codes (ISS, IPI and PIS/COFINS) into their database tables
' through ADO, inserting each code that is missing and updating the one that exists. The three
' routines follow the same pattern and share the form-level recordset TbGravar_Dados, which each
' one creates, reuses for every record and releases, so they must run one at a time. For each
' entry, Montar_SQL_Gravar builds the query for the code's row, and the recordset's row count
' decides between AddNew and editing in place. Any exception stops the loop, so records saved
' before the failure stay written and the rest are skipped.
Imports ADODB

Partial Public Class frm_Importar_Mivorio_Box
    Inherits System.Windows.Forms.Form

#Region "Objetos"
#End Region

#Region "Listas"
#End Region


#Region "Gravar sit tributaria iss"

    ''' <summary>
    ''' Writes each entry of Lista_SitTributaria_ISS to TBL_MATERIAIS_SITTRIBUTARIA_ISS, reporting
    ''' progress on the shared status bar.
    ''' </summary>
    Private Sub Gravar_SitTributaria_ISS()
        Try
            TbGravar_Dados = New Recordset
            Variaveis.st_Status.Text = "Aguarde... Gravando Sit. Tributária ISS."
            ' DoEvents lets the status text repaint before the loop holds the UI thread.
            System.Windows.Forms.Application.DoEvents()

            Dim SQL As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                ' The value 3 is adUseClient; a client-side cursor gives a real RecordCount, which
                ' the insert-or-update test below depends on.
                .CursorLocation = 3

                For Each reg In Lista_SitTributaria_ISS
                    ' The same recordset is reopened for every record, so the previous record's
                    ' query must be closed first.
                    If .State = 1 Then .Close()

                    ' For a code of 5 the condition passed is "CD_SITTRIBUTARIA_ISS = 5", so the
                    ' query returns either that one row or nothing.
                    SQL = Montar_SQL_Gravar("TBL_MATERIAIS_SITTRIBUTARIA_ISS", "CD_SITTRIBUTARIA_ISS = " & reg.CD_SITTRIBUTARIA_ISS, False)

                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    SQL = ""
                    ' With no row for the code, AddNew starts an insert; otherwise the fields
                    ' below overwrite the existing row.
                    If .RecordCount <= 0 Then
                        .AddNew()
                    End If
                    '----------------------------------------------------------------------------------
                    .Fields("CD_SITTRIBUTARIA_ISS").Value = reg.CD_SITTRIBUTARIA_ISS
                    ' A blank or all-space description is skipped, so an update keeps the stored
                    ' description and an insert leaves that field unset.
                    If Trim(reg.DS_SITTRIBUTARIA_ISS) <> "" Then .Fields("DS_SITTRIBUTARIA_ISS").Value = reg.DS_SITTRIBUTARIA_ISS
                    ' Each record is written as soon as its fields are set, not batched after the
                    ' loop.
                    .Update()
                Next
                If .State = 1 Then .Close()
            End With
            TbGravar_Dados = Nothing

        Catch ex As Exception
            ' The error is logged first; the inner Try that follows swallows any cleanup failure,
            ' so only the original message is reported.
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
            Try
                If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                    ' CancelUpdate drops a pending AddNew or edit so Close does not try to write a
                    ' half-filled row.
                    If TbGravar_Dados.EditMode <> EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                    TbGravar_Dados.Close()
                End If
            Catch
            End Try
            TbGravar_Dados = Nothing
        End Try
    End Sub

#End Region

#Region "Gravar sit tributaria ipi"

    ''' <summary>
    ''' Writes Lista_SitTributaria_IPI to TBL_MATERIAIS_SITTRIBUTARIA_IPI with the same
    ''' insert-or-update steps as the ISS routine.
    ''' </summary>
    Private Sub Gravar_SitTributaria_IPI()
        Try
            TbGravar_Dados = New Recordset
            Variaveis.st_Status.Text = "Aguarde... Gravando Sit. Tributária IPI."
            System.Windows.Forms.Application.DoEvents()

            Dim SQL As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = 3

                For Each reg In Lista_SitTributaria_IPI
                    If .State = 1 Then .Close()

                    SQL = Montar_SQL_Gravar("TBL_MATERIAIS_SITTRIBUTARIA_IPI", "CD_SITTRIBUTARIA_IPI = " & reg.CD_SITTRIBUTARIA_IPI, False)

                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    SQL = ""
                    If .RecordCount <= 0 Then
                        .AddNew()
                    End If
                    '----------------------------------------------------------------------------------
                    .Fields("CD_SITTRIBUTARIA_IPI").Value = reg.CD_SITTRIBUTARIA_IPI
                    If Trim(reg.DS_SITTRIBUTARIA_IPI) <> "" Then .Fields("DS_SITTRIBUTARIA_IPI").Value = reg.DS_SITTRIBUTARIA_IPI
                    .Update()
                Next
                If .State = 1 Then .Close()
            End With
            TbGravar_Dados = Nothing

        Catch ex As Exception
            ' Here the recordset is cancelled and closed before the error is logged, and this
            ' cleanup has no inner Try of its own.
            If TbGravar_Dados IsNot Nothing AndAlso TbGravar_Dados.State = 1 Then
                If TbGravar_Dados.EditMode <> ADODB.EditModeEnum.adEditNone Then TbGravar_Dados.CancelUpdate()
                TbGravar_Dados.Close()
            End If
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Gravar sit tributaria pis cofins"

    ''' <summary>
    ''' Writes Lista_SitTributaria_PIS_COFINS to TBL_MATERIAIS_SITTRIBUTARIA_PIS_COFINS following
    ''' the same pattern as the IPI routine, including its cleanup order.
    ''' </summary>
    Private Sub Gravar_SitTributaria_PIS_COFINS()
        Try
            TbGravar_Dados = New Recordset
            Variaveis.st_Status.Text = "Aguarde... Gravando Sit. Tributária Pis Cofins."
            System.Windows.Forms.Application.DoEvents()

            Dim SQL As String = String.Empty

            With TbGravar_Dados
                .ActiveConnection = Variaveis.CnBanco
                .CursorLocation = 3

                For Each reg In Lista_SitTributaria_PIS_COFINS
                    If .State = 1 Then .Close()

                    SQL = Montar_SQL_Gravar("TBL_MATERIAIS_SITTRIBUTARIA_PIS_COFINS", "CD_SITTRIBUTARIA_PIS_COFINS = " & reg.CD_SITTRIBUTARIA_PIS_COFINS, False)

                    .Open(SQL, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockOptimistic)
                    SQL = ""
                    If .RecordCount <= 0 Then
                        .AddNew()
                    End If
                    '----------------------------------------------------------------------------------
                    .Fields("CD_SITTRIBUTARIA_PIS_COFINS").Value = reg.CD_SITTRIBUTARIA_PIS_COFINS
                    ' As in the other routines, a blank description leaves the stored value
                    ' unchanged.
                    If Trim(reg.DS_SITTRIBUTARIA_PIS_COFINS) <> "" Then .Fields("DS_SITTRIBUTARIA_PIS_COFINS").Value = reg.DS_SITTRIBUTARIA_PIS_COFINS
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
            Call Trata_Erros(ex.Message + vbNewLine + "Natureza do Evento: " + System.Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

#End Region

End Class
