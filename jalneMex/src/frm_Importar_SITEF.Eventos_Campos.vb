Imports System.Windows.Forms

' The event handlers of this screen's fields and buttons, in the form of its sibling
' frm_Importar_SPED: focus hints, digit-only keys, the search key, and each code looked up with its
' description.
Partial Public Class frm_Importar_SITEF

#Region "Empresa"

    Private Sub txt_Empresa_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Empresa.GotFocus
        ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Empresa.LostFocus
        SemFocus(txt_Empresa, 1)
    End Sub

    Private Sub txt_Empresa_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Empresa_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Empresa_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Empresa_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try
            If Trim(txt_Empresa.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
                lbl_Empresa.Text = ""
            ElseIf txt_Empresa.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Empresa.Text) Then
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
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Empresa_Click(sender As Object, e As System.EventArgs) Handles btn_Empresa.Click
        Try
            frm_Nome = Me.Name & "_Empresa"
            Centra_Pesquisa(frm_PesqEmpresa, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Filial"

    Private Sub txt_Filial_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Filial.GotFocus
        ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub txt_Filial_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Filial.LostFocus
        SemFocus(txt_Filial, 1)
    End Sub

    Private Sub txt_Filial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Filial_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Filial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            If Trim(txt_Filial.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                lbl_Filial.Text = ""
            ElseIf txt_Filial.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Filial.Text) Then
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
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As System.EventArgs) Handles btn_Filial.Click
        Try
            frm_Nome = Me.Name & "_Filial"
            Centra_Pesquisa(frm_PesqFilial, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Cliente"

    Private Sub txt_Cliente_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Cliente.GotFocus
        ComFocus(txt_Cliente, "Código do Cliente.", 1)
    End Sub

    Private Sub txt_Cliente_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Cliente.LostFocus
        SemFocus(txt_Cliente, 1)
    End Sub

    Private Sub txt_Cliente_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Cliente.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Cliente_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Cliente.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Cliente_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Cliente_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Cliente.Validating
        Try
            If Trim(txt_Cliente.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
                lbl_Cliente.Text = ""
            ElseIf txt_Cliente.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Cliente.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Cliente."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_ENTIDADE", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Cliente.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Cliente, "Nenhum Cliente com este Código.")
                    e.Cancel = True
                Else
                    lbl_Cliente.Text = rs.Fields("DS_ENTIDADE").Value
                    Provider_Erro(ErrorProvider, txt_Cliente, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Cliente.Text = ""
                Provider_Erro(ErrorProvider, txt_Cliente, "Código do Cliente é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Cliente_Click(sender As Object, e As System.EventArgs) Handles btn_Cliente.Click
        Try
            frm_Nome = Me.Name & "_Cliente"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Carteira"

    Private Sub txt_Carteira_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira.GotFocus
        ComFocus(txt_Carteira, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira.LostFocus
        SemFocus(txt_Carteira, 1)
    End Sub

    Private Sub txt_Carteira_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Carteira_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Carteira_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating
        Try
            If Trim(txt_Carteira.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
                lbl_Carteira.Text = ""
            ElseIf txt_Carteira.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Carteira.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE (CD_CARTEIRA = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_CARTEIRA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Carteira.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Carteira, "Nenhuma Carteira com este Código.")
                    e.Cancel = True
                Else
                    lbl_Carteira.Text = rs.Fields("DS_CARTEIRA").Value
                    Provider_Erro(ErrorProvider, txt_Carteira, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Carteira.Text = ""
                Provider_Erro(ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Carteira_Click(sender As Object, e As System.EventArgs) Handles btn_Carteira.Click
        Try
            frm_Nome = Me.Name & "_Carteira"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Carteira_Debito"

    Private Sub txt_Carteira_Debito_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira_Debito.GotFocus
        ComFocus(txt_Carteira_Debito, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_Debito_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira_Debito.LostFocus
        SemFocus(txt_Carteira_Debito, 1)
    End Sub

    Private Sub txt_Carteira_Debito_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira_Debito.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_Debito_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira_Debito.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Carteira_Debito_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Carteira_Debito_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira_Debito.Validating
        Try
            If Trim(txt_Carteira_Debito.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Carteira_Debito, "Código da Carteira é Obrigatório.")
                lbl_Carteira_Debito.Text = ""
            ElseIf txt_Carteira_Debito.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Carteira_Debito.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE (CD_CARTEIRA = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_CARTEIRA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Carteira_Debito.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Carteira_Debito, "Nenhuma Carteira com este Código.")
                    e.Cancel = True
                Else
                    lbl_Carteira_Debito.Text = rs.Fields("DS_CARTEIRA").Value
                    Provider_Erro(ErrorProvider, txt_Carteira_Debito, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Carteira_Debito.Text = ""
                Provider_Erro(ErrorProvider, txt_Carteira_Debito, "Código da Carteira é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Carteira_Debito_Click(sender As Object, e As System.EventArgs) Handles btn_Carteira_Debito.Click
        Try
            frm_Nome = Me.Name & "_Debito_Carteira"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Carteira_Diversos"

    Private Sub txt_Carteira_Diversos_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira_Diversos.GotFocus
        ComFocus(txt_Carteira_Diversos, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_Diversos_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Carteira_Diversos.LostFocus
        SemFocus(txt_Carteira_Diversos, 1)
    End Sub

    Private Sub txt_Carteira_Diversos_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Carteira_Diversos.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_Diversos_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Carteira_Diversos.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Carteira_Diversos_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Carteira_Diversos_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira_Diversos.Validating
        Try
            If Trim(txt_Carteira_Diversos.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Carteira_Diversos, "Código da Carteira é Obrigatório.")
                lbl_Carteira_Diversos.Text = ""
            ElseIf txt_Carteira_Diversos.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Carteira_Diversos.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE (CD_CARTEIRA = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_CARTEIRA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Carteira_Diversos.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Carteira_Diversos, "Nenhuma Carteira com este Código.")
                    e.Cancel = True
                Else
                    lbl_Carteira_Diversos.Text = rs.Fields("DS_CARTEIRA").Value
                    Provider_Erro(ErrorProvider, txt_Carteira_Diversos, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Carteira_Diversos.Text = ""
                Provider_Erro(ErrorProvider, txt_Carteira_Diversos, "Código da Carteira é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Carteira_Diversos_Click(sender As Object, e As System.EventArgs) Handles btn_Carteira_Diversos.Click
        Try
            frm_Nome = Me.Name & "_Diversos_Carteira"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "FormaPagamento"

    Private Sub txt_FormaPagamento_GotFocus(sender As Object, e As System.EventArgs) Handles txt_FormaPagamento.GotFocus
        ComFocus(txt_FormaPagamento, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_FormaPagamento_LostFocus(sender As Object, e As System.EventArgs) Handles txt_FormaPagamento.LostFocus
        SemFocus(txt_FormaPagamento, 1)
    End Sub

    Private Sub txt_FormaPagamento_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_FormaPagamento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_FormaPagamento_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_FormaPagamento.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_FormaPagamento_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_FormaPagamento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_FormaPagamento.Validating
        Try
            If Trim(txt_FormaPagamento.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_FormaPagamento, "Código da Forma de Pagamento é Obrigatório.")
                lbl_FormaPagamento.Text = ""
            ElseIf txt_FormaPagamento.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_FormaPagamento.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE (CD_FORMA_PAGAMENTO = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_FORMA_PAGAMENTO", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_FormaPagamento.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_FormaPagamento, "Nenhuma Forma de Pagamento com este Código.")
                    e.Cancel = True
                Else
                    lbl_FormaPagamento.Text = rs.Fields("DS_FORMA_PAGAMENTO").Value
                    Provider_Erro(ErrorProvider, txt_FormaPagamento, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_FormaPagamento.Text = ""
                Provider_Erro(ErrorProvider, txt_FormaPagamento, "Código da Forma de Pagamento é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_FormaPagamento_Click(sender As Object, e As System.EventArgs) Handles btn_FormaPagamento.Click
        Try
            frm_Nome = Me.Name & "_FormaPagto"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Forma_Pagamento_Debito"

    Private Sub txt_Forma_Pagamento_Debito_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Forma_Pagamento_Debito.GotFocus
        ComFocus(txt_Forma_Pagamento_Debito, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_Forma_Pagamento_Debito_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Forma_Pagamento_Debito.LostFocus
        SemFocus(txt_Forma_Pagamento_Debito, 1)
    End Sub

    Private Sub txt_Forma_Pagamento_Debito_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Forma_Pagamento_Debito.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Forma_Pagamento_Debito_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Forma_Pagamento_Debito.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Forma_Pagamento_Debito_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Forma_Pagamento_Debito_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Forma_Pagamento_Debito.Validating
        Try
            If Trim(txt_Forma_Pagamento_Debito.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Debito, "Código da Forma de Pagamento é Obrigatório.")
                lbl_Forma_Pagamento_Debito.Text = ""
            ElseIf txt_Forma_Pagamento_Debito.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Forma_Pagamento_Debito.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE (CD_FORMA_PAGAMENTO = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_FORMA_PAGAMENTO", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Forma_Pagamento_Debito.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Debito, "Nenhuma Forma de Pagamento com este Código.")
                    e.Cancel = True
                Else
                    lbl_Forma_Pagamento_Debito.Text = rs.Fields("DS_FORMA_PAGAMENTO").Value
                    Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Debito, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Forma_Pagamento_Debito.Text = ""
                Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Debito, "Código da Forma de Pagamento é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Forma_Pagamento_Debito_Click(sender As Object, e As System.EventArgs) Handles btn_Forma_Pagamento_Debito.Click
        Try
            frm_Nome = Me.Name & "_Debito_FormaPagto"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Forma_Pagamento_Diversos"

    Private Sub txt_Forma_Pagamento_Diversos_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Forma_Pagamento_Diversos.GotFocus
        ComFocus(txt_Forma_Pagamento_Diversos, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_Forma_Pagamento_Diversos_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Forma_Pagamento_Diversos.LostFocus
        SemFocus(txt_Forma_Pagamento_Diversos, 1)
    End Sub

    Private Sub txt_Forma_Pagamento_Diversos_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Forma_Pagamento_Diversos.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Forma_Pagamento_Diversos_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Forma_Pagamento_Diversos.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Forma_Pagamento_Diversos_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Forma_Pagamento_Diversos_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Forma_Pagamento_Diversos.Validating
        Try
            If Trim(txt_Forma_Pagamento_Diversos.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Diversos, "Código da Forma de Pagamento é Obrigatório.")
                lbl_Forma_Pagamento_Diversos.Text = ""
            ElseIf txt_Forma_Pagamento_Diversos.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Forma_Pagamento_Diversos.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE (CD_FORMA_PAGAMENTO = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_FORMA_PAGAMENTO", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Forma_Pagamento_Diversos.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Diversos, "Nenhuma Forma de Pagamento com este Código.")
                    e.Cancel = True
                Else
                    lbl_Forma_Pagamento_Diversos.Text = rs.Fields("DS_FORMA_PAGAMENTO").Value
                    Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Diversos, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Forma_Pagamento_Diversos.Text = ""
                Provider_Erro(ErrorProvider, txt_Forma_Pagamento_Diversos, "Código da Forma de Pagamento é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Forma_Pagamento_Diversos_Click(sender As Object, e As System.EventArgs) Handles btn_Forma_Pagamento_Diversos.Click
        Try
            frm_Nome = Me.Name & "_Diversos_FormaPagto"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Conta_Corrente"

    Private Sub txt_Conta_Corrente_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Conta_Corrente.GotFocus
        ComFocus(txt_Conta_Corrente, "Código da Conta Corrente.", 1)
    End Sub

    Private Sub txt_Conta_Corrente_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Conta_Corrente.LostFocus
        SemFocus(txt_Conta_Corrente, 1)
    End Sub

    Private Sub txt_Conta_Corrente_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Conta_Corrente.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Conta_Corrente_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Conta_Corrente.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Conta_Corrente_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Conta_Corrente_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Conta_Corrente.Validating
        Try
            If Trim(txt_Conta_Corrente.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Conta_Corrente, "Código da Conta Corrente é Obrigatório.")
                lbl_Conta_Corrente.Text = ""
            ElseIf txt_Conta_Corrente.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Conta_Corrente.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Conta Corrente."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_CONTA_CORRENTE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE WHERE (CD_CONTA_CORRENTE = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_CONTA_CORRENTE", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Conta_Corrente.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Conta_Corrente, "Nenhuma Conta Corrente com este Código.")
                    e.Cancel = True
                Else
                    lbl_Conta_Corrente.Text = rs.Fields("DS_CONTA_CORRENTE").Value
                    Provider_Erro(ErrorProvider, txt_Conta_Corrente, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Conta_Corrente.Text = ""
                Provider_Erro(ErrorProvider, txt_Conta_Corrente, "Código da Conta Corrente é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Conta_Corrente_Click(sender As Object, e As System.EventArgs) Handles btn_Conta_Corrente.Click
        Try
            frm_Nome = Me.Name & "_Conta_Corrente"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Conta_Corrente_Debito"

    Private Sub txt_Conta_Corrente_Debito_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Conta_Corrente_Debito.GotFocus
        ComFocus(txt_Conta_Corrente_Debito, "Código da Conta Corrente.", 1)
    End Sub

    Private Sub txt_Conta_Corrente_Debito_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Conta_Corrente_Debito.LostFocus
        SemFocus(txt_Conta_Corrente_Debito, 1)
    End Sub

    Private Sub txt_Conta_Corrente_Debito_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Conta_Corrente_Debito.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Conta_Corrente_Debito_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Conta_Corrente_Debito.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Conta_Corrente_Debito_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Conta_Corrente_Debito_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Conta_Corrente_Debito.Validating
        Try
            If Trim(txt_Conta_Corrente_Debito.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Conta_Corrente_Debito, "Código da Conta Corrente é Obrigatório.")
                lbl_Conta_Corrente_Debito.Text = ""
            ElseIf txt_Conta_Corrente_Debito.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Conta_Corrente_Debito.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Conta Corrente."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_CONTA_CORRENTE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE WHERE (CD_CONTA_CORRENTE = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_CONTA_CORRENTE", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Conta_Corrente_Debito.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Conta_Corrente_Debito, "Nenhuma Conta Corrente com este Código.")
                    e.Cancel = True
                Else
                    lbl_Conta_Corrente_Debito.Text = rs.Fields("DS_CONTA_CORRENTE").Value
                    Provider_Erro(ErrorProvider, txt_Conta_Corrente_Debito, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Conta_Corrente_Debito.Text = ""
                Provider_Erro(ErrorProvider, txt_Conta_Corrente_Debito, "Código da Conta Corrente é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Conta_Corrente_Debito_Click(sender As Object, e As System.EventArgs) Handles btn_Conta_Corrente_Debito.Click
        Try
            frm_Nome = Me.Name & "_Debito_Conta_Corrente"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Conta_Corrente_Diversos"

    Private Sub txt_Conta_Corrente_Diversos_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Conta_Corrente_Diversos.GotFocus
        ComFocus(txt_Conta_Corrente_Diversos, "Código da Conta Corrente.", 1)
    End Sub

    Private Sub txt_Conta_Corrente_Diversos_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Conta_Corrente_Diversos.LostFocus
        SemFocus(txt_Conta_Corrente_Diversos, 1)
    End Sub

    Private Sub txt_Conta_Corrente_Diversos_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Conta_Corrente_Diversos.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Conta_Corrente_Diversos_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Conta_Corrente_Diversos.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Conta_Corrente_Diversos_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Conta_Corrente_Diversos_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Conta_Corrente_Diversos.Validating
        Try
            If Trim(txt_Conta_Corrente_Diversos.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Conta_Corrente_Diversos, "Código da Conta Corrente é Obrigatório.")
                lbl_Conta_Corrente_Diversos.Text = ""
            ElseIf txt_Conta_Corrente_Diversos.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Conta_Corrente_Diversos.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Conta Corrente."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_CONTA_CORRENTE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE WHERE (CD_CONTA_CORRENTE = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_CONTA_CORRENTE", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Conta_Corrente_Diversos.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Conta_Corrente_Diversos, "Nenhuma Conta Corrente com este Código.")
                    e.Cancel = True
                Else
                    lbl_Conta_Corrente_Diversos.Text = rs.Fields("DS_CONTA_CORRENTE").Value
                    Provider_Erro(ErrorProvider, txt_Conta_Corrente_Diversos, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Conta_Corrente_Diversos.Text = ""
                Provider_Erro(ErrorProvider, txt_Conta_Corrente_Diversos, "Código da Conta Corrente é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Conta_Corrente_Diversos_Click(sender As Object, e As System.EventArgs) Handles btn_Conta_Corrente_Diversos.Click
        Try
            frm_Nome = Me.Name & "_Diversos_Conta_Corrente"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Conta_Contabil"

    Private Sub txt_Conta_Contabil_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Conta_Contabil.GotFocus
        ComFocus(txt_Conta_Contabil, "Código da Conta Contábil.", 1)
    End Sub

    Private Sub txt_Conta_Contabil_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Conta_Contabil.LostFocus
        SemFocus(txt_Conta_Contabil, 1)
    End Sub

    Private Sub txt_Conta_Contabil_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Conta_Contabil.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Conta_Contabil_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Conta_Contabil.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Conta_Contabil_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Conta_Contabil_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Conta_Contabil.Validating
        Try
            If Trim(txt_Conta_Contabil.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Conta_Contabil, "Código da Conta Contábil é Obrigatório.")
                lbl_Conta_Contabil.Text = ""
            ElseIf txt_Conta_Contabil.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Conta_Contabil.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Conta Contábil."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_CONTA FROM DBO.TBL_CONTABIL_PLANO_CONTAS WHERE (CD_CONTA = ?) AND (CD_EMPRESA = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_CONTA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Conta_Contabil.Text))
                cmd.Parameters.Append(cmd.CreateParameter("CD_EMPRESA", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Empresa.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Conta_Contabil, "Nenhuma Conta Contábil com este Código.")
                    e.Cancel = True
                Else
                    lbl_Conta_Contabil.Text = rs.Fields("DS_CONTA").Value
                    Provider_Erro(ErrorProvider, txt_Conta_Contabil, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Conta_Contabil.Text = ""
                Provider_Erro(ErrorProvider, txt_Conta_Contabil, "Código da Conta Contábil é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Conta_Contabil_Click(sender As Object, e As System.EventArgs) Handles btn_Conta_Contabil.Click
        Try
            frm_Nome = Me.Name & "_Conta_Contabil"
            Centra_Pesquisa(frm_PesqContabil_Plano_Contas, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Historico_Contabil"

    Private Sub txt_Historico_Contabil_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Historico_Contabil.GotFocus
        ComFocus(txt_Historico_Contabil, "Código do Histórico Contábil.", 1)
    End Sub

    Private Sub txt_Historico_Contabil_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Historico_Contabil.LostFocus
        SemFocus(txt_Historico_Contabil, 1)
    End Sub

    Private Sub txt_Historico_Contabil_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Historico_Contabil.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Historico_Contabil_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Historico_Contabil.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Historico_Contabil_Click(sender, e)
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Historico_Contabil_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Historico_Contabil.Validating
        Try
            If Trim(txt_Historico_Contabil.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_Historico_Contabil, "Código do Histórico Contábil é Obrigatório.")
                lbl_Historico_Contabil.Text = ""
            ElseIf txt_Historico_Contabil.Text = txt_DescCampo Then
            ElseIf IsNumeric(txt_Historico_Contabil.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Histórico Contábil."
                Application.DoEvents()
                Dim cmd As New ADODB.Command
                Dim rs As New ADODB.Recordset
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = "SELECT DS_HISTORICO FROM DBO.TBL_CONTABIL_HISTORICO WHERE (CD_HISTORICO = ?)"
                cmd.Parameters.Append(cmd.CreateParameter("CD_HISTORICO", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, txt_Historico_Contabil.Text))
                rs.CursorLocation = ADODB.CursorLocationEnum.adUseClient
                rs.Open(cmd, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockReadOnly)
                If rs.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Historico_Contabil, "Nenhum Histórico Contábil com este Código.")
                    e.Cancel = True
                Else
                    lbl_Historico_Contabil.Text = rs.Fields("DS_HISTORICO").Value
                    Provider_Erro(ErrorProvider, txt_Historico_Contabil, "")
                End If
                rs.Close()
                rs = Nothing
            Else
                lbl_Historico_Contabil.Text = ""
                Provider_Erro(ErrorProvider, txt_Historico_Contabil, "Código do Histórico Contábil é Obrigatório.")
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Historico_Contabil_Click(sender As Object, e As System.EventArgs) Handles btn_Historico_Contabil.Click
        Try
            frm_Nome = Me.Name & "_Historico_Contabil"
            Centra_Pesquisa(frm_PesqContabil_Historicos, "frm_Importar_SITEF", False)
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "txt_DtInicial"

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As System.EventArgs) Handles txt_DtInicial.GotFocus
        ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As System.EventArgs) Handles txt_DtInicial.LostFocus
        SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            If Trim(txt_DtInicial.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatória.")
            ElseIf Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then
                e.Cancel = True
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "txt_DtFinal"

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As System.EventArgs) Handles txt_DtFinal.GotFocus
        ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As System.EventArgs) Handles txt_DtFinal.LostFocus
        SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            If Trim(txt_DtFinal.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatória.")
            ElseIf Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then
                e.Cancel = True
            End If
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Caminho do Arquivo"

    Private Sub txt_Caminho_Arquivo_GotFocus(sender As Object, e As System.EventArgs) Handles txt_Caminho_Arquivo.GotFocus
        ComFocus(txt_Caminho_Arquivo, "Caminho do Arquivo de Retorno do SITEF.", 1)
    End Sub

    Private Sub txt_Caminho_Arquivo_LostFocus(sender As Object, e As System.EventArgs) Handles txt_Caminho_Arquivo.LostFocus
        SemFocus(txt_Caminho_Arquivo, 1)
    End Sub

#End Region

#Region "Botões"

    Private Sub btn_Sair_Click(sender As Object, e As System.EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Shows or hides the group that removes what an earlier import wrote for a period.
    ''' </summary>
    Private Sub btn_ExcluirDados_Click(sender As Object, e As System.EventArgs) Handles btn_ExcluirDados.Click
        gb_ExcluirDados.Visible = Not gb_ExcluirDados.Visible
        If gb_ExcluirDados.Visible Then txt_DtInicial.Focus()
    End Sub

    ''' <summary>
    ''' Deletes, for the company and branch on screen, the receivable titles (with their
    ''' installments), the current-account entries and the fees' accounting entries (origin 2) that
    ''' Importar_Arquivo_SITEF wrote for the sales of the period: the titles by their issue date (the
    ''' sale's; their launch date is the credit's), the entries by their launch date (the sale's).
    ''' </summary>
    Private Sub btn_ExecutarExclusao_Click(sender As Object, e As System.EventArgs) Handles btn_ExecutarExclusao.Click
        Try
            If Not IsDate(txt_DtInicial.Text) Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "Data Inválida.")
                Exit Sub
            End If
            If Not IsDate(txt_DtFinal.Text) Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "Data Inválida.")
                Exit Sub
            End If
            If Not IsNumeric(txt_Empresa.Text) Then
                Provider_Erro(ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
                Exit Sub
            End If
            If Not IsNumeric(txt_Filial.Text) Then
                Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                Exit Sub
            End If
            If MsgBox("Confirma a exclusão dos dados importados do SITEF entre " & txt_DtInicial.Text & " e " & txt_DtFinal.Text & "?", MsgBoxStyle.Question + MsgBoxStyle.YesNo, My.Application.Info.Title) <> MsgBoxResult.Yes Then Exit Sub

            st_Status.Text = "Aguarde... Excluindo Dados Importados do SITEF."
            Application.DoEvents()

            Dim filtro As String = "(CD_EMPRESA = ?) AND (CD_FILIAL = ?) AND (DT_LANCAMENTO >= ?) AND (DT_LANCAMENTO <= ?) AND (DS_OBS LIKE 'Importacao Dados Via Arquivo SITEF%')"
            Dim filtroTitulos As String = filtro.Replace("DT_LANCAMENTO", "DT_EMISSAO")
            For Each sql As String In {"DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER_PARCELAS WHERE CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE " & filtroTitulos & ")",
                                       "DELETE FROM DBO.TBL_FINANCEIRO_TITULOS_ARECEBER WHERE " & filtroTitulos,
                                       "DELETE FROM DBO.TBL_CONTABIL_LANCAMENTOS_CTB WHERE CD_ORIGEM = 2 AND CD_LANCAMENTO IN (SELECT CD_LANCAMENTO FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE " & filtro & ")",
                                       "DELETE FROM DBO.TBL_FINANCEIRO_CONTA_CORRENTE_LANCAMENTOS_DIARIOS WHERE " & filtro}
                Dim cmd As New ADODB.Command
                cmd.ActiveConnection = CnBanco
                cmd.CommandText = sql
                cmd.Parameters.Append(cmd.CreateParameter("CD_EMPRESA", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CInt(txt_Empresa.Text)))
                cmd.Parameters.Append(cmd.CreateParameter("CD_FILIAL", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, , CInt(txt_Filial.Text)))
                cmd.Parameters.Append(cmd.CreateParameter("DT_INICIAL", ADODB.DataTypeEnum.adDate, ADODB.ParameterDirectionEnum.adParamInput, , CDate(txt_DtInicial.Text)))
                cmd.Parameters.Append(cmd.CreateParameter("DT_FINAL", ADODB.DataTypeEnum.adDate, ADODB.ParameterDirectionEnum.adParamInput, , CDate(txt_DtFinal.Text)))
                cmd.Execute()
            Next

            st_Status.Text = "Exclusão Concluída."
            gb_ExcluirDados.Visible = False
        Catch ex As System.Exception
            Trata_Erros(ex.Message & vbCrLf & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

End Class
