''' <summary>
''' Choice among the entities that share the CPF/CNPJ typed in frm_Informar_CPF; the code goes back in Codigo_Pesquisado.
''' Written from its callers (-): it lists TBL_ENTIDADES by code or
''' description and hands the chosen row back to the form named in frm_Chamou.
''' </summary>
Public Class frm_PesqEntidades_CPFCNPJ_Duplicados
    Inherits frm_PesqBase

    Public Sub New()
        Me.Name = "frm_PesqEntidades_CPFCNPJ_Duplicados"
        Me.Text = "Clientes com o Mesmo CPF/CNPJ"
    End Sub

    Protected Overrides Sub Pesquisar()
        Try
            If frm_Chamou = "" Then frm_Chamou = frm_Nome

            Dim _Sql As String = "(1 = 1)"
            _Sql = _Sql & " AND (NR_CPFCNPJ = '" & Replace(frm_Informar_CPF.txt_NrCNPJ.Text, "'", "''") & "')"

            If Trim(txt_Texto.Text) <> "" Then
                If IsNumeric(txt_Texto.Text) Then
                    _Sql = _Sql & " AND (CD_ENTIDADE = " & CLng(Val(txt_Texto.Text)) & ")"
                Else
                    _Sql = _Sql & " AND (DS_ENTIDADE LIKE '%" & Replace(txt_Texto.Text, "'", "''") & "%')"
                End If
            End If

            Listar("SELECT CD_ENTIDADE, DS_ENTIDADE, DS_FANTASIA, NR_CPFCNPJ FROM DBO.TBL_ENTIDADES WHERE " & _Sql & " ORDER BY DS_ENTIDADE", "TBL_ENTIDADES")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Protected Overrides Sub Selecionar()
        Try
            If dgv_Pesquisa.CurrentRow Is Nothing Then Exit Sub

            Select Case frm_Chamou
                Case "frm_Informar_CPF"
                    Codigo_Pesquisado = dgv_Pesquisa.CurrentRow.Cells("CD_ENTIDADE").Value
            End Select

            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

End Class
