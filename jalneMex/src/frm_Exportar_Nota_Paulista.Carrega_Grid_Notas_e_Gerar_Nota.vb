' Lets the user search notes from two database views, tick some of them in a grid and write the
' ticked ones to a file through Gerar_arquivo_NFP. Carrega_Grid_Notas turns the screen fields into
' one SQL filter and applies it to both views, joined by UNION ALL. It binds the result through
' Ds_Nota, Bs_Nota and Dt_Adapter, which the rest of the form reads. Gerar_Nota collects the
' ticked rows, reloads the grid narrowed to their numbers and deletes the rows that were not
' ticked before the file is generated. The entity field checks its code against SEL_ENTIDADES on
' validation and can open a search form.
Imports System.Data.OleDb
Partial Public Class frm_Exportar_Nota_Paulista
    Inherits System.Windows.Forms.Form



    ''' <summary>
    ''' Replaces a non-numeric start or end document number with 0. Carrega_Grid_Notas only filters
    ''' by number when both values are above 0, so a 0 turns that range off.
    ''' </summary>
    Private Sub Formata_Campos()

        Try

            frm_Principal.st_Status.Text = "Aguarde... Formatando Campos."
            Application.DoEvents()

            If Not IsNumeric(txt_NrDocumento_Final.Text) Then
                txt_NrDocumento_Final.Text = 0
            End If

            If Not IsNumeric(txt_NrDocumento_Inicial.Text) Then
                txt_NrDocumento_Inicial.Text = 0
            End If


            frm_Principal.st_Status.Text = "Pronto."



        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try


    End Sub


    ''' <summary>
    ''' Turns a ";"-separated list of codes into the inside of an SQL OR chain for Campo, and the
    ''' caller supplies the opening "Campo = " and the parentheses. For "1; 02;3" and CD_FILIAL it
    ''' returns "1 OR CD_FILIAL = 2 OR CD_FILIAL = 3". Empty text splits into one empty item, which
    ''' is not numeric and throws, so callers check for blank first.
    ''' </summary>
    Private Function Lista_Codigos(Texto As String, Campo As String) As String

        Dim Itens() As String = Split(Texto, ";")

        For i = 0 To UBound(Itens)
            Itens(i) = Trim(Itens(i))
            If Not IsNumeric(Itens(i)) Then
                Throw New ArgumentException("Código inválido: " & Itens(i))
            End If
            ' Rewriting each item through CLng puts only a whole number's digits and sign into the
            ' SQL, so "02" becomes "2". A value beyond the Long range throws here.
            Itens(i) = CStr(CLng(Itens(i)))
        Next

        Return Join(Itens, " OR " & Campo & " = ")

    End Function


    ''' <summary>
    ''' Rebuilds Ds_Nota from both note views using the screen filters plus the extra condition in
    ''' Filtro, which may be empty. Errors go to Trata_Erros after the loading indicator and the
    ''' status text are reset.
    ''' </summary>
    Private Sub Carrega_Grid_Notas(Filtro As String)

        Try

            frm_Principal.st_Status.Text = "Aguarde... Carregando Notas Fiscais."
            Application.DoEvents()

            Loading_Inicia()


            ' The filter is built from the screen fields; a non-empty one given narrows it.

                Filtro = "(VL_TOTAL > 0) AND (CD_STATUS = 2 OR CD_STATUS = 4)" & IIf(Trim(Filtro) <> "", " AND " & Filtro, "")

                ' The date range is used only when both dates parse; each is sent as yyyy-MM-dd
                ' and read with CONVERT style 102.
                If IsDate(txt_DtInicial.Text) And IsDate(txt_DtFinal.Text) Then

                    Filtro += " AND (DT_EMISSAO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) " & "AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"

                End If

                ' The company filter is always added, so a blank company field makes Lista_Codigos
                ' throw. The load then ends in the error handler before Ds_Nota is cleared, and
                ' the grid keeps its previous rows.
                Filtro += " AND (CD_EMPRESA = " & Lista_Codigos(txt_Empresa.Text, "CD_EMPRESA") & ")"

                If Trim(txt_Filial.Text) <> "" Then
                    Filtro += " AND (CD_FILIAL = " & Lista_Codigos(txt_Filial.Text, "CD_FILIAL") & ")"
                End If

                If Trim(txt_Entidade.Text) <> "" Then
                    Filtro += " AND (CD_CLIENTE = " & Lista_Codigos(txt_Entidade.Text, "CD_CLIENTE") & ")"
                End If

                If Trim(txt_SerieNF.Text) <> "" Then
                    Filtro += " AND (CD_SERIE_NF = " & Lista_Codigos(txt_SerieNF.Text, "CD_SERIE_NF") & ")"
                End If

                ' The number range needs both values to be numeric and above 0; Formata_Campos
                ' sets them to 0 to switch it off.
                If IsNumeric(txt_NrDocumento_Inicial.Text) And IsNumeric(txt_NrDocumento_Final.Text) Then
                    If CDbl(txt_NrDocumento_Inicial.Text) > 0 And CDbl(txt_NrDocumento_Final.Text) > 0 Then
                        Filtro += " AND (NR_DOCUMENTO BETWEEN " & CDbl(txt_NrDocumento_Inicial.Text) & " AND " & CDbl(txt_NrDocumento_Final.Text) & ")"
                    End If
                End If


            Dim Select_SQL = New ADODB.Recordset

            Dim SQL As String = ""

            Ds_Nota.Clear()

            ' The same Filtro text goes into the WHERE of both halves, so every column it names
            ' must exist in both views. Rows from the first view are tagged NFV and rows from the
            ' second NFO, and ORDER BY sorts the whole union by emission date, newest first.
            SQL = "SELECT" & _
                  "	        	CD_LANCAMENTO, CD_STATUS, 'NFV' AS DS_ORIGEM, DS_CARTEIRA, DS_FORMA_PAGAMENTO, NR_DOCUMENTO, DT_EMISSAO," & _
                  "				CD_CLIENTE," & _
                  "				   DS_CLIENTE, VL_TOTAL " & _
                  "FROM DBO.SEL_NOTAS_FATURAMENTO " & _
                  "     WHERE (" & Filtro & ") UNION ALL " & _
                  " SELECT    CD_NOTA AS CD_LANCAMENTO, CD_STATUS, 'NFO' AS DS_ORIGEM, DS_CARTEIRA, DS_FORMA_PAGAMENTO, NR_DOCUMENTO, DT_EMISSAO, CD_ENTIDADE AS CD_CLIENTE, DS_ENTIDADE AS DS_CLIENTE, VL_TOTAL FROM DBO.SEL_NFE_OUTRAS_NOTAS_CABECALHO WHERE (" & Filtro & ") ORDER BY DT_EMISSAO DESC"

            ' The adapter is kept in Dt_Adapter, and the rows go into the table named
            ' SEL_NOTAS_FATURAMENTO, which Gerar_Nota reads back by that name.
            Dt_Adapter = New OleDb.OleDbDataAdapter(SQL, CnBanco.ConnectionString)
            Dt_Adapter.Fill(Ds_Nota, "SEL_NOTAS_FATURAMENTO")
            Bs_Nota.DataSource = Ds_Nota
            Bs_Nota.DataMember = Ds_Nota.Tables("SEL_NOTAS_FATURAMENTO").TableName
            dgv_Nota.DataSource = Bs_Nota

            Loading_Fim()

            SQL = String.Empty

            frm_Principal.st_Status.Text = "Pronto."

        Catch ex As Exception
            Loading_Fim()
            frm_Principal.st_Status.Text = "Pronto."
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub


    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click

        Carrega_Grid_Notas("")

    End Sub


    ''' <summary>
    ''' Looks up columns by the query's column names, so it has to run once the grid is bound.
    ''' Before that, a lookup finds no column and the resulting error goes to Trata_Erros.
    ''' </summary>
    Private Sub Alinha_Header()
        Try


            dgv_Nota.Columns("CD_LANCAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Nota.Columns("DS_CARTEIRA").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Nota.Columns("DS_FORMA_PAGAMENTO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Nota.Columns("DT_EMISSAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Nota.Columns("CD_CLIENTE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Nota.Columns("DS_ORIGEM").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Nota.Columns("CD_STATUS").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Nota.Columns("DS_CLIENTE").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Nota.Columns("VL_TOTAL").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight

            ' Turned off after the headers are set, so later rebinds in Carrega_Grid_Notas do not
            ' generate further columns.
            dgv_Nota.AutoGenerateColumns = False

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Ticks X_TRANSMITIR on every grid row. That column is not among the query's fields, so the
    ''' marks live only in the grid.
    ''' </summary>
    Private Sub btn_Todos_Click(sender As Object, e As EventArgs) Handles btn_Todos.Click

        Try
            If dgv_Nota.RowCount <= 0 Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Marcando Registros."
            Application.DoEvents()

            For i = 0 To dgv_Nota.RowCount - 1
                dgv_Nota.Rows(i).Cells("X_TRANSMITIR").Value = True
            Next

            Application.DoEvents()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Same loop as the all-button, clearing every tick.
    ''' </summary>
    Private Sub btn_Nenhum_Click(sender As Object, e As EventArgs) Handles btn_Nenhum.Click

        Try
            If dgv_Nota.RowCount <= 0 Then
                Exit Sub
            End If

            frm_Principal.st_Status.Text = "Aguarde... Desmarcando Registros."
            Application.DoEvents()

            For i = 0 To dgv_Nota.RowCount - 1
                dgv_Nota.Rows(i).Cells("X_TRANSMITIR").Value = False
            Next

            Application.DoEvents()

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub


    ''' <summary>
    ''' Text equal to txt_DescCampo is left alone. A non-numeric entry clears the name and the error
    ''' mark without a lookup, and this includes a ";" list that Lista_Codigos would accept. A
    ''' numeric code is looked up in SEL_ENTIDADES; with no match the error is shown and e.Cancel
    ''' keeps focus in the field.
    ''' </summary>
    Private Sub txt_Entidade_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating

        Try

            If txt_Entidade.Text = txt_DescCampo Then
                Exit Sub
            End If

            If Not IsNumeric(txt_Entidade.Text) Then

                lbl_Entidade.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_Entidade, "")

            Else

                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                Application.DoEvents()

                Dim SQL As String

                Dim rsProcura = New ADODB.Recordset
                rsProcura.ActiveConnection = Variaveis.cnBanco
                ' A client-side cursor makes RecordCount return the real count checked below,
                ' whereas a server-side cursor can report -1.
                rsProcura.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                SQL = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.SEL_ENTIDADES WHERE CD_ENTIDADE = " & txt_Entidade.Text

                rsProcura.Open(SQL, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)

                SQL = String.Empty

                If rsProcura.RecordCount = 0 Then
                    Provider_Erro(Variaveis.ErrorProvider, txt_Entidade, "Nenhuma Entidade com este Código.")
                    e.Cancel = True
                Else

                    lbl_Entidade.Text = rsProcura("DS_ENTIDADE").Value
                    lbl_Entidade.Text = lbl_Entidade.Text

                    Provider_Erro(Variaveis.ErrorProvider, txt_Entidade, "")

                End If

                rsProcura.Close()
                rsProcura = Nothing

            End If


        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' Stores this form's name in frm_Nome before Centra_Pesquisa opens frm_PesqEntidades.
    ''' </summary>
    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click

        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


    Private Sub btn_PesqArquivo_Click(sender As Object, e As EventArgs) Handles btn_PesqArquivo.Click

        Try
            If fdb_DestinoArquivo.ShowDialog() = DialogResult.OK Then txt_Caminho_Arquivo.Text = fdb_DestinoArquivo.SelectedPath.ToString
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Builds the file name and reads the ticked rows. It then reloads the grid narrowed to their
    ''' document numbers and the screen filters, removes the rows that were not ticked and, after
    ''' confirmation, passes the name to Gerar_arquivo_NFP.
    ''' </summary>
    Private Sub Gerar_Nota()

        Try

            ' The name parts are not zero-padded, so month 3, hour 9 and minute 5 give "395" after
            ' the year. If the start date is not a date, CDate throws here, before the grid
            ' checks.
            Dim NomeArquivo As String = txt_Caminho_Arquivo.Text & "\" & "NFP_" & Codigo_Usuario & "_" & DateAndTime.Year(CDate(txt_DtInicial.Text)) & DateAndTime.Month(CDate(txt_DtInicial.Text)) & DateAndTime.Hour(Now()) & DateAndTime.Minute(Now()) & ".TXT"

            If dgv_Nota.RowCount <= 0 Then
                MsgBox("Atenção! Nenhuma Nota-Fiscal foi Pesquisada/Selecionada!", vbInformation, My.Application.Info.Title)
                Exit Sub
            End If

            Dim XFiltro As String = ""

            ' EndEdit commits a tick that is still being edited, so the row the user just clicked
            ' is counted.
            dgv_Nota.EndEdit()

            Dim cb = New OleDbCommandBuilder(Dt_Adapter)
            Dim rowscol = Ds_Nota.Tables(0).GetChanges

            ' The ticked notes, each by its number, within the screen's search, and by its origin and key.
            Dim Marcadas As New List(Of String)
            ' The ticks are read before Carrega_Grid_Notas rebinds the grid. Each key pairs origin
            ' and code, because a code alone does not say which view a row came from.
            For Each Linha As DataGridViewRow In dgv_Nota.Rows
                If CBool(Linha.Cells("X_TRANSMITIR").Value) Then
                    XFiltro &= IIf(XFiltro <> "", ", ", "") & Linha.Cells("NR_DOCUMENTO").Value
                    Marcadas.Add(Trim(Linha.Cells("DS_ORIGEM").Value) & " " & Linha.Cells("CD_LANCAMENTO").Value)
                End If
            Next

            If Trim(XFiltro) <> "" Then
                ' For example, ticked numbers 10 and 12 give "(NR_DOCUMENTO IN (10, 12))".
                XFiltro = "(NR_DOCUMENTO IN (" & XFiltro & "))"
            Else
                MsgBox("Atenção! Nenhuma Nota-Fiscal foi Pesquisada/Selecionada!", vbInformation, My.Application.Info.Title)
                Exit Sub
            End If

            Carrega_Grid_Notas(XFiltro)

            ' The number filter also brings the other origin's notes of a ticked number: only the ticked stay.
            For Each Nota As DataRow In Ds_Nota.Tables("SEL_NOTAS_FATURAMENTO").Select()
                ' Select() returns an array, so Delete can mark rows while the loop runs; deleted
                ' rows drop out of the grid's view.
                If Not Marcadas.Contains(Trim(Nota("DS_ORIGEM")) & " " & Nota("CD_LANCAMENTO")) Then Nota.Delete()
            Next

            ' Declining writes no file but leaves the grid already reduced to the ticked notes.
            If MsgBox("Confirma Gerar Arquivo da Nota-Fiscal Paulista com as Notas Selecionadas?", vbQuestion + vbYesNo, My.Application.Info.Title) =
                vbYes Then

                Gerar_arquivo_NFP(NomeArquivo)


            Else
                Exit Sub
            End If

            Application.DoEvents()

            ' Success is reported only while the grid still has rows after the file step.
            If dgv_Nota.RowCount > 0 Then

                MsgBox("Nota Fiscais Geradas com Sucesso!" & vbCrLf & "Caminho do Arquivo Gerado: " & NomeArquivo, vbInformation, My.Application.Info.Title)

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade.KeyDown
        Try

            ' Pressing the key held in Variaveis.Cd_Campo_Pesq opens the entity search the same
            ' way as its button.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then
                btn_Entidade_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

End Class
