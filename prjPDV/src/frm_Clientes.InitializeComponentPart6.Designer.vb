Partial Class frm_Clientes
    Inherits System.Windows.Forms.Form

    'NOTA: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Me.Label137.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label137.Location = New System.Drawing.Point(12, 7)
        Me.Label137.Name = "Label137"
        Me.Label137.Size = New System.Drawing.Size(153, 13)
        Me.Label137.TabIndex = 274
        Me.Label137.Tag = "tag_ContruinteICMSRegimeEspecial"
        Me.Label137.Text = "Contrib. ICMS Regime Especial"
        '
        'Panel16
        '
        Me.Panel16.Controls.Add(Me.cmb_Entidade_Publica)
        Me.Panel16.Controls.Add(Me.Label129)
        Me.Panel16.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel16.Location = New System.Drawing.Point(0, 384)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(1228, 24)
        Me.Panel16.TabIndex = 295
        Me.Panel16.Tag = "tag_Entidade_Publica"
        '
        'Panel15
        '
        Me.Panel15.Controls.Add(Me.cmb_Produtor)
        Me.Panel15.Controls.Add(Me.Label57)
        Me.Panel15.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel15.Location = New System.Drawing.Point(0, 360)
        Me.Panel15.Name = "Panel15"
        Me.Panel15.Size = New System.Drawing.Size(1228, 24)
        Me.Panel15.TabIndex = 294
        Me.Panel15.Tag = "tag_Produtor"
        '
        'Panel14
        '
        Me.Panel14.Controls.Add(Me.cmb_Tributacao)
        Me.Panel14.Controls.Add(Me.Label8)
        Me.Panel14.Controls.Add(Me.lkb_Consulta_Site_Simples_Nacional)
        Me.Panel14.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel14.Location = New System.Drawing.Point(0, 336)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(1228, 24)
        Me.Panel14.TabIndex = 293
        Me.Panel14.Tag = "tag_Tributacao"
        '
        'Panel13
        '
        Me.Panel13.Controls.Add(Me.cmb_Vender_Preco_Custo_Medio)
        Me.Panel13.Controls.Add(Me.Label119)
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel13.Location = New System.Drawing.Point(0, 312)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(1228, 24)
        Me.Panel13.TabIndex = 292
        Me.Panel13.Tag = "tag_Vender_Preco_Custo_Medio"
        '
        'Panel12
        '
        Me.Panel12.Controls.Add(Me.cmb_IsentoICMS)
        Me.Panel12.Controls.Add(Me.Label77)
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Location = New System.Drawing.Point(0, 288)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(1228, 24)
        Me.Panel12.TabIndex = 291
        Me.Panel12.Tag = "tag_IsentoICMS"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.cmb_IsentoPISCOFINS)
        Me.Panel11.Controls.Add(Me.Label76)
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New System.Drawing.Point(0, 264)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(1228, 24)
        Me.Panel11.TabIndex = 290
        Me.Panel11.Tag = "tag_IsentoPISCOFINS"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.cmb_ExigeOC)
        Me.Panel10.Controls.Add(Me.Label75)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Location = New System.Drawing.Point(0, 240)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(1228, 24)
        Me.Panel10.TabIndex = 289
        Me.Panel10.Tag = "tag_ExigeOC"
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.cmb_FaturamentoBloqueado)
        Me.Panel9.Controls.Add(Me.Label56)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Location = New System.Drawing.Point(0, 216)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(1228, 24)
        Me.Panel9.TabIndex = 288
        Me.Panel9.Tag = "tag_FaturamentoBloqueado"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.txt_IE)
        Me.Panel8.Controls.Add(Me.Label2)
        Me.Panel8.Controls.Add(Me.btn_Validar)
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Location = New System.Drawing.Point(0, 192)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(1228, 24)
        Me.Panel8.TabIndex = 287
        '
        'btn_Validar
        '
        Me.btn_Validar.Font = New System.Drawing.Font("Tahoma", 6.75!)
        Me.btn_Validar.Location = New System.Drawing.Point(339, 2)
        Me.btn_Validar.Name = "btn_Validar"
        Me.btn_Validar.Size = New System.Drawing.Size(25, 23)
        Me.btn_Validar.TabIndex = 10
        Me.btn_Validar.Text = "..."
        Me.btn_Validar.UseVisualStyleBackColor = True
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.txt_Bairro)
        Me.Panel7.Controls.Add(Me.Label12)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Location = New System.Drawing.Point(0, 168)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(1228, 24)
        Me.Panel7.TabIndex = 286
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.txt_Complemento)
        Me.Panel6.Controls.Add(Me.Label13)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 144)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(1228, 24)
        Me.Panel6.TabIndex = 285
        Me.Panel6.Tag = "tag_Complemento"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.txt_CxPostal)
        Me.Panel5.Controls.Add(Me.Label14)
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Location = New System.Drawing.Point(0, 120)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(1228, 24)
        Me.Panel5.TabIndex = 284
        Me.Panel5.Tag = "tag_Caixa_Postal"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.txt_Letra)
        Me.Panel4.Controls.Add(Me.Label15)
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Location = New System.Drawing.Point(0, 96)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1228, 24)
        Me.Panel4.TabIndex = 283
        Me.Panel4.Tag = "tag_Letra"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.txt_Numero)
        Me.Panel3.Controls.Add(Me.Label16)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 72)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1228, 24)
        Me.Panel3.TabIndex = 282
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.txt_Endereco)
        Me.Panel2.Controls.Add(Me.Label17)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 48)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(1228, 24)
        Me.Panel2.TabIndex = 281
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.txt_Cidade)
        Me.Panel1.Controls.Add(Me.lbl_Cidade)
        Me.Panel1.Controls.Add(Me.btn_Cidade)
        Me.Panel1.Controls.Add(Me.Label35)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 24)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1228, 24)
        Me.Panel1.TabIndex = 280
        '
        'lay_Produto
        '
        Me.lay_Produto.Controls.Add(Me.txt_CEP)
        Me.lay_Produto.Controls.Add(Me.Label10)
        Me.lay_Produto.Dock = System.Windows.Forms.DockStyle.Top
        Me.lay_Produto.Location = New System.Drawing.Point(0, 0)
        Me.lay_Produto.Name = "lay_Produto"
        Me.lay_Produto.Size = New System.Drawing.Size(1228, 24)
        Me.lay_Produto.TabIndex = 279
        '
        'frm_Clientes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.ClientSize = New System.Drawing.Size(1245, 749)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.pnl_Cabecalho)
        Me.Controls.Add(Me.bar_Menu)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.KeyPreview = True
        Me.Name = "frm_Clientes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Cadastro de Clientes"
        Me.bar_Menu.ResumeLayout(False)
        Me.bar_Menu.PerformLayout()
        Me.gb_PessoaFisica.ResumeLayout(False)
        Me.gb_PessoaFisica.PerformLayout()
        Me.gb_DadosPadrao.ResumeLayout(False)
        Me.gb_DadosPadrao.PerformLayout()
        Me.gb_Retencoes.ResumeLayout(False)
        Me.gb_Retencoes.PerformLayout()
        Me.gb_Conjuge.ResumeLayout(False)
        Me.gb_Conjuge.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.gb_Endereco_Entrega.ResumeLayout(False)
        Me.gb_Endereco_Entrega.PerformLayout()
        Me.gb_EnderecoCobranca.ResumeLayout(False)
        Me.gb_EnderecoCobranca.PerformLayout()
        Me.pnl_Cabecalho.ResumeLayout(False)
        Me.pnl_Cabecalho.PerformLayout()
        Me.stb_Usuarios.ResumeLayout(False)
        Me.stb_Usuarios.PerformLayout()
        Me.pnl_Principal.ResumeLayout(False)
        Me.Panel58.ResumeLayout(False)
        Me.Panel57.ResumeLayout(False)
        Me.pnl_Convenio.ResumeLayout(False)
        Me.gb_Convenio.ResumeLayout(False)
        Me.gb_Convenio.PerformLayout()
        Me.pnl_Dados_Padrao.ResumeLayout(False)
        Me.Panel55.ResumeLayout(False)
        Me.Panel54.ResumeLayout(False)
        Me.Panel53.ResumeLayout(False)
        Me.Panel52.ResumeLayout(False)
        Me.Panel52.PerformLayout()
        Me.Panel51.ResumeLayout(False)
        Me.Panel51.PerformLayout()
        Me.Panel50.ResumeLayout(False)
        Me.Panel50.PerformLayout()
        Me.Panel49.ResumeLayout(False)
        Me.Panel49.PerformLayout()
        Me.Panel48.ResumeLayout(False)
        Me.Panel48.PerformLayout()
        Me.Panel47.ResumeLayout(False)
        Me.Panel47.PerformLayout()
        Me.Panel46.ResumeLayout(False)
        Me.Panel45.ResumeLayout(False)
        Me.gb_Email.ResumeLayout(False)
        Me.gb_Email.PerformLayout()
        Me.Panel44.ResumeLayout(False)
        Me.Panel44.PerformLayout()
        Me.Panel43.ResumeLayout(False)
        Me.Panel43.PerformLayout()
        Me.Panel42.ResumeLayout(False)
        Me.Panel42.PerformLayout()
        Me.Panel41.ResumeLayout(False)
        Me.Panel41.PerformLayout()
        Me.Panel40.ResumeLayout(False)
        Me.Panel40.PerformLayout()
        Me.Panel39.ResumeLayout(False)
        Me.Panel39.PerformLayout()
        Me.Panel38.ResumeLayout(False)
        Me.Panel38.PerformLayout()
        Me.Panel37.ResumeLayout(False)
        Me.Panel37.PerformLayout()
        Me.Panel36.ResumeLayout(False)
        Me.Panel36.PerformLayout()
        Me.Panel35.ResumeLayout(False)
        Me.Panel35.PerformLayout()
        Me.Panel34.ResumeLayout(False)
        Me.Panel34.PerformLayout()
        Me.Panel33.ResumeLayout(False)
        Me.Panel33.PerformLayout()
        Me.Panel32.ResumeLayout(False)
        Me.Panel32.PerformLayout()
        Me.Panel31.ResumeLayout(False)
        Me.Panel31.PerformLayout()
        Me.Panel30.ResumeLayout(False)
        Me.Panel30.PerformLayout()
        Me.Panel29.ResumeLayout(False)
        Me.Panel29.PerformLayout()
        Me.Panel28.ResumeLayout(False)
        Me.Panel28.PerformLayout()
        Me.Panel27.ResumeLayout(False)
        Me.Panel27.PerformLayout()
        Me.Panel26.ResumeLayout(False)
        Me.Panel26.PerformLayout()
        Me.Panel25.ResumeLayout(False)
        Me.Panel25.PerformLayout()
        Me.Panel24.ResumeLayout(False)
        Me.Panel24.PerformLayout()
        Me.Panel23.ResumeLayout(False)
        Me.Panel23.PerformLayout()
        Me.Panel22.ResumeLayout(False)
        Me.Panel22.PerformLayout()
        Me.Panel21.ResumeLayout(False)
        Me.Panel21.PerformLayout()
        Me.Panel20.ResumeLayout(False)
        Me.Panel20.PerformLayout()
        Me.Panel19.ResumeLayout(False)
        Me.Panel19.PerformLayout()
        Me.Panel18.ResumeLayout(False)
        Me.Panel18.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel15.ResumeLayout(False)
        Me.Panel15.PerformLayout()
        Me.Panel14.ResumeLayout(False)
        Me.Panel14.PerformLayout()
        Me.Panel13.ResumeLayout(False)
        Me.Panel13.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.lay_Produto.ResumeLayout(False)
        Me.lay_Produto.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
