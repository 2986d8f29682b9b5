' Handles the import form's lookup fields (wallet, payment method, service nature, seller), its
' FTP settings file and its order grid. Each Validating handler runs a read-only ADO query on the
' shared connection CnBanco, shows the found description in the matching label and reports
' problems through ErrorProvider. KeyDown handlers reuse the button Click handlers, which set the
' shared frm_Nome before opening a search form. Gravar_Arquivo_FTP and
' Ler_Arquivo_Configuracao_FTP share one XML file whose element order both depend on. Carrega_Grid
' binds the Cabecalho list to the grid through Bs_Pesquisa.
Imports System.IO
Imports System.Xml
Imports System.Xml.Linq
Partial Public Class frm_Importar_Dados
    Inherits System.Windows.Forms.Form

#Region "Variáveis"
#End Region

#Region "Validating"

    ''' <summary>
    ''' Empty input and non-numeric input only flag the error and let focus leave; only a numeric
    ''' code with no matching wallet sets e.Cancel, which keeps focus in the box.
    ''' </summary>
    Private Sub txt_Carteira_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Carteira.Validating
        Dim RST_A As New ADODB.Recordset
        Try
            If txt_Carteira.Text = "" Then
                ' Avisa ao Usuário que o campo foi deixado em branco
                Provider_Erro(ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
                lbl_Carteira.Text = ""

                Exit Sub
            ElseIf txt_Carteira.Text = txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_Carteira.Text) = True Then
                st_Status.Text = "Aguarde... Pesquisando Carteira."
                ' Lets the status text repaint before the query blocks the UI thread.
                Application.DoEvents()
                Dim SQL_A As String
                RST_A.ActiveConnection = CnBanco
                ' A client-side cursor makes ADO fetch the whole result, so RecordCount below is
                ' the real row count rather than -1.
                RST_A.CursorLocation = 3
                SQL_A = "SELECT DS_CARTEIRA FROM DBO.TBL_FINANCEIRO_CARTEIRA WHERE CD_CARTEIRA = " & txt_Carteira.Text
                ' Cursor type 2 and lock type 1 open the rows read-only; the typed text goes into
                ' the SQL unquoted, so the IsNumeric check above is what keeps it a number.
                RST_A.Open(SQL_A,, 2, 1)
                SQL_A = String.Empty
                If RST_A.RecordCount = 0 Then
                    ' Avisa ao Usuário que o código informado não existe na base de dados
                    Provider_Erro(ErrorProvider, txt_Carteira, "Nenhuma Carteira com este Código.")
                    e.Cancel = True
                Else
                    ' Only the first row's description is shown if several wallets share the code.
                    lbl_Carteira.Text = RST_A.Fields("DS_CARTEIRA").Value
                    Provider_Erro(ErrorProvider, txt_Carteira, "")
                End If
                RST_A.Close()
                RST_A = Nothing
            Else
                ' Avisa ao Usuário que deve ser digitado um código númerico
                lbl_Carteira.Text = ""
                Provider_Erro(ErrorProvider, txt_Carteira, "Código da Carteira é Obrigatório.")
            End If
        Catch ex As Exception
            ' State 1 is the ADO open state; the recordset is closed here only if the error
            ' happened while it was open.
            If RST_A.State = 1 Then RST_A.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Same flow as the wallet check: empty or non-numeric text flags an error without cancelling,
    ''' and only an unknown numeric code keeps focus in the box.
    ''' </summary>
    Private Sub txt_FormaPagamento_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_FormaPagamento.Validating
        Dim RST_A As New ADODB.Recordset
        Try
            If txt_FormaPagamento.Text = "" Then
                ' Avisa ao Usuário que o campo foi deixado em branco
                Provider_Erro(ErrorProvider, txt_FormaPagamento, "Código da Forma de Pagamento é Obrigatório.")
                lbl_FormaPagamento.Text = ""

                Exit Sub
            ElseIf txt_FormaPagamento.Text = txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_FormaPagamento.Text) = True Then
                st_Status.Text = "Aguarde... Pesquisando Forma de Pagamento."
                Application.DoEvents()
                Dim SQL_A As String
                RST_A.ActiveConnection = CnBanco
                RST_A.CursorLocation = 3
                SQL_A = "SELECT DS_FORMA_PAGAMENTO FROM DBO.TBL_FINANCEIRO_FORMAS_PAGAMENTO WHERE" & _
                        " CD_FORMA_PAGAMENTO = " & txt_FormaPagamento.Text
                ' Read-only open with a client-side cursor so RecordCount is exact.
                RST_A.Open(SQL_A,, 2, 1)
                SQL_A = String.Empty
                If RST_A.RecordCount = 0 Then
                    ' Avisa ao Usuário que o código informado não existe na base de dados
                    Provider_Erro(ErrorProvider, txt_FormaPagamento, "Nenhuma Forma de Pagamento com este Código")
                    ' Cancelling the Validating event keeps focus here until a known code is typed
                    ' or the text is changed.
                    e.Cancel = True
                Else
                    lbl_FormaPagamento.Text = RST_A.Fields("DS_FORMA_PAGAMENTO").Value
                    Provider_Erro(ErrorProvider, txt_FormaPagamento, "")
                End If
                RST_A.Close()
                RST_A = Nothing
            Else
                ' Avisa ao Usuário que deve ser digitado um código númerico
                lbl_FormaPagamento.Text = ""
                Provider_Erro(ErrorProvider, txt_FormaPagamento, "Código da Forma de Pagamento é Obrigatório.")
            End If
        Catch ex As Exception
            If RST_A.State = 1 Then RST_A.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike the other lookups this field has no empty check: empty or non-numeric text goes to
    ''' the Else branch, which clears the label and the error, so the field may be left blank.
    ''' </summary>
    Private Sub txt_Natureza_Servicos_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Natureza_Servicos.Validating
        Dim RST_A As New ADODB.Recordset
        Try
            If txt_Natureza_Servicos.Text = txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_Natureza_Servicos.Text) = True Then
                st_Status.Text = "Aguarde... Pesquisando Natureza."
                Application.DoEvents()
                Dim SQL_A As String
                RST_A.ActiveConnection = CnBanco
                RST_A.CursorLocation = 3
                ' Only natures whose CD_TRANSACAO is 2 qualify; a code that exists with another
                ' transaction value counts as not found.
                SQL_A = "SELECT CD_CME, DS_CME, CD_TRANSACAO FROM DBO.TBL_CME WHERE CD_CME = " & txt_Natureza_Servicos.Text & " AND CD_TRANSACAO = 2"
                RST_A.Open(SQL_A,, 2, 1)
                SQL_A = String.Empty
                ' RecordCount is exact here because of the client-side cursor set above.
                If RST_A.RecordCount = 0 Then
                    ' Avisa ao Usuário que o código informado não existe na base de dados
                    Provider_Erro(ErrorProvider, txt_Natureza_Servicos, "Nenhuma Natureza com este Código.")
                    e.Cancel = True
                Else
                    lbl_Natureza_Servicos.Text = RST_A.Fields("DS_CME").Value
                    Provider_Erro(ErrorProvider, txt_Natureza_Servicos, "")
                End If
                RST_A.Close()
                RST_A = Nothing
            Else
                lbl_Natureza_Servicos.Text = ""
                Provider_Erro(ErrorProvider, txt_Natureza_Servicos, "")
            End If
        Catch ex As Exception
            If RST_A.State = 1 Then RST_A.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Accepts only entities flagged as sellers; an empty or non-numeric code shows an error but
    ''' does not cancel, while an unknown or non-seller code cancels.
    ''' </summary>
    Private Sub txt_Vendedor_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles txt_Vendedor.Validating
        Dim RST_A As New ADODB.Recordset
        Try
            If txt_Vendedor.Text = "" Then
                ' Avisa ao Usuário que o campo foi deixado em branco
                Provider_Erro(ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
                lbl_Vendedor.Text = ""

                Exit Sub
            ElseIf txt_Vendedor.Text = txt_DescCampo Then
                Exit Sub
            ElseIf IsNumeric(txt_Vendedor.Text) = True Then
                st_Status.Text = "Aguarde... Pesquisando Vendedor."
                Application.DoEvents()
                Dim SQL_A As String
                RST_A.ActiveConnection = CnBanco
                RST_A.CursorLocation = 3
                ' The X_VENDEDOR = 1 filter rejects entities that exist but are not sellers,
                ' giving the same message as an unknown code.
                SQL_A = "SELECT CD_ENTIDADE, DS_ENTIDADE FROM DBO.TBL_ENTIDADES WHERE (CD_ENTIDADE = " & txt_Vendedor.Text & ") AND (X_VENDEDOR = 1)"
                RST_A.Open(SQL_A,, 2, 1)
                SQL_A = String.Empty
                If RST_A.RecordCount = 0 Then
                    ' Avisa ao Usuário que o código informado não existe na base de dados
                    Provider_Erro(ErrorProvider, txt_Vendedor, "Nenhum Registro com este Código.")
                    e.Cancel = True
                Else
                    ' The box is rewritten with the code as the database returns it, so a typed
                    ' value such as 007 that matches a numeric code 7 is shown as 7.
                    txt_Vendedor.Text = RST_A.Fields("CD_ENTIDADE").Value
                    lbl_Vendedor.Text = RST_A.Fields("DS_ENTIDADE").Value
                    Call Provider_Erro(ErrorProvider, txt_Vendedor, "")
                End If
                RST_A.Close()
                RST_A = Nothing
            Else
                ' Avisa ao Usuário que deve ser digitado um código númerico
                lbl_Vendedor.Text = ""
                Provider_Erro(ErrorProvider, txt_Vendedor, "Código do Vendedor é Obrigatório.")
            End If
        Catch ex As Exception
            If RST_A.State = 1 Then RST_A.Close()
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub


#End Region

#Region "GotFocus"

    ''' <summary>
    ''' The code fields pass 1 as ComFocus's third argument and the FTP fields pass 0; the text
    ''' given is the prompt for that field.
    ''' </summary>
    Private Sub txt_FormaPagamento_GotFocus(sender As Object, e As EventArgs) Handles txt_FormaPagamento.GotFocus
        Call ComFocus(txt_FormaPagamento, "Código da Forma de Pagamento.", 1)
    End Sub

    Private Sub txt_Natureza_Servicos_GotFocus(sender As Object, e As EventArgs) Handles txt_Natureza_Servicos.GotFocus
        Call ComFocus(txt_Natureza_Servicos, "Código da Natureza dos Serviços.", 1)
    End Sub

    Private Sub txt_Vendedor_GotFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.GotFocus
        Call ComFocus(txt_Vendedor, "Código do Vendedor.", 1)
    End Sub

    ''' <summary>
    ''' FTP settings boxes have no Validating handler here; their text is only used when the
    ''' configuration file is written.
    ''' </summary>
    Private Sub txt_URL_FTP_GotFocus(sender As Object, e As EventArgs) Handles txt_URL_FTP.GotFocus
        Call ComFocus(txt_URL_FTP, "Endereço URL FTP.", 0)
    End Sub
    Private Sub txt_Usuario_FTP_GotFocus(sender As Object, e As EventArgs) Handles txt_Usuario_FTP.GotFocus
        Call ComFocus(txt_Usuario_FTP, "Nome de Usuário.", 0)
    End Sub
    Private Sub txt_Senha_FTP_GotFocus(sender As Object, e As EventArgs) Handles txt_Senha_FTP.GotFocus
        Call ComFocus(txt_Senha_FTP, "Digite sua Senha.", 0)
    End Sub

#End Region

#Region "LostFocus"

    ''' <summary>
    ''' Every LostFocus handler, code field or FTP field, passes 1 to SemFocus.
    ''' </summary>
    Private Sub txt_FormaPagamento_LostFocus(sender As Object, e As EventArgs) Handles txt_FormaPagamento.LostFocus
        Call SemFocus(txt_FormaPagamento, 1)
    End Sub

    Private Sub txt_Natureza_Servicos_LostFocus(sender As Object, e As EventArgs) Handles txt_Natureza_Servicos.LostFocus
        Call SemFocus(txt_Natureza_Servicos, 1)
    End Sub

    Private Sub txt_Vendedor_LostFocus(sender As Object, e As EventArgs) Handles txt_Vendedor.LostFocus
        Call SemFocus(txt_Vendedor, 1)
    End Sub

    Private Sub txt_URL_FTP_LostFocus(sender As Object, e As EventArgs) Handles txt_URL_FTP.LostFocus
        Call SemFocus(txt_URL_FTP, 1)
    End Sub
    Private Sub txt_Usuario_FTP_LostFocus(sender As Object, e As EventArgs) Handles txt_Usuario_FTP.LostFocus
        Call SemFocus(txt_Usuario_FTP, 1)
    End Sub
    Private Sub txt_Senha_FTP_LostFocus(sender As Object, e As EventArgs) Handles txt_Senha_FTP.LostFocus
        Call SemFocus(txt_Senha_FTP, 1)
    End Sub

#End Region

#Region "KeyPress"

    ''' <summary>
    ''' Each typed character is replaced by what Numeros returns for its character code.
    ''' </summary>
    Private Sub txt_FormaPagamento_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_FormaPagamento.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    ''' <summary>
    ''' This field goes through NumerosP instead of Numeros, so it may accept a different set of
    ''' characters than the other code fields.
    ''' </summary>
    Private Sub txt_Natureza_Servicos_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Natureza_Servicos.KeyPress
        e.KeyChar = Convert.ToChar(NumerosP(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Vendedor_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txt_Vendedor.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

#End Region

#Region "KeyDown"

    ''' <summary>
    ''' Pressing the key held in Cd_Campo_Pesq opens the same search as the button; the KeyEventArgs
    ''' is passed where the click handler expects EventArgs, which works because it derives from
    ''' EventArgs.
    ''' </summary>
    Private Sub txt_FormaPagamento_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_FormaPagamento.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_FormaPagamento_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Routes the search key to the service nature button handler.
    ''' </summary>
    Private Sub txt_Natureza_Servicos_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Natureza_Servicos.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Natureza_Servicos_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Routes the search key to the seller button handler.
    ''' </summary>
    Private Sub txt_Vendedor_KeyDown(sender As Object, e As KeyEventArgs) Handles txt_Vendedor.KeyDown
        Try
            If e.KeyCode = Cd_Campo_Pesq Then btn_Vendedor_Click(sender, e)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

#End Region

#Region "Click"

    ''' <summary>
    ''' frm_Nome is set before the search form is shown; each button uses a different suffix, which
    ''' is how the requesting field is told apart.
    ''' </summary>
    Private Sub btn_Carteira_Click(sender As Object, e As EventArgs) Handles btn_Carteira.Click
        Try
            frm_Nome = Name & "_Carteira"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_Dados", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub


    ''' <summary>
    ''' Same pattern as the wallet search with the suffix _FormaPagto.
    ''' </summary>
    Private Sub btn_FormaPagamento_Click(sender As Object, e As EventArgs) Handles btn_FormaPagamento.Click
        Try
            frm_Nome = Name & "_FormaPagto"
            Call Centra_Pesquisa(frm_PesqPadrao, "frm_Importar_Dados", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Uses the frm_PesqCME search form and passes "frm_Importar_Pedido" as the caller name, where
    ''' the other searches pass "frm_Importar_Dados".
    ''' </summary>
    Private Sub btn_Natureza_Servicos_Click(sender As Object, e As EventArgs) Handles btn_Natureza_Servicos.Click
        Try
            frm_Nome = Name & "_Importar_Natureza_Servicos"
            Call Centra_Pesquisa(frm_PesqCME, "frm_Importar_Pedido", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Seller search uses the entity search form with the suffix _Vendedor.
    ''' </summary>
    Private Sub btn_Vendedor_Click(sender As Object, e As EventArgs) Handles btn_Vendedor.Click
        Try
            frm_Nome = Name & "_Vendedor"
            Call Centra_Pesquisa(frm_PesqEntidades, "frm_Importar_Dados", False)
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

#End Region

#Region "Outros Eventos"

    ''' <summary>
    ''' Binds the Cabecalho list to the grid through Bs_Pesquisa and focuses the grid when it has
    ''' rows; an empty list exits before the status bar or loading indicator is touched.
    ''' </summary>
    Private Sub Carrega_Grid()
        Try
            If Cabecalho.Count <= 0 Then
                Exit Sub
            End If
            ' Progress is shown on the main form's status bar, not on this form's st_Status.
            frm_Principal.st_Status.Text = "Aguarde... Pesquisando Dados."
            Call Loading_Inicia()
            Bs_Pesquisa.DataSource = Cabecalho
            dgv_Pesquisa.DataSource = Bs_Pesquisa
            ' Style 64 makes the message box show the information icon.
            If dgv_Pesquisa.RowCount = 0 Then
                MsgBox("Nenhum Registro Localizado." & Chr(13) &
                        "Verifique seus Critérios de Pesquisa.", 64,
                        My.Application.Info.Title)
            Else
                Call dgv_Pesquisa.Focus()
            End If
            Call Loading_Fim()
            ' Moves the binding source to the first item so the grid starts on the first row.
            Bs_Pesquisa.MoveFirst()
            frm_Principal.st_Status.Text = "Pronto."
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Sets header alignment by column name: code, date and the button column centered, name and
    ''' document left, subtotal right.
    ''' </summary>
    Private Sub Alinha_Header()
        Try
            ' Each column name must exist in the grid; a missing one throws, and the lines after
            ' it, including the AutoGenerateColumns change, are skipped.
            dgv_Pesquisa.Columns("pedido_codigo").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("pedido_data_hora").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgv_Pesquisa.Columns("cliente_nome").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("cliente_documento").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgv_Pesquisa.Columns("pedido_total_sub_total").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleRight
            dgv_Pesquisa.Columns("BTN_VISUALIZAR_FALHA_VALIDACAO").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter

            dgv_Pesquisa.AutoGenerateColumns = False
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Rewrites ConfigSis_eCommerce.xml in the application folder from the three FTP boxes.
    ''' </summary>
    Private Sub Gravar_Arquivo_FTP()
        Dim wr As StreamWriter
        Try
            If File.Exists(My.Application.Info.DirectoryPath & "\ConfigSis_eCommerce.xml") Then
                File.Delete(My.Application.Info.DirectoryPath & "\ConfigSis_eCommerce.xml")
            End If

            ' CreateText writes UTF-8, matching the encoding named in the declaration line.
            wr = File.CreateText(My.Application.Info.DirectoryPath & "\ConfigSis_eCommerce.xml")
            wr.WriteLine("<?xml version=" & Chr(34) & "1.0" & Chr(34) & " encoding=" & Chr(34) & "utf-8" & Chr(34) & "?>")
            wr.WriteLine("<sisecommerce>")
            ' Escape turns characters such as <, > and & into entities so any typed value keeps
            ' the XML well formed; InnerText turns them back when the file is read.
            wr.WriteLine("<url>" & System.Security.SecurityElement.Escape(txt_URL_FTP.Text) & "</url>")
            wr.WriteLine("<usuario>" & System.Security.SecurityElement.Escape(txt_Usuario_FTP.Text) & "</usuario>")
            wr.WriteLine("<senha>" & System.Security.SecurityElement.Escape(txt_Senha_FTP.Text) & "</senha>")
            wr.WriteLine("</sisecommerce>")
            wr.Close()
        Catch ex As Exception
            ' If CreateText failed, wr is Nothing and this Close throws; the empty Catch swallows
            ' that so the original error is still reported.
            Try
                Call wr.Close()
                wr = Nothing
            Catch
            End Try
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Removes Arquivos\&lt;Cod_Pedido&gt;.xml under the application folder; a file that does not
    ''' exist is silently ignored.
    ''' </summary>
    Private Sub Deleta_Arquivos_XML(ByVal Cod_Pedido As String)
        Try
            If File.Exists(My.Application.Info.DirectoryPath & "\Arquivos\" & Cod_Pedido & ".xml") Then
                File.Delete(My.Application.Info.DirectoryPath & "\Arquivos\" & Cod_Pedido & ".xml")
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Fills the FTP boxes from ConfigSis_eCommerce.xml; a missing or malformed file makes Load
    ''' throw, which is reported and leaves the boxes unchanged.
    ''' </summary>
    Private Sub Ler_Arquivo_Configuracao_FTP()
        Try
            Dim doc As New XmlDocument
            doc.Load(My.Application.Info.DirectoryPath & "\ConfigSis_eCommerce.xml")
            ' Only the first sisecommerce element anywhere in the document is used; if there is
            ' none, nothing is changed.
            Dim Nodes As XmlNode = doc.SelectSingleNode("//sisecommerce")
            If Nodes IsNot Nothing Then
                ' Children are taken by position 0, 1 and 2, which works because XmlDocument drops
                ' the whitespace between elements by default; fewer than three children makes Item
                ' return Nothing and the access throws.
                txt_URL_FTP.Text = Nodes.ChildNodes.Item(0).InnerText.ToString
                txt_Usuario_FTP.Text = Nodes.ChildNodes.Item(1).InnerText.ToString
                txt_Senha_FTP.Text = Nodes.ChildNodes.Item(2).InnerText.ToString
            End If
        Catch ex As Exception
            Call Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodInfo.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    ''' <summary>
    ''' Clears the file path box before Ler_Arquivo_XML_Pedidos runs.
    ''' </summary>
    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        txt_Caminho_Arquivo.Text = ""
        Call Ler_Arquivo_XML_Pedidos()
    End Sub

#End Region

End Class
