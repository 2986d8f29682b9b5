' Handles the field events of the NFC-e/SAT import form, plus a few helpers used during the
' import. GetCliente finds an entity's code by its cleaned CPF/CNPJ, and Copia_Arquivo_Importado
' moves each processed file into an ArquivosImportados subfolder. Double-clicking a tree node
' opens a file the import reported as generated. Each code textbox has a
' GotFocus/LostFocus/KeyPress/KeyDown/Validating set: valid codes are checked against a table and
' their description shown in a label, while the search key opens a search form through the
' matching button handler. Every search call first writes a tag into the shared
' Variaveis.frm_Nome, and the two combo boxes enable or disable the fields that depend on them.
Imports Microsoft.VisualBasic.FileIO
Imports System.IO
Imports System.Windows.Forms


Partial Public Class frm_Importar_NFCeSAT
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns CD_ENTIDADE of the entity whose cleaned NR_CPFCNPJ equals the given number, or an
    ''' empty string when no row matches or an error goes to Trata_Erros.
    ''' DBO.LIMPAR_CNPJ_ALFANUMERICO is applied only to the stored column, so the caller must pass
    ''' the number already in that cleaned form. The parameter has no type, so it arrives as Object.
    ''' </summary>
    Private Function GetCliente(Nr_CpfCnpj) As String
        Dim CodigoCliente As String = String.Empty
        Try
            ' Writing the status text and calling DoEvents lets the status bar repaint before the
            ' query blocks the UI thread.
            Variaveis.st_Status.Text = "Aguarde... Pesquisando Entidade - " & Nr_CpfCnpj
            Application.DoEvents()

            Dim RsCliente As New ADODB.Recordset
            With RsCliente
                ' A client-side cursor gives RecordCount an actual row count, which the
                ' RecordCount > 0 test below depends on.
                .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                .ActiveConnection = Variaveis.CnBanco
                ' State 1 is adStateOpen. Closing first keeps the Open below from failing on a
                ' recordset that is already open.
                If .State = 1 Then .Close()
            End With

            ' Appending "" turns a Nothing argument into an empty string. Single quotes are
            ' doubled so the value stays inside the SQL literal, for example O'Neil becomes
            ' O''Neil.
            SqlPesq = "SELECT * FROM DBO.TBL_ENTIDADES WHERE (DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & Replace(Nr_CpfCnpj & "", "'", "''") & "')"
            RsCliente.Open(SqlPesq, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockOptimistic)
            ' SqlPesq is not declared in this method. It is emptied once the query has been sent,
            ' so no old SQL stays in it.
            SqlPesq = String.Empty
            With RsCliente
                ' If several entities share the same cleaned number, only the first row's code is
                ' returned.
                If .RecordCount > 0 Then
                    CodigoCliente = .Fields("CD_ENTIDADE").Value
                End If
                .Close()
            End With
            RsCliente = Nothing

        Catch ex As Exception
            ' On any failure the error goes to Trata_Erros with the method name, and CodigoCliente
            ' keeps whatever value it had, normally the empty string.
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

        Return CodigoCliente
    End Function

    ''' <summary>
    ''' Moves, rather than copies, the imported file into an ArquivosImportados subfolder beside it.
    ''' For example, C:\NF\a.xml ends up as C:\NF\ArquivosImportados\a.xml.
    ''' </summary>
    Private Sub Copia_Arquivo_Importado(CaminhoArquivo As String)
        Try
            Dim file_name As String = Path.GetFileName(CaminhoArquivo)
            Dim diretory_name As String = Path.GetDirectoryName(CaminhoArquivo)

            ' The archive subfolder is created the first time a file from that directory is moved.
            If Not Directory.Exists(diretory_name & "\ArquivosImportados\") Then
                Directory.CreateDirectory(diretory_name & "\ArquivosImportados\")
            End If

            ' File.Move throws if a file with that name is already in the archive folder; the
            ' Catch then notes it in the tree and the source file stays where it was.
            File.Move(CaminhoArquivo, (diretory_name & "\ArquivosImportados\" & file_name))
        Catch ex As Exception
            ' A failure is not raised to the caller. It only appears as a new top-level node in
            ' the TreeView, so the import carries on.
            TreeView.Nodes.Add("O arquivo " & CaminhoArquivo & " não foi movido para a pasta ArquivosImportados: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens a generated file when its node is double-clicked. Nodes with any other text do
    ''' nothing.
    ''' </summary>
    Private Sub TreeView_DoubleClick(sender As Object, e As EventArgs) Handles TreeView.DoubleClick
        ' The text is read from the selected node itself, whatever its level in the tree.
        If TreeView.SelectedNode Is Nothing Then Exit Sub
        Dim item_Texto = TreeView.SelectedNode.Text

        ' "Arquivo Gerado: " is exactly 16 characters, so this compares the whole prefix.
        If Mid(item_Texto, 1, 16) = "Arquivo Gerado: " Then

            ' Element 1 is the text between the first and second occurrence of the prefix. For a
            ' normal node that is the full path after the prefix.
            Dim CaminhoArquivo As String = Split(item_Texto, "Arquivo Gerado: ")(1)

            ' A path that no longer exists is ignored without any message. Otherwise the path is
            ' handed to Process.Start.
            If File.Exists(CaminhoArquivo) Then
                System.Diagnostics.Process.Start(CaminhoArquivo)
            End If


        End If
    End Sub

#Region "TXT_NATUREZA"

    ''' <summary>
    ''' Exit is done by sending the key whose description Busca_Descricao_Tecla returns for
    ''' Variaveis.Cd_Sair, wrapped in braces as SendKeys syntax. Clicking the button therefore runs
    ''' the same path as pressing that key.
    ''' </summary>
    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            SendKeys.Send("{" & Busca_Descricao_Tecla(Variaveis.Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    ''' <summary>
    ''' ComFocus gets the hint text for this field. The last argument is 0 here and 1 for some other
    ''' fields.
    ''' </summary>
    Private Sub txt_Tipo_Item_GotFocus(sender As Object, e As EventArgs) Handles txt_Tipo_Item.GotFocus
        ComFocus(txt_Tipo_Item, "Código do Tipo de Item.", 0)
    End Sub

    Private Sub txt_Tipo_Item_LostFocus(sender As Object, e As EventArgs) Handles txt_Tipo_Item.LostFocus
        SemFocus(txt_Tipo_Item, 1)
    End Sub

    Private Sub txt_Tipo_Item_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Tipo_Item.KeyDown
        Try
            ' Pressing the key stored in Variaveis.Cd_Campo_Pesq runs the button handler directly,
            ' passing the KeyEventArgs in as its EventArgs.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btn_Tipo_Item_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Tipo_Item_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Tipo_Item.KeyPress
        ' Each typed character goes to Numeros as its character code and is replaced by the code
        ' Numeros returns.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Text equal to Variaveis.txt_DescCampo is skipped with no lookup. Numeric text is looked up;
    ''' a miss sets an error and e.Cancel, which holds focus in the box. Any other text, including
    ''' empty, clears the label and the error.
    ''' </summary>
    Private Sub txt_Tipo_Item_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Tipo_Item.Validating
        Try
            If txt_Tipo_Item.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Tipo_Item.Text) Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Tipo de Item."
                Application.DoEvents()
                Dim Rst As ADODB.Recordset
                Dim Sql As String
                Rst = New ADODB.Recordset
                With Rst
                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' CD_TIPOITEM is compared as a quoted string, whereas the sub-group and nature
                    ' lookups below compare unquoted numbers.
                    Sql = "SELECT DS_TIPOITEM FROM DBO.TBL_MATERIAIS_TIPO_ITEM WHERE CD_TIPOITEM = '" & txt_Tipo_Item.Text & "'"
                    Rst.Open(Sql, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(Variaveis.ErrorProvider, txt_Tipo_Item, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        ' The description is assigned straight from the field, so a NULL
                        ' DS_TIPOITEM would throw and end up in the Catch.
                        lbl_Tipo_Item.Text = .Fields("DS_TIPOITEM").Value
                        Provider_Erro(Variaveis.ErrorProvider, txt_Tipo_Item, "")
                    End If
                    .Close()
                End With
                Rst = Nothing
            Else
                lbl_Tipo_Item.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_Tipo_Item, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Tipo_Item_Click(sender As Object, e As EventArgs) Handles btn_Tipo_Item.Click
        Try
            ' The tag becomes the form name plus _Tipo_Item, and the generic search form
            ' frm_PesqPadrao is opened with it.
            Variaveis.frm_Nome = Me.Name & "_Tipo_Item"
            Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_NFCeSAT", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_SubGrupo_GotFocus(sender As Object, e As EventArgs) Handles txt_SubGrupo.GotFocus
        ' The sub-group field passes 1 as the last ComFocus argument, unlike the item-type field.
        ComFocus(txt_SubGrupo, "Código do Sub-Grupo.", 1)
    End Sub

    Private Sub txt_SubGrupo_LostFocus(sender As Object, e As EventArgs) Handles txt_SubGrupo.LostFocus
        SemFocus(txt_SubGrupo, 1)
    End Sub

    Private Sub txt_SubGrupo_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_SubGrupo.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SubGrupo_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_SubGrupo.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btn_SubGrupo_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_SubGrupo_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_SubGrupo.Validating
        Try
            If txt_SubGrupo.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_SubGrupo.Text) Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Sub-Grupo."
                Application.DoEvents()
                Dim Rst As ADODB.Recordset
                Dim Sql As String
                Rst = New ADODB.Recordset
                With Rst
                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' The code is placed unquoted in the SQL. The IsNumeric check above is what
                    ' keeps this text numeric.
                    Sql = "SELECT CD_SUBGRUPO, DS_SUBGRUPO FROM DBO.TBL_MATERIAIS_SUBGRUPO WHERE CD_SUBGRUPO = " & txt_SubGrupo.Text
                    Rst.Open(Sql, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "Nenhum Sub-Grupo com este Código.")
                        ' Cancelling keeps focus in txt_SubGrupo until a code that exists is typed
                        ' or the field is left non-numeric.
                        e.Cancel = True
                    Else
                        lbl_SubGrupo.Text = .Fields("DS_SUBGRUPO").Value
                        Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "")
                    End If
                    .Close()
                End With
                Rst = Nothing
            Else
                lbl_SubGrupo.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_SubGrupo, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_SubGrupo_Click(sender As Object, e As EventArgs) Handles btn_SubGrupo.Click
        Try
            ' The tag becomes the form name plus _SubGrupo, and frm_PesqMateriais_SubGrupo is
            ' opened with it.
            Variaveis.frm_Nome = Me.Name & "_SubGrupo"
            Centra_Pesquisa(frm_PesqMateriais_SubGrupo, "frm_Importar_NFCeSAT", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Natureza.Validating
        Try
            If txt_Natureza.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Natureza.Text) Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Natureza."
                Application.DoEvents()
                Dim Rst As ADODB.Recordset
                Dim Sql As String
                Rst = New ADODB.Recordset
                With Rst
                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' Only TBL_CME rows with X_DESABILITA_CALCULO_IMPOSTOS = 1 are accepted. A
                    ' code that exists with the flag at 0 gets the same "Nenhuma Natureza" error
                    ' as a missing one.
                    Sql = "SELECT CD_CME, DS_CME, X_DESABILITA_CALCULO_IMPOSTOS FROM DBO.TBL_CME WHERE CD_CME = " & txt_Natureza.Text & " AND " &
                          " X_DESABILITA_CALCULO_IMPOSTOS = 1"
                    Rst.Open(Sql, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(Variaveis.ErrorProvider, txt_Natureza, "Nenhuma Natureza com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Natureza.Text = .Fields("DS_CME").Value
                        Provider_Erro(Variaveis.ErrorProvider, txt_Natureza, "")
                    End If
                    .Close()
                End With
                Rst = Nothing
            Else
                lbl_Natureza.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_Natureza, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Natureza_Click(sender As Object, e As EventArgs) Handles btn_Natureza.Click
        Try
            ' This tag ends in _Importar_CME. The ST button below opens the same frm_PesqCME with
            ' _ST_Importar_CME, and the tag is the only difference between the two calls.
            Variaveis.frm_Nome = Me.Name & "_Importar_CME"
            Centra_Pesquisa(frm_PesqCME, "frm_Importar_NFCeSAT", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_GotFocus(sender As Object, e As EventArgs) Handles txt_Natureza.GotFocus
        ComFocus(txt_Natureza, "Código da Natureza do Material.", 0)
    End Sub

    Private Sub txt_Natureza_LostFocus(sender As Object, e As EventArgs) Handles txt_Natureza.LostFocus
        SemFocus(txt_Natureza, 1)
    End Sub

    Private Sub txt_Natureza_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Natureza.KeyDown
        Try
            ' The search key routes to btn_Natureza_Click, which opens the CME search with the
            ' non-ST tag.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btn_Natureza_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Natureza.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub


    Private Sub btn_Natureza_ST_Click(sender As Object, e As EventArgs) Handles btn_Natureza_ST.Click
        Try
            ' The tag becomes the form name plus _ST_Importar_CME, which sets this search apart
            ' from the plain nature search.
            Variaveis.frm_Nome = Me.Name & "_ST_Importar_CME"
            Centra_Pesquisa(frm_PesqCME, "frm_Importar_NFCeSAT", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_ST_GotFocus(sender As Object, e As EventArgs) Handles txt_Natureza_ST.GotFocus
        ComFocus(txt_Natureza_ST, "Código da Natureza do ST do Material.", 0)
    End Sub

    Private Sub txt_Natureza_ST_LostFocus(sender As Object, e As EventArgs) Handles txt_Natureza_ST.LostFocus
        SemFocus(txt_Natureza_ST, 1)
    End Sub

    Private Sub txt_Natureza_ST_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Natureza_ST.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btn_Natureza_ST_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    Private Sub txt_Natureza_ST_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Natureza_ST.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' Same lookup and same flag filter as txt_Natureza_Validating, but the result goes to the ST
    ''' field and its label.
    ''' </summary>
    Private Sub txt_Natureza_ST_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Natureza_ST.Validating
        Try
            If txt_Natureza_ST.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Natureza_ST.Text) Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Natureza."
                Application.DoEvents()
                Dim Rst As ADODB.Recordset
                Dim Sql As String
                Rst = New ADODB.Recordset
                With Rst
                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    Sql = "SELECT CD_CME, DS_CME, X_DESABILITA_CALCULO_IMPOSTOS FROM DBO.TBL_CME WHERE CD_CME = " & txt_Natureza_ST.Text & " AND " &
                          " X_DESABILITA_CALCULO_IMPOSTOS = 1"
                    Rst.Open(Sql, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(Variaveis.ErrorProvider, txt_Natureza_ST, "Nenhuma Natureza com este Código.")
                        ' A failed ST code holds focus here, just as a failed code does in the
                        ' plain nature field.
                        e.Cancel = True
                    Else
                        lbl_Natureza_ST.Text = .Fields("DS_CME").Value
                        Provider_Erro(Variaveis.ErrorProvider, txt_Natureza_ST, "")
                    End If
                    .Close()
                End With
                Rst = Nothing
            Else
                lbl_Natureza_ST.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_Natureza_ST, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "TXT_ENTIDADE"

    Private Sub txt_Entidade_GotFocus(sender As Object, e As EventArgs) Handles txt_Entidade.GotFocus
        ComFocus(txt_Entidade, "Código da Entidade.", 1)
    End Sub

    Private Sub txt_Entidade_LostFocus(sender As Object, e As EventArgs) Handles txt_Entidade.LostFocus
        SemFocus(txt_Entidade, 1)
    End Sub

    Private Sub txt_Entidade_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Entidade.KeyPress
        ' Unlike the numeric fields, entity text goes through Letras, because Validating also
        ' accepts non-numeric text to search with.
        e.KeyChar = Letras(e.KeyChar, False) '0 = Nao aceita Espacos ; 1 = Aceita Espacos
    End Sub

    Private Sub txt_Entidade_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Entidade.KeyDown
        Try
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btn_Entidade_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Numeric text is matched against either CD_ENTIDADE or the cleaned CPF/CNPJ, so both a code
    ''' and a document number are accepted. Non-empty, non-numeric text opens the entity search
    ''' instead of reporting an error.
    ''' </summary>
    Private Sub txt_Entidade_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating
        Try
            If txt_Entidade.Text = Variaveis.txt_DescCampo Then Exit Sub
            If IsNumeric(txt_Entidade.Text) Then
                Variaveis.st_Status.Text = "Aguarde... Pesquisando Entidade."
                Application.DoEvents()
                Dim Rst As ADODB.Recordset
                Dim Sql As String
                Rst = New ADODB.Recordset
                With Rst
                    .ActiveConnection = Variaveis.CnBanco
                    .CursorLocation = ADODB.CursorLocationEnum.adUseClient
                    ' For example, the text 12345678000190 matches a row with that CD_ENTIDADE or
                    ' one whose cleaned NR_CPFCNPJ is 12345678000190. The first row found gives
                    ' the label text.
                    Sql = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Entidade.Text & " OR DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = '" & txt_Entidade.Text & "')"
                    Rst.Open(Sql, CursorType:=ADODB.CursorTypeEnum.adOpenDynamic, LockType:=ADODB.LockTypeEnum.adLockOptimistic)
                    Sql = String.Empty
                    If .RecordCount = 0 Then
                        Provider_Erro(Variaveis.ErrorProvider, txt_Entidade, "Nenhum Registro com este Código.")
                        e.Cancel = True
                    Else
                        lbl_Entidade.Text = .Fields("DS_ENTIDADE").Value
                        Provider_Erro(Variaveis.ErrorProvider, txt_Entidade, "")
                    End If
                    .Close()
                End With
                Rst = Nothing
            ElseIf txt_Entidade.Text <> "" Then
                ' This tag is the first 19 characters of the form name plus _Entidade, not the
                ' _Entidades tag the button uses. The search is opened with "frm_Clientes" as its
                ' second argument.
                Variaveis.frm_Nome = Mid(Me.Name, 1, 19) & "_Entidade"
                Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes", False)
                ' If the field is still non-numeric after the search call returns, the field, its
                ' label and the error are all cleared.
                If Not IsNumeric(txt_Entidade.Text) Then
                    txt_Entidade.Text = "" : lbl_Entidade.Text = ""
                    Provider_Erro(Variaveis.ErrorProvider, txt_Entidade, "")
                End If
            Else
                ' Empty text clears the description and any previous error without a lookup.
                lbl_Entidade.Text = ""
                Provider_Erro(Variaveis.ErrorProvider, txt_Entidade, "")
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub


    Private Sub btn_Entidade_Click(sender As Object, e As EventArgs) Handles btn_Entidade.Click
        Try
            ' The tag becomes the form name plus _Entidades, and frm_PesqEntidades is opened with
            ' "frm_Clientes" as its second argument.
            Variaveis.frm_Nome = Me.Name & "_Entidades"
            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes", False)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

#Region "OUTROS EVENTOS"

    Private Sub btn_Historico_Alteracoes_Click(sender As Object, e As EventArgs) Handles btn_Historico_Alteracoes.Click
        ' The history search gets the bare form name as its tag and an empty string as its second
        ' argument.
        Variaveis.frm_Nome = Me.Name
        Centra_Pesquisa(frm_PesqLog_Alteracoes, "", False)
    End Sub

    Private Sub btn_SalvarTreeView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SalvarTreeView.Click
        ' Saving the tree is left entirely to Gravar_Treeview_ArquivoTexto.
        Gravar_Treeview_ArquivoTexto()
    End Sub

    Private Sub cmb_GeraFinanceiro_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_GeraFinanceiro.SelectedIndexChanged
        Dim Condicao As Boolean = False
        ' Only index 1 enables the payment fields. Every other index, including -1 when nothing is
        ' selected, disables them.
        If cmb_GeraFinanceiro.SelectedIndex = 1 Then Condicao = True

        ' The caption, textbox, search button and description label are switched together, so none
        ' of them stays enabled on its own.
        label_FormaPagamento.Enabled = Condicao
        txt_FormaPagamento.Enabled = Condicao
        btn_FormaPagamento.Enabled = Condicao
        lbl_FormaPagamento.Enabled = Condicao
    End Sub

    Private Sub cmb_CadastraProduto_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cmb_CadastraProduto.SelectedIndexChanged
        Dim Condicao As Boolean = False
        ' Only index 1 enables the sub-group and item-type fields. Any other selection disables
        ' both groups.
        If cmb_CadastraProduto.SelectedIndex = 1 Then Condicao = True

        ' Both the sub-group and the item-type groups switch with the same flag, caption, textbox,
        ' button and label alike.
        label_SubGrupo.Enabled = Condicao
        txt_SubGrupo.Enabled = Condicao
        btn_SubGrupo.Enabled = Condicao
        lbl_SubGrupo.Enabled = Condicao
        label_TipoItem.Enabled = Condicao
        txt_Tipo_Item.Enabled = Condicao
        btn_Tipo_Item.Enabled = Condicao
        lbl_Tipo_Item.Enabled = Condicao


    End Sub

    Private Sub txt_FormaPagamento_GotFocus(sender As Object, e As EventArgs) Handles txt_FormaPagamento.GotFocus
        ' ComFocus gets the payment-method hint with 1 as its last argument.
        ComFocus(txt_FormaPagamento, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_FormaPagamento_LostFocus(sender As Object, e As EventArgs) Handles txt_FormaPagamento.LostFocus
        SemFocus(txt_FormaPagamento, 1)
    End Sub

    Private Sub txt_FormaPagamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_FormaPagamento.KeyPress
        ' Payment codes go through Letras with False, the same filter the entity field uses.
        e.KeyChar = Letras(e.KeyChar, False) '0 = Nao aceita Espacos ; 1 = Aceita Espacos
    End Sub

    Private Sub txt_FormaPagamento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_FormaPagamento.KeyDown
        Try
            ' The search key for the payment field runs btn_FormaPagamento_Click, in the same way
            ' as the other fields' search keys.
            If e.KeyCode = Variaveis.Cd_Campo_Pesq Then btn_FormaPagamento_Click(sender, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try
    End Sub

#End Region

End Class
