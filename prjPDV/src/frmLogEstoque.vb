''' <summary>
''' The stock movements (kardex) of one company and branch, as frm_Principal's menu opens it
''' with New frmLogEstoque(Codigo_Empresa, Codigo_Filial): every balance change of a period,
''' optionally of one product. Written from its caller.
''' </summary>
Public Class frmLogEstoque

    Private ReadOnly codigoEmpresa As Long
    Private ReadOnly codigoFilial As Long

    Public Sub New(codigoEmpresa As Long, codigoFilial As Long)
        InitializeComponent()
        Me.codigoEmpresa = codigoEmpresa
        Me.codigoFilial = codigoFilial
    End Sub

    Private Sub frmLogEstoque_Load(sender As Object, e As EventArgs) Handles Me.Load
        txt_DtInicial.Text = Format(Date.Today, "dd/MM/yyyy")
        txt_DtFinal.Text = Format(Date.Today, "dd/MM/yyyy")
    End Sub

    Private Sub btn_Pesquisar_Click(sender As Object, e As EventArgs) Handles btn_Pesquisar.Click
        Try
            If Not IsDate(txt_DtInicial.Text) OrElse Not IsDate(txt_DtFinal.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "Período Inválido")
                Exit Sub
            End If
            Provider_Erro(frm_Principal.ErrorProvider, txt_DtInicial, "")

            Dim X_Filtro As String = "(CD_EMPRESA = " & codigoEmpresa & ") AND (CD_FILIAL = " & codigoFilial & ") " &
                                     "AND (DT_LANCAMENTO BETWEEN CONVERT(DATETIME, '" & Format(CDate(txt_DtInicial.Text), "yyyy-MM-dd") & "', 102) AND CONVERT(DATETIME, '" & Format(CDate(txt_DtFinal.Text), "yyyy-MM-dd") & "', 102))"
            If IsNumeric(txt_Material.Text) Then X_Filtro = X_Filtro & " AND (CD_MATERIAL = " & CLng(txt_Material.Text) & ")"

            Dim Ds_Pesquisa As New DataSet
            Loading_Inicia()
            Set_Data_Pesquisa("SELECT CD_MATERIAL, DT_LANCAMENTO, DT_HORA_LCTO, CD_ORIGEM, CD_LANCAMENTO, CD_ITEM, NR_SALDO FROM DBO.TBL_MATERIAIS_KARDEX_ESTOQUE " &
                              "WHERE " & X_Filtro & " ORDER BY DT_HORA_LCTO DESC", Ds_Pesquisa, "TBL_MATERIAIS_KARDEX_ESTOQUE", 0L)
            dgv_Pesquisa.DataSource = Ds_Pesquisa.Tables("TBL_MATERIAIS_KARDEX_ESTOQUE")
            Loading_Fim()

            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & vbCr & "Verifique seus Critérios de Pesquisa.", MsgBoxStyle.Information, My.Application.Info.Title)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

End Class
