<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JLstRegistoManEntradaSaida
    Inherits GalmelioMais.Core.Web.FormBase

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: o procedimento a seguir é exigido pelo Windows Form Designer
    'Ele pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTitulo = New Gizmox.WebGUI.Forms.Label()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.btNovo = New Gizmox.WebGUI.Forms.Button()
        Me.Panel2 = New Gizmox.WebGUI.Forms.Panel()
        Me.btGravar = New Gizmox.WebGUI.Forms.Button()
        Me.cData = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.ColumnHeader1 = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.ColumnHeader2 = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.LV_Movimentos = New Gizmox.WebGUI.Forms.ListView()
        Me.ColumnHeader3 = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.Panel3 = New Gizmox.WebGUI.Forms.Panel()
        Me.txtEscola = New Gizmox.WebGUI.Forms.TextBox()
        Me.txtManual = New Gizmox.WebGUI.Forms.TextBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblTitulo
        '
        Me.lblTitulo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitulo.ForeColor = System.Drawing.Color.White
        Me.lblTitulo.Location = New System.Drawing.Point(10, 2)
        Me.lblTitulo.Name = "lblTitulo"
        Me.lblTitulo.Size = New System.Drawing.Size(311, 21)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "REGISTO DE ENTRADA E SAIDAS DE MANUAIS"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.Panel1.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(226, Byte), Integer)))
        Me.Panel1.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.Panel1.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.Panel1.Controls.Add(Me.lblTitulo)
        Me.Panel1.Controls.Add(Me.btNovo)
        Me.Panel1.CustomTemplate = "PanelPopUp"
        Me.Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(422, 26)
        Me.Panel1.TabIndex = 1
        '
        'btNovo
        '
        Me.btNovo.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btNovo.BackColor = System.Drawing.Color.White
        Me.btNovo.CustomTemplate = "BtAdicionar_Style"
        Me.btNovo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btNovo.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.btNovo.Location = New System.Drawing.Point(399, 1)
        Me.btNovo.Name = "btNovo"
        Me.btNovo.Size = New System.Drawing.Size(23, 25)
        Me.btNovo.TabIndex = 0
        Me.btNovo.Text = "+"
        Me.ToolTip1.SetToolTip(Me.btNovo, "Adicionar Registo")
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.Panel2.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(226, Byte), Integer)))
        Me.Panel2.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Solid
        Me.Panel2.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.Panel2.Controls.Add(Me.btGravar)
        Me.Panel2.CustomTemplate = "PanelPopUp"
        Me.Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 420)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(422, 26)
        Me.Panel2.TabIndex = 2
        '
        'btGravar
        '
        Me.btGravar.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btGravar.BackColor = System.Drawing.Color.White
        Me.btGravar.CustomTemplate = "BtGravar_Style"
        Me.btGravar.Enabled = False
        Me.btGravar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btGravar.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.btGravar.Location = New System.Drawing.Point(399, 0)
        Me.btGravar.Name = "btGravar"
        Me.btGravar.Size = New System.Drawing.Size(23, 25)
        Me.btGravar.TabIndex = 0
        Me.btGravar.Text = "G"
        Me.ToolTip1.SetToolTip(Me.btGravar, "Gravar")
        '
        'cData
        '
        Me.cData.Image = Nothing
        Me.cData.Text = "Data"
        Me.cData.Type = Gizmox.WebGUI.Forms.ListViewColumnType.Control
        Me.cData.Width = 120
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Image = Nothing
        Me.ColumnHeader1.Text = "Tipo de Movimento"
        Me.ColumnHeader1.Type = Gizmox.WebGUI.Forms.ListViewColumnType.Control
        Me.ColumnHeader1.Width = 156
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Image = Nothing
        Me.ColumnHeader2.Text = "Quantidade"
        Me.ColumnHeader2.TextAlign = Gizmox.WebGUI.Forms.HorizontalAlignment.Center
        Me.ColumnHeader2.Type = Gizmox.WebGUI.Forms.ListViewColumnType.Control
        Me.ColumnHeader2.Width = 90
        '
        'LV_Movimentos
        '
        Me.LV_Movimentos.AutoGenerateColumns = True
        Me.LV_Movimentos.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer)))
        Me.LV_Movimentos.Columns.AddRange(New Gizmox.WebGUI.Forms.ColumnHeader() {Me.cData, Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3})
        Me.LV_Movimentos.DataMember = Nothing
        Me.LV_Movimentos.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV_Movimentos.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.LV_Movimentos.FullRowSelect = True
        Me.LV_Movimentos.ItemsPerPage = 30
        Me.LV_Movimentos.Location = New System.Drawing.Point(5, 64)
        Me.LV_Movimentos.MultiSelect = False
        Me.LV_Movimentos.Name = "LV_Movimentos"
        Me.LV_Movimentos.ShowItemToolTips = False
        Me.LV_Movimentos.Size = New System.Drawing.Size(409, 322)
        Me.LV_Movimentos.TabIndex = 3
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Image = Nothing
        Me.ColumnHeader3.Text = " "
        Me.ColumnHeader3.TextAlign = Gizmox.WebGUI.Forms.HorizontalAlignment.Center
        Me.ColumnHeader3.Type = Gizmox.WebGUI.Forms.ListViewColumnType.Control
        Me.ColumnHeader3.Width = 27
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.txtEscola)
        Me.Panel3.Controls.Add(Me.txtManual)
        Me.Panel3.Controls.Add(Me.LV_Movimentos)
        Me.Panel3.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.Panel3.DockPadding.All = 5
        Me.Panel3.Location = New System.Drawing.Point(0, 26)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New Gizmox.WebGUI.Forms.Padding(5)
        Me.Panel3.Size = New System.Drawing.Size(422, 394)
        Me.Panel3.TabIndex = 4
        '
        'txtEscola
        '
        Me.txtEscola.AllowDrag = False
        Me.txtEscola.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.LightGray)
        Me.txtEscola.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.txtEscola.CustomTemplate = "BorderPopUp"
        Me.txtEscola.ForeColor = System.Drawing.Color.DimGray
        Me.txtEscola.Location = New System.Drawing.Point(5, 8)
        Me.txtEscola.Name = "txtEscola"
        Me.txtEscola.ReadOnly = True
        Me.txtEscola.Size = New System.Drawing.Size(409, 20)
        Me.txtEscola.TabIndex = 4
        '
        'txtManual
        '
        Me.txtManual.AllowDrag = False
        Me.txtManual.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.LightGray)
        Me.txtManual.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.txtManual.CustomTemplate = "BorderPopUp"
        Me.txtManual.ForeColor = System.Drawing.Color.DimGray
        Me.txtManual.Location = New System.Drawing.Point(5, 41)
        Me.txtManual.Name = "txtManual"
        Me.txtManual.ReadOnly = True
        Me.txtManual.Size = New System.Drawing.Size(409, 20)
        Me.txtManual.TabIndex = 4
        '
        'JLstRegistoManEntradaSaida
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(44, Byte), Integer)))
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Size = New System.Drawing.Size(422, 446)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents lblTitulo As Gizmox.WebGUI.Forms.Label
    Friend WithEvents btNovo As Gizmox.WebGUI.Forms.Button
    Friend WithEvents cData As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents ColumnHeader1 As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents LV_Movimentos As Gizmox.WebGUI.Forms.ListView
    Friend WithEvents Panel3 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents btGravar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents ColumnHeader3 As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents txtManual As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents txtEscola As Gizmox.WebGUI.Forms.TextBox
End Class
