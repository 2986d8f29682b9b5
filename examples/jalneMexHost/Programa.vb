' Stand-in for the maker's ERP program, which loads jalneMex and is not in this repository. It does
' the host's part and no more: opens the connection the settings files name (configuracao_inicial.xml's
' last connection, read from conexao.xml), shows an MDI parent with a status bar, fills
' jalneMex.Conexao with the session of configuracao_inicial.xml's company, branch (its state and tax
' company), period and user, creates the ERP's installation folder (C:\nMivorioEmp) and calls
' Conectar() with the screen's tag named on the command line.
Imports System.Xml
Imports Mivorio.Empresarial.Bibliotecas.Criptografias

Module Programa

    Sub Main(ByVal args() As String)
        Dim pasta = AppDomain.CurrentDomain.BaseDirectory
        Dim inicial As New XmlDocument, conexoes As New XmlDocument
        inicial.Load(IO.Path.Combine(pasta, "configuracao_inicial.xml"))
        conexoes.Load(IO.Path.Combine(pasta, "conexao.xml"))
        Dim padrao = inicial.SelectSingleNode("//config_padrao").ChildNodes
        Dim banco = conexoes.SelectSingleNode("//conection_" & inicial.SelectSingleNode("//UConexao/Nome").InnerText).ChildNodes

        Dim sessao As New jalneMex.Conexao
        With sessao
            .Ds_Server_Name_Principal = banco(0).InnerText
            .Ds_Database_Name_Principal = banco(1).InnerText
            .User_DB_Principal = banco(2).InnerText
            .Senha_DB_Principal = New CriptografiaServico().Decifra(banco(3).InnerText)
            .CnBanco_Principal.Open("Provider=SQLOLEDB.1;Password=" & .Senha_DB_Principal & ";User ID=" & .User_DB_Principal &
                                    ";Initial Catalog=" & .Ds_Database_Name_Principal & ";Data Source=" & .Ds_Server_Name_Principal)
            ' The history log (TBL_LOG) stands in the same database: its connection is handed as found.
            .CnBanco_Log_Principal = .CnBanco_Principal
            .X_Database_Log_Principal = True

            Dim usuario As New ADODB.Command
            usuario.ActiveConnection = .CnBanco_Principal
            usuario.CommandText = "SELECT CD_CODUSUARIO, DS_USUARIO, CD_GRUPO FROM DBO.TBL_USUARIOS WHERE DS_LOGIN = ?"
            usuario.Parameters.Append(usuario.CreateParameter("", ADODB.DataTypeEnum.adVarChar, ADODB.ParameterDirectionEnum.adParamInput, 50, padrao(4).InnerText))
            Dim rs = usuario.Execute()
            .Codigo_Usuario_Principal = rs.Fields("CD_CODUSUARIO").Value
            .Ds_Usuario = rs.Fields("DS_USUARIO").Value
            .Cod_Grupo_Usuario_Principal = If(IsDBNull(rs.Fields("CD_GRUPO").Value), "", CStr(rs.Fields("CD_GRUPO").Value))
            .Codigo_Empresa_Principal = CLng(padrao(0).InnerText)
            .Codigo_Filial_Principal = CLng(padrao(1).InnerText)
            .Dt_Incio = padrao(2).InnerText
            .Dt_Fim = padrao(3).InnerText
            .Ds_Periodo = .Dt_Incio & " a " & .Dt_Fim
            .Tag_Exportacao = If(args.Length > 0, args(0), "")

            ' The branch's state (its entity's city) and the tax system's company of the branch.
            Dim filial As New ADODB.Command
            filial.ActiveConnection = .CnBanco_Principal
            filial.CommandText = "SELECT c.DS_UF, f.CD_EMPRESA_MIVORIO FROM DBO.TBL_EMPRESAS_FILIAIS f LEFT JOIN DBO.TBL_ENTIDADES e ON e.CD_ENTIDADE = f.CD_ENTIDADE " &
                                 "LEFT JOIN DBO.TBL_ENDERECO_CIDADES c ON c.CD_CIDADE = e.CD_CIDADE WHERE f.CD_EMPRESA = ? AND f.CD_FILIAL = ?"
            filial.Parameters.Append(filial.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, .Codigo_Empresa_Principal))
            filial.Parameters.Append(filial.CreateParameter("", ADODB.DataTypeEnum.adInteger, ADODB.ParameterDirectionEnum.adParamInput, 4, .Codigo_Filial_Principal))
            rs = filial.Execute()
            If Not rs.EOF Then
                .Ds_UF = If(IsDBNull(rs.Fields("DS_UF").Value), "", CStr(rs.Fields("DS_UF").Value))
                .Codigo_Empresa_Mivorio_Tributario_Principal = If(IsDBNull(rs.Fields("CD_EMPRESA_MIVORIO").Value), 0, CLng(rs.Fields("CD_EMPRESA_MIVORIO").Value))
            End If
        End With

        ' The ERP's installation folder, where jalneMex's imports write their logs ("C:\nMivorioEmp\…"); Mono's
        ' MONO_IOMAP writes those paths under the working folder's "C:" folder.
        IO.Directory.CreateDirectory(IO.Path.Combine("C:", "nMivorioEmp"))
        ' The exports' default folder ("C:\Exp"): under MONO_IOMAP their own CreateDirectory makes a folder
        ' named "C:\Exp", not the "C:/Exp" their files are then written to.
        IO.Directory.CreateDirectory(IO.Path.Combine("C:", "Exp"))

        ' The MDI parent: the host's status bar, progress bar, spinner, error provider and menu images
        ' (blank here: the host's own images are not in this repository). It takes the whole screen
        ' also where no window manager maximizes it (Xvfb).
        Dim pai As New Form With {.IsMdiContainer = True, .Text = "jalneMex - " & sessao.Tag_Exportacao, .StartPosition = FormStartPosition.Manual, .Bounds = Screen.PrimaryScreen.WorkingArea, .WindowState = FormWindowState.Maximized}
        Dim status As New ToolStripStatusLabel("Pronto.")
        sessao.Loading_Principal = New MRG.Controls.UI.LoadingCircleToolStripMenuItem
        sessao.sta_Menu_Principal.Items.AddRange({status, sessao.Loading_Principal})
        pai.Controls.Add(sessao.sta_Menu_Principal)
        pai.Controls.Add(sessao.Menu_Principal)
        pai.MainMenuStrip = sessao.Menu_Principal
        sessao.st_Status_Principal = status
        sessao.ProgressBar_Principal = New ProgressBar
        sessao.ErrorProvider_Principal = New ErrorProvider
        sessao.img_Menus_Principal = New ImageList
        For i = 0 To 164
            sessao.img_Menus_Principal.Images.Add(New Drawing.Bitmap(16, 16))
        Next
        sessao.frm_Pai_Principal = pai

        AddHandler pai.Shown, Sub() sessao.Conectar()
        Application.Run(pai)
    End Sub

End Module
