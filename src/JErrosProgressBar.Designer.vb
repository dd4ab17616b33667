<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JErrosProgressBar
  Inherits GalmelioMais.Core.Web.FormBase

  'Form overrides dispose to clean up the component list.
  <System.Diagnostics.DebuggerNonUserCode()> _
  Protected Overrides Sub Dispose(ByVal disposing As Boolean)
    If disposing AndAlso components IsNot Nothing Then
      components.Dispose()
    End If
    MyBase.Dispose(disposing)
  End Sub

  'Required by the WebGUI Form Designer
  Private components As System.ComponentModel.IContainer

  'NOTE: The following procedure is required by the WebGUI Form Designer
  'It can be modified using the WebGUI Form Designer.  
  'Do not modify it using the code editor.
  <System.Diagnostics.DebuggerStepThrough()> _
  Private Sub InitializeComponent()
    Dim PanelPopUp As Gizmox.WebGUI.Forms.Panel
    Dim Panel1 As Gizmox.WebGUI.Forms.Panel
    Me.btImprimir = New Gizmox.WebGUI.Forms.Button
    Me.BtFechar = New Gizmox.WebGUI.Forms.Button
    Me.lbltitulo = New Gizmox.WebGUI.Forms.Label
    Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip
    Me.txtErros = New Gizmox.WebGUI.Forms.TextBox
    PanelPopUp = New Gizmox.WebGUI.Forms.Panel
    Panel1 = New Gizmox.WebGUI.Forms.Panel
    PanelPopUp.SuspendLayout()
    Panel1.SuspendLayout()
    Me.SuspendLayout()
    '
    'PanelPopUp
    '
    PanelPopUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(44, Byte), Integer))
    PanelPopUp.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.SystemColors.Control)
    PanelPopUp.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
    PanelPopUp.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
    PanelPopUp.Controls.Add(Me.btImprimir)
    PanelPopUp.CustomTemplate = "PanelPopUp"
    PanelPopUp.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
    PanelPopUp.Location = New System.Drawing.Point(0, 322)
    PanelPopUp.Name = "Panel2"
    PanelPopUp.Size = New System.Drawing.Size(525, 26)
    PanelPopUp.TabIndex = 2
    '
    'btImprimir
    '
    Me.btImprimir.Anchor = CType((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
    Me.btImprimir.BackColor = System.Drawing.Color.White
    Me.btImprimir.CustomTemplate = "BtImprime_Style"
    Me.btImprimir.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.btImprimir.ForeColor = System.Drawing.Color.CornflowerBlue
    Me.btImprimir.Location = New System.Drawing.Point(502, 1)
    Me.btImprimir.Name = "btImprimir"
    Me.btImprimir.Size = New System.Drawing.Size(23, 25)
    Me.btImprimir.TabIndex = 0
    Me.btImprimir.Text = "I"
    Me.ToolTip1.SetToolTip(Me.btImprimir, "Imprimir")
    '
    'Panel1
    '
    Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(44, Byte), Integer))
    Panel1.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.SystemColors.Control)
    Panel1.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
    Panel1.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
    Panel1.Controls.Add(Me.BtFechar)
    Panel1.Controls.Add(Me.lbltitulo)
    Panel1.CustomTemplate = "PanelPopUp"
    Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
    Panel1.Location = New System.Drawing.Point(0, 0)
    Panel1.Name = "Panel1"
    Panel1.Size = New System.Drawing.Size(525, 26)
    Panel1.TabIndex = 1
    '
    'BtFechar
    '
    Me.BtFechar.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
                Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
    Me.BtFechar.BackColor = System.Drawing.Color.White
    Me.BtFechar.CustomTemplate = "Standard"
    Me.BtFechar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.BtFechar.ForeColor = System.Drawing.Color.CornflowerBlue
    Me.BtFechar.Location = New System.Drawing.Point(502, 0)
    Me.BtFechar.Name = "BtFechar"
    Me.BtFechar.Size = New System.Drawing.Size(23, 25)
    Me.BtFechar.TabIndex = 0
    Me.BtFechar.Text = "X"
    Me.ToolTip1.SetToolTip(Me.BtFechar, "Fechar")
    Me.BtFechar.Visible = False
    '
    'lbltitulo
    '
    Me.lbltitulo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lbltitulo.ForeColor = System.Drawing.Color.White
    Me.lbltitulo.Location = New System.Drawing.Point(10, 2)
    Me.lbltitulo.Name = "lbltitulo"
    Me.lbltitulo.Size = New System.Drawing.Size(477, 21)
    Me.lbltitulo.TabIndex = 0
    Me.lbltitulo.Text = "ERROS"
    Me.lbltitulo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'txtErros
    '
    Me.txtErros.AllowDrag = False
    Me.txtErros.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.White)
    Me.txtErros.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.None
    Me.txtErros.CustomTemplate = "BorderPopUp"
    Me.txtErros.ForeColor = System.Drawing.Color.DimGray
    Me.txtErros.Location = New System.Drawing.Point(20, 42)
    Me.txtErros.Multiline = True
    Me.txtErros.Name = "txtErros"
    Me.txtErros.ReadOnly = True
    Me.txtErros.ScrollBars = Gizmox.WebGUI.Forms.ScrollBars.Vertical
    Me.txtErros.Size = New System.Drawing.Size(479, 261)
    Me.txtErros.TabIndex = 8
    '
    'JErrosProgressBar
    '
    Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(130, Byte), Integer))
    Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(44, Byte), Integer)))
    Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.None
    Me.Controls.Add(Me.txtErros)
    Me.Controls.Add(Panel1)
    Me.Controls.Add(PanelPopUp)
    Me.CustomTemplate = "PopUpMove"
    Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.Sizable
    Me.MaximizeBox = False
    Me.MinimizeBox = False
    Me.Size = New System.Drawing.Size(525, 348)
    PanelPopUp.ResumeLayout(False)
    Panel1.ResumeLayout(False)
    Me.ResumeLayout(False)

  End Sub
  Friend WithEvents btImprimir As Gizmox.WebGUI.Forms.Button
  Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
  Friend WithEvents txtErros As Gizmox.WebGUI.Forms.TextBox
  Friend WithEvents BtFechar As Gizmox.WebGUI.Forms.Button
  Friend WithEvents lbltitulo As Gizmox.WebGUI.Forms.Label
End Class
