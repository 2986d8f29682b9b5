Imports System.Windows.Forms

' The handlers of this screen's form and fields, in the form of its sibling frm_Exportar_Sintegra.
Partial Public Class frm_Exportar_SPED_Fiscal

    ' The period end (or, with X_PDV, the one the host passed) that Sugestao_DataInventario
    ' derives the inventory date from.
    Private Dt_Inventario_Sugestao As String

    Private Sub frm_Exportar_SPED_Fiscal_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            bar_Menu.ImageList = img_Menus
            btn_Ajuda.Image = img_Menus.Images.Item(7)
            btn_Executar.Image = img_Menus.Images.Item(20)
            btn_Sair.Image = img_Menus.Images.Item(9)

            Carrega_Configuracoes_Formulario(Me)

            txt_Caminho_Arquivo.Text = "C:\Exp"
            txt_Empresa.Text = Codigo_Empresa
            txt_Filial.Text = Codigo_Filial
            If IsNumeric(txt_Empresa.Text) Then
                lbl_Empresa.Text = Busca_Campo_Tabela(Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & txt_Empresa.Text, "")
                If IsNumeric(txt_Filial.Text) Then
                    lbl_Filial.Text = Busca_Campo_Tabela(Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text, "")
                End If
            End If

            If X_PDV Then
                txt_DtInicial.Text = Dt_Inicial
                txt_DtFinal.Text = Dt_Final
            Else
                txt_DtInicial.Text = Mid(frm_Principal.st_Periodo.Text, 1, 10)
                txt_DtFinal.Text = Mid(frm_Principal.st_Periodo.Text, 14, 24)
            End If

            cmb_Finalidade.SelectedIndex = 0
            cmb_MotivoApresentacaoInventario.SelectedIndex = 0
            cmb_Gerar_Inventario_Estoque_Terceiros.SelectedIndex = 0
            cmb_Gerar_Registro_Inventario.SelectedIndex = 0
            If IsDate(txt_DtFinal.Text) Then ValidarVersaoLayout(Year(CDate(txt_DtFinal.Text)))
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub TreeView_DoubleClick(sender As Object, e As EventArgs) Handles TreeView.DoubleClick
        If TreeView.SelectedNode Is Nothing Then Exit Sub

        If Mid(TreeView.SelectedNode.Text, 1, 16) = "Arquivo Gerado: " Then
            Dim arquivo As String = Split(TreeView.SelectedNode.Text, "Arquivo Gerado: ")(1)
            If System.IO.File.Exists(arquivo) Then
                System.Diagnostics.Process.Start(arquivo)
            End If
        End If
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub btn_Empresa_Click(sender As Object, e As EventArgs) Handles btn_Empresa.Click
        Try
            frm_Nome = Name
            Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        Try
            frm_Nome = Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If Trim(txt_DtInicial.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatória.")
            ElseIf Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then
                e.Cancel = True
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If Trim(txt_DtFinal.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatória.")
            ElseIf Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then
                e.Cancel = True
            Else
                ValidarVersaoLayout(Year(CDate(txt_DtFinal.Text)))
                Sugestao_DataInventario()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_Empresa_GotFocus(sender As Object, e As EventArgs) Handles txt_Empresa.GotFocus
        ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(sender As Object, e As EventArgs) Handles txt_Empresa.LostFocus
        SemFocus(txt_Empresa, 1)
    End Sub

    Private Sub txt_Empresa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Empresa.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Empresa_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Empresa_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_Empresa_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try
            If txt_Empresa.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Empresa.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE (CD_EMPRESA = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_EMPRESA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Empresa.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                    e.Cancel = True
                Else
                    lbl_Empresa.Text = rs.Fields("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, txt_Empresa, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Empresa.Text = ""
                Provider_Erro(ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_Filial_GotFocus(sender As Object, e As EventArgs) Handles txt_Filial.GotFocus
        ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub txt_Filial_LostFocus(sender As Object, e As EventArgs) Handles txt_Filial.LostFocus
        SemFocus(txt_Filial, 1)
    End Sub

    Private Sub txt_Filial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Filial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

    Private Sub txt_Filial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            If txt_Filial.Text = txt_DescCampo Then Exit Sub

            If IsNumeric(txt_Filial.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE (CD_FILIAL = ?) AND (CD_EMPRESA = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_FILIAL", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Filial.Text))
                cmd.Parameters.Append(cmd.CreateParameter("CD_EMPRESA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Empresa.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código.")
                    e.Cancel = True
                Else
                    lbl_Filial.Text = rs.Fields("DS_FILIAL").Value
                    Provider_Erro(ErrorProvider, txt_Filial, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Filial.Text = ""
                Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod.Name, Name)
        End Try
    End Sub

End Class
