<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JEditarManual
    Inherits GalmelioMais.Core.Web.FormBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblTitulo = New Gizmox.WebGUI.Forms.Label()
        Me.Panel1 = New Gizmox.WebGUI.Forms.Panel()
        Me.Panel2 = New Gizmox.WebGUI.Forms.Panel()
        Me.btGravar = New Gizmox.WebGUI.Forms.Button()
        Me.txtISBN = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label1 = New Gizmox.WebGUI.Forms.Label()
        Me.Label2 = New Gizmox.WebGUI.Forms.Label()
        Me.txtTitulo = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label3 = New Gizmox.WebGUI.Forms.Label()
        Me.txtEditora = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label4 = New Gizmox.WebGUI.Forms.Label()
        Me.Label5 = New Gizmox.WebGUI.Forms.Label()
        Me.txtDisciplina = New Gizmox.WebGUI.Forms.TextBox()
        Me.txtPreco = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label7 = New Gizmox.WebGUI.Forms.Label()
        Me.Label8 = New Gizmox.WebGUI.Forms.Label()
        Me.txtAutores = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label9 = New Gizmox.WebGUI.Forms.Label()
        Me.chkAtivo = New Gizmox.WebGUI.Forms.CheckBox()
        Me.txtCodigo = New Gizmox.WebGUI.Forms.TextBox()
        Me.Label10 = New Gizmox.WebGUI.Forms.Label()
        Me.Label11 = New Gizmox.WebGUI.Forms.Label()
        Me.txtEscola = New Gizmox.WebGUI.Forms.TextBox()
        Me.txtAnoRef = New Gizmox.WebGUI.Forms.TextBox()
        Me.ToolTip1 = New Gizmox.WebGUI.Forms.ToolTip()
        Me.Label6 = New Gizmox.WebGUI.Forms.Label()
        Me.cmbAno = New Gizmox.WebGUI.Forms.ComboBox()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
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
        Me.lblTitulo.Text = "DADOS DO MANUAL"
        Me.lblTitulo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.Panel1.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(226, Byte), Integer)))
        Me.Panel1.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dotted
        Me.Panel1.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.Panel1.Controls.Add(Me.lblTitulo)
        Me.Panel1.CustomTemplate = "PanelPopUp"
        Me.Panel1.Dock = Gizmox.WebGUI.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(503, 26)
        Me.Panel1.TabIndex = 1
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(44, Byte), Integer))
        Me.Panel2.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(148, Byte), Integer), CType(CType(199, Byte), Integer), CType(CType(226, Byte), Integer)))
        Me.Panel2.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.Dotted
        Me.Panel2.BorderWidth = New Gizmox.WebGUI.Forms.BorderWidth(2)
        Me.Panel2.Controls.Add(Me.btGravar)
        Me.Panel2.CustomTemplate = "PanelPopUp"
        Me.Panel2.Dock = Gizmox.WebGUI.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(0, 304)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(503, 26)
        Me.Panel2.TabIndex = 2
        '
        'btGravar
        '
        Me.btGravar.Anchor = CType(((Gizmox.WebGUI.Forms.AnchorStyles.Top Or Gizmox.WebGUI.Forms.AnchorStyles.Bottom) _
            Or Gizmox.WebGUI.Forms.AnchorStyles.Right), Gizmox.WebGUI.Forms.AnchorStyles)
        Me.btGravar.BackColor = System.Drawing.Color.White
        Me.btGravar.CustomTemplate = "BtGravar_Style"
        Me.btGravar.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btGravar.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.btGravar.Location = New System.Drawing.Point(480, 0)
        Me.btGravar.Name = "btGravar"
        Me.btGravar.Size = New System.Drawing.Size(23, 25)
        Me.btGravar.TabIndex = 0
        Me.btGravar.Text = "G"
        Me.ToolTip1.SetToolTip(Me.btGravar, "Gravar")
        '
        'txtISBN
        '
        Me.txtISBN.AllowDrag = False
        Me.txtISBN.CustomTemplate = "BorderPopUp"
        Me.txtISBN.Location = New System.Drawing.Point(97, 127)
        Me.txtISBN.Name = "txtISBN"
        Me.txtISBN.ReadOnly = True
        Me.txtISBN.Size = New System.Drawing.Size(224, 20)
        Me.txtISBN.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.CustomTemplate = "Normal"
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label1.Location = New System.Drawing.Point(11, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(38, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "ISBN"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.CustomTemplate = "Normal"
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label2.Location = New System.Drawing.Point(11, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Titulo"
        '
        'txtTitulo
        '
        Me.txtTitulo.AllowDrag = False
        Me.txtTitulo.CustomTemplate = "BorderPopUp"
        Me.txtTitulo.Location = New System.Drawing.Point(97, 75)
        Me.txtTitulo.Name = "txtTitulo"
        Me.txtTitulo.ReadOnly = True
        Me.txtTitulo.Size = New System.Drawing.Size(386, 20)
        Me.txtTitulo.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.CustomTemplate = "Normal"
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label3.Location = New System.Drawing.Point(11, 104)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(38, 13)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "Editora"
        '
        'txtEditora
        '
        Me.txtEditora.AllowDrag = False
        Me.txtEditora.CustomTemplate = "BorderPopUp"
        Me.txtEditora.Location = New System.Drawing.Point(97, 101)
        Me.txtEditora.Name = "txtEditora"
        Me.txtEditora.ReadOnly = True
        Me.txtEditora.Size = New System.Drawing.Size(386, 20)
        Me.txtEditora.TabIndex = 5
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.CustomTemplate = "Normal"
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label4.Location = New System.Drawing.Point(10, 156)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(38, 13)
        Me.Label4.TabIndex = 4
        Me.Label4.Text = "Disciplina"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.CustomTemplate = "Normal"
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label5.Location = New System.Drawing.Point(11, 234)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(38, 13)
        Me.Label5.TabIndex = 4
        Me.Label5.Text = "Preço"
        '
        'txtDisciplina
        '
        Me.txtDisciplina.AllowDrag = False
        Me.txtDisciplina.CustomTemplate = "BorderPopUp"
        Me.txtDisciplina.Location = New System.Drawing.Point(97, 153)
        Me.txtDisciplina.Name = "txtDisciplina"
        Me.txtDisciplina.ReadOnly = True
        Me.txtDisciplina.Size = New System.Drawing.Size(224, 20)
        Me.txtDisciplina.TabIndex = 5
        '
        'txtPreco
        '
        Me.txtPreco.AllowDrag = False
        Me.txtPreco.CustomTemplate = "BorderPopUp"
        Me.txtPreco.Location = New System.Drawing.Point(97, 231)
        Me.txtPreco.Name = "txtPreco"
        Me.txtPreco.Size = New System.Drawing.Size(79, 20)
        Me.txtPreco.TabIndex = 5
        Me.txtPreco.TextAlign = Gizmox.WebGUI.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.CustomTemplate = "Normal"
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label7.Location = New System.Drawing.Point(330, 37)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 4
        Me.Label7.Text = "Ano Ref."
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.CustomTemplate = "Normal"
        Me.Label8.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label8.Location = New System.Drawing.Point(11, 37)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 13)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Escola"
        '
        'txtAutores
        '
        Me.txtAutores.AllowDrag = False
        Me.txtAutores.CustomTemplate = "BorderPopUp"
        Me.txtAutores.Location = New System.Drawing.Point(97, 179)
        Me.txtAutores.Name = "txtAutores"
        Me.txtAutores.ReadOnly = True
        Me.txtAutores.Size = New System.Drawing.Size(386, 20)
        Me.txtAutores.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.CustomTemplate = "Normal"
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label9.Location = New System.Drawing.Point(11, 182)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(38, 13)
        Me.Label9.TabIndex = 4
        Me.Label9.Text = "Autores"
        '
        'chkAtivo
        '
        Me.chkAtivo.AutoSize = True
        Me.chkAtivo.Checked = True
        Me.chkAtivo.CheckState = Gizmox.WebGUI.Forms.CheckState.Checked
        Me.chkAtivo.CustomTemplate = "TemporarioCheckBox"
        Me.chkAtivo.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.chkAtivo.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.chkAtivo.Location = New System.Drawing.Point(14, 267)
        Me.chkAtivo.Name = "chkAtivo"
        Me.chkAtivo.Size = New System.Drawing.Size(56, 17)
        Me.chkAtivo.TabIndex = 7
        Me.chkAtivo.Text = "Ativo"
        '
        'txtCodigo
        '
        Me.txtCodigo.AllowDrag = False
        Me.txtCodigo.CustomTemplate = "BorderPopUp"
        Me.txtCodigo.Location = New System.Drawing.Point(97, 205)
        Me.txtCodigo.Name = "txtCodigo"
        Me.txtCodigo.ReadOnly = True
        Me.txtCodigo.Size = New System.Drawing.Size(224, 20)
        Me.txtCodigo.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.CustomTemplate = "Normal"
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label10.Location = New System.Drawing.Point(11, 208)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(38, 13)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Código"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label11.Location = New System.Drawing.Point(11, 256)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(39, 13)
        Me.Label11.TabIndex = 4
        Me.Label11.Text = "Stock"
        '
        'txtEscola
        '
        Me.txtEscola.AllowDrag = False
        Me.txtEscola.CustomTemplate = "BorderPopUp"
        Me.txtEscola.Location = New System.Drawing.Point(97, 34)
        Me.txtEscola.Name = "txtEscola"
        Me.txtEscola.ReadOnly = True
        Me.txtEscola.Size = New System.Drawing.Size(224, 20)
        Me.txtEscola.TabIndex = 5
        '
        'txtAnoRef
        '
        Me.txtAnoRef.AllowDrag = False
        Me.txtAnoRef.CustomTemplate = "BorderPopUp"
        Me.txtAnoRef.Location = New System.Drawing.Point(407, 34)
        Me.txtAnoRef.Name = "txtAnoRef"
        Me.txtAnoRef.ReadOnly = True
        Me.txtAnoRef.Size = New System.Drawing.Size(76, 20)
        Me.txtAnoRef.TabIndex = 5
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.CustomTemplate = "Normal"
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.CornflowerBlue
        Me.Label6.Location = New System.Drawing.Point(330, 234)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(38, 13)
        Me.Label6.TabIndex = 4
        Me.Label6.Text = "Ano Escolar"
        '
        'cmbAno
        '
        Me.cmbAno.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(216, Byte), Integer)))
        Me.cmbAno.CustomTemplate = "TemporarioComboBox"
        Me.cmbAno.DropDownStyle = Gizmox.WebGUI.Forms.ComboBoxStyle.DropDownList
        Me.cmbAno.DropDownWidth = 127
        Me.cmbAno.ForeColor = System.Drawing.Color.Gray
        Me.cmbAno.Location = New System.Drawing.Point(407, 231)
        Me.cmbAno.Margin = New Gizmox.WebGUI.Forms.Padding(2, 0, 0, 0)
        Me.cmbAno.Name = "cmbAno"
        Me.cmbAno.Size = New System.Drawing.Size(76, 21)
        Me.cmbAno.TabIndex = 6
        '
        'JEditarManual
        '
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.BorderColor = New Gizmox.WebGUI.Forms.BorderColor(System.Drawing.Color.FromArgb(CType(CType(246, Byte), Integer), CType(CType(136, Byte), Integer), CType(CType(44, Byte), Integer)))
        Me.BorderStyle = Gizmox.WebGUI.Forms.BorderStyle.FixedSingle
        Me.Controls.Add(Me.cmbAno)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.txtAnoRef)
        Me.Controls.Add(Me.txtEscola)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.txtCodigo)
        Me.Controls.Add(Me.chkAtivo)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.txtAutores)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtPreco)
        Me.Controls.Add(Me.txtDisciplina)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtEditora)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtTitulo)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtISBN)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.CustomTemplate = "PopUpMove"
        Me.FormBorderStyle = Gizmox.WebGUI.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Size = New System.Drawing.Size(503, 330)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents Panel2 As Gizmox.WebGUI.Forms.Panel
    Friend WithEvents lblTitulo As Gizmox.WebGUI.Forms.Label
    Friend WithEvents btGravar As Gizmox.WebGUI.Forms.Button
    Friend WithEvents txtISBN As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label1 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label2 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtTitulo As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label3 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtEditora As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label4 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label5 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtDisciplina As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtPreco As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label7 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label8 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtAutores As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label9 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents chkAtivo As Gizmox.WebGUI.Forms.CheckBox
    Friend WithEvents txtCodigo As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents Label10 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents Label11 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents txtEscola As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents txtAnoRef As Gizmox.WebGUI.Forms.TextBox
    Friend WithEvents ToolTip1 As Gizmox.WebGUI.Forms.ToolTip
    Friend WithEvents Label6 As Gizmox.WebGUI.Forms.Label
    Friend WithEvents cmbAno As Gizmox.WebGUI.Forms.ComboBox
End Class
