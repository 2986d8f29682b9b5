' Handles the focus, key and validation events of the code fields on frm_Importar_SPED, with every
' field block following the same pattern. GotFocus and LostFocus pass the box to
' Procedures.ComFocus and SemFocus. KeyPress runs each typed character through a Funcoes filter,
' and KeyDown turns the search key Cd_Campo_Pesq into a call to the field's button handler. The
' button handlers set the shared frm_Nome and then open a search form through
' Procedures.Centra_Pesquisa. The Validating handlers look up the typed code on CnBanco, copy its
' description into the matching lbl_ label, and on no match set an ErrorProvider message and
' cancel so focus stays in the box; exceptions are reported through Trata_Erros with the handler's
' name.
Imports System.Reflection
Imports ADODB
Partial Public Class frm_Importar_SPED
    Inherits System.Windows.Forms.Form

#Region "Tratativas de Classe"

#Region "Campo SubGrupo"
    ''' <summary>
    ''' Passes the box and its hint text to Procedures.ComFocus. The same call, with a different
    ''' hint, is repeated for every field below.
    ''' </summary>
    Private Sub txt_SubGrupo_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_SubGrupo.GotFocus
        Call Procedures.ComFocus(txt_SubGrupo, "Código do Sub-Grupo.", 1)
    End Sub

    ''' <summary>
    ''' Pairs with the GotFocus call above, using the same control and the same third argument 1.
    ''' </summary>
    Private Sub txt_SubGrupo_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_SubGrupo.LostFocus
        Call Procedures.SemFocus(txt_SubGrupo, 1)
    End Sub

    ''' <summary>
    ''' Each keystroke's character code goes through Funcoes.NumerosP, and the code it returns
    ''' replaces the typed character. Any filtering of keys therefore depends on what that function
    ''' returns.
    ''' </summary>
    Private Sub txt_SubGrupo_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_SubGrupo.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Lets the user open the search from the keyboard. When the pressed key code equals
    ''' Cd_Campo_Pesq, the button handler runs with these key arguments passed as plain EventArgs.
    ''' </summary>
    Private Sub txt_SubGrupo_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_SubGrupo.KeyDown
        Try
            If CInt(e.KeyCode) = Cd_Campo_Pesq Then
                Call btn_SubGrupo_Click(sender, e)
            End If

        Catch ex As Exception
            ' The message includes the handler name from reflection, so a report shows which event
            ' failed.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Resolves the typed sub-group code to its description. A failed lookup sets e.Cancel, which
    ''' keeps focus in txt_SubGrupo until a valid code is entered.
    ''' </summary>
    Private Sub txt_SubGrupo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SubGrupo.Validating
        Try
            ' If the text equals txt_DescCampo, the handler skips both the lookup and the clearing
            ' below, so the label and the error state stay as they are.
            If txt_SubGrupo.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' Only numeric text reaches the query. This also keeps the value that is spliced into
            ' the SQL a number.
            If IsNumeric(txt_SubGrupo.Text) Then
                st_Status.Text = "Aguarde... Pesquisando SubGrupo."
                ' Pumps pending messages so the status text repaints before the query blocks the
                ' UI thread.
                Application.DoEvents()

                Dim Sql As String

                Dim Rst As Recordset
                Rst = New Recordset
                Rst.ActiveConnection = CnBanco
                ' A client-side cursor is used so that RecordCount, tested below, holds the real
                ' row count.
                Rst.CursorLocation = CursorLocationEnum.adUseClient

                ' The typed code is appended directly to the WHERE clause. For example, the text
                ' 12 gives WHERE CD_SUBGRUPO = 12.
                Sql = "SELECT CD_SUBGRUPO, DS_SUBGRUPO" +
                      " FROM DBO.TBL_MATERIAIS_SUBGRUPO" +
                      " WHERE CD_SUBGRUPO = " & txt_SubGrupo.Text
                Rst.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                ' The Finally closes the recordset even if reading the field throws. The exception
                ' then still reaches the outer Catch and Trata_Erros.
                Try
                Sql = String.Empty

                ' Zero rows means the code does not exist. The error icon is shown and Cancel
                ' holds focus in the field.
                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_SubGrupo, "Nenhum Sub-Grupo com este Código.")
                    e.Cancel = True
                Else
                    ' When the code matches, the description goes into the label and the error
                    ' message is cleared with an empty string.
                    lbl_SubGrupo.Text = Rst("DS_SUBGRUPO").Value
                    Call Provider_Erro(ErrorProvider, txt_SubGrupo, "")
                End If
                Finally
                Rst.Close()
                End Try
                Rst = Nothing
            Else
                ' Non-numeric text, including an empty box, clears the label and the error without
                ' cancelling, so the user can leave the field blank.
                lbl_SubGrupo.Text = ""
                Call Provider_Erro(ErrorProvider, txt_SubGrupo, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sets frm_Nome before Centra_Pesquisa opens the sub-group search form. The value assigned to
    ''' frm_Nome is the only per-field input this handler sets.
    ''' </summary>
    Private Sub btn_SubGrupo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SubGrupo.Click
        Try
            frm_Nome = Name & "_" & "Importar"
            Call Procedures.Centra_Pesquisa(frm_PesqMateriais_SubGrupo, "frm_Importar_SPED", False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Campo Natureza"
    ''' <summary>
    ''' Repeats the sub-group pattern for the entry nature code, which is validated against TBL_CME.
    ''' </summary>
    Private Sub txt_Natureza_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Natureza.GotFocus
        Call Procedures.ComFocus(txt_Natureza, "Código da Natureza.", 1)
    End Sub

    Private Sub txt_Natureza_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Natureza.LostFocus
        Call Procedures.SemFocus(txt_Natureza, 1)
    End Sub

    Private Sub txt_Natureza_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Natureza.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Natureza_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Natureza.KeyDown
        Try
            If CInt(e.KeyCode) = Cd_Campo_Pesq Then
                Call btn_Natureza_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as txt_SubGrupo_Validating, but the query also filters on two columns. A code can
    ''' exist in TBL_CME and still be rejected here.
    ''' </summary>
    Private Sub txt_Natureza_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Natureza.Validating
        Try
            If txt_Natureza.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Natureza.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Natureza."
                Application.DoEvents()

                Dim Sql As String

                Dim Rst As Recordset
                Rst = New Recordset
                Rst.ActiveConnection = CnBanco
                Rst.CursorLocation = CursorLocationEnum.adUseClient

                ' For example, the text 7 matches only a row with CD_CME = 7,
                ' X_DESABILITA_CALCULO_IMPOSTOS = 1 and CD_TRANSACAO = 1. A row for 7 with
                ' CD_TRANSACAO = 2 gives zero rows and is rejected.
                Sql = "SELECT CD_CME, DS_CME, X_DESABILITA_CALCULO_IMPOSTOS, CD_TRANSACAO" +
                      " FROM DBO.TBL_CME" +
                      " WHERE CD_CME = " & txt_Natureza.Text & " AND " &
                      " X_DESABILITA_CALCULO_IMPOSTOS = 1" & " AND " &
                      "CD_TRANSACAO = 1"
                Rst.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Try
                Sql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Natureza, "Nenhuma Natureza com este Código.")
                    e.Cancel = True
                Else
                    ' The label takes DS_CME only; the other selected columns are not read after
                    ' the filter.
                    lbl_Natureza.Text = Rst("DS_CME").Value
                    Call Provider_Erro(ErrorProvider, txt_Natureza, "")
                End If
                Finally
                Rst.Close()
                End Try
                Rst = Nothing
            Else
                lbl_Natureza.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Natureza, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frm_PesqCME, the same form the exit nature button opens. The two buttons differ only
    ''' in the frm_Nome suffix, "Natureza_Entrada" here.
    ''' </summary>
    Private Sub btn_Natureza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Natureza.Click
        Try
            frm_Nome = Name & "_" & "Importar" & "_" & "Natureza_Entrada"
            Call Procedures.Centra_Pesquisa(frm_PesqCME, "frm_Importar_SPED", False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Campo Genero"
    ''' <summary>
    ''' Repeats the pattern for the genre code, using the hint text "Código do Genero.".
    ''' </summary>
    Private Sub txt_Genero_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Genero.GotFocus
        Call Procedures.ComFocus(txt_Genero, "Código do Genero.", 1)
    End Sub

    Private Sub txt_Genero_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Genero.LostFocus
        Call Procedures.SemFocus(txt_Genero, 1)
    End Sub

    Private Sub txt_Genero_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Genero.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Genero_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Genero.KeyDown
        Try
            If CInt(e.KeyCode) = Cd_Campo_Pesq Then
                Call btn_Genero_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up txt_Genero in TBL_MATERIAIS_GENERO and writes DS_GENERO into lbl_Genero. The skip,
    ''' non-numeric and zero-row rules are the same as for the sub-group.
    ''' </summary>
    Private Sub txt_Genero_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Genero.Validating
        Try
            If txt_Genero.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Genero.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Genero."
                Application.DoEvents()

                Dim Sql As String

                Dim Rst As Recordset
                Rst = New Recordset
                Rst.ActiveConnection = CnBanco
                Rst.CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT CD_GENERO, DS_GENERO" +
                      " FROM DBO.TBL_MATERIAIS_GENERO" +
                      " WHERE CD_GENERO = " & txt_Genero.Text
                Rst.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Try
                Sql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Genero, "Nenhum Genero com este Código.")
                    e.Cancel = True
                Else
                    lbl_Genero.Text = Rst("DS_GENERO").Value
                    Call Provider_Erro(ErrorProvider, txt_Genero, "")
                End If
                Finally
                Rst.Close()
                End Try
                Rst = Nothing
            Else
                lbl_Genero.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Genero, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frm_PesqPadrao, which the document type and wallet buttons also open. In this frm_Nome
    ''' the field part ("Genero") comes before "Importar", the reverse of the sub-group and nature
    ''' buttons.
    ''' </summary>
    Private Sub btn_Genero_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Genero.Click
        Try
            frm_Nome = Name & "_" & "Genero" & "_" & "Importar"
            Call Procedures.Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SPED", False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Campo Tipo Documento"
    ''' <summary>
    ''' Repeats the pattern for the document type code.
    ''' </summary>
    Private Sub txt_Tpo_Documento_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Tpo_Documento.GotFocus
        Call Procedures.ComFocus(txt_Tpo_Documento, "Código do Tipo de Documento.", 1)
    End Sub

    Private Sub txt_Tpo_Documento_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Tpo_Documento.LostFocus
        Call Procedures.SemFocus(txt_Tpo_Documento, 1)
    End Sub

    Private Sub txt_Tpo_Documento_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Tpo_Documento.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Tpo_Documento_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Tpo_Documento.KeyDown
        Try
            If CInt(e.KeyCode) = Cd_Campo_Pesq Then
                Call btn_Tpo_Documento_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up the code in TBL_TIPO_DOCUMENTOS and writes DS_TIPODOCUMENTO into lbl_Tpo_Documento.
    ''' An unknown code sets Cancel in the same way as the other fields.
    ''' </summary>
    Private Sub txt_Tpo_Documento_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Tpo_Documento.Validating
        Try
            If txt_Tpo_Documento.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Tpo_Documento.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Tipo de Documento."
                Application.DoEvents()

                Dim Sql As String

                Dim Rst As Recordset
                Rst = New Recordset
                Rst.ActiveConnection = CnBanco
                Rst.CursorLocation = CursorLocationEnum.adUseClient

                Sql = "SELECT CD_TIPODOCUMENTO, DS_TIPODOCUMENTO" +
                      " FROM DBO.TBL_TIPO_DOCUMENTOS" +
                      " WHERE CD_TIPODOCUMENTO = " & txt_Tpo_Documento.Text
                Rst.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Try
                Sql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Tpo_Documento, "Nenhum Tipo de Documento com este Código.")
                    e.Cancel = True
                Else
                    lbl_Tpo_Documento.Text = Rst("DS_TIPODOCUMENTO").Value
                    Call Provider_Erro(ErrorProvider, txt_Tpo_Documento, "")
                End If
                Finally
                Rst.Close()
                End Try
                Rst = Nothing
            Else
                lbl_Tpo_Documento.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Tpo_Documento, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Shares frm_PesqPadrao with the genre button. Only the frm_Nome value differs, with
    ''' "Tpo_Documento" before "Importar".
    ''' </summary>
    Private Sub btn_Tpo_Documento_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Tpo_Documento.Click
        Try
            frm_Nome = Name & "_" & "Tpo_Documento" & "_" & "Importar"
            Call Procedures.Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SPED", False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Natureza de Saída"
    ''' <summary>
    ''' Repeats the pattern for the exit nature code, which is also checked against TBL_CME.
    ''' </summary>
    Private Sub txt_Natureza_Saida_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Natureza_Saida.GotFocus
        Call Procedures.ComFocus(txt_Natureza_Saida, "Código da Natureza de Saída.", 1)
    End Sub

    Private Sub txt_Natureza_Saida_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Natureza_Saida.LostFocus
        Call Procedures.SemFocus(txt_Natureza_Saida, 1)
    End Sub

    Private Sub txt_Natureza_Saida_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Natureza_Saida.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Natureza_Saida_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Natureza_Saida.KeyDown
        Try
            If CInt(e.KeyCode) = Cd_Campo_Pesq Then
                Call btn_Natureza_Saida_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Differs from txt_Natureza_Validating only in the CD_TRANSACAO filter and the target
    ''' controls. The status text shown is the same.
    ''' </summary>
    Private Sub txt_Natureza_Saida_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Natureza_Saida.Validating
        Try
            If txt_Natureza_Saida.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Natureza_Saida.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Natureza."
                Application.DoEvents()

                Dim Sql As String

                Dim Rst As Recordset
                Rst = New Recordset
                Rst.ActiveConnection = CnBanco
                Rst.CursorLocation = CursorLocationEnum.adUseClient

                ' CD_TRANSACAO = 2 here, against 1 for the entry nature. A CME code valid for
                ' entry is rejected in this box unless a row with transaction 2 exists for it.
                Sql = "SELECT CD_CME, DS_CME, X_DESABILITA_CALCULO_IMPOSTOS, CD_TRANSACAO" +
                      " FROM DBO.TBL_CME" +
                      " WHERE CD_CME = " & txt_Natureza_Saida.Text & " AND " &
                      " X_DESABILITA_CALCULO_IMPOSTOS = 1" & " AND " &
                      "CD_TRANSACAO = 2"
                Rst.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Try
                Sql = String.Empty

                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Natureza_Saida, "Nenhuma Natureza com este Código.")
                    e.Cancel = True
                Else
                    lbl_Natureza_Saida.Text = Rst("DS_CME").Value
                    Call Provider_Erro(ErrorProvider, txt_Natureza_Saida, "")
                End If
                Finally
                Rst.Close()
                End Try
                Rst = Nothing
            Else
                lbl_Natureza_Saida.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Natureza_Saida, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the same frm_PesqCME as btn_Natureza_Click, this time with the "Natureza_Saida" suffix
    ''' in frm_Nome.
    ''' </summary>
    Private Sub btn_Natureza_Saida_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Natureza_Saida.Click
        Try
            frm_Nome = Name & "_" & "Importar" & "_" & "Natureza_Saida"
            Call Procedures.Centra_Pesquisa(frm_PesqCME, "frm_Importar_SPED", False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Campo Carteira"

    ''' <summary>
    ''' Starts the wallet field, the only block here whose Validating rejects an empty value.
    ''' </summary>
    Private Sub txt_Carteira_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Carteira.GotFocus
        Call Procedures.ComFocus(txt_Carteira, "Código da Carteira.", 1)
    End Sub

    Private Sub txt_Carteira_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_Carteira.LostFocus
        Call Procedures.SemFocus(txt_Carteira, 1)
    End Sub

    ''' <summary>
    ''' Uses Funcoes.Numeros rather than the NumerosP used by the fields above. Keystrokes in this
    ''' box may therefore be filtered differently.
    ''' </summary>
    Private Sub txt_Carteira_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_Carteira.KeyPress
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Carteira_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_Carteira.KeyDown
        Try
            If CInt(e.KeyCode) = Cd_Campo_Pesq Then
                Call btn_Carteira_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Carteira_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating
        Try
            ' The empty check runs before the txt_DescCampo comparison. It shows the required
            ' message and clears the label, but it does not set Cancel, so focus can still leave
            ' the box.
            If txt_Carteira.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
                lbl_Carteira.Text = ""
                Exit Sub
            End If

            If txt_Carteira.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Carteira.Text) Then
                st_Status.Text = "Aguarde... Pesquisando Carteira."
                Application.DoEvents()

                Dim Sql As String

                Dim Rst As Recordset
                Rst = New Recordset
                Rst.ActiveConnection = CnBanco
                Rst.CursorLocation = CursorLocationEnum.adUseClient

                ' For example, the text 3 queries DS_CARTEIRA with CD_CARTEIRA = 3, and a matching
                ' row fills lbl_Carteira.
                Sql = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE CD_CARTEIRA = " & txt_Carteira.Text
                Rst.Open(Sql, , CursorTypeEnum.adOpenDynamic, LockTypeEnum.adLockReadOnly)
                Try
                Sql = String.Empty

                ' A code that is numeric but unknown is the only wallet case that sets Cancel.
                If Rst.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Carteira, "Nenhuma Carteira com este Código.")
                    e.Cancel = True
                Else
                    lbl_Carteira.Text = Rst("DS_CARTEIRA").Value
                    Call Provider_Erro(ErrorProvider, txt_Carteira, "")
                End If
                Finally
                Rst.Close()
                End Try
                Rst = Nothing
            Else
                lbl_Carteira.Text = ""
                ' Non-numeric text clears the label and sets the required message instead of
                ' clearing it, but it still does not cancel validation.
                Call Provider_Erro(ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sets frm_Nome to Name plus "_Carteira", with no "Importar" part, and opens frm_PesqPadrao.
    ''' The second argument passed to Centra_Pesquisa is "frm_Importar_SITEF".
    ''' </summary>
    Private Sub btn_Carteira_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Carteira.Click
        Try
            frm_Nome = Name & "_" & "Carteira"
            Call Procedures.Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_SITEF", False)

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "Forma de Pagamento"
    ''' <summary>
    ''' Starts the payment method field, which has only focus and key handlers in this block.
    ''' </summary>
    Private Sub txt_FormaPagamento_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_FormaPagamento.GotFocus
        Call Procedures.ComFocus(txt_FormaPagamento, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_FormaPagamento_LostFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txt_FormaPagamento.LostFocus
        Call Procedures.SemFocus(txt_FormaPagamento, 1)
    End Sub

    Private Sub txt_FormaPagamento_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles txt_FormaPagamento.KeyPress
        ' Like the wallet box, this box filters keystrokes through Funcoes.Numeros instead of
        ' NumerosP.
        e.KeyChar = Convert.ToChar(Funcoes.Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Forwards the Cd_Campo_Pesq key to btn_FormaPagamento_Click, following the same search-key
    ''' rule as the other fields.
    ''' </summary>
    Private Sub txt_FormaPagamento_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txt_FormaPagamento.KeyDown
        Try
            If CInt(e.KeyCode) = Cd_Campo_Pesq Then
                Call btn_FormaPagamento_Click(sender, e)
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#End Region

End Class
