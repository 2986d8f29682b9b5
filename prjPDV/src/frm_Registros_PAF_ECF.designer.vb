<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frm_Registros_PAF_ECF
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Registros_PAF_ECF))
        Me.lab_Inicio = New System.Windows.Forms.Label()
        Me.txt_DtInicial = New System.Windows.Forms.TextBox()
        Me.btn_Confirmar = New System.Windows.Forms.Button()
        Me.btn_Cancelar = New System.Windows.Forms.Button()
        Me.lab_Final = New System.Windows.Forms.Label()
        Me.txt_DtFinal = New System.Windows.Forms.TextBox()
        Me.X_Estoque_Total = New System.Windows.Forms.RadioButton()
        Me.X_Estoque_Parcial = New System.Windows.Forms.RadioButton()
        Me.gbEstoque = New System.Windows.Forms.GroupBox()
        Me.pnl_Data = New System.Windows.Forms.Panel()
        Me.pnl_Rodape = New System.Windows.Forms.Panel()
        Me.pnl_Estoque = New System.Windows.Forms.Panel()
        Me.dgv_Pesquisa = New System.Windows.Forms.DataGridView()
        Me.pnl_Filtro = New System.Windows.Forms.Panel()
        Me.lbl_Produto = New System.Windows.Forms.Label()
        Me.btn_Produto = New System.Windows.Forms.Button()
        Me.lab_Produto = New System.Windows.Forms.Label()
        Me.txt_Produto = New System.Windows.Forms.TextBox()
        Me.CodigoMaterial = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescricaoMaterial = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SelecionarLinhaGrid = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.gbEstoque.SuspendLayout()
        Me.pnl_Data.SuspendLayout()
        Me.pnl_Rodape.SuspendLayout()
        Me.pnl_Estoque.SuspendLayout()
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnl_Filtro.SuspendLayout()
        Me.SuspendLayout()
        '
        'lab_Inicio
        '
        Me.lab_Inicio.BackColor = System.Drawing.Color.Transparent
        Me.lab_Inicio.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Inicio.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Inicio.Location = New System.Drawing.Point(3, 11)
        Me.lab_Inicio.Name = "lab_Inicio"
        Me.lab_Inicio.Size = New System.Drawing.Size(161, 41)
        Me.lab_Inicio.TabIndex = 6
        Me.lab_Inicio.Text = "DATA INICIAL"
        Me.lab_Inicio.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_DtInicial
        '
        Me.txt_DtInicial.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_DtInicial.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_DtInicial.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtInicial.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_DtInicial.Location = New System.Drawing.Point(170, 12)
        Me.txt_DtInicial.Name = "txt_DtInicial"
        Me.txt_DtInicial.Size = New System.Drawing.Size(150, 39)
        Me.txt_DtInicial.TabIndex = 0
        Me.txt_DtInicial.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btn_Confirmar
        '
        Me.btn_Confirmar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Confirmar.Location = New System.Drawing.Point(427, 13)
        Me.btn_Confirmar.Name = "btn_Confirmar"
        Me.btn_Confirmar.Size = New System.Drawing.Size(101, 38)
        Me.btn_Confirmar.TabIndex = 8
        Me.btn_Confirmar.Text = "&CONFIRMAR"
        Me.btn_Confirmar.UseVisualStyleBackColor = True
        '
        'btn_Cancelar
        '
        Me.btn_Cancelar.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Cancelar.Location = New System.Drawing.Point(531, 13)
        Me.btn_Cancelar.Name = "btn_Cancelar"
        Me.btn_Cancelar.Size = New System.Drawing.Size(90, 38)
        Me.btn_Cancelar.TabIndex = 9
        Me.btn_Cancelar.Text = "CANCELA&R"
        Me.btn_Cancelar.UseVisualStyleBackColor = True
        '
        'lab_Final
        '
        Me.lab_Final.BackColor = System.Drawing.Color.Transparent
        Me.lab_Final.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_Final.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Final.Location = New System.Drawing.Point(326, 11)
        Me.lab_Final.Name = "lab_Final"
        Me.lab_Final.Size = New System.Drawing.Size(140, 41)
        Me.lab_Final.TabIndex = 7
        Me.lab_Final.Text = "DATA FINAL"
        Me.lab_Final.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txt_DtFinal
        '
        Me.txt_DtFinal.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_DtFinal.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_DtFinal.Font = New System.Drawing.Font("Segoe UI", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_DtFinal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txt_DtFinal.Location = New System.Drawing.Point(471, 12)
        Me.txt_DtFinal.Name = "txt_DtFinal"
        Me.txt_DtFinal.Size = New System.Drawing.Size(150, 39)
        Me.txt_DtFinal.TabIndex = 1
        Me.txt_DtFinal.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'X_Estoque_Total
        '
        Me.X_Estoque_Total.AutoSize = True
        Me.X_Estoque_Total.BackColor = System.Drawing.Color.Transparent
        Me.X_Estoque_Total.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_Estoque_Total.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_Estoque_Total.Location = New System.Drawing.Point(14, 17)
        Me.X_Estoque_Total.Name = "X_Estoque_Total"
        Me.X_Estoque_Total.Size = New System.Drawing.Size(109, 17)
        Me.X_Estoque_Total.TabIndex = 10
        Me.X_Estoque_Total.Text = "ESTOQUE TOTAL"
        Me.X_Estoque_Total.UseVisualStyleBackColor = False
        '
        'X_Estoque_Parcial
        '
        Me.X_Estoque_Parcial.AutoSize = True
        Me.X_Estoque_Parcial.BackColor = System.Drawing.Color.Transparent
        Me.X_Estoque_Parcial.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.X_Estoque_Parcial.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.X_Estoque_Parcial.Location = New System.Drawing.Point(129, 17)
        Me.X_Estoque_Parcial.Name = "X_Estoque_Parcial"
        Me.X_Estoque_Parcial.Size = New System.Drawing.Size(121, 17)
        Me.X_Estoque_Parcial.TabIndex = 11
        Me.X_Estoque_Parcial.Text = "ESTOQUE PARCIAL"
        Me.X_Estoque_Parcial.UseVisualStyleBackColor = False
        '
        'gbEstoque
        '
        Me.gbEstoque.Controls.Add(Me.X_Estoque_Total)
        Me.gbEstoque.Controls.Add(Me.X_Estoque_Parcial)
        Me.gbEstoque.Location = New System.Drawing.Point(12, 7)
        Me.gbEstoque.Name = "gbEstoque"
        Me.gbEstoque.Size = New System.Drawing.Size(406, 43)
        Me.gbEstoque.TabIndex = 3
        Me.gbEstoque.TabStop = False
        Me.gbEstoque.Text = " Informações do Estoque "
        '
        'pnl_Data
        '
        Me.pnl_Data.Controls.Add(Me.txt_DtInicial)
        Me.pnl_Data.Controls.Add(Me.lab_Inicio)
        Me.pnl_Data.Controls.Add(Me.lab_Final)
        Me.pnl_Data.Controls.Add(Me.txt_DtFinal)
        Me.pnl_Data.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Data.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Data.Name = "pnl_Data"
        Me.pnl_Data.Size = New System.Drawing.Size(631, 61)
        Me.pnl_Data.TabIndex = 10
        '
        'pnl_Rodape
        '
        Me.pnl_Rodape.Controls.Add(Me.gbEstoque)
        Me.pnl_Rodape.Controls.Add(Me.btn_Cancelar)
        Me.pnl_Rodape.Controls.Add(Me.btn_Confirmar)
        Me.pnl_Rodape.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Rodape.Location = New System.Drawing.Point(0, 61)
        Me.pnl_Rodape.Name = "pnl_Rodape"
        Me.pnl_Rodape.Size = New System.Drawing.Size(631, 60)
        Me.pnl_Rodape.TabIndex = 11
        '
        'pnl_Estoque
        '
        Me.pnl_Estoque.Controls.Add(Me.dgv_Pesquisa)
        Me.pnl_Estoque.Controls.Add(Me.pnl_Filtro)
        Me.pnl_Estoque.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnl_Estoque.Location = New System.Drawing.Point(0, 121)
        Me.pnl_Estoque.Name = "pnl_Estoque"
        Me.pnl_Estoque.Size = New System.Drawing.Size(631, 613)
        Me.pnl_Estoque.TabIndex = 12
        Me.pnl_Estoque.Visible = False
        '
        'dgv_Pesquisa
        '
        Me.dgv_Pesquisa.AllowUserToAddRows = False
        Me.dgv_Pesquisa.AllowUserToDeleteRows = False
        Me.dgv_Pesquisa.AllowUserToOrderColumns = True
        Me.dgv_Pesquisa.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Pesquisa.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgv_Pesquisa.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CodigoMaterial, Me.DescricaoMaterial, Me.SelecionarLinhaGrid})
        Me.dgv_Pesquisa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Pesquisa.Location = New System.Drawing.Point(0, 52)
        Me.dgv_Pesquisa.Name = "dgv_Pesquisa"
        Me.dgv_Pesquisa.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Pesquisa.Size = New System.Drawing.Size(631, 561)
        Me.dgv_Pesquisa.TabIndex = 18
        '
        'pnl_Filtro
        '
        Me.pnl_Filtro.BackColor = System.Drawing.Color.Transparent
        Me.pnl_Filtro.Controls.Add(Me.lbl_Produto)
        Me.pnl_Filtro.Controls.Add(Me.btn_Produto)
        Me.pnl_Filtro.Controls.Add(Me.lab_Produto)
        Me.pnl_Filtro.Controls.Add(Me.txt_Produto)
        Me.pnl_Filtro.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Filtro.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Filtro.Name = "pnl_Filtro"
        Me.pnl_Filtro.Size = New System.Drawing.Size(631, 52)
        Me.pnl_Filtro.TabIndex = 15
        '
        'lbl_Produto
        '
        Me.lbl_Produto.AutoSize = True
        Me.lbl_Produto.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold)
        Me.lbl_Produto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lbl_Produto.Location = New System.Drawing.Point(365, 14)
        Me.lbl_Produto.Name = "lbl_Produto"
        Me.lbl_Produto.Size = New System.Drawing.Size(118, 25)
        Me.lbl_Produto.TabIndex = 2
        Me.lbl_Produto.Text = "PRODUTO"
        '
        'btn_Produto
        '
        Me.btn_Produto.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btn_Produto.Location = New System.Drawing.Point(321, 9)
        Me.btn_Produto.Name = "btn_Produto"
        Me.btn_Produto.Size = New System.Drawing.Size(41, 35)
        Me.btn_Produto.TabIndex = 1
        Me.btn_Produto.Text = "..."
        Me.btn_Produto.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.btn_Produto.UseVisualStyleBackColor = True
        '
        'lab_Produto
        '
        Me.lab_Produto.AutoSize = True
        Me.lab_Produto.Font = New System.Drawing.Font("Tahoma", 15.75!, System.Drawing.FontStyle.Bold)
        Me.lab_Produto.ForeColor = System.Drawing.Color.FromArgb(CType(CType(66, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.lab_Produto.Location = New System.Drawing.Point(38, 14)
        Me.lab_Produto.Name = "lab_Produto"
        Me.lab_Produto.Size = New System.Drawing.Size(118, 25)
        Me.lab_Produto.TabIndex = 126
        Me.lab_Produto.Text = "PRODUTO"
        '
        'txt_Produto
        '
        Me.txt_Produto.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.txt_Produto.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_Produto.Font = New System.Drawing.Font("Segoe UI", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_Produto.Location = New System.Drawing.Point(170, 9)
        Me.txt_Produto.MaxLength = 6
        Me.txt_Produto.Name = "txt_Produto"
        Me.txt_Produto.Size = New System.Drawing.Size(150, 35)
        Me.txt_Produto.TabIndex = 0
        Me.txt_Produto.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CodigoMaterial
        '
        Me.CodigoMaterial.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CodigoMaterial.DataPropertyName = "CodigoMaterial"
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.CodigoMaterial.DefaultCellStyle = DataGridViewCellStyle1
        Me.CodigoMaterial.HeaderText = "Cód."
        Me.CodigoMaterial.Name = "CodigoMaterial"
        Me.CodigoMaterial.Width = 75
        '
        'DescricaoMaterial
        '
        Me.DescricaoMaterial.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
        Me.DescricaoMaterial.DataPropertyName = "DescricaoMaterial"
        Me.DescricaoMaterial.HeaderText = "Material"
        Me.DescricaoMaterial.Name = "DescricaoMaterial"
        '
        'SelecionarLinhaGrid
        '
        Me.SelecionarLinhaGrid.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.SelecionarLinhaGrid.DataPropertyName = "SelecionarLinhaGrid"
        Me.SelecionarLinhaGrid.HeaderText = "Selecionar"
        Me.SelecionarLinhaGrid.Name = "SelecionarLinhaGrid"
        Me.SelecionarLinhaGrid.Width = 70
        '
        'frm_Registros_PAF_ECF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.ClientSize = New System.Drawing.Size(631, 734)
        Me.Controls.Add(Me.pnl_Estoque)
        Me.Controls.Add(Me.pnl_Rodape)
        Me.Controls.Add(Me.pnl_Data)
        Me.Font = New System.Drawing.Font("Segoe UI", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Registros_PAF_ECF"
        Me.Text = "REGISTROS DO PAF-ECF"
        Me.gbEstoque.ResumeLayout(False)
        Me.gbEstoque.PerformLayout()
        Me.pnl_Data.ResumeLayout(False)
        Me.pnl_Data.PerformLayout()
        Me.pnl_Rodape.ResumeLayout(False)
        Me.pnl_Estoque.ResumeLayout(False)
        CType(Me.dgv_Pesquisa, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnl_Filtro.ResumeLayout(False)
        Me.pnl_Filtro.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lab_Inicio As System.Windows.Forms.Label
    Friend WithEvents txt_DtInicial As System.Windows.Forms.TextBox
    Friend WithEvents btn_Confirmar As System.Windows.Forms.Button
    Friend WithEvents btn_Cancelar As System.Windows.Forms.Button
    Friend WithEvents lab_Final As System.Windows.Forms.Label
    Friend WithEvents txt_DtFinal As System.Windows.Forms.TextBox
    Friend WithEvents X_Estoque_Total As System.Windows.Forms.RadioButton
    Friend WithEvents X_Estoque_Parcial As System.Windows.Forms.RadioButton
    Friend WithEvents gbEstoque As System.Windows.Forms.GroupBox
    Friend WithEvents pnl_Data As System.Windows.Forms.Panel
    Friend WithEvents pnl_Rodape As System.Windows.Forms.Panel
    Friend WithEvents pnl_Estoque As System.Windows.Forms.Panel
    Friend WithEvents pnl_Filtro As System.Windows.Forms.Panel
    Friend WithEvents lbl_Produto As System.Windows.Forms.Label
    Friend WithEvents btn_Produto As System.Windows.Forms.Button
    Friend WithEvents lab_Produto As System.Windows.Forms.Label
    Friend WithEvents txt_Produto As System.Windows.Forms.TextBox
    Friend WithEvents dgv_Pesquisa As System.Windows.Forms.DataGridView
    Friend WithEvents CodigoMaterial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DescricaoMaterial As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SelecionarLinhaGrid As System.Windows.Forms.DataGridViewCheckBoxColumn
End Class
