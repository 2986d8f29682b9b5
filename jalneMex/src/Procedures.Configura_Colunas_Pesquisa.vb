' Keeps a per-user record in TBL_CONFIGURACOES_PESQUISAS of which DataGridView columns on a search
' form are visible, and applies that record to the form's grids. It reads the rows for the form's
' Name and Codigo_Usuario. With no rows, it saves one row per currently visible column and reads
' them back. With rows, it compares the stored total column count with the form's current total.
' On a mismatch it rebuilds the rows, carrying the old visibility flags across by column name; on
' a match it only applies the stored flags.
Imports System.Reflection

Partial Public Module Procedures


    ''' <summary>
    ''' Only DataGridView controls directly in the form's Controls collection are seen, so grids
    ''' inside panels or other containers are never counted, saved or changed.
    ''' </summary>
    Private Sub Configura_Colunas_Pesquisa(ByVal Formulario As System.Windows.Forms.Form)
        Try
            ' Total column count over every top-level grid on the form, visible or not; it is
            ' stored in NR_COLUNAS and later compared to detect that the form's grids changed.
            Dim NR_Colunus As Long = 0
            ' Never changes, so every inserted row gets X_VISIVEL = 1.
            Dim NR_Indice As Long = 1
            ' Holds CD_INDICE_COLUNA, which is the column's position within its own grid, not
            ' across the whole form.
            Dim NR_Coluna As Integer = 0

            ' Module-level field set before any query, since every statement below keys on its
            ' Name together with Codigo_Usuario.
            Formulario_Pesquisa = Formulario
            st_Status.Text = "Aguarde... Buscando Configurações da Colunas."
            ' Lets the status label repaint before the blocking database work starts.
            Application.DoEvents()

            Dim RS As New ADODB.Recordset
            With RS
                .ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount below an actual count instead of -1.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClientBatch
                Dim SQL As String = "SELECT * FROM DBO.TBL_CONFIGURACOES_PESQUISAS WHERE (DS_FORM_PESQUISA = '" + Formulario_Pesquisa.Name + "')" + _
                                    " AND (CD_CODUSUARIO = " + CStr(Codigo_Usuario) + ")"
                .Open(SQL, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                SQL = String.Empty

                ' No rows yet for this form and user, so the current layout is saved as the
                ' starting configuration.
                If .RecordCount = 0 Then

                    ' Controle_Tela is typed Object and tested by TypeName, so ColumnCount and
                    ' Columns are resolved at run time through late binding.
                    For Each Controle_Tela As Object In Formulario_Pesquisa.Controls
                        If TypeName(Controle_Tela) = "DataGridView" Then
                            For y As Integer = 0 To Controle_Tela.ColumnCount - 1
                                NR_Colunus += 1
                            Next
                        End If
                    Next

                    ' Only columns visible at this moment get a row, and hidden columns are never
                    ' touched when settings are applied later. Example: one grid with columns 0–4
                    ' and column 3 hidden gives four rows, with CD_INDICE_COLUNA 0, 1, 2 and 4,
                    ' each with NR_COLUNAS = 5.
                    For Each Controle_Tela As Object In Formulario_Pesquisa.Controls
                        If TypeName(Controle_Tela) = "DataGridView" Then
                            For y As Integer = 0 To Controle_Tela.ColumnCount - 1
                                If Controle_Tela.Columns(y).Visible = True Then
                                    st_Status.Text = "Aguarde... Gravando Configurações da Colunas."
                                    Application.DoEvents()

                                    CnBanco.Execute("INSERT INTO DBO.TBL_CONFIGURACOES_PESQUISAS(    CD_CODUSUARIO,          CD_INDICE_COLUNA,  DS_FORM_PESQUISA,                   DS_COLUNA,                             DS_COLUNA_DATA_PROPERTY,                            X_VISIVEL,            NR_COLUNAS,                 DS_COLUNA_HEADER)VALUES                                     (" + CStr(Codigo_Usuario) + ", " + _
                                                    CStr(y) + ", '" + _
                                                    CStr(Formulario_Pesquisa.Name) + "', '" + _
                                                    Controle_Tela.Columns(y).Name + "', '" + _
                                                    Replace(Controle_Tela.Columns(y).DataPropertyName, "'", "''") + "', " + _
                                                    CStr(NR_Indice) + ",    " + _
                                                    CStr(NR_Colunus) + ", '" + _
                                                    Replace(Controle_Tela.Columns(y).HeaderText, "'", "''") + "')")
                                End If
                            Next
                        End If
                    Next

                    ' Reopens the recordset so the apply loop reads back exactly what was just
                    ' inserted.
                    If .State = 1 Then .Close()
                    SQL = "SELECT * FROM DBO.TBL_CONFIGURACOES_PESQUISAS WHERE (DS_FORM_PESQUISA = '" + Formulario_Pesquisa.Name + "')" + _
                                        " AND (CD_CODUSUARIO = " + CStr(Codigo_Usuario) + ")"
                    .Open(SQL, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                    SQL = String.Empty

                    If .RecordCount > 0 Then
                        For Each Controle_Tela As Object In Formulario_Pesquisa.Controls
                            If TypeName(Controle_Tela) = "DataGridView" Then
                                ' The same recordset is walked once per grid, so MoveFirst rewinds
                                ' it. A row is applied only when its index exists in this grid and
                                ' the column there has the stored name. This stops a row saved
                                ' from another grid from changing the wrong column.
                                .MoveFirst()
                                Do While Not .EOF
                                    NR_Coluna = .Fields("CD_INDICE_COLUNA").Value
                                    ' Rows whose index is past this grid's last column, or that name
                                    ' another column, are skipped rather than raising an out-of-range error.
                                    If Not NR_Coluna > (Controle_Tela.Columns.Count - 1) AndAlso Controle_Tela.Columns(NR_Coluna).Name = CStr(.Fields("DS_COLUNA").Value) Then
                                        ' A stored 1 shows the column and a stored 0 hides it.
                                        If .Fields("X_VISIVEL").Value = True Then
                                            Controle_Tela.Columns(NR_Coluna).Visible = True
                                        Else
                                            Controle_Tela.Columns(NR_Coluna).Visible = False
                                        End If
                                    End If
                                    .MoveNext()
                                Loop
                            End If
                        Next
                    End If

                Else ' Atualiza as Colunas Eliminando as Consultas que não Existem mais

                    ' Recounts the current columns the same way as the first-run branch, so the
                    ' total is comparable with the stored one.
                    For Each Controle_Tela As Object In Formulario_Pesquisa.Controls
                        If TypeName(Controle_Tela) = "DataGridView" Then
                            For y As Integer = 0 To Controle_Tela.ColumnCount - 1
                                NR_Colunus += 1
                            Next
                        End If
                    Next

                    ' Reads NR_COLUNAS from the first row, which works because all rows of one
                    ' save carry the same value. Example: the rows were saved with 5 columns and a
                    ' sixth column was added to the grid, so 5 <> 6 triggers the rebuild.
                    If .Fields("NR_COLUNAS").Value <> NR_Colunus Then
                        st_Status.Text = "Aguarde... Pesquisa Configuração da Pesquisa."
                        Application.DoEvents()
                        ' Reopens the recordset to walk the stored rows from the start and collect
                        ' their flags before they are deleted.
                        If .State = 1 Then .Close()
                        SQL = "SELECT * FROM DBO.TBL_CONFIGURACOES_PESQUISAS WHERE (DS_FORM_PESQUISA = '" + Formulario_Pesquisa.Name + "')" + _
                                            " AND (CD_CODUSUARIO = " + CStr(Codigo_Usuario) + ")"
                        .Open(SQL, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        SQL = String.Empty

                        Dim SQL_Configura_Ativas As String = ""
                        Dim SQL_Configura_Desativada As String = ""

                        If .RecordCount > 0 Then
                            Do While Not .EOF
                                ' Adds one UPDATE per stored column, keyed by DS_COLUNA, that puts
                                ' that column's saved flag back after the reinsert.
                                ' Convert.ToInt32 turns the flag into 0 or 1 in the SQL text.
                                SQL_Configura_Ativas += "UPDATE DBO.TBL_CONFIGURACOES_PESQUISAS" + _
                                                        " SET X_VISIVEL = " + CStr(Convert.ToInt32(.Fields("X_VISIVEL").Value)) + _
                                                        " WHERE (DS_FORM_PESQUISA = '" + Formulario_Pesquisa.Name + "')" + _
                                                        " AND (CD_CODUSUARIO = " + CStr(Codigo_Usuario) + ")" + _
                                                        " AND (DS_COLUNA = '" & .Fields("DS_COLUNA").Value & "')" & vbCrLf
                                ' Builds a single UPDATE that hides every column whose name is not
                                ' in the stored set. Example: stored columns A and B give "... AND
                                ' (DS_COLUNA <> 'A') AND (DS_COLUNA <> 'B')", so a newly added
                                ' column C ends up hidden.
                                If SQL_Configura_Desativada = "" Then
                                    SQL_Configura_Desativada += "UPDATE DBO.TBL_CONFIGURACOES_PESQUISAS" + _
                                                                " SET X_VISIVEL = 0" + _
                                                                " WHERE (DS_FORM_PESQUISA = '" + Formulario_Pesquisa.Name + "')" + _
                                                                " AND (CD_CODUSUARIO = " + CStr(Codigo_Usuario) + ")" + _
                                                                " AND (DS_COLUNA <> '" & .Fields("DS_COLUNA").Value & "') " & vbCrLf
                                Else
                                    SQL_Configura_Desativada += "AND (DS_COLUNA <> '" & .Fields("DS_COLUNA").Value & "')" & vbCrLf
                                End If
                                .MoveNext()
                            Loop
                        End If

                        st_Status.Text = "Aguarde... Excluindo Configuração da Atuais da Pesquisa."
                        Application.DoEvents()
                        ' The old rows are removed only after their flags are copied into the two
                        ' statements above. The inserts below start over with new indexes and the
                        ' new count.
                        CnBanco.Execute("DELETE DBO.TBL_CONFIGURACOES_PESQUISAS" + _
                                        " WHERE CD_CODUSUARIO = " + CStr(Codigo_Usuario) + _
                                        " AND DS_FORM_PESQUISA = '" + Formulario_Pesquisa.Name + "'")

                        ' Same insert as the first-run branch, now storing the new NR_Colunus, so
                        ' the next call finds the counts equal and skips the rebuild.
                        For Each Controle_Tela As Object In Formulario_Pesquisa.Controls
                            If TypeName(Controle_Tela) = "DataGridView" Then
                                For y As Integer = 0 To Controle_Tela.ColumnCount - 1
                                    If Controle_Tela.Columns(y).Visible = True Then
                                        st_Status.Text = "Aguarde... Gravando Configurações da Colunas."
                                        Application.DoEvents()

                                        CnBanco.Execute("INSERT INTO DBO.TBL_CONFIGURACOES_PESQUISAS(    CD_CODUSUARIO,          CD_INDICE_COLUNA,  DS_FORM_PESQUISA,                   DS_COLUNA,                              DS_COLUNA_DATA_PROPERTY,                           X_VISIVEL,         NR_COLUNAS,          DS_COLUNA_HEADER)VALUES                                     (" + CStr(Codigo_Usuario) + ", " + _
                                                        CStr(y) + ", '" + _
                                                        CStr(Formulario_Pesquisa.Name) + "', '" + _
                                                        Controle_Tela.Columns(y).Name + "', '" + _
                                                        Replace(Controle_Tela.Columns(y).DataPropertyName, "'", "''") + "', " + _
                                                        CStr(NR_Indice) + ", " + _
                                                        CStr(NR_Colunus) + ", '" + _
                                                        Replace(Controle_Tela.Columns(y).HeaderText, "'", "''") + "')")
                                    End If
                                Next
                            End If
                        Next
                        st_Status.Text = "Aguarde... Restaurando Configurações da Pesquisa."
                        Application.DoEvents()
                        ' Order matters here. All rows are first set visible, then each saved
                        ' per-name flag is restored, then columns absent from the old set are
                        ' hidden. A column whose name survived keeps its old choice even if its
                        ' index moved.
                        CnBanco.Execute("UPDATE DBO.TBL_CONFIGURACOES_PESQUISAS" + _
                                              " SET X_VISIVEL = 1" + _
                                              " WHERE (DS_FORM_PESQUISA = '" + Formulario_Pesquisa.Name + "') AND (CD_CODUSUARIO = " + CStr(Codigo_Usuario) + ")")
                        CnBanco.Execute(SQL_Configura_Ativas)
                        CnBanco.Execute(SQL_Configura_Desativada)

                        ' Reopens the recordset to apply the rebuilt rows with the same
                        ' index-and-name match used elsewhere.
                        If .State = 1 Then .Close()
                        SQL = "SELECT * FROM DBO.TBL_CONFIGURACOES_PESQUISAS WHERE (DS_FORM_PESQUISA = '" + Formulario_Pesquisa.Name + "')" + _
                                            " AND (CD_CODUSUARIO = " + CStr(Codigo_Usuario) + ")"
                        .Open(SQL, Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                        SQL = String.Empty

                        If RS.RecordCount > 0 Then
                            For Each Controle_Tela As Object In Formulario_Pesquisa.Controls
                                If TypeName(Controle_Tela) = "DataGridView" Then
                                    .MoveFirst()
                                    Do While Not .EOF
                                        NR_Coluna = RS.Fields("CD_INDICE_COLUNA").Value
                                        If Not NR_Coluna > (Controle_Tela.Columns.Count - 1) AndAlso Controle_Tela.Columns(NR_Coluna).Name = CStr(RS.Fields("DS_COLUNA").Value) Then
                                            If RS.Fields("X_VISIVEL").Value = True Then
                                                Controle_Tela.Columns(NR_Coluna).Visible = True
                                            Else
                                                Controle_Tela.Columns(NR_Coluna).Visible = False
                                            End If
                                        End If
                                        .MoveNext()
                                    Loop
                                End If
                            Next
                        End If
                    Else
                        ' Counts match, so the stored rows are applied as they are without
                        ' rewriting the table.
                        For Each Controle_Tela As Object In Formulario_Pesquisa.Controls
                            If TypeName(Controle_Tela) = "DataGridView" Then
                                .MoveFirst()
                                Do While Not .EOF
                                    NR_Coluna = RS.Fields("CD_INDICE_COLUNA").Value
                                    If Not NR_Coluna > (Controle_Tela.Columns.Count - 1) AndAlso Controle_Tela.Columns(NR_Coluna).Name = CStr(RS.Fields("DS_COLUNA").Value) Then
                                        If RS.Fields("X_VISIVEL").Value = True Then
                                            Controle_Tela.Columns(NR_Coluna).Visible = True
                                        Else
                                            Controle_Tela.Columns(NR_Coluna).Visible = False
                                        End If
                                    End If
                                    .MoveNext()
                                Loop
                            End If
                        Next
                    End If
                End If

                ' Closes the recordset, which is left open on every branch.
                RS.Close()
            End With
            RS = Nothing
        Catch EX As Exception
            ' Any exception, from the database or from the late-bound column access, is reported
            ' through Trata_Erros together with this method's name.
            Call Trata_Erros(EX.Message + vbCrLf + "Natureza do Evento: " + System.Reflection.MethodBase.GetCurrentMethod().Name, "")
        End Try
    End Sub

End Module
