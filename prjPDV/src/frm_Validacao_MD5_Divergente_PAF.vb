''' <summary>
''' Lists the files whose MD5 check failed, then stops the whole program however the window is
''' closed. The caller fills ArquivosMd5Divergentes before showing the form. Load aligns the grid
''' headers and turns off column auto-generation. Shown wraps the list in a sortable binding list
''' that is shared by the grid and the navigator, and updates the main form's status text around
''' that work. Every close path (the close button, ESC, the key in Cd_Sair, or the window's own
''' close box) reaches FormClosing, whose End statement terminates the process.
''' </summary>
Public Class frm_Validacao_MD5_Divergente_PAF

    ''' <summary>The divergent files to list; the validation that opens this window fills it.</summary>
    Public ArquivosMd5Divergentes As New List(Of DadosMd5Arquivo)

    Private Sub Carrega_Grid_Divergencias_PAF_TXT()
        Try
            ''
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados MD5 PAF.TXT."
            frm_Principal.lbl_Produto.Text = "Aguarde... Pesquisando Dados MD5 PAF.TXT."
            ' Lets the main form repaint the waiting text before the loading work keeps the UI
            ' thread busy.
            Application.DoEvents()
            Call Loading_Inicia()
            ''
            Dim _Lista_Itens = New BindingSource()
            ' Wraps the caller's list so the grid columns can be sorted. One BindingSource feeds
            ' both the grid and Nav_Bar, so both stay on the same current row.
            Dim _Divergencias = New SortableBindingList(Of DadosMd5Arquivo)(ArquivosMd5Divergentes)
            _Lista_Itens.DataSource = _Divergencias
            Nav_Bar.BindingSource = _Lista_Itens
            ''
            dgv_Divergencias_PAF_TXT.DataSource = _Lista_Itens
            ''
            _Lista_Itens.MoveLast()
            ''
            If ArquivosMd5Divergentes.Count > 0 Then
                ' Writes each file's name and MD5 into the row at the same index, so with three
                ' divergent files rows 0, 1 and 2 get entries 0, 1 and 2. This relies on the rows
                ' still being in list order, as they are right after binding and before any sort.
                For I = 0 To ArquivosMd5Divergentes.Count - 1
                    dgv_Divergencias_PAF_TXT.Rows(I).Cells("Ds_Arquivo").Value = ArquivosMd5Divergentes(I).Ds_Arquivo
                    dgv_Divergencias_PAF_TXT.Rows(I).Cells("Ds_MD5_Arquivo").Value = ArquivosMd5Divergentes(I).Ds_MD5_Arquivo
                Next
            End If
            ''
            If dgv_Divergencias_PAF_TXT.RowCount = 0 Then
                ''
                MsgBox("Nenhum Registro Localizado!",
                       vbInformation,
                       My.Application.Info.Title)
                ''
            Else
                ''
                Me.dgv_Divergencias_PAF_TXT.Focus()
            End If
            ''
            Call Loading_Fim()
            ''
            frm_Principal.st_Status.Text = "DADOS MD5 PAF.TXT NÃO CONFEREM."
            ' This status is set after Loading_Fim even when no rows were found.
            frm_Principal.lbl_Produto.Text = "DADOS MD5 PAF.TXT NÃO CONFEREM"
            ''
        Catch ex As Exception
            Call Trata_Erros(ex.Message &
                "" & vbCrLf & "" &
                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub Alinha_Header()
        Try
            dgv_Divergencias_PAF_TXT.Columns("Ds_Arquivo").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Divergencias_PAF_TXT.Columns("Ds_MD5_Arquivo").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            ' Turning off auto-generation before Shown binds the data keeps the designer's
            ' Ds_Arquivo and Ds_MD5_Arquivo columns instead of adding one column per property.
            dgv_Divergencias_PAF_TXT.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message &
                "" & vbCrLf & "" &
                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the shared frm_Nome and frm_Chamou values that record which form is open and which
    ''' one called it.
    ''' </summary>
    Private Sub frm_Validacao_MD5_Divergente_PAF_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Try
            ''
            frm_Nome = String.Empty
            frm_Chamou = String.Empty
            ''
        Catch ex As Exception
            Call Trata_Erros(ex.Message &
                "" & vbCrLf & "" &
                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Closes only on the key stored in Cd_Sair with Shift up. The close then reaches FormClosing,
    ''' which ends the program.
    ''' </summary>
    Private Sub frm_Validacao_MD5_Divergente_PAF_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ''
            If (e.KeyCode = Cd_Sair) And (e.Shift = False) Then
                ''
                e.Handled = False
                ''
                Me.Close()
                ''
            End If
            ''
        Catch ex As Exception
            Call Trata_Erros(ex.Message &
                "" & vbCrLf & "" &
                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Validacao_MD5_Divergente_PAF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ''
            Select Case Asc(e.KeyChar)
                ' Enter is handed to Enter_Tab.
                Case 13  'Enter
                    Call Enter_Tab(Me, e)
                ' ESC closes the form, and End then stops the process.
                Case 27  'ESC
                    Me.Close()
                    ''
                    End
            End Select
            ''
        Catch ex As Exception
            Call Trata_Erros(ex.Message &
                "" & vbCrLf & "" &
                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Validacao_MD5_Divergente_PAF_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ''
            Call Alinha_Header()
            ''
        Catch ex As Exception
            Call Trata_Erros(ex.Message &
                "" & vbCrLf & "" &
                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub frm_Validacao_MD5_Divergente_PAF_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        ''
        Call Carrega_Grid_Divergencias_PAF_TXT()
        ''
    End Sub

    ''' <summary>
    ''' Sends the Cd_Sair key as a keystroke in SendKeys brace syntax, built from the text
    ''' Busca_Descricao_Tecla returns, so exiting takes the same path as pressing that key.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs)
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message &
                "" & vbCrLf & "" &
                "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Warns the user that the system will end, then closes the form and terminates the process.
    ''' </summary>
    Private Sub cmd_Fechar_Click(sender As Object, e As EventArgs) Handles cmd_Fechar.Click
        ''
        MsgBox("MD5 NÃO CONFERE, O SISTEMA SERÁ FINALIZADO!",
               vbInformation,
               My.Application.Info.Title)
        ''
        Me.Close()
        ''
        End
        ''
    End Sub

    ''' <summary>
    ''' Terminates the application for every kind of close, including closes made by code through
    ''' Me.Close.
    ''' </summary>
    Private Sub frm_Validacao_MD5_Divergente_PAF_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ''
        End
        ''
    End Sub
End Class
