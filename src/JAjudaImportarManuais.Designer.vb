<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JAjudaImportarManuais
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

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTitulo = New Gizmox.WebGUI.Forms.Label()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.Panel2 = New Gizmox.WebGUI.Forms.Panel()
        Me.btImprimir = New Gizmox.WebGUI.Forms.Button()
        Me.Panel3 = New Gizmox.WebGUI.Forms.Panel()
        Me.HtmlBox1 = New Gizmox.WebGUI.Forms.HtmlBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.OpenFileDialog1 = New Gizmox.WebGUI.Forms.OpenFileDialog()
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
        Me.lblTitulo.Size = New System.Drawing.Size(433, 21)
        Me.lblTitulo.TabIndex = 0
        Me.lblTitulo.Text = "Importar Manuais - Ajuda ?"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.Panel1.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(226, Byte), Integer)))
        Me.Panel1.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Etched
        Me.Panel1.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.Panel1.Controls.Add(Me.lblTitulo)
        Me.Panel1.CustomTemplate = "PanelPopUp"
        Me.Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(761, 26)
        Me.Panel1.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.Panel2.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(226, Byte), Integer)))
        Me.Panel2.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Etched
        Me.Panel2.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.Panel2.Controls.Add(Me.btImprimir)
        Me.Panel2.CustomTemplate = "PanelPopUp"
        Me.Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 489)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(761, 26)
        Me.Panel2.TabIndex = 2
        '
        'btImprimir
        '
        Me.btImprimir.Anchor = CType(0, Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btImprimir.BackColor = System.Drawing.Color.White
        Me.btImprimir.CustomTemplate = "BtImprime_Style"
        Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btImprimir.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.btImprimir.Location = New System.Drawing.Point(738, 1)
        Me.btImprimir.Name = "btImprimir"
        Me.btImprimir.Size = New System.Drawing.Size(23, 25)
        Me.btImprimir.TabIndex = 1
        Me.btImprimir.Text = "I"
        Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.HtmlBox1)
        Me.Panel3.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.Panel3.DockPadding.All = 5
        Me.Panel3.Location = New System.Drawing.Point(0, 26)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New Gizmox.WebGUI.Forms.Padding(5)
        Me.Panel3.Size = New System.Drawing.Size(761, 463)
        Me.Panel3.TabIndex = 4
        '
        'HtmlBox1
        '
        Me.HtmlBox1.BackColor = System.Drawing.Color.White
        Me.HtmlBox1.ContentType = "text/html"
        Me.HtmlBox1.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.HtmlBox1.Expires = -1
        Me.HtmlBox1.Html = "<HTML>No content.</HTML>"
        Me.HtmlBox1.Location = New System.Drawing.Point(5, 5)
        Me.HtmlBox1.Name = "HtmlBox1"
        Me.HtmlBox1.Size = New System.Drawing.Size(751, 453)
        Me.HtmlBox1.TabIndex = 0
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Title = "Importar Manuais"
        '
        'JAjudaImportarManuais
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
        Me.Size = New System.Drawing.Size(761, 515)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents lblTitulo As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Panel3 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents OpenFileDialog1 As Gizmox.WebGUI.Forms.OpenFileDialog
    Friend WithEvents HtmlBox1 As Gizmox.WebGUI.Forms.HtmlBox
    Friend WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
End Class
