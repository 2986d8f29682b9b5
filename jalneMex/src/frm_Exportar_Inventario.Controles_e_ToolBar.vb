' Event handlers and helpers for the export form. Entity lookup runs either from the search key or
' when the entity box is validated. Traz_Todas_Filiais builds the ';'-separated branch list that
' Contas_a_Receber turns into its CD_FILIAL filter. The date boxes validate each other, and each
' fills the other when it is not a valid date. On load the form sets which controls are enabled,
' fills company and branch from Codigo_Empresa and Codigo_Filial, and reads default dates from an
' XML file.
Imports System.Xml

Partial Public Class frm_Exportar_Inventario
    Inherits System.Windows.Forms.Form

    Private de As DateTime

#Region "Controles"

    Private Sub txt_Entidade_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles txt_Entidade.KeyDown

        Try
            ' Pressing the key held in Cd_Campo_Pesq opens the same search that the entity button
            ' opens.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Entidade_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub


    Sub txt_Entidade_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Entidade.Validating

        Try
            ' When the box holds the text in txt_DescCampo, the lookup is skipped and validation
            ' passes.
            If Me.txt_Entidade.Text = txt_DescCampo Then Exit Sub

            ' Non-numeric text skips the lookup with no error and no cancel, so focus can leave
            ' the box with that text still in it.
            If IsNumeric(Me.txt_Entidade.Text) Then
                frm_Principal.st_Status.Text = "Aguarde... Pesquisando Entidade."
                Application.DoEvents()

                Dim Tab As New ADODB.Recordset
                ' 3 is adUseClient, so RecordCount below holds the real number of rows.
                Tab.CursorLocation = 3
                Dim strsql As String
                ' The same typed text is matched either as the entity code or as the cleaned
                ' CPF/CNPJ. The ? markers bind by position, so the two Append calls must stay in
                ' this order.
                strsql = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = ?" & _
                         " OR DBO.LIMPAR_CNPJ_ALFANUMERICO(NR_CPFCNPJ) = ?)"
                Dim Cmd As New ADODB.Command
                Cmd.ActiveConnection = CnBanco
                Cmd.CommandText = strsql
                Cmd.CommandType = ADODB.CommandTypeEnum.adCmdText
                Cmd.Parameters.Append(Cmd.CreateParameter("CD_ENTIDADE", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, , CDbl(txt_Entidade.Text)))
                ' The varchar size is the length of the text, with 1 as the lowest value.
                Cmd.Parameters.Append(Cmd.CreateParameter("NR_CPFCNPJ", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(txt_Entidade.Text)), txt_Entidade.Text))
                ' 2 and 1 are adOpenDynamic and adLockReadOnly, with the Command as the source.
                Tab.Open(Cmd, , 2, 1)
                strsql = ""
                ' With no match, the error is shown, the box is cleared and e.Cancel keeps focus
                ' in the box.
                If Tab.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Entidade, "-----.")
                    txt_Entidade.Text = ""
                    e.Cancel = True
                Else
                    ' If both the code and a CPF/CNPJ match, the description comes from the first
                    ' row returned.
                    Me.lbl_Entidade.Text = Tab("DS_ENTIDADE").Value
                    Provider_Erro(ErrorProvider, txt_Entidade, "")
                End If
                Tab.Close()
                Tab = Nothing
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    Private Sub btn_Entidade_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btn_Entidade.Click
        Try
            ' frm_Nome is set to this form's name before Centra_Pesquisa opens frm_PesqEntidades.
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEntidades, "frm_Clientes", False)

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills Ds_String_Aux with the branch codes of the company typed in txt_Empresa. With no rows,
    ''' the caller's string is left as it was.
    ''' </summary>
    Public Sub Traz_Todas_Filiais(ByRef Ds_String_Aux As String)
        Dim Tab_Aux As New ADODB.Recordset
        Dim strsql As String
        strsql = ""
        With Tab_Aux
            .ActiveConnection = CnBanco
            .CursorLocation = 3
            strsql = "SELECT CD_FILIAL, DS_FILIAL " & _
                     "FROM DBO.TBL_EMPRESAS_FILIAIS " & _
                     "WHERE CD_EMPRESA = " & Me.txt_Empresa.Text + ""
            Abrir_RecordSet(Tab_Aux, strsql)

            strsql = ""
            ' Several branches are joined with ';'. For example, rows 1, 2 and 3 give "1;2;3;",
            ' and Mid then drops the last ';' to leave "1;2;3".
            If Tab_Aux.RecordCount > 1 Then
                Ds_String_Aux = ""
                Do While Not Tab_Aux.EOF
                    Ds_String_Aux = Ds_String_Aux & Tab_Aux("CD_FILIAL").Value & ";"
                    Tab_Aux.MoveNext()
                Loop
                Ds_String_Aux = Mid(Ds_String_Aux, 1, Len(Ds_String_Aux) - 1)
            ElseIf Not Tab_Aux.EOF Then
                Ds_String_Aux = Tab_Aux("CD_FILIAL").Value
            End If
            .Close()
        End With
        Tab_Aux = Nothing
    End Sub

#End Region

#Region "Controles_Enter/Leave"

    Private Sub txt_DtInicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.GotFocus
        ComFocus(Me.txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.LostFocus
        SemFocus(Me.txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' Enter (character 13) is swallowed and sent as Tab, so it moves focus to the next field.
        If e.KeyChar = Convert.ToChar(13) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating

        Try

            ' An empty date shows the error but does not cancel, so focus can still leave the box.
            If Trim(Me.txt_DtInicial.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatória.")
            ElseIf Trim(Me.txt_DtInicial.Text) <> "" Then
                ' When Format_Data returns False, e.Cancel keeps focus in the box until the date
                ' is corrected.
                If Format_Data(txt_DtInicial, txt_DtInicial.Text) = False Then
                    e.Cancel = True
                Else
                    ' If the final date is not a valid date, it takes the start date. For example,
                    ' a start of 05/03 with a blank end gives a one-day range.
                    If IsDate(txt_DtFinal.Text) = False Then
                        Me.txt_DtFinal.Text = Me.txt_DtInicial.Text
                    End If
                End If
            Else
                Me.txt_DtFinal.Text = ""
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub


    Private Sub txt_DtFinal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.GotFocus
        ComFocus(Me.txt_DtFinal, "Data Final.", 0)
    End Sub

    Private Sub txt_DtFinal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.LostFocus
        SemFocus(Me.txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        If e.KeyChar = Convert.ToChar(13) Then
            e.Handled = True
            SendKeys.Send("{TAB}")
        End If
    End Sub

    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating

        Try

            If Trim(Me.txt_DtFinal.Text) = "" Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatória.")
            ElseIf Trim(Me.txt_DtFinal.Text) <> "" Then
                If Format_Data(txt_DtFinal, txt_DtFinal.Text) = False Then
                    e.Cancel = True
                Else
                    ' This mirrors the start-date rule: an invalid start date is given the final
                    ' date.
                    If IsDate(txt_DtInicial.Text) = False Then
                        Me.txt_DtInicial.Text = Me.txt_DtFinal.Text
                    End If
                End If
            Else
                Me.txt_DtFinal.Text = ""
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

#End Region

#Region "ToolBar"

    Private Sub Carrega_Imagens()

        Try

            bar_Menu.ImageList = img_Menus
            ' The images are picked by index from img_Menus, so the list needs at least 21 images.
            ' Any failure here is shown through MsgBox instead of Trata_Erros.
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)

        Catch
            MsgBox(Err.Description)
        End Try
    End Sub

    Private Sub btn_Ajuda_Click(sender As Object, e As EventArgs) Handles btn_Ajuda.Click
        MsgBox("Selecione o Tipo de Arquivo que Deseja Gerar, Preencha os Campos Obrigatórios e Clique no Botão Executar Para Exportar o Arquivo de Texto Que Será Gravado No Local Definido No Campo 'Caminho'.", MsgBoxStyle.Information, "Mivorio Empresarial")
    End Sub

    Private Sub btn_Caminho_Click(sender As Object, e As EventArgs) Handles btn_Caminho.Click

        Try
            If fdb_DestinoArquivo.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The trailing "\" lets a file name be appended directly to the chosen folder.
                txt_Caminho.Text = fdb_DestinoArquivo.SelectedPath.ToString() & "\"
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Caminho_GotFocus(sender As Object, e As EventArgs) Handles txt_Caminho.GotFocus
        ComFocus(txt_Caminho, "Caminho do Arquivo.", 0)
    End Sub

    Private Sub txt_Caminho_lost_Focus(sender As Object, e As EventArgs) Handles txt_Caminho.LostFocus
        SemFocus(txt_Caminho, 1)
    End Sub

    ''' <summary>
    ''' Only the date fields, the branch box and the branch button are left enabled. The company is
    ''' fixed to the session value.
    ''' </summary>
    Private Sub frm_Exportar_Inventario_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Carrega_Imagens()
        txt_DtInicial.Enabled = True
        lbl_Data_Ini.Enabled = True
        lbl_Data_Fim.Enabled = True
        txt_DtFinal.Enabled = True
        txt_Produto.Enabled = False
        btn_Produto.Enabled = False
        lbl_Produtos.Enabled = False
        btn_Entidade.Enabled = False
        txt_Entidade.Enabled = False
        lbl_Entidades.Enabled = False
        txt_Empresa.Enabled = False
        txt_Filial.Enabled = True
        lbl_Filiais.Enabled = False
        lbl_Empresas.Enabled = False
        btn_Empresa.Enabled = False
        btn_Filial.Enabled = True
        txt_Empresa.Text = Codigo_Empresa
        txt_Filial.Text = Codigo_Filial

        ' configuracao_inicial.xml is read from the executable's folder. This handler has no Try,
        ' so an error while loading the file is raised out of it.
        Dim arquivo As String = My.Application.Info.DirectoryPath & "\configuracao_inicial.xml"
        Dim doc As New XmlDocument
        Dim no As XmlNode

        doc.Load(arquivo)

        no = doc.SelectSingleNode("//config_padrao")

        If no IsNot Nothing Then
            ' The default dates are taken by position, from the third and fourth children of
            ' config_padrao. Reordering the XML shifts them, and a node with fewer than four
            ' children throws.
            txt_DtInicial.Text = no.ChildNodes.Item(2).InnerText
            txt_DtFinal.Text = no.ChildNodes.Item(3).InnerText
        End If

    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click

        Try

            ' Only a Yes answer closes the form.
            If MessageBox.Show("Deseja Sair?", My.Application.Info.Title, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                Me.Close()
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod.Name, Me.Name)
        End Try

    End Sub

#End Region

End Class
