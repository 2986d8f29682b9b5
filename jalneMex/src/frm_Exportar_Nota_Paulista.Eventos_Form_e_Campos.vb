' Handles the form events and per-field input for an export screen that takes a company, a branch,
' a series code, a document-number range and a date range, then hands off to Gerar_Nota when the
' execute button is clicked. On load it fills the company and branch codes from Codigo_Empresa and
' Codigo_Filial, resolves their descriptions, sets a default output folder and sets both dates
' from Busca_DataHora_Servidor. Each field follows the same pattern: GotFocus and LostFocus call
' ComFocus and SemFocus, KeyPress filters the typed key, and Validating checks the value, writes a
' description label and sets or clears an ErrorProvider message. Company, branch and series codes
' are checked with read-only ADODB queries on CnBanco. The branch query also reads the company
' box, so it depends on the company entered first. The Cd_Campo_Pesq key and the lookup buttons
' set the shared frm_Nome and then open search forms through Centra_Pesquisa.
Partial Public Class frm_Exportar_Nota_Paulista
    Inherits System.Windows.Forms.Form

    Private Sub frm_Exportar_NotaPaulista_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            ' Closes the form only for the Cd_Sair key pressed without Shift; comparing the
            ' Boolean Shift with 0 is true when Shift is not held.
            If e.KeyCode = Cd_Sair And e.Shift = 0 Then
                e.Handled = False
                Me.Close()
            End If
        Catch ex As Exception
            ' Every handler reports a failure the same way: the exception message plus the current
            ' method's name, tagged with the form name, goes to Trata_Erros instead of
            ' propagating.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Exportar_NotaPaulista_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            ' Every key press on the form is handed to Enter_Tab together with the form itself.
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub frm_Exportar_NotaPaulista_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' CARREGA IMAGENS
            Carrega_Imagens()
            Carrega_Configuracoes_Formulario(Me)

            ' ALINHA H.CABEÇALHO
            Call Alinha_Header()
            Call Formata_Campos()

            ' Company and branch start from Codigo_Empresa and Codigo_Filial, and the output
            ' folder starts as C:\Exp; the user can overwrite all three.
            txt_Empresa.Text = Codigo_Empresa
            txt_Filial.Text = Codigo_Filial

            txt_Caminho_Arquivo.Text = "C:\Exp"

            ' Descriptions are looked up only for numeric codes, and the branch lookup is nested
            ' inside the company check because its filter also uses the company code; for example,
            ' company 1 and branch 2 query TBL_EMPRESAS_FILIAIS with CD_FILIAL = 2 AND CD_EMPRESA
            ' = 1.
            If IsNumeric(txt_Empresa.Text) = True Then
                lbl_Empresa.Text = Busca_Campo_Tabela(Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & txt_Empresa.Text, "")
                If IsNumeric(txt_Filial.Text) = True Then
                    lbl_Filial.Text = Busca_Campo_Tabela(Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text, "")
                End If
            End If

            ' Both ends of the date range start from the same Busca_DataHora_Servidor(1) value, so
            ' the range opens with equal bounds.
            txt_DtInicial.Text = Busca_DataHora_Servidor(1)
            txt_DtFinal.Text = Busca_DataHora_Servidor(1)


        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub Carrega_Imagens()
        Try
            ' Attaches img_Menus to the menu bar and picks each button icon by a fixed index into
            ' it, so these indexes must follow the image list's order.
            bar_Menu.ImageList = img_Menus
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)
            btn_Pesquisar.Image = img_Menus.Images(3)
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Sair.Image = img_Menus.Images(9)
            btn_Todos.Image = img_Menus.Images(58)
            btn_Nenhum.Image = img_Menus.Images(17)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            ' The exit button does not close the form itself; it sends the keystroke named by
            ' Busca_Descricao_Tecla(Cd_Sair), wrapped in braces as SendKeys syntax, so closing
            ' goes through the same KeyDown path as pressing the key.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_DtInicial_GotFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.GotFocus
        ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(sender As Object, e As EventArgs) Handles txt_DtInicial.LostFocus
        SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' The typed character's code goes through Numeros, and the character it returns replaces
        ' the key, so Numeros alone decides what reaches the date box.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtInicial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating
        Try
            ' An empty initial date only shows the required-field message and leaves without
            ' setting e.Cancel, so focus can still move on.
            If txt_DtInicial.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_DtInicial, "A " & "Data Inicial" & " é Obrigatório.")

                Exit Sub

            ElseIf Trim(txt_DtInicial.Text) <> "" Then
                ' When Format_Data returns False, Cancel keeps focus in the box. On success, the
                ' final date is copied from the initial one if it does not yet hold a valid date;
                ' for example, typing an initial date with an empty final date fills both with the
                ' same value.
                If Format_Data(txt_DtInicial, txt_DtInicial.Text) = False Then
                    e.Cancel = True
                    Exit Sub
                Else
                    If Not IsDate(txt_DtFinal.Text) Then
                        txt_DtFinal.Text = txt_DtInicial.Text
                    End If

                End If
            Else
                txt_DtFinal.Text = ""

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_DtFinal_GotFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.GotFocus
        ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(sender As Object, e As EventArgs) Handles txt_DtFinal.LostFocus
        SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        ' Same Numeros key filter as the initial date.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating
        Try
            ' Mirrors the initial-date check: an empty value gets the message without cancelling.
            If txt_DtFinal.Text = "" Then
                Call Provider_Erro(ErrorProvider, txt_DtFinal, "A " & "Data Final" & " é Obrigatório.")

                Exit Sub

            ElseIf Trim(txt_DtFinal.Text) <> "" Then
                If Format_Data(txt_DtFinal, txt_DtFinal.Text) = False Then
                    e.Cancel = True
                    Exit Sub
                Else
                    ' After a valid final date, the initial date is filled from it only when the
                    ' initial box does not hold a valid date, so this handler never overwrites an
                    ' existing start date.
                    If Not IsDate(txt_DtInicial.Text) Then
                        txt_DtInicial.Text = txt_DtFinal.Text
                    End If

                End If
            Else
                txt_DtFinal.Text = ""

            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Empresa_GotFocus(sender As Object, e As EventArgs) Handles txt_Empresa.GotFocus
        Try
            ComFocus(txt_Empresa, "Código da Empresa.", 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Empresa_LostFocus(sender As Object, e As EventArgs) Handles txt_Empresa.LostFocus
        Try
            SemFocus(txt_Empresa, 1)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Empresa_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Empresa.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Empresa_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            ' Pressing Cd_Campo_Pesq in the company box opens the same search as the company
            ' button, passing this key event as the click's arguments.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Empresa_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Empresa_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try
            Dim Rst As ADODB.Recordset
            Dim Sql As String

            ' SE CODIGO FOR IGUAL AO ULTIMO, SAI DA ROTINA
            If txt_Empresa.Text = txt_DescCampo Then
                Exit Sub
            End If

            ' A numeric code is checked against TBL_EMPRESAS. Anything else, including an empty
            ' box, clears the description and shows the required message but does not cancel, so
            ' focus can leave a blank company.
            If IsNumeric(txt_Empresa.Text) = True Then
                Rst = New ADODB.Recordset
                Rst.ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount hold the real row count after Open, which
                ' the zero test below relies on.
                Rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' ABRE RECORDSET
                Sql = "SELECT " _
                        & "CD_EMPRESA, " _
                        & "DS_EMPRESA " _
                    & "FROM DBO.TBL_EMPRESAS " _
                    & "WHERE CD_EMPRESA = " & txt_Empresa.Text
                Rst.Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql = String.Empty
                Try
                    ' With no matching company, an error is shown and validation is cancelled to
                    ' keep focus; with a match, DS_EMPRESA goes to the label and an empty message
                    ' is passed to Provider_Erro to clear any earlier error.
                    If Rst.RecordCount = 0 Then
                        Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Empresa.Text = Rst.Fields("DS_EMPRESA").Value
                        Provider_Erro(ErrorProvider, txt_Empresa, "")
                    End If
                Finally
                    ' The recordset is closed on every path, also when an exception is raised
                    ' above, before it goes to Trata_Erros.
                    Rst.Close()
                End Try
                ' Drops the reference once the Finally block has closed the recordset.
                Rst = Nothing
            Else
                lbl_Empresa.Text = ""
                Provider_Erro(ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Empresa_Click(sender As System.Object, e As EventArgs) Handles btn_Empresa.Click
        Try
            ' The company search is opened with frm_Nome set to this form's name plus "_NFP",
            ' while the branch and series searches set the plain name; the value is set just
            ' before Centra_Pesquisa opens frm_PesqEmpresa.
            frm_Nome = Me.Name & "_NFP"
            Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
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
                ' Same search shortcut as the company box, here opening the branch search.
                btn_Filial_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Filial_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            Dim Rst As ADODB.Recordset
            Dim Sql As String

            ' Unlike the company check, an empty branch code is tested first and exits with the
            ' required message before the txt_DescCampo comparison.
            If txt_Filial.Text = "" Then
                Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                Exit Sub
            End If

            ' SE CODIGO FOR IGUAL AO ULTIMO, SAI DA ROTINA
            If txt_Filial.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_Filial.Text) = True Then
                Rst = New ADODB.Recordset
                Rst.ActiveConnection = CnBanco
                Rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' ABRE RECORDSET
                Sql = "SELECT " _
                        & "DS_FILIAL " _
                    & "FROM DBO.TBL_EMPRESAS_FILIAIS " _
                    & "WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text
                ' The filter combines the branch code with the current company box text, so the
                ' branch is resolved against whatever company is typed at that moment; the same
                ' branch code can match under one company and fail under another.
                Rst.Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql = String.Empty
                Try
                    ' Same outcome as the company check: no row gives an error and cancels, while
                    ' a row fills lbl_Filial and clears the error.
                    If Rst.RecordCount = 0 Then
                        Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")
                        e.Cancel = True
                    Else
                        lbl_Filial.Text = Rst.Fields("DS_FILIAL").Value
                        Provider_Erro(ErrorProvider, txt_Filial, "")
                    End If
                Finally
                    Rst.Close()
                End Try
                Rst = Nothing
            Else
                ' Non-empty, non-numeric branch text clears the label and shows the required
                ' message without cancelling.
                lbl_Filial.Text = ""
                Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Filial_Click(sender As System.Object, e As EventArgs) Handles btn_Filial.Click
        Try
            ' The branch search sets frm_Nome to the plain form name before Centra_Pesquisa opens
            ' frm_PesqFilial.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_NrDocumento_Inicial_GotFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Inicial.GotFocus
        ComFocus(txt_NrDocumento_Inicial, "Número do Documento Inicial.", 0)
    End Sub

    Private Sub txt_NrDocumento_Inicial_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrDocumento_Inicial.KeyPress
        ' The document-number boxes filter keys through NumerosP instead of the Numeros filter
        ' used by the date and code boxes.
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Inicial_LostFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Inicial.LostFocus
        SemFocus(txt_NrDocumento_Inicial, 1)
    End Sub

    Private Sub txt_NrDocumento_Final_GotFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Final.GotFocus
        ComFocus(txt_NrDocumento_Final, "Número do Documento Final.", 0)
    End Sub

    Private Sub txt_NrDocumento_Final_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_NrDocumento_Final.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_NrDocumento_Final_LostFocus(sender As Object, e As EventArgs) Handles txt_NrDocumento_Final.LostFocus
        SemFocus(txt_NrDocumento_Final, 1)
    End Sub

    Private Sub txt_SerieNF_GotFocus(sender As Object, e As EventArgs) Handles txt_SerieNF.GotFocus
        ComFocus(txt_SerieNF, "Código da Série da NF.", 1)
    End Sub

    Private Sub txt_SerieNF_LostFocus(sender As Object, e As EventArgs) Handles txt_SerieNF.LostFocus
        SemFocus(txt_SerieNF, 1)
    End Sub

    Private Sub txt_SerieNF_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_SerieNF.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SerieNF_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_SerieNF.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then
                ' Same search shortcut, opening the series search.
                btn_SerieNF_Click(sender, e)
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_SerieNF_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_SerieNF.Validating
        Try
            Dim Rst As ADODB.Recordset
            Dim Sql As String

            ' SE CODIGO FOR IGUAL AO ULTIMO, SAI DA ROTINA
            If txt_SerieNF.Text = txt_DescCampo Then
                Exit Sub
            End If

            If IsNumeric(txt_SerieNF.Text) = True Then
                Rst = New ADODB.Recordset
                Rst.ActiveConnection = CnBanco
                Rst.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' ABRE RECORDSET
                Sql = "SELECT " _
                        & "DS_SERIE " _
                    & "FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " _
                    & "WHERE CD_SERIE = " & txt_SerieNF.Text & " AND X_ATIVO = 1"
                ' Only rows with X_ATIVO = 1 match, so a series code stored with any other X_ATIVO
                ' value is reported as not found and keeps focus.
                Rst.Open(Sql, , ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql = String.Empty
                Try
                    If Rst.RecordCount = 0 Then
                        Provider_Erro(ErrorProvider, txt_SerieNF, "Nenhum Registro com este Código")
                        e.Cancel = True
                    Else
                        lbl_SerieNF.Text = Rst.Fields("DS_SERIE").Value
                        Provider_Erro(ErrorProvider, txt_SerieNF, "")
                    End If
                Finally
                    Rst.Close()
                End Try
                Rst = Nothing
            Else
                ' A non-numeric or empty series clears the label and passes an empty message, so
                ' unlike company and branch, leaving the series blank raises no error.
                lbl_SerieNF.Text = ""
                Provider_Erro(ErrorProvider, txt_SerieNF, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_SerieNF_Click(sender As System.Object, e As EventArgs) Handles btn_SerieNF.Click
        Try
            frm_Nome = Me.Name
            ' The series search opens frm_PesqFilial_Serie_NF after frm_Nome is set to this form's
            ' name.
            Centra_Pesquisa(frm_PesqFilial_Serie_NF, "frm_Filial_Serie_NF", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & Reflection.MethodInfo.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        ' The export itself runs in Gerar_Nota. This handler has no Try/Catch, so an exception
        ' escaping Gerar_Nota is not routed to Trata_Erros here.
        Gerar_Nota()
    End Sub

End Class
