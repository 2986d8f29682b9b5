''' <summary>
''' Search of the agreements (convênios).
''' Written from its callers (frm_Clientes): it lists TBL_CONVENIOS by code or
''' description and hands the chosen row back to the form named in frm_Chamou.
''' </summary>
Public Class frm_PesqConvenios
    Inherits frm_PesqBase

    Public Sub New()
        Me.Name = "frm_PesqConvenios"
        Me.Text = "Pesquisa de Convênios"
    End Sub

    Protected Overrides Sub Pesquisar()
        Try
            ' An empty caller key falls back to frm_Nome, and Selecionar uses this key to choose
            ' which form receives the chosen row.
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            ' This always-true base lets each later clause begin with " AND ", so blank text lists
            ' every agreement.
            Dim _Sql As String = "(1 = 1)"

            If Trim(txt_Texto.Text) <> "" Then
                If IsNumeric(txt_Texto.Text) Then
                    ' Numeric text is an exact code match; "12" becomes CD_CONVENIO = 12.
                    _Sql = _Sql & " AND (CD_CONVENIO = " & CLng(Val(txt_Texto.Text)) & ")"
                Else
                    ' Single quotes are doubled before going into the literal, so O'B is sent as
                    ' O''B and matched anywhere in the description.
                    _Sql = _Sql & " AND (DS_CONVENIO LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                End If
            End If

            Listar("SELECT CD_CONVENIO, DS_CONVENIO FROM DBO.TBL_CONVENIOS WHERE " & _Sql & " ORDER BY DS_CONVENIO", "TBL_CONVENIOS")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Protected Overrides Sub Selecionar()
        Try
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub

            ' Only frm_Clientes gets values back; any other caller just sees the window close.
            Select Case frm_Chamou
                Case "frm_Clientes"
                    frm_Clientes.txt_Convenio.Text = dgv_Pesquisa.CurrentRow.Cells("CD_CONVENIO").Value & ""
                    frm_Clientes.lbl_Convenio.Text = dgv_Pesquisa.CurrentRow.Cells("DS_CONVENIO").Value & ""
                    Provider_Erro(frm_Principal.ErrorProvider, frm_Clientes.txt_Convenio, "")
                    ' SendKeys queues the TAB without waiting, so it reaches whichever control has
                    ' focus once this window closes.
                    SendKeys.Send("{TAB}")
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
