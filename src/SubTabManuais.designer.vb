<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SubTabManuais
    Inherits GalmelioMais.Core.Web.UserControlBase

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Web Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Web Form Designer
    'It can be modified using the Web Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel2 = New Gizmox.WebGUI.Forms.Panel()
        Me.MenuManuaisStock = New Gizmox.WebGUI.Forms.TabControl()
        Me.TabManuais = New Gizmox.WebGUI.Forms.TabPage()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.TabMovimentos = New Gizmox.WebGUI.Forms.TabPage()
        Me.LinkLabel1 = New Gizmox.WebGUI.Forms.LinkLabel()
        Me.Panel3 = New Gizmox.WebGUI.Forms.Panel()
        Me.TabManuaisEscolares1 = New ManuaisEscolares.TabManuaisEscolares()
        Me.MovimentosStockManuais1 = New ManuaisEscolares.MovimentosStockManuais()
        CType(Me.MenuManuaisStock, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuManuaisStock.SuspendLayout()
        Me.TabManuais.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.TabMovimentos.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(100, 100)
        Me.Panel2.TabIndex = 0
        '
        'MenuManuaisStock
        '
        Me.MenuManuaisStock.Controls.Add(Me.TabManuais)
        Me.MenuManuaisStock.Controls.Add(Me.TabMovimentos)
        Me.MenuManuaisStock.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.MenuManuaisStock.Location = New System.Drawing.Point(0, 24)
        Me.MenuManuaisStock.Name = "MenuManuaisStock"
        Me.MenuManuaisStock.SelectedIndex = 0
        Me.MenuManuaisStock.Size = New System.Drawing.Size(974, 549)
        Me.MenuManuaisStock.TabIndex = 0
        '
        'TabManuais
        '
        Me.TabManuais.Controls.Add(Me.Panel1)
        Me.TabManuais.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.TabManuais.Location = New System.Drawing.Point(0, 0)
        Me.TabManuais.Name = "TabManuais"
        Me.TabManuais.Size = New System.Drawing.Size(966, 523)
        Me.TabManuais.TabIndex = 0
        Me.TabManuais.Text = "Manuais"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.TabManuaisEscolares1)
        Me.Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(966, 523)
        Me.Panel1.TabIndex = 0
        '
        'TabMovimentos
        '
        Me.TabMovimentos.Controls.Add(Me.MovimentosStockManuais1)
        Me.TabMovimentos.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.TabMovimentos.Location = New System.Drawing.Point(0, 0)
        Me.TabMovimentos.Name = "TabMovimentos"
        Me.TabMovimentos.Size = New System.Drawing.Size(966, 523)
        Me.TabMovimentos.TabIndex = 1
        Me.TabMovimentos.Text = "Movimentos"
        '
        'LinkLabel1
        '
        Me.LinkLabel1.AutoSize = True
        Me.LinkLabel1.ClientMode = False
        Me.LinkLabel1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LinkLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.LinkLabel1.LinkColor = System.Drawing.Color.FromArgb(CType(CType(101, Byte), Integer), CType(CType(147, Byte), Integer), CType(CType(207, Byte), Integer))
        Me.LinkLabel1.Location = New System.Drawing.Point(904, 6)
        Me.LinkLabel1.Name = "LinkLabel1"
        Me.LinkLabel1.Size = New System.Drawing.Size(35, 13)
        Me.LinkLabel1.TabIndex = 1
        Me.LinkLabel1.TabStop = True
        Me.LinkLabel1.Text = "Ajuda ?"
        Me.LinkLabel1.Url = "/Manuais/ASE_manuais_escolares.pdf"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.LinkLabel1)
        Me.Panel3.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel3.Location = New System.Drawing.Point(0, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(974, 24)
        Me.Panel3.TabIndex = 2
        '
        'TabManuaisEscolares1
        '
        Me.TabManuaisEscolares1.AutoValidate = Gizmox.WebGUI.Forms.AutoValidate.Inherit
        Me.TabManuaisEscolares1.BackColor = System.Drawing.Color.White
        Me.TabManuaisEscolares1.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.TabManuaisEscolares1.Location = New System.Drawing.Point(0, 0)
        Me.TabManuaisEscolares1.Name = "TabManuaisEscolares1"
        Me.TabManuaisEscolares1.Size = New System.Drawing.Size(966, 529)
        Me.TabManuaisEscolares1.TabIndex = 0
        '
        'MovimentosStockManuais1
        '
        Me.MovimentosStockManuais1.AutoValidate = Gizmox.WebGUI.Forms.AutoValidate.Inherit
        Me.MovimentosStockManuais1.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.MovimentosStockManuais1.Location = New System.Drawing.Point(0, 0)
        Me.MovimentosStockManuais1.Name = "MovimentosStockManuais1"
        Me.MovimentosStockManuais1.Size = New System.Drawing.Size(966, 523)
        Me.MovimentosStockManuais1.TabIndex = 0
        '
        'SubTabManuais
        '
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.MenuManuaisStock)
        Me.Controls.Add(Me.Panel3)
        Me.Size = New System.Drawing.Size(974, 573)
        CType(Me.MenuManuaisStock, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuManuaisStock.ResumeLayout(False)
        Me.TabManuais.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.TabMovimentos.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents MenuManuaisStock As Gizmox.WebGUI.Forms.TabControl
    Friend WithEvents TabManuais As Gizmox.WebGUI.Forms.TabPage
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Public WithEvents TabManuaisEscolares1 As ManuaisEscolares.TabManuaisEscolares
    Friend WithEvents LinkLabel1 As Gizmox.WebGUI.Forms.LinkLabel
    Friend WithEvents Panel3 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents TabMovimentos As Gizmox.WebGUI.Forms.TabPage
    Public WithEvents MovimentosStockManuais1 As ManuaisEscolares.MovimentosStockManuais
End Class
