<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Validacao_MD5_Divergente_PAF
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_Validacao_MD5_Divergente_PAF))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.pnl_Principal = New System.Windows.Forms.Panel()
        Me.cmd_Fechar = New System.Windows.Forms.Button()
        Me.pnl_Rodape = New System.Windows.Forms.Panel()
        Me.pnl_Cabecalho = New System.Windows.Forms.Panel()
        Me.Nav_Bar = New System.Windows.Forms.BindingNavigator(Me.components)
        Me.BindingNavigatorCountItem = New System.Windows.Forms.ToolStripLabel()
        Me.BindingNavigatorMoveFirstItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMovePreviousItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorSeparator = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorPositionItem = New System.Windows.Forms.ToolStripTextBox()
        Me.BindingNavigatorSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.BindingNavigatorMoveNextItem = New System.Windows.Forms.ToolStripButton()
        Me.BindingNavigatorMoveLastItem = New System.Windows.Forms.ToolStripButton()
        Me.mnu_Produtos = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnu_Produtos_Natureza_Multipla = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnu_Produtos_Unidades_Conversao_Multipla = New System.Windows.Forms.ToolStripMenuItem()
        Me.tab_Principal = New System.Windows.Forms.TabControl()
        Me.tab_Pendencias = New System.Windows.Forms.TabPage()
        Me.dgv_Divergencias_PAF_TXT = New System.Windows.Forms.DataGridView()
        Me.Ds_Arquivo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Ds_MD5_Arquivo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.pnl_Principal.SuspendLayout()
        Me.pnl_Cabecalho.SuspendLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Nav_Bar.SuspendLayout()
        Me.mnu_Produtos.SuspendLayout()
        Me.tab_Principal.SuspendLayout()
        Me.tab_Pendencias.SuspendLayout()
        CType(Me.dgv_Divergencias_PAF_TXT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnl_Principal
        '
        Me.pnl_Principal.Controls.Add(Me.cmd_Fechar)
        Me.pnl_Principal.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_Principal.Location = New System.Drawing.Point(0, 596)
        Me.pnl_Principal.Name = "pnl_Principal"
        Me.pnl_Principal.Size = New System.Drawing.Size(708, 35)
        Me.pnl_Principal.TabIndex = 4
        '
        'cmd_Fechar
        '
        Me.cmd_Fechar.Location = New System.Drawing.Point(563, 6)
        Me.cmd_Fechar.Name = "cmd_Fechar"
        Me.cmd_Fechar.Size = New System.Drawing.Size(133, 23)
        Me.cmd_Fechar.TabIndex = 137
        Me.cmd_Fechar.Text = "&OK"
        Me.cmd_Fechar.UseVisualStyleBackColor = True
        '
        'pnl_Rodape
        '
        Me.pnl_Rodape.AutoSize = True
        Me.pnl_Rodape.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnl_Rodape.Location = New System.Drawing.Point(0, 631)
        Me.pnl_Rodape.Name = "pnl_Rodape"
        Me.pnl_Rodape.Size = New System.Drawing.Size(708, 0)
        Me.pnl_Rodape.TabIndex = 17
        '
        'pnl_Cabecalho
        '
        Me.pnl_Cabecalho.AutoSize = True
        Me.pnl_Cabecalho.Controls.Add(Me.Nav_Bar)
        Me.pnl_Cabecalho.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnl_Cabecalho.Location = New System.Drawing.Point(0, 0)
        Me.pnl_Cabecalho.Name = "pnl_Cabecalho"
        Me.pnl_Cabecalho.Size = New System.Drawing.Size(708, 25)
        Me.pnl_Cabecalho.TabIndex = 107
        '
        'Nav_Bar
        '
        Me.Nav_Bar.AddNewItem = Nothing
        Me.Nav_Bar.BackColor = System.Drawing.SystemColors.ButtonFace
        Me.Nav_Bar.CountItem = Me.BindingNavigatorCountItem
        Me.Nav_Bar.DeleteItem = Nothing
        Me.Nav_Bar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BindingNavigatorMoveFirstItem, Me.BindingNavigatorMovePreviousItem, Me.BindingNavigatorSeparator, Me.BindingNavigatorPositionItem, Me.BindingNavigatorCountItem, Me.BindingNavigatorSeparator1, Me.BindingNavigatorMoveNextItem, Me.BindingNavigatorMoveLastItem})
        Me.Nav_Bar.Location = New System.Drawing.Point(0, 0)
        Me.Nav_Bar.MoveFirstItem = Me.BindingNavigatorMoveFirstItem
        Me.Nav_Bar.MoveLastItem = Me.BindingNavigatorMoveLastItem
        Me.Nav_Bar.MoveNextItem = Me.BindingNavigatorMoveNextItem
        Me.Nav_Bar.MovePreviousItem = Me.BindingNavigatorMovePreviousItem
        Me.Nav_Bar.Name = "Nav_Bar"
        Me.Nav_Bar.PositionItem = Me.BindingNavigatorPositionItem
        Me.Nav_Bar.Size = New System.Drawing.Size(708, 25)
        Me.Nav_Bar.TabIndex = 113
        Me.Nav_Bar.Text = "BindingNavigator1"
        '
        'BindingNavigatorCountItem
        '
        Me.BindingNavigatorCountItem.Name = "BindingNavigatorCountItem"
        Me.BindingNavigatorCountItem.Size = New System.Drawing.Size(35, 22)
        Me.BindingNavigatorCountItem.Text = "of {0}"
        Me.BindingNavigatorCountItem.ToolTipText = "Total de Registros Encontrados"
        '
        'BindingNavigatorMoveFirstItem
        '
        Me.BindingNavigatorMoveFirstItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveFirstItem.Image = CType(resources.GetObject("BindingNavigatorMoveFirstItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveFirstItem.Name = "BindingNavigatorMoveFirstItem"
        Me.BindingNavigatorMoveFirstItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveFirstItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveFirstItem.Text = "Move first"
        '
        'BindingNavigatorMovePreviousItem
        '
        Me.BindingNavigatorMovePreviousItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMovePreviousItem.Image = CType(resources.GetObject("BindingNavigatorMovePreviousItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMovePreviousItem.Name = "BindingNavigatorMovePreviousItem"
        Me.BindingNavigatorMovePreviousItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMovePreviousItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMovePreviousItem.Text = "Move previous"
        '
        'BindingNavigatorSeparator
        '
        Me.BindingNavigatorSeparator.Name = "BindingNavigatorSeparator"
        Me.BindingNavigatorSeparator.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorPositionItem
        '
        Me.BindingNavigatorPositionItem.AccessibleName = "Position"
        Me.BindingNavigatorPositionItem.AutoSize = False
        Me.BindingNavigatorPositionItem.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.BindingNavigatorPositionItem.Name = "BindingNavigatorPositionItem"
        Me.BindingNavigatorPositionItem.Size = New System.Drawing.Size(50, 21)
        Me.BindingNavigatorPositionItem.Text = "0"
        Me.BindingNavigatorPositionItem.TextBoxTextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.BindingNavigatorPositionItem.ToolTipText = "Posição Atual"
        '
        'BindingNavigatorSeparator1
        '
        Me.BindingNavigatorSeparator1.Name = "BindingNavigatorSeparator1"
        Me.BindingNavigatorSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'BindingNavigatorMoveNextItem
        '
        Me.BindingNavigatorMoveNextItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveNextItem.Image = CType(resources.GetObject("BindingNavigatorMoveNextItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveNextItem.Name = "BindingNavigatorMoveNextItem"
        Me.BindingNavigatorMoveNextItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveNextItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveNextItem.Text = "Move next"
        '
        'BindingNavigatorMoveLastItem
        '
        Me.BindingNavigatorMoveLastItem.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.BindingNavigatorMoveLastItem.Image = CType(resources.GetObject("BindingNavigatorMoveLastItem.Image"), System.Drawing.Image)
        Me.BindingNavigatorMoveLastItem.Name = "BindingNavigatorMoveLastItem"
        Me.BindingNavigatorMoveLastItem.RightToLeftAutoMirrorImage = True
        Me.BindingNavigatorMoveLastItem.Size = New System.Drawing.Size(23, 22)
        Me.BindingNavigatorMoveLastItem.Text = "Move last"
        '
        'mnu_Produtos
        '
        Me.mnu_Produtos.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnu_Produtos_Natureza_Multipla, Me.mnu_Produtos_Unidades_Conversao_Multipla})
        Me.mnu_Produtos.Name = "mnu_Produtos"
        Me.mnu_Produtos.Size = New System.Drawing.Size(397, 48)
        '
        'mnu_Produtos_Natureza_Multipla
        '
        Me.mnu_Produtos_Natureza_Multipla.Name = "mnu_Produtos_Natureza_Multipla"
        Me.mnu_Produtos_Natureza_Multipla.Size = New System.Drawing.Size(396, 22)
        Me.mnu_Produtos_Natureza_Multipla.Text = "Informar Natureza para Produtos Selecionados"
        '
        'mnu_Produtos_Unidades_Conversao_Multipla
        '
        Me.mnu_Produtos_Unidades_Conversao_Multipla.Name = "mnu_Produtos_Unidades_Conversao_Multipla"
        Me.mnu_Produtos_Unidades_Conversao_Multipla.Size = New System.Drawing.Size(396, 22)
        Me.mnu_Produtos_Unidades_Conversao_Multipla.Text = "Informar Unidades de Conversão para Produtos Selecionados"
        '
        'tab_Principal
        '
        Me.tab_Principal.Controls.Add(Me.tab_Pendencias)
        Me.tab_Principal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab_Principal.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab_Principal.Location = New System.Drawing.Point(0, 25)
        Me.tab_Principal.Name = "tab_Principal"
        Me.tab_Principal.SelectedIndex = 0
        Me.tab_Principal.Size = New System.Drawing.Size(708, 571)
        Me.tab_Principal.TabIndex = 112
        '
        'tab_Pendencias
        '
        Me.tab_Pendencias.Controls.Add(Me.dgv_Divergencias_PAF_TXT)
        Me.tab_Pendencias.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tab_Pendencias.Location = New System.Drawing.Point(4, 22)
        Me.tab_Pendencias.Name = "tab_Pendencias"
        Me.tab_Pendencias.Padding = New System.Windows.Forms.Padding(3)
        Me.tab_Pendencias.Size = New System.Drawing.Size(700, 545)
        Me.tab_Pendencias.TabIndex = 0
        Me.tab_Pendencias.Text = "LISTA DE DIVERGÊNCIAS MD5 DO PAF.TXT"
        Me.tab_Pendencias.UseVisualStyleBackColor = True
        '
        'dgv_Divergencias_PAF_TXT
        '
        Me.dgv_Divergencias_PAF_TXT.AllowUserToAddRows = False
        Me.dgv_Divergencias_PAF_TXT.AllowUserToDeleteRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.dgv_Divergencias_PAF_TXT.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        Me.dgv_Divergencias_PAF_TXT.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgv_Divergencias_PAF_TXT.BackgroundColor = System.Drawing.Color.White
        Me.dgv_Divergencias_PAF_TXT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Ds_Arquivo, Me.Ds_MD5_Arquivo})
        Me.dgv_Divergencias_PAF_TXT.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgv_Divergencias_PAF_TXT.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgv_Divergencias_PAF_TXT.Location = New System.Drawing.Point(3, 3)
        Me.dgv_Divergencias_PAF_TXT.Name = "dgv_Divergencias_PAF_TXT"
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgv_Divergencias_PAF_TXT.RowsDefaultCellStyle = DataGridViewCellStyle2
        Me.dgv_Divergencias_PAF_TXT.RowTemplate.Height = 20
        Me.dgv_Divergencias_PAF_TXT.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgv_Divergencias_PAF_TXT.Size = New System.Drawing.Size(694, 539)
        Me.dgv_Divergencias_PAF_TXT.TabIndex = 109
        '
        'Ds_Arquivo
        '
        Me.Ds_Arquivo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Ds_Arquivo.DataPropertyName = "Ds_Arquivo"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.NullValue = Nothing
        Me.Ds_Arquivo.DefaultCellStyle = DataGridViewCellStyle3
        Me.Ds_Arquivo.FillWeight = 107.3565!
        Me.Ds_Arquivo.HeaderText = "Descrição Arquivo"
        Me.Ds_Arquivo.Name = "Ds_Arquivo"
        Me.Ds_Arquivo.Width = 300
        '
        'Ds_MD5_Arquivo
        '
        Me.Ds_MD5_Arquivo.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.Ds_MD5_Arquivo.DataPropertyName = "Ds_MD5_Arquivo"
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
        Me.Ds_MD5_Arquivo.DefaultCellStyle = DataGridViewCellStyle4
        Me.Ds_MD5_Arquivo.FillWeight = 2.795746!
        Me.Ds_MD5_Arquivo.HeaderText = "MD5 do Arquivo"
        Me.Ds_MD5_Arquivo.Name = "Ds_MD5_Arquivo"
        Me.Ds_MD5_Arquivo.Width = 325
        '
        'frm_Validacao_MD5_Divergente_PAF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(708, 631)
        Me.Controls.Add(Me.tab_Principal)
        Me.Controls.Add(Me.pnl_Principal)
        Me.Controls.Add(Me.pnl_Rodape)
        Me.Controls.Add(Me.pnl_Cabecalho)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Validacao_MD5_Divergente_PAF"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Mivorio Empresarial PDV - Validações MD5 PAF-ECF"
        Me.pnl_Principal.ResumeLayout(False)
        Me.pnl_Cabecalho.ResumeLayout(False)
        Me.pnl_Cabecalho.PerformLayout()
        CType(Me.Nav_Bar, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Nav_Bar.ResumeLayout(False)
        Me.Nav_Bar.PerformLayout()
        Me.mnu_Produtos.ResumeLayout(False)
        Me.tab_Principal.ResumeLayout(False)
        Me.tab_Pendencias.ResumeLayout(False)
        CType(Me.dgv_Divergencias_PAF_TXT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pnl_Rodape As System.Windows.Forms.Panel
    Friend WithEvents pnl_Principal As System.Windows.Forms.Panel
    Friend WithEvents mnu_Produtos As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents pnl_Cabecalho As System.Windows.Forms.Panel
    Friend WithEvents mnu_Produtos_Natureza_Multipla As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Nav_Bar As System.Windows.Forms.BindingNavigator
    Friend WithEvents BindingNavigatorCountItem As System.Windows.Forms.ToolStripLabel
    Friend WithEvents BindingNavigatorMoveFirstItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMovePreviousItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorSeparator As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorPositionItem As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents BindingNavigatorSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BindingNavigatorMoveNextItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents BindingNavigatorMoveLastItem As System.Windows.Forms.ToolStripButton
    Friend WithEvents mnu_Produtos_Unidades_Conversao_Multipla As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmd_Fechar As Button
    Friend WithEvents tab_Principal As System.Windows.Forms.TabControl
    Friend WithEvents tab_Pendencias As System.Windows.Forms.TabPage
    Friend WithEvents dgv_Divergencias_PAF_TXT As System.Windows.Forms.DataGridView
    Friend WithEvents Ds_Arquivo As DataGridViewTextBoxColumn
    Friend WithEvents Ds_MD5_Arquivo As DataGridViewTextBoxColumn
End Class
