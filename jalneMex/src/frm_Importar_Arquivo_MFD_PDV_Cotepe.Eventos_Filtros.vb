' Handles the filter boxes of the MFD import form. For each code box it filters keystrokes, calls
' ComFocus and SemFocus when focus changes, and opens a lookup form on the Cd_Campo_Pesq key or
' its button. On Validating it checks the typed code against its table and writes the description
' into the matching label. Every lookup binds the typed text through CriarComando as the single
' parameter on the shared CnBanco connection. CriarArquivo and Copia_Arquivo_Importado cover the
' file side: a report writer at a fixed path, and moving a processed file into an
' ArquivosImportados subfolder beside it. Double-clicking a tree node whose text starts with
' "Arquivo Gerado: " opens that file.
Partial Public Class frm_Importar_Arquivo_MFD_PDV_Cotepe
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates the folder if it is missing and returns a writer on a fixed report file inside it.
    ''' The StreamWriter(path) constructor replaces any existing file of that name, so each call
    ''' starts an empty report. The caller owns the writer and must close or dispose it to flush the
    ''' text and release the file.
    ''' </summary>
    Private Function CriarArquivo() As IO.StreamWriter
        Dim Pasta As String = "C:\nMivorioEmp"

        If (Not IO.Directory.Exists(Pasta)) Then
            IO.Directory.CreateDirectory(Pasta)
        End If

        Return New IO.StreamWriter("C:\nMivorioEmp\ArquivoInconsistencias_ImportacaoMFD.txt")
    End Function
    ''' <summary>
    ''' Builds a text command on the shared CnBanco connection with one input parameter named Codigo
    ''' holding Valor. ADO fills the ? placeholders by position, so the SQL passed in must contain
    ''' exactly one ?.
    ''' </summary>
    Private Function CriarComando(ByVal Sql As String, ByVal Valor As String) As ADODB.Command
        Dim Comando As ADODB.Command = New ADODB.Command
        Comando.ActiveConnection = CnBanco
        Comando.CommandType = ADODB.CommandTypeEnum.adCmdText
        Comando.CommandText = Sql
        ' The size is the text length but at least 1, because a variable-length parameter cannot
        ' have size 0. For example, "123" gives size 3 and an empty string gives size 1.
        Comando.Parameters.Append(Comando.CreateParameter("Codigo", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(Len(Valor), 1), Valor))
        Return Comando
    End Function
    ''' <summary>
    ''' Moves the given file into an ArquivosImportados folder created beside it, keeping the file
    ''' name; C:\Dados\a.txt goes to C:\Dados\ArquivosImportados\a.txt. Any exception is caught and
    ''' ignored, so the caller is not told whether the move happened. For instance, File.Move throws
    ''' when a file of that name already exists in the target, and the original then stays where it
    ''' was.
    ''' </summary>
    Private Sub Copia_Arquivo_Importado(ByVal CaminhoArquivo As String)
        Try
            Dim NomeArquivo As String
            Dim DiretorioArquivo As String

            NomeArquivo = IO.Path.GetFileName(CaminhoArquivo)
            DiretorioArquivo = IO.Path.GetDirectoryName(CaminhoArquivo)

            If Not IO.Directory.Exists(DiretorioArquivo & "\ArquivosImportados\") Then
                IO.Directory.CreateDirectory(DiretorioArquivo & "\ArquivosImportados\")
            End If

            IO.File.Move(CaminhoArquivo, DiretorioArquivo & "\ArquivosImportados\" & NomeArquivo)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Only nodes whose text begins with the 16-character prefix "Arquivo Gerado: " are treated as
    ''' links to a generated file; any other node is ignored.
    ''' </summary>
    Private Sub TreeView_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TreeView.DoubleClick
        If TreeView.SelectedNode IsNot Nothing AndAlso Mid(TreeView.SelectedNode.Text, 1, 16) = "Arquivo Gerado: " Then
            ' Splitting on the prefix leaves the path as the second element: "Arquivo Gerado:
            ' C:\Rel\x.txt" yields C:\Rel\x.txt.
            Dim CaminhoArquivo As String = Split(TreeView.SelectedNode.Text, "Arquivo Gerado: ")(1)

            ' The existence check keeps Process.Start from failing on a file that was moved or
            ' deleted. An existing file opens in whatever program the shell associates with its
            ' extension.
            If System.IO.File.Exists(CaminhoArquivo) Then
                Process.Start(CaminhoArquivo)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Leaves the form by sending the key configured as Cd_Sair, wrapped in braces as SendKeys
    ''' expects for named keys. Clicking this button therefore takes the same path as pressing that
    ''' key.
    ''' </summary>
    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Sair) + "}")
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' ComFocus receives the box, the hint text for it and 1. The matching LostFocus handler calls
    ''' SemFocus with the same box and 1.
    ''' </summary>
    Private Sub txt_Empresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.GotFocus
        Call ComFocus(txt_Empresa, "Código da Empresa.", 1)
    End Sub

    Private Sub txt_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus
        Call SemFocus(txt_Empresa, 1)
    End Sub

    ''' <summary>
    ''' Each typed character goes to NumerosP as its character code, and the code it returns
    ''' replaces the key, so NumerosP decides what reaches the box.
    ''' </summary>
    Private Sub txt_Empresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' The Cd_Campo_Pesq key opens the same lookup as btn_Empresa. The KeyEventArgs is passed on as
    ''' plain EventArgs.
    ''' </summary>
    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then _
                Call btn_Empresa_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' For a numeric code, looks it up in TBL_EMPRESAS and shows DS_EMPRESA in lbl_Empresa. A code
    ''' with no row sets an error on the box and cancels validation, so focus stays there until the
    ''' code is corrected. Non-numeric text, including an empty box, clears the label and the error
    ''' and is accepted.
    ''' </summary>
    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating
        Try
            ' Text equal to txt_DescCampo skips the whole check: no query runs, and the label and
            ' error are left as they were.
            If txt_Empresa.Text = txt_DescCampo Then Exit Sub

            If IsNumeric((txt_Empresa.Text)) Then
                st_Status.Text = "Aguarde... Pesquisando Empresa."
                ' DoEvents lets the status bar repaint before the query blocks the UI thread. The
                ' status text is not reset afterwards in this handler.
                System.Windows.Forms.Application.DoEvents()
                Dim RsCliente As ADODB.Recordset = New ADODB.Recordset
                Dim Sql As String

                ' A client-side cursor loads the rows locally, which makes RecordCount an exact
                ' count. A server-side cursor can report -1, and the zero test below would then
                ' not catch a missing code.
                RsCliente.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS WHERE CD_EMPRESA = ?"
                RsCliente.Open(CriarComando(Sql, txt_Empresa.Text), System.Reflection.Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql = String.Empty

                If RsCliente.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                    e.Cancel = True
                Else
                    lbl_Empresa.Text = RsCliente.Fields("DS_EMPRESA").Value
                    Call Provider_Erro(ErrorProvider, txt_Empresa, "")
                End If

                RsCliente.Close()
                RsCliente = Nothing
            Else
                lbl_Empresa.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Empresa, "")
            End If

        Catch ex As Exception
            ' On an exception e.Cancel stays False, so focus can leave the box. The message
            ' carries this handler's name, read through reflection.
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' frm_Nome must be set before Centra_Pesquisa is called. It gets this form's name plus a
    ''' suffix, and each lookup button on the form writes a different suffix.
    ''' </summary>
    Private Sub btn_Empresa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Empresa.Click
        Try
            frm_Nome = Me.Name & "_Empresa_PDV"
            Call Centra_Pesquisa(frm_PesqEmpresa, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Filial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.GotFocus
        Call ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub txt_Filial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.LostFocus
        Call SemFocus(txt_Filial, 1)
    End Sub

    ''' <summary>
    ''' Uses the same NumerosP filter as txt_Empresa.
    ''' </summary>
    Private Sub txt_Filial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then _
                Call btn_Filial_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow as txt_Empresa_Validating, querying TBL_EMPRESAS_FILIAIS by code and
    ''' writing DS_FILIAL into lbl_Filial.
    ''' </summary>
    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating
        Try
            If txt_Filial.Text = txt_DescCampo Then Exit Sub

            If IsNumeric((txt_Filial.Text)) Then
                st_Status.Text = "Aguarde... Pesquisando Empresa."
                System.Windows.Forms.Application.DoEvents()
                Dim RsCliente As ADODB.Recordset = New ADODB.Recordset
                Dim Sql As String

                RsCliente.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' The filter uses CD_FILIAL alone, so the match does not depend on the code typed
                ' in txt_Empresa.
                Sql = "SELECT CD_FILIAL, DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS WHERE CD_FILIAL = ?"
                RsCliente.Open(CriarComando(Sql, txt_Filial.Text), System.Reflection.Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql = String.Empty

                If RsCliente.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código.")
                    e.Cancel = True
                Else
                    lbl_Filial.Text = RsCliente.Fields("DS_FILIAL").Value
                    Call Provider_Erro(ErrorProvider, txt_Filial, "")
                End If

                RsCliente.Close()
                RsCliente = Nothing
            Else
                lbl_Filial.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Filial, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Filial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Filial.Click
        Try
            frm_Nome = Me.Name & "_Filial"
            Call Centra_Pesquisa(frm_PesqFilial, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' This box passes 0 as the last argument to ComFocus, as txt_Natureza and txt_Natureza_ST do,
    ''' while the company, branch, sub-group and entity boxes pass 1.
    ''' </summary>
    Private Sub txt_Tipo_Item_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tipo_Item.GotFocus
        Call ComFocus(txt_Tipo_Item, "Código do Tipo de Item.", 0)
    End Sub

    Private Sub txt_Tipo_Item_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Tipo_Item.LostFocus
        Call SemFocus(txt_Tipo_Item, 1)
    End Sub

    Private Sub txt_Tipo_Item_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Tipo_Item.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then _
                Call btn_Tipo_Item_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' This box filters keys through Numeros rather than NumerosP, which only txt_Empresa and
    ''' txt_Filial use here.
    ''' </summary>
    Private Sub txt_Tipo_Item_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Tipo_Item.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Follows the same lookup flow against TBL_MATERIAIS_TIPO_ITEM. Only DS_TIPOITEM is selected
    ''' because the code is never read back from the row.
    ''' </summary>
    Private Sub txt_Tipo_Item_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Tipo_Item.Validating
        Try
            If txt_Tipo_Item.Text = txt_DescCampo Then Exit Sub

            If IsNumeric((txt_Tipo_Item.Text)) Then
                st_Status.Text = "Aguarde... Pesquisando Tipo de Item."
                System.Windows.Forms.Application.DoEvents()
                Dim RsCliente As ADODB.Recordset = New ADODB.Recordset
                Dim Sql As String

                RsCliente.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT DS_TIPOITEM FROM DBO.TBL_MATERIAIS_TIPO_ITEM WHERE CD_TIPOITEM = ?"
                RsCliente.Open(CriarComando(Sql, txt_Tipo_Item.Text), System.Reflection.Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql = String.Empty

                If RsCliente.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "Nenhum Registro com este Código.")
                    e.Cancel = True
                Else
                    lbl_Tipo_Item.Text = RsCliente.Fields("DS_TIPOITEM").Value
                    Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "")
                End If

                RsCliente.Close()
                RsCliente = Nothing
            Else
                lbl_Tipo_Item.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Tipo_Item, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frm_PesqPadrao rather than a lookup form of its own, with _Tipo_Item as the suffix in
    ''' frm_Nome.
    ''' </summary>
    Private Sub btn_Tipo_Item_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Tipo_Item.Click
        Try
            frm_Nome = Me.Name & "_Tipo_Item"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_SubGrupo_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubGrupo.GotFocus
        Call ComFocus(txt_SubGrupo, "Código do Sub-Grupo.", 1)
    End Sub

    Private Sub txt_SubGrupo_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SubGrupo.LostFocus
        Call SemFocus(txt_SubGrupo, 1)
    End Sub

    Private Sub txt_SubGrupo_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_SubGrupo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SubGrupo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_SubGrupo.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then _
                Call btn_SubGrupo_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow against TBL_MATERIAIS_SUBGRUPO by CD_SUBGRUPO. The match does not
    ''' involve the item-type box.
    ''' </summary>
    Private Sub txt_SubGrupo_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SubGrupo.Validating
        Try
            If txt_SubGrupo.Text = txt_DescCampo Then Exit Sub

            If IsNumeric((txt_SubGrupo.Text)) Then
                st_Status.Text = "Aguarde... Pesquisando Sub-Grupo."
                System.Windows.Forms.Application.DoEvents()
                Dim RsCliente As ADODB.Recordset = New ADODB.Recordset
                Dim Sql As String

                RsCliente.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT CD_SUBGRUPO, DS_SUBGRUPO FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = ?"
                RsCliente.Open(CriarComando(Sql, txt_SubGrupo.Text), System.Reflection.Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql = String.Empty

                If RsCliente.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_SubGrupo, "Nenhum Sub-Grupo com este Código.")
                    e.Cancel = True
                Else
                    lbl_SubGrupo.Text = RsCliente.Fields("DS_SUBGRUPO").Value
                    Call Provider_Erro(ErrorProvider, txt_SubGrupo, "")
                End If

                RsCliente.Close()
                RsCliente = Nothing
            Else
                lbl_SubGrupo.Text = ""
                Call Provider_Erro(ErrorProvider, txt_SubGrupo, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Opens frm_PesqMateriais_SubGrupo after writing the _SubGrupo suffix into frm_Nome.
    ''' </summary>
    Private Sub btn_SubGrupo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SubGrupo.Click
        Try
            frm_Nome = Me.Name & "_SubGrupo"
            Call Centra_Pesquisa(frm_PesqMateriais_SubGrupo, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same flow against TBL_CME, but a row only counts when
    ''' X_DESABILITA_CALCULO_IMPOSTOS is 1. A CD_CME that exists with any other flag value is
    ''' reported as not found.
    ''' </summary>
    Private Sub txt_Natureza_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Natureza.Validating
        Try
            If txt_Natureza.Text = txt_DescCampo Then Exit Sub

            If IsNumeric((txt_Natureza.Text)) Then
                st_Status.Text = "Aguarde... Pesquisando Natureza."
                System.Windows.Forms.Application.DoEvents()
                Dim RsCliente As ADODB.Recordset = New ADODB.Recordset
                Dim Sql As String

                RsCliente.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Example: with code 5102 stored with flag 0, the query returns no row. The
                ' "Nenhuma Natureza" error then shows and validation is cancelled.
                Sql = "SELECT CD_CME, DS_CME, X_DESABILITA_CALCULO_IMPOSTOS FROM DBO.TBL_CME WHERE CD_CME = ? AND " & _
                      " X_DESABILITA_CALCULO_IMPOSTOS = 1"
                RsCliente.Open(CriarComando(Sql, txt_Natureza.Text), System.Reflection.Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql = String.Empty

                If RsCliente.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Natureza, "Nenhuma Natureza com este Código.")
                    e.Cancel = True
                Else
                    lbl_Natureza.Text = RsCliente.Fields("DS_CME").Value
                    Call Provider_Erro(ErrorProvider, txt_Natureza, "")
                End If

                RsCliente.Close()
                RsCliente = Nothing
            Else
                lbl_Natureza.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Natureza, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Both txt_Natureza and txt_Natureza_ST open frm_PesqCME. The suffix written to frm_Nome
    ''' (_Importar_MFD here, _ST_Importar_MFD for the ST box) is the only difference between the two
    ''' calls.
    ''' </summary>
    Private Sub btn_Natureza_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Natureza.Click
        Try
            frm_Nome = Me.Name & "_Importar_MFD"
            Call Centra_Pesquisa(frm_PesqCME, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Natureza.GotFocus
        Call ComFocus(txt_Natureza, "Código da Natureza do Material.", 0)
    End Sub

    ''' <summary>
    ''' SemFocus gets 1 here, even though ComFocus got 0 on GotFocus; the same pairing holds for
    ''' txt_Tipo_Item and txt_Natureza_ST.
    ''' </summary>
    Private Sub txt_Natureza_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Natureza.LostFocus
        Call SemFocus(txt_Natureza, 1)
    End Sub

    Private Sub txt_Natureza_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Natureza.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then _
                Call btn_Natureza_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Natureza.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Keeps a suffix distinct from btn_Natureza_Click while opening the same frm_PesqCME, so the
    ''' two calls remain distinguishable.
    ''' </summary>
    Private Sub btn_Natureza_ST_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Natureza_ST.Click
        Try
            frm_Nome = Me.Name & "_ST_Importar_MFD"
            Call Centra_Pesquisa(frm_PesqCME, "frm_Importar_Arquivo_MFD_PDV_Cotepe", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_ST_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Natureza_ST.GotFocus
        Call ComFocus(txt_Natureza_ST, "Código da Natureza do ST do Material.", 0)
    End Sub

    Private Sub txt_Natureza_ST_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Natureza_ST.LostFocus
        Call SemFocus(txt_Natureza_ST, 1)
    End Sub

    Private Sub txt_Natureza_ST_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Natureza_ST.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then _
                Call btn_Natureza_ST_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_ST_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Natureza_ST.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Runs the same check as txt_Natureza_Validating, including the X_DESABILITA_CALCULO_IMPOSTOS
    ''' = 1 condition, and writes the description to lbl_Natureza_ST.
    ''' </summary>
    Private Sub txt_Natureza_ST_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Natureza_ST.Validating
        Try
            If txt_Natureza_ST.Text = txt_DescCampo Then Exit Sub

            If IsNumeric((txt_Natureza_ST.Text)) Then
                st_Status.Text = "Aguarde... Pesquisando Natureza."
                System.Windows.Forms.Application.DoEvents()
                Dim RsCliente As ADODB.Recordset = New ADODB.Recordset
                Dim Sql As String

                RsCliente.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT CD_CME, DS_CME, X_DESABILITA_CALCULO_IMPOSTOS FROM DBO.TBL_CME WHERE CD_CME = ? AND " & _
                      " X_DESABILITA_CALCULO_IMPOSTOS = 1"
                RsCliente.Open(CriarComando(Sql, txt_Natureza_ST.Text), System.Reflection.Missing.Value, ADODB.CursorTypeEnum.adOpenDynamic, ADODB.LockTypeEnum.adLockReadOnly)
                Sql = String.Empty

                If RsCliente.RecordCount = 0 Then
                    Call Provider_Erro(ErrorProvider, txt_Natureza_ST, "Nenhuma Natureza com este Código.")
                    e.Cancel = True
                Else
                    lbl_Natureza_ST.Text = RsCliente.Fields("DS_CME").Value
                    Call Provider_Erro(ErrorProvider, txt_Natureza_ST, "")
                End If

                RsCliente.Close()
                RsCliente = Nothing
            Else
                lbl_Natureza_ST.Text = ""
                Call Provider_Erro(ErrorProvider, txt_Natureza_ST, "")
            End If

        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Entidade_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Entidade.GotFocus
        Call ComFocus(txt_Entidade, "Código da Entidade.", 1)
    End Sub

    Private Sub txt_Entidade_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Entidade.LostFocus
        Call SemFocus(txt_Entidade, 1)
    End Sub

    Private Sub txt_Entidade_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Entidade.KeyPress
        ' Unlike the numeric boxes, this box passes the character and False to Letras. CChar turns
        ' the returned string back into a single character by keeping its first one.
        e.KeyChar = CChar(Letras(e.KeyChar, False))
    End Sub

    ''' <summary>
    ''' The search key calls btn_Entidade_Click, the same way the other boxes reach their lookups.
    ''' </summary>
    Private Sub txt_Entidade_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then _
                Call btn_Entidade_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

End Class
