<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GrupoManuaisControlMovimentos
    Inherits GalmelioMais.Core.Web.UserControlBase

    'Control overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the WebGUI Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the WebGUI Designer
    'It can be modified using the WebGUI Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Panel2 = New Gizmox.WebGUI.Forms.Panel()
        Me.LV_ManuaisEsc = New Gizmox.WebGUI.Forms.ListView()
        Me.cAtivo = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.cAnoLetivo = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.cAno = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.cEscola = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.cPreco = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.cUni = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.cRegistosManuais = New Gizmox.WebGUI.Forms.ColumnHeader()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.Panel2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.LV_ManuaisEsc)
        Me.Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(640, 186)
        Me.Panel2.TabIndex = 2
        '
        'LV_ManuaisEsc
        '
        Me.LV_ManuaisEsc.AutoGenerateColumns = True
        Me.LV_ManuaisEsc.BackColor = System.Drawing.Color.WhiteSmoke
        Me.LV_ManuaisEsc.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer)))
        Me.LV_ManuaisEsc.Columns.AddRange(New Gizmox.WebGUI.Forms.ColumnHeader() {Me.cAtivo, Me.cAnoLetivo, Me.cAno, Me.cEscola, Me.cPreco, Me.cUni, Me.cRegistosManuais})
        Me.LV_ManuaisEsc.DataMember = Nothing
        Me.LV_ManuaisEsc.Dock = Gizmox.WebGUI.Forms.DockStyle.Fill
        Me.LV_ManuaisEsc.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LV_ManuaisEsc.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.LV_ManuaisEsc.FullRowSelect = True
        Me.LV_ManuaisEsc.ItemsPerPage = 30
        Me.LV_ManuaisEsc.Location = New System.Drawing.Point(0, 0)
        Me.LV_ManuaisEsc.Name = "LV_ManuaisEsc"
        Me.LV_ManuaisEsc.ShowItemToolTips = True
        Me.LV_ManuaisEsc.Size = New System.Drawing.Size(640, 186)
        Me.LV_ManuaisEsc.TabIndex = 3
        '
        'cAtivo
        '
        Me.cAtivo.Image = Nothing
        Me.cAtivo.Text = "Ativo"
        Me.cAtivo.TextAlign = Gizmox.WebGUI.Forms.HorizontalAlignment.Right
        Me.cAtivo.Type = Gizmox.WebGUI.Forms.ListViewColumnType.CheckBox
        Me.cAtivo.Width = 56
        '
        'cAnoLetivo
        '
        Me.cAnoLetivo.Image = Nothing
        Me.cAnoLetivo.Text = "Ano Letivo"
        Me.cAnoLetivo.Width = 76
        '
        'cAno
        '
        Me.cAno.Image = Nothing
        Me.cAno.Text = "Ano Esc."
        Me.cAno.Width = 61
        '
        'cEscola
        '
        Me.cEscola.Image = Nothing
        Me.cEscola.Text = "Escola"
        Me.cEscola.Width = 272
        '
        'cPreco
        '
        Me.cPreco.Image = Nothing
        Me.cPreco.Text = "Preço"
        Me.cPreco.Width = 58
        '
        'cUni
        '
        Me.cUni.Image = Nothing
        Me.cUni.Text = "Stock"
        Me.cUni.TextAlign = Gizmox.WebGUI.Forms.HorizontalAlignment.Right
        Me.cUni.Width = 63
        '
        'cRegistosManuais
        '
        Me.cRegistosManuais.Image = Nothing
        Me.cRegistosManuais.Text = ""
        Me.cRegistosManuais.Type = Gizmox.WebGUI.Forms.ListViewColumnType.CheckBox
        Me.cRegistosManuais.Width = 25
        '
        'GrupoManuaisControlMovimentos
        '
        Me.Controls.Add(Me.Panel2)
        Me.Size = New System.Drawing.Size(640, 186)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents LV_ManuaisEsc As Gizmox.WebGUI.Forms.ListView
    Friend WithEvents cAtivo As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents cAno As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents cEscola As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents cUni As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents cPreco As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents cAnoLetivo As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents cRegistosManuais As Gizmox.WebGUI.Forms.ColumnHeader
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip


End Class
