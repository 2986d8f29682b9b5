' Saves and restores DataGridView column layouts as an XML-serialized list of Grid_DataGridView
' records, each holding a grid name and its Column_DataGridView entries. Salvar builds this list
' from the live grids and returns it as a MemoryStream. It can take a fresh snapshot of visible
' columns, or merge live width and visibility into a previously saved stream. Carregar reads such
' a stream and applies the saved width and visibility to live grids, matching grids and columns by
' Name. Serialize leaves the stream at its end, so a stream returned by Salvar must be rewound
' before Carregar reads it.
Imports System.IO
Imports System.Security
Imports System.Windows.Forms
Imports System.Xml
Imports System.Xml.Serialization

Public NotInheritable Class SaveDataGridView

    ''' <summary>
    ''' Only Width and Visible are restored. Saved columns with no live match are ignored, and live
    ''' columns absent from the saved data keep their state unless Ocultar_Todos hides them.
    ''' </summary>
    Public Sub Carregar(ByVal dgv As List(Of DataGridView), ms As MemoryStream, Ocultar_Todos As Boolean)

        Dim lstGridDefault As List(Of Grid_DataGridView)
        Dim xmlDefault As New XmlSerializer(GetType(List(Of Grid_DataGridView)))
        lstGridDefault = New List(Of Grid_DataGridView)
        lstGridDefault = xmlDefault.Deserialize(ms)

        For i As Integer = 0 To lstGridDefault.Count - 1

            ' When saved names repeat, each iteration uses the first saved entry with that name.
            Dim lst_Dados = From tg In lstGridDefault Where tg.Name = lstGridDefault(i).Name
            Dim lst_Dados_Dgv = From td In dgv Where td.Name = lstGridDefault(i).Name

            ' Saved grids with no live DataGridView of the same name are skipped.
            If lst_Dados.Count > 0 AndAlso lst_Dados_Dgv.Count > 0 AndAlso lst_Dados(0).Name = lst_Dados_Dgv(0).Name Then

                ' Hiding every column first means only columns saved as visible end up shown.
                If Ocultar_Todos = True Then

                    For index As Integer = 0 To lst_Dados_Dgv(0).Columns.Count - 1
                        lst_Dados_Dgv(0).Columns(index).Visible = False
                    Next

                End If

                For index As Integer = 0 To lst_Dados(0).Columns.Count - 1

                    Dim lst_Dados_Dgv_Col = From tg In lst_Dados(0).Columns Where tg.Name = lst_Dados(0).Columns(index).Name

                    ' Columns are matched by Name alone, so order and DisplayIndex do not affect
                    ' the match.
                    Dim lst_Datagridview = From tg In lst_Dados_Dgv(0).Columns Where tg.Name = lst_Dados_Dgv_Col(0).Name

                    If lst_Datagridview.Count > 0 Then

                        lst_Datagridview(0).Width = lst_Dados_Dgv_Col(0).Width
                        lst_Datagridview(0).Visible = lst_Dados_Dgv_Col(0).Visible

                    End If

                Next

            End If

        Next

    End Sub

    ''' <summary>
    ''' If X_Recuperou_Dados_Tabela_Anterior is True and no current configuration is passed, both
    ''' branches are skipped and the stream holds an empty list.
    ''' </summary>
    Public Function Salvar(ByVal dgv As List(Of DataGridView), ByVal X_Recuperou_Dados_Tabela_Anterior As Boolean, Optional ByVal Configuracao_Grid_Atual As MemoryStream = Nothing) As MemoryStream

        Dim lstColumn As New List(Of Column_DataGridView)
        Dim lstGrid As New List(Of Grid_DataGridView)
        Dim lstGridSalvar As List(Of Grid_DataGridView)

        If X_Recuperou_Dados_Tabela_Anterior = False Then

            For i As Integer = 0 To dgv.Count - 1

                For index As Integer = 0 To dgv(i).Columns.Count - 1

                    Dim lstGrid_Column As New Column_DataGridView

                    lstGrid_Column.Name_Grid = dgv(i).Name
                    lstGrid_Column.Name = dgv(i).Columns(index).Name
                    lstGrid_Column.HeaderText = dgv(i).Columns(index).HeaderText
                    lstGrid_Column.DataPropertyName = dgv(i).Columns(index).DataPropertyName
                    lstGrid_Column.DisplayIndex = dgv(i).Columns(index).DisplayIndex
                    lstGrid_Column.Width = dgv(i).Columns(index).Width
                    lstGrid_Column.Visible = dgv(i).Columns(index).Visible

                    ' Hidden columns are not recorded, so a fresh snapshot lists only the columns
                    ' visible at save time.
                    If dgv(i).Columns(index).Visible = True Then lstColumn.Add(lstGrid_Column)

                Next

                Dim lstGrid_ As New Grid_DataGridView

                lstGrid_.Name = dgv(i).Name
                lstGrid_.Columns = lstColumn

                lstGrid.Add(lstGrid_)
                ' A new list for each grid keeps grids from sharing one column list.
                lstColumn = New List(Of Column_DataGridView)

            Next

        End If

        ' In merge mode, live grids with no entry in the saved configuration are left out of the
        ' result.
        If Configuracao_Grid_Atual IsNot Nothing Then

            lstGridSalvar = New List(Of Grid_DataGridView)
            Dim xmlDefault As New XmlSerializer(GetType(List(Of Grid_DataGridView)))
            lstGridSalvar = xmlDefault.Deserialize(Configuracao_Grid_Atual)

            For i As Integer = 0 To dgv.Count - 1

                Dim lstGridDefault = From tg In lstGridSalvar Where tg.Name = dgv(i).Name
                ' With duplicate grid names, the first DataGridView of that name supplies the
                ' columns.
                Dim lst_Dados_Dgv = From td In dgv Where td.Name = dgv(i).Name

                If lst_Dados_Dgv.Count > 0 AndAlso lstGridDefault.Count > 0 Then

                    For index As Integer = 0 To lst_Dados_Dgv(0).Columns.Count - 1

                        Dim lstDatagridview_Column = From td In lst_Dados_Dgv(0).Columns Where td.Name = lst_Dados_Dgv(0).Columns(index).Name

                        Dim lstGridDefault_Column = From td In lstGridDefault(0).Columns Where td.Name = lstDatagridview_Column(0).Name

                        ' Known columns take the live width and visibility. Unknown columns are
                        ' recorded only when they are currently visible.
                        If lstGridDefault_Column.Count > 0 Then

                            lstGridDefault_Column(0).Width = lstDatagridview_Column(0).Width
                            lstGridDefault_Column(0).Visible = lstDatagridview_Column(0).Visible

                        ElseIf lstDatagridview_Column(0).Visible = True Then

                            Dim cGrid_Aux As New Column_DataGridView

                            cGrid_Aux.Name_Grid = lst_Dados_Dgv(0).Name
                            cGrid_Aux.Name = lstDatagridview_Column(0).Name
                            cGrid_Aux.HeaderText = lstDatagridview_Column(0).HeaderText
                            cGrid_Aux.DataPropertyName = lstDatagridview_Column(0).DataPropertyName
                            cGrid_Aux.DisplayIndex = lstDatagridview_Column(0).DisplayIndex
                            cGrid_Aux.Width = lstDatagridview_Column(0).Width
                            cGrid_Aux.Visible = lstDatagridview_Column(0).Visible

                            lstColumn.Add(cGrid_Aux)


                        End If

                    Next

                    If lstColumn.Count > 0 Then

                        For ind As Integer = 0 To lstColumn.Count - 1
                            ' New columns are stored hidden. For example, saved A,B with live
                            ' A,B,C all visible appends C with Visible False, so Carregar later
                            ' hides C.
                            lstColumn(ind).Visible = False

                            lstGridDefault(0).Columns.Add(lstColumn(ind))
                        Next

                    End If
                    ' Resetting here stops one grid's new columns from being appended to the next
                    ' grid.
                    lstColumn = New List(Of Column_DataGridView)

                    lstGrid.Add(lstGridDefault(0))
                End If
            Next

        End If

        ' The returned stream is left at its end position.
        Dim ms As New MemoryStream()

        Dim xml As New XmlSerializer(GetType(List(Of Grid_DataGridView)))
        xml.Serialize(ms, lstGrid)

        Return ms

    End Function

    ''' <summary>
    ''' Writes the caller's list as given, without reading any live grid.
    ''' </summary>
    Public Function Salvar_Grid(ByVal grids As List(Of Grid_DataGridView)) As MemoryStream

        Dim ms As New MemoryStream()

        Dim xml As New XmlSerializer(GetType(List(Of Grid_DataGridView)))
        xml.Serialize(ms, grids)

        Return ms

    End Function

End Class
