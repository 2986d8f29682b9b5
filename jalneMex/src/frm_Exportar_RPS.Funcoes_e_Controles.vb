' Provides the export form's query helpers, its field event handlers and the signing-certificate
' lookup. The company, branch and invoice-series boxes are each checked against the database when
' they are validated, and their descriptions fill the matching labels. The branch query also reads
' the company box, and the series query reads both boxes. A lookup window opens either from a
' button or from the Cd_Campo_Pesq key, after frm_Nome is set. The start and end date boxes fill
' each other in when only one of them holds a valid date.
Imports System.Data.SqlClient
Imports System.Security.Cryptography.X509Certificates
Imports nMivorio.Negocios.Fachada
Imports Mivorio.Empresarial.Negocios.Classes
Imports Mivorio.Empresarial.Negocios.Interfaces
Imports Mivorio.Empresarial.DBO
Imports Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial
Imports Mivorio.Empresarial.Utilitarios
Imports Mivorio.Empresarial.Entities
Imports Mivorio.Empresarial.Repositorio
Imports nMivorio.Tools

Partial Public Class frm_Exportar_RPS
    Inherits System.Windows.Forms.Form

#Region "Funções"

    ''' <summary>
    ''' Codigo_Empresa and Codigo_Filial are put straight into the SQL text, so both must already
    ''' hold numeric codes. The number is returned as an Integer through BuscarPorQuery(Of Integer).
    ''' </summary>
    Private Function BuscarNumeroInscricaoMobiliaria() As Integer
        Return RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of Integer)(String.Format("SELECT NR_INSCRICAO_MOBILIARIA FROM TBL_NFSE_CONFIGURACOES WHERE CD_EMPRESA = {0} AND CD_FILIAL = {1}", Codigo_Empresa, Codigo_Filial))
    End Function

    ''' <summary>
    ''' valor must not be Nothing, because a non-numeric value goes on to valor.Length. Numeric text
    ''' is zero-padded to seven digits, so "123" gives "0000123". Longer numbers are not cut, so
    ''' "12345678" stays "12345678".
    ''' </summary>
    Private Function ObterIMFormatada(valor As String) As String
        If Not IsNumeric(valor) Then
            ' Non-numeric text of seven or more characters is returned through
            ' RemoveCaracteresDeNumeros. Shorter text is right-aligned with spaces, so "AB1" gives
            ' "    AB1".
            If valor.Length >= 7 Then
                Return valor.RemoveCaracteresDeNumeros
            Else
                Return valor.PadLeft(7, " "c)
            End If
        Else
            Return Format(CDbl(valor), "0000000")
        End If

    End Function


    ''' <summary>
    ''' filtro goes after WHERE unchanged, so it must be a complete SQL condition. The GROUP BY
    ''' repeats every column that is not summed, which gives one row per distinct set of those
    ''' values with the money columns added up. A column added to the SELECT list must also be added
    ''' to the GROUP BY, or the query fails.
    ''' </summary>
    Private Function BuscarDadosRpsRJ(filtro As String) As String
        Dim sql As New Text.StringBuilder
        sql.Append("SELECT CD_LANCAMENTO, Cnpj_Empresa, InscricaoMunicipal_Empresa, SERIE, NR_DOCUMENTO, DATAEMISSAO, CNPJ_TOMADOR, CODIGOMUNICIPIO_TOMADOR, INSCRICAOMUNICIPAL_TOMADOR, INSCRICAOESTADUAL_TOMADOR, RAZAOSOCIAL_TOMADOR, ENDERECO_TOMADOR, ")
        sql.Append("NUMERO_TOMADOR, COMPLEMENTO_TOMADOR, BAIRRO_TOMADOR, CIDADETOMADOR, UF_TOMADOR, CEP_TOMADOR, NR_DDD_TELEFONE_TOMADOR, TELEFONE_TOMADOR, ")
        sql.Append("EMAIL_TOMADOR, NATUREZAOPERACAO, CODIGOMUNICIPIO_SERVICO_NF, CODIGOMUNICIPIO, REGIMEESPECIALTRIBUTACAO, OPTANTESIMPLESNACIONAL, INCENTIVADORCULTURAL, ITEMLISTASERVICO, ")
        sql.Append("CODIGOPAIS, CODIGOTRIBUTACAO_SERVICO, ISSRETIDO, DT_COMPETENCIA, NR_CD_ART, CODIGOMUNICIPIO_SERVICO, ")
        sql.Append("SUM(VALORSERVICOS) AS VALORSERVICOS, SUM(VALORDEDUCOES) AS VALORDEDUCOES, SUM(DESCONTOCONDICIONADO) AS DESCONTOCONDICIONADO, SUM(DESCONTOINCONDICIONADO) AS DESCONTOINCONDICIONADO, ")
        sql.Append("SUM(VALORCOFINS) AS VALORCOFINS, SUM(VALORCSLL) AS VALORCSLL, SUM(VALORINSS) AS VALORINSS, SUM(VALORIR) AS VALORIR, SUM(VALORPIS) AS VALORPIS, SUM(OUTRASRETENCOES) AS OUTRASRETENCOES, SUM(VALORISS) AS VALORISS ")
        sql.Append("FROM SEL_NFSE_FATURAMENTO ")
        sql.Append($"WHERE {filtro} ")
        sql.Append("GROUP BY CD_LANCAMENTO, Cnpj_Empresa, InscricaoMunicipal_Empresa, SERIE, NR_DOCUMENTO, DATAEMISSAO, CNPJ_TOMADOR, CODIGOMUNICIPIO_TOMADOR, INSCRICAOMUNICIPAL_TOMADOR, INSCRICAOESTADUAL_TOMADOR, RAZAOSOCIAL_TOMADOR, ENDERECO_TOMADOR, ")
        sql.Append("NUMERO_TOMADOR, COMPLEMENTO_TOMADOR, BAIRRO_TOMADOR, CIDADETOMADOR, UF_TOMADOR, CEP_TOMADOR, NR_DDD_TELEFONE_TOMADOR, TELEFONE_TOMADOR, ")
        sql.Append("EMAIL_TOMADOR, NATUREZAOPERACAO, CODIGOMUNICIPIO_SERVICO_NF, CODIGOMUNICIPIO, REGIMEESPECIALTRIBUTACAO, OPTANTESIMPLESNACIONAL, INCENTIVADORCULTURAL, ITEMLISTASERVICO, ")
        sql.Append("CODIGOPAIS, CODIGOTRIBUTACAO_SERVICO, ISSRETIDO, DT_COMPETENCIA, NR_CD_ART, CODIGOMUNICIPIO_SERVICO")
        Return sql.ToString
    End Function

#End Region

#Region "Controles"

    Private Sub TreeView_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TreeView.DoubleClick

        ' Only nodes whose text begins with the 16-character prefix "Arquivo Gerado: " open a
        ' file. The text after the prefix is taken as the path.
        If Mid(TreeView.Nodes(TreeView.SelectedNode.Index).Text, 1, 16) = "Arquivo Gerado: " Then
            Dim Linha() As String = Split(TreeView.Nodes(TreeView.SelectedNode.Index).Text, "Arquivo Gerado: ")
            ' ".txt" is added when the path lacks it, so "C:\saida\rps" opens "C:\saida\rps.txt".
            ' Process.Start opens the file with the program the shell associates with it.
            Process.Start($"{Linha(1)}{IIf(Linha(1).Contains(".txt"), "", ".txt")}")
        End If

    End Sub

    Private Sub btn_Sair_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Sair.Click

        Try

            ' Exit works by sending a keystroke. The name from Busca_Descricao_Tecla is wrapped in
            ' braces, the SendKeys syntax for named keys, so closing goes through whatever handles
            ' that key.
            SendKeys.Send("{" + Busca_Descricao_Tecla(Cd_Sair) + "}")

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_DtInicial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.GotFocus
        ComFocus(txt_DtInicial, "Data Inicial.", 0)
    End Sub

    Private Sub txt_DtInicial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtInicial.LostFocus
        SemFocus(txt_DtInicial, 1)
    End Sub

    Private Sub txt_DtInicial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtInicial.KeyPress
        ' Each typed character is swapped for the character whose code Numeros returns for the
        ' original code. The same swap is used by every code box on this form.
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtInicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtInicial.Validating

        Try

            ' An empty box only shows the error icon and does not set e.Cancel, so focus can still
            ' leave the field.
            If txt_DtInicial.Text = "" Then
                Provider_Erro(ErrorProvider, txt_DtInicial, "A Data Inicial é Obrigatório.")

            ElseIf Trim(txt_DtInicial.Text) <> "" Then
                ' When Format_Data rejects the text, e.Cancel keeps focus in the box. When the
                ' text is accepted and the end date is not a valid date, the start date is copied
                ' into it.
                If Not Format_Data(txt_DtInicial, txt_DtInicial.Text) Then
                    e.Cancel = True
                ElseIf Not IsDate(txt_DtFinal.Text) Then
                    txt_DtFinal.Text = txt_DtInicial.Text
                End If
            Else
                txt_DtFinal.Text = ""
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_DtFinal_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.GotFocus
        ComFocus(txt_DtFinal, "Data Final.", 0)
    End Sub
    Private Sub txt_DtFinal_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_DtFinal.LostFocus
        SemFocus(txt_DtFinal, 1)
    End Sub

    Private Sub txt_DtFinal_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_DtFinal.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_DtFinal_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_DtFinal.Validating

        Try

            If txt_DtFinal.Text = "" Then
                Provider_Erro(ErrorProvider, txt_DtFinal, "A Data Final é Obrigatório.")

            ElseIf Trim(txt_DtFinal.Text) <> "" Then
                If Not Format_Data(txt_DtFinal, txt_DtFinal.Text) Then
                    e.Cancel = True
                ElseIf Not IsDate(txt_DtInicial.Text) Then
                    txt_DtInicial.Text = txt_DtFinal.Text
                End If

            Else
                txt_DtFinal.Text = ""
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Empresa_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.GotFocus

        Try

            ComFocus(txt_Empresa, "Código da Empresa.", 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Empresa_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Empresa.LostFocus

        Try

            SemFocus(txt_Empresa, 1)

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Empresa_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Empresa.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Empresa_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Empresa.KeyDown

        Try

            ' Pressing the Cd_Campo_Pesq key opens the same lookup as the button.
            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Empresa_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Empresa_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Empresa.Validating

        Try

            ' Text equal to txt_DescCampo skips validation altogether.
            If txt_Empresa.Text = txt_DescCampo Then
                Exit Sub

            ElseIf IsNumeric(txt_Empresa.Text) Then

                ' DoEvents lets the status bar repaint before the blocking query runs. The status
                ' text is not reset afterwards.
                st_Status.Text = "Aguarde... Pesquisando Empresa."
                Application.DoEvents()

                Dim Sql As String
                Dim Tabela As New ADODB.Recordset

                Tabela.ActiveConnection = CnBanco
                ' A client-side cursor makes RecordCount hold the real row count, and the zero-row
                ' check below relies on that. The arguments 2 and 1 in Open are adOpenDynamic and
                ' adLockReadOnly.
                Tabela.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                Sql = "SELECT CD_EMPRESA, DS_EMPRESA FROM DBO.TBL_EMPRESAS " & _
                      "WHERE CD_EMPRESA = " & txt_Empresa.Text
                Tabela.Open(Sql, , 2, 1)

                Sql = String.Empty

                ' An unknown code cancels validation, so focus stays in the box. A known code
                ' fills the label, and the empty message clears the error icon.
                If Tabela.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Empresa, "Nenhuma Empresa com este Código.")
                    e.Cancel = True
                Else
                    lbl_Empresa.Text = Tabela.Fields("DS_EMPRESA").Value
                    Provider_Erro(ErrorProvider, txt_Empresa, "")
                End If

                Tabela.Close()
                Tabela = Nothing

            Else
                lbl_Empresa.Text = ""
                Provider_Erro(ErrorProvider, txt_Empresa, "Código da Empresa é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Empresa_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Empresa.Click

        Try

            ' frm_Nome is set to this form's name before the lookup opens.
            frm_Nome = Me.Name

            Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa", False)

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Filial_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.GotFocus
        ComFocus(txt_Filial, "Código da Filial.", 1)
    End Sub

    Private Sub txt_Filial_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_Filial.LostFocus
        SemFocus(txt_Filial, 1)
    End Sub

    Private Sub txt_Filial_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_Filial.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_Filial_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_Filial.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                btn_Filial_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_Filial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_Filial.Validating

        Try

            ' An empty branch code shows an error and exits without cancelling, so focus may
            ' leave.
            If txt_Filial.Text = "" Then
                Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
                lbl_Filial.Text = ""
                Exit Sub

            ElseIf txt_Filial.Text = txt_DescCampo Then
                Exit Sub

            ElseIf IsNumeric(txt_Filial.Text) Then

                st_Status.Text = "Aguarde... Pesquisando Filial."
                Application.DoEvents()

                Dim Sql As String
                Dim Tabela As New ADODB.Recordset

                Tabela.ActiveConnection = CnBanco
                Tabela.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' The company box text is put into the SQL unchecked. If it is not a number the
                ' query fails, and the exception goes to Trata_Erros instead of flagging the
                ' field.
                Sql = "SELECT DS_FILIAL FROM DBO.TBL_EMPRESAS_FILIAIS " & _
                      "WHERE CD_FILIAL = " & txt_Filial.Text & " AND CD_EMPRESA = " & txt_Empresa.Text
                Tabela.Open(Sql, , 2, 1)

                Sql = String.Empty

                If Tabela.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_Filial, "Nenhuma Filial com este Código")
                    e.Cancel = True
                Else
                    lbl_Filial.Text = Tabela.Fields("DS_FILIAL").Value
                    Provider_Erro(ErrorProvider, txt_Filial, "")
                End If

                Tabela.Close()
                Tabela = Nothing

            Else
                lbl_Filial.Text = ""
                Provider_Erro(ErrorProvider, txt_Filial, "Código da Filial é Obrigatório.")
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_Filial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_Filial.Click

        Try

            frm_Nome = Me.Name

            Centra_Pesquisa(frm_PesqFilial, "frm_Filial", False)

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_NrDocumento_Inicial_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_NrDocumento_Inicial.Validating

        Try

            ' Every time the start document number is validated, it overwrites the end number,
            ' including any end number typed earlier.
            txt_NrDocumento_Final.Text = txt_NrDocumento_Inicial.Text

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_SerieNF_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txt_SerieNF.Validating

        Try

            ' An empty series is allowed; it only clears the label. Non-numeric text that is not
            ' txt_DescCampo matches no branch and is left unchecked.
            If txt_SerieNF.Text = "" Then
                lbl_SerieNF.Text = "" : Exit Sub

            ElseIf txt_SerieNF.Text = txt_DescCampo Then
                Exit Sub

            ElseIf IsNumeric(txt_SerieNF.Text) Then

                st_Status.Text = "Aguarde... Pesquisando Série da Nota-Fiscal"
                Application.DoEvents()

                Dim Sql As String
                Dim Tabela As New ADODB.Recordset

                Tabela.ActiveConnection = CnBanco
                Tabela.CursorLocation = ADODB.CursorLocationEnum.adUseClient

                ' Only active series, those with X_ATIVO = 1, for the chosen company and branch
                ' are accepted. CLng throws on a non-numeric company or branch code, and that
                ' error lands in the Catch.
                Sql = "SELECT CD_SINTEGRA, DS_SERIE, DS_ESPECIE_NF FROM DBO.TBL_EMPRESAS_FILIAIS_SERIE_NOTAS " & _
                      "WHERE (CD_SERIE = " & txt_SerieNF.Text & ") AND (CD_FILIAL = " & CLng(txt_Filial.Text) & ") AND " & _
                      "(CD_EMPRESA = " & CLng(txt_Empresa.Text) & ") AND (X_ATIVO = 1)"
                Tabela.Open(Sql, , 2, 1)

                Sql = String.Empty

                If Tabela.RecordCount = 0 Then
                    Provider_Erro(ErrorProvider, txt_SerieNF, "Nenhum Registro com este Código")
                    e.Cancel = True
                Else
                    lbl_SerieNF.Text = Tabela.Fields("DS_SERIE").Value
                    Provider_Erro(ErrorProvider, txt_SerieNF, "")
                End If

                Tabela.Close()
                Tabela = Nothing
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub btn_SerieNF_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn_SerieNF.Click

        Try

            ' The "_Serie" suffix makes frm_Nome different from the plain form name that the
            ' company and branch lookups set.
            frm_Nome = Me.Name & "_Serie"

            Centra_Pesquisa(frm_PesqFilial_Serie_NF, "frm_Filial_Serie_NF", False)

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

    Private Sub txt_SerieNF_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SerieNF.GotFocus
        ComFocus(txt_SerieNF, "Código da Série da Nota-Fiscal.", 1)
    End Sub

    Private Sub txt_SerieNF_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles txt_SerieNF.LostFocus
        SemFocus(txt_SerieNF, 1)
    End Sub

    Private Sub txt_SerieNF_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txt_SerieNF.KeyPress
        e.KeyChar = Convert.ToChar(Numeros(Convert.ToInt32(e.KeyChar)))
    End Sub

    Private Sub txt_SerieNF_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txt_SerieNF.KeyDown

        Try

            If e.KeyCode = Cd_Campo_Pesq Then
                btn_SerieNF_Click(sender, e)
            End If

        Catch ex As Exception
            Trata_Erros(ex.Message & ControlChars.NewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name)
        End Try

    End Sub

#End Region

#Region "Certificado Digital"

    ''' <summary>
    ''' Only certificates in the current user's personal store ("MY") are searched. They must be
    ''' valid at the current time and allow digital signatures. The Find calls pass False, so
    ''' certificates are not required to pass chain validation.
    ''' </summary>
    Public Function Busca_X509(ByVal Ds_Nome_Certificado As String) As X509Certificate2

        Dim Certificado As New X509Certificate2

        Try

            st_Status.Text = "Aguarde... Buscando Arquivo Digital X509."
            Application.DoEvents()

            Dim Store As New X509Store("MY", StoreLocation.CurrentUser)
            Store.Open(OpenFlags.OpenExistingOnly)

            Dim Colecao As New X509Certificate2Collection(Store.Certificates)
            Dim ColecaoValidos As New X509Certificate2Collection(Colecao.Find(X509FindType.FindByTimeValid, DateTime.Now, False))
            Dim ColecaoAssinatura As New X509Certificate2Collection(ColecaoValidos.Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, False))

            ' Trim(Nothing) returns "" in Visual Basic, so the first test already covers a Nothing
            ' name. The non-short-circuit Or therefore cannot throw.
            If Trim(Ds_Nome_Certificado) = "" Or Ds_Nome_Certificado = Nothing Then
                ' With no name given, the user picks one certificate in a dialog. Cancelling
                ' leaves the collection empty, and Reset then returns an empty certificate.
                Dim ColecaoSelecionada As New X509Certificate2Collection(X509Certificate2UI.SelectFromCollection(ColecaoAssinatura, "Certificado(s) Digital(is) disponível(is)", "Selecione o Certificado Digital para uso no aplicativo", X509SelectionFlag.SingleSelection))
                If ColecaoSelecionada.Count = 0 Then
                    Certificado.Reset()
                Else
                    Certificado = ColecaoSelecionada(0)
                End If
            Else
                ' The name must match the full subject distinguished name, and only the first
                ' match is used.
                Dim ColecaoEncontrada As New X509Certificate2Collection(ColecaoAssinatura.Find(X509FindType.FindBySubjectDistinguishedName, Ds_Nome_Certificado, False))
                If ColecaoEncontrada.Count = 0 Then
                    Certificado.Reset()
                Else
                    Certificado = ColecaoEncontrada(0)
                End If
            End If

            Store.Close()

            Return Certificado

        Catch ex As Exception
            ' On any error the certificate built so far is returned, which may be empty. Callers
            ' must check for an empty certificate instead of expecting an exception.
            Return Certificado
        End Try

    End Function

#End Region

End Class
