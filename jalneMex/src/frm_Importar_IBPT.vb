' Updates the tax-burden rate of stored materials from an IBPT CSV file that the user picks with
' the file dialog or types into the path box. Pressing Executar clears the result tree and runs
' Importar_Arquivo_IBPT. That routine checks that the path exists, reads every line, and runs one
' parameterized UPDATE per NCM line on the shared CnBanco connection. It then lists the counts in
' the TreeView. Errors go to Trata_Erros, and the Finally block restores the progress bar and the
' loading state either way.
Imports System.IO
Imports System.Globalization

''' <summary>
''' Imports the IBPT table of approximate tax burdens, in the CSV the IBPT publishes
''' (codigo;ex;tipo;descricao;nacionalfederal;importadosfederal;estadual;municipal;...). Each NCM
''' line (tipo 0) sets AL_TRIBUTOS_NF, the rate the Lei da Transparência texts are computed from,
''' of the materials with that NCM to its national federal, state and municipal rates summed.
''' </summary>
Public Class frm_Importar_IBPT

    Sub New()
        InitializeComponent()
    End Sub

    Private Sub frm_Importar_IBPT_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            bar_Menu.ImageList = img_Menus
            btn_Ajuda.Image = img_Menus.Images(7)
            btn_Executar.Image = img_Menus.Images(20)
            btn_Sair.Image = img_Menus.Images(9)

            Carrega_Configuracoes_Formulario(Me)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    Private Sub frm_Importar_IBPT_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        Try
            If CInt(e.KeyCode) = Cd_Sair And e.Shift = False Then
                Close()
            End If
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    Private Sub frm_Importar_IBPT_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Me.KeyPress
        Try
            Enter_Tab(Me, e)
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    Private Sub txt_Caminho_Arquivo_GotFocus(sender As Object, e As EventArgs) Handles txt_Caminho_Arquivo.GotFocus
        ComFocus(txt_Caminho_Arquivo, "Caminho do Arquivo da Tabela IBPT.", 1)
    End Sub

    Private Sub txt_Caminho_Arquivo_LostFocus(sender As Object, e As EventArgs) Handles txt_Caminho_Arquivo.LostFocus
        SemFocus(txt_Caminho_Arquivo, 1)
    End Sub

    Private Sub btn_PesqArquivo_Click(sender As Object, e As EventArgs) Handles btn_PesqArquivo.Click
        If ofd_Arquivo.ShowDialog() = DialogResult.OK Then txt_Caminho_Arquivo.Text = ofd_Arquivo.FileName
    End Sub

    Private Sub btn_Executar_Click(sender As Object, e As EventArgs) Handles btn_Executar.Click
        TreeView.Nodes.Clear()
        Importar_Arquivo_IBPT()
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Try
            ' The close is not done here; the exit key's name is sent in braces, the SendKeys form
            ' for named keys, so it is handled like a real key press.
            SendKeys.Send("{" & Busca_Descricao_Tecla(Cd_Sair) & "}")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name)
        End Try
    End Sub

    Private Sub Importar_Arquivo_IBPT()
        ' Clears the error mark from an earlier run before the path is checked again.
        Provider_Erro(ErrorProvider, txt_Caminho_Arquivo, "")
        If Not File.Exists(txt_Caminho_Arquivo.Text) Then
            Provider_Erro(ErrorProvider, txt_Caminho_Arquivo, "Arquivo não Encontrado.")
            Exit Sub
        End If

        Try
            Loading_Inicia()
            ' ISO-8859-1 keeps accented characters intact, and the whole file is held in memory at
            ' once.
            Dim Linhas As String() = File.ReadAllLines(txt_Caminho_Arquivo.Text, System.Text.Encoding.GetEncoding("ISO-8859-1"))
            Dim Nr_Ncm As Integer = 0
            Dim Nr_Materiais As Integer = 0

            ProgressBar.Visible = True
            ProgressBar.Value = 0
            ' Math.Max keeps Maximum at 1 or more for an empty file; the loop's values of i stay
            ' below Maximum.
            ProgressBar.Maximum = Math.Max(Linhas.Length, 1)

            ' The first line holds the column names.
            For i As Integer = 1 To Linhas.Length - 1
                ProgressBar.Value = i
                Dim Campos As String() = Linhas(i).Split(";"c)
                ' Blank or short lines and every tipo other than 0 are skipped, so only NCM lines
                ' are counted.
                If Campos.Length < 8 OrElse Campos(2).Trim() <> "0" Then Continue For

                Dim Aliquota As Decimal = 0
                ' Columns 4, 6 and 7 are the national federal, state and municipal rates; the
                ' imported federal rate in column 5 is left out.
                For Each Coluna As Integer In {4, 6, 7}
                    ' The decimal comma becomes a dot before the invariant-culture parse, so
                    ' "13,45" + "18,00" + "0,00" gives 31.45. A non-numeric value throws and ends
                    ' the whole import in the Catch, and rows already updated are not undone here.
                    Aliquota += Decimal.Parse(Campos(Coluna).Trim().Replace(",", "."), CultureInfo.InvariantCulture)
                Next

                st_Status.Text = "Aguarde... Atualizando NCM " & Campos(0)
                Application.DoEvents()

                Dim Comando As New ADODB.Command
                Comando.ActiveConnection = CnBanco
                ' REPLACE strips the dots from the stored NCM, so "8471.30.12" matches the file's
                ' "84713012". The parameters are positional, so the Append order below must match
                ' the order of the ? marks.
                Comando.CommandText = "UPDATE DBO.TBL_MATERIAIS SET AL_TRIBUTOS_NF = ? WHERE REPLACE(CD_NCM, '.', '') = ?"
                Comando.Parameters.Append(Comando.CreateParameter("AL_TRIBUTOS_NF", ADODB.DataTypeEnum.adDecimal, ADODB.ParameterDirectionEnum.adParamInput, , Aliquota))
                Comando.Parameters.Append(Comando.CreateParameter("CD_NCM", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 255, Campos(0).Trim()))
                Dim Atualizados As Object = 0
                ' Atualizados receives the number of affected rows. An NCM with no materials still
                ' adds to Nr_Ncm but adds 0 to Nr_Materiais.
                Comando.Execute(Atualizados)

                Nr_Ncm += 1
                Nr_Materiais += CInt(Atualizados)
            Next

            TreeView.Nodes.Add("Arquivo Importado: " & txt_Caminho_Arquivo.Text)
            TreeView.Nodes.Add("NCMs lidos: " & Nr_Ncm & ". Materiais atualizados: " & Nr_Materiais & ".")
            TreeView.Nodes.Add("Operação Concluída com Sucesso.")
            st_Status.Text = "Pronto."
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Name)
        Finally
            ProgressBar.Visible = False
            Loading_Fim()
        End Try
    End Sub

End Class
