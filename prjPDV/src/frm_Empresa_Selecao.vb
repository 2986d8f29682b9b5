''' <summary>
''' Company and branch choice that frm_Principal opens while it loads. It starts on the company
''' and branch of the login, the searches (frm_PesqEmpresa, frm_PesqFilial) fill the boxes, and
''' Confirmar makes the pair the current Codigo_Empresa and Codigo_Filial, puts the company's name in the
''' status bar's st_Empresa (the e-mails' sender and the reports' Nome_Empresa) and the window's header
''' (lbl_Empresa, the error e-mails' sender), and the branch's state
''' (its entity's city, as Verifica_UF_Filial_Entidade reads it) in the status bar's st_UF, which the
''' main window's load reads next. Written from its callers.
''' </summary>
Public Class frm_Empresa_Selecao

    Private Sub frm_Empresa_Selecao_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            txt_Empresa.Text = Codigo_Empresa
            lbl_Empresa.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & Val(Codigo_Empresa), "", "", False) & ""
            txt_Filial.Text = Codigo_Filial
            lbl_Filial.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_FILIAL", "TBL_EMPRESAS_FILIAIS", "CD_FILIAL = " & Val(Codigo_Filial), "", "", False) & ""
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Empresa_Click(sender As Object, e As EventArgs) Handles btn_Empresa.Click
        Try
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqEmpresa, "frm_Empresa")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Filial_Click(sender As Object, e As EventArgs) Handles btn_Filial.Click
        Try
            ' frm_PesqFilial lists the branches of Codigo_Empresa, so the company typed here
            ' comes first.
            If Not IsNumeric(txt_Empresa.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "Empresa é Obrigatória")
                Exit Sub
            End If
            Codigo_Empresa = CLng(txt_Empresa.Text)
            frm_Nome = Me.Name
            Centra_Pesquisa(frm_PesqFilial, "frm_Filial")
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Confirmar_Click(sender As Object, e As EventArgs) Handles btn_Confirmar.Click
        Try
            If Not IsNumeric(txt_Empresa.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Empresa, "Empresa é Obrigatória")
                Exit Sub
            End If
            If Not IsNumeric(txt_Filial.Text) Then
                Provider_Erro(frm_Principal.ErrorProvider, txt_Filial, "Filial é Obrigatória")
                Exit Sub
            End If
            Codigo_Empresa = CLng(txt_Empresa.Text)
            Codigo_Filial = CLng(txt_Filial.Text)
            frm_Principal.st_Empresa.Text = Busca_Campo_Tabela(System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, "DS_EMPRESA", "TBL_EMPRESAS", "CD_EMPRESA = " & Codigo_Empresa, "", "", False) & ""
            frm_Principal.lbl_Empresa.Text = frm_Principal.st_Empresa.Text
            frm_Principal.st_UF.Text = Mivorio.Empresarial.DBO.RepositorioBaseEmpresarial.ObterInstancia.BuscarPorQuery(Of String)("SELECT E.DS_UF FROM DBO.SEL_ENTIDADES E JOIN DBO.TBL_EMPRESAS_FILIAIS F ON F.CD_ENTIDADE = E.CD_ENTIDADE WHERE F.CD_EMPRESA = ? AND F.CD_FILIAL = ?", CLng(Codigo_Empresa), CLng(Codigo_Filial)) & ""
            Me.Close()
        Catch ex As Exception
            Trata_Erros(ex.Message & vbNewLine & "Natureza do Evento: " & System.Reflection.MethodBase.GetCurrentMethod().Name, Me.Name, Nothing)
        End Try
    End Sub

    Private Sub btn_Sair_Click(sender As Object, e As EventArgs) Handles btn_Sair.Click
        Me.Close()
    End Sub

End Class
