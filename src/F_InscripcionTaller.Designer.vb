Partial Class F_InscripcionTaller
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.panel_principal = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lab_generacion = New System.Windows.Forms.Label()
        Me.lab_plan_estudios = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.lab_carrera = New System.Windows.Forms.Label()
        Me.tb_clave_unica_tl = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.pb_alumno = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.lab_nombre0 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lv_grupo0 = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.lab_nombre_carrera = New System.Windows.Forms.Label()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.MenuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CambiarNivelDeInscripciónToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CambiarTipoDeCupoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ActualizarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CerrarToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lab_nivel_taller = New System.Windows.Forms.Label()
        Me.lab_esperar = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.pb_fondo = New System.Windows.Forms.PictureBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.panel_principal.SuspendLayout()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        CType(Me.pb_alumno, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.pb_fondo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'panel_principal
        '
        Me.panel_principal.AutoScroll = True
        Me.panel_principal.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.panel_principal.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.panel_principal.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.Outset
        Me.panel_principal.ColumnCount = 3
        Me.panel_principal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33332!))
        Me.panel_principal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.panel_principal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 33.33334!))
        Me.panel_principal.Controls.Add(Me.TableLayoutPanel2, 0, 0)
        Me.panel_principal.Controls.Add(Me.TableLayoutPanel1, 1, 0)
        Me.panel_principal.Location = New System.Drawing.Point(9, 168)
        Me.panel_principal.Margin = New System.Windows.Forms.Padding(10)
        Me.panel_principal.Name = "panel_principal"
        Me.panel_principal.Padding = New System.Windows.Forms.Padding(10, 1, 10, 1)
        Me.panel_principal.RowCount = 2
        Me.panel_principal.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.panel_principal.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.panel_principal.Size = New System.Drawing.Size(1251, 790)
        Me.panel_principal.TabIndex = 0
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 28.96175!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 71.03825!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.TableLayoutPanel3, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.tb_clave_unica_tl, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.Label3, 0, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.pb_alumno, 0, 0)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(27, 13)
        Me.TableLayoutPanel2.Margin = New System.Windows.Forms.Padding(15, 10, 3, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.Padding = New System.Windows.Forms.Padding(5)
        Me.TableLayoutPanel2.RowCount = 2
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 78.80184!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 21.19816!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(376, 238)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.Label4, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.Label5, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.TextBox1, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.Label6, 0, 4)
        Me.TableLayoutPanel3.Controls.Add(Me.lab_generacion, 0, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.lab_plan_estudios, 0, 5)
        Me.TableLayoutPanel3.Controls.Add(Me.Label8, 0, 6)
        Me.TableLayoutPanel3.Controls.Add(Me.lab_carrera, 0, 7)
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(117, 13)
        Me.TableLayoutPanel3.Margin = New System.Windows.Forms.Padding(6, 8, 1, 3)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 8
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 37.2093!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 62.7907!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 17.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 19.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 18.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(253, 162)
        Me.TableLayoutPanel3.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(3, 2)
        Me.Label4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(82, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Nombre Alumno"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(3, 54)
        Me.Label5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(62, 13)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Generación"
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.TextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox1.ForeColor = System.Drawing.Color.Black
        Me.TextBox1.Location = New System.Drawing.Point(7, 22)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(7, 3, 3, 3)
        Me.TextBox1.MaxLength = 100
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(243, 27)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Text = "?"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(3, 91)
        Me.Label6.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(86, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Plan de Estudios"
        '
        'lab_generacion
        '
        Me.lab_generacion.AutoSize = True
        Me.lab_generacion.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.lab_generacion.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_generacion.Location = New System.Drawing.Point(5, 71)
        Me.lab_generacion.Margin = New System.Windows.Forms.Padding(5, 2, 3, 0)
        Me.lab_generacion.Name = "lab_generacion"
        Me.lab_generacion.Size = New System.Drawing.Size(15, 15)
        Me.lab_generacion.TabIndex = 0
        Me.lab_generacion.Text = "?"
        Me.lab_generacion.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lab_plan_estudios
        '
        Me.lab_plan_estudios.AutoSize = True
        Me.lab_plan_estudios.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.lab_plan_estudios.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_plan_estudios.Location = New System.Drawing.Point(5, 109)
        Me.lab_plan_estudios.Margin = New System.Windows.Forms.Padding(5, 2, 3, 0)
        Me.lab_plan_estudios.Name = "lab_plan_estudios"
        Me.lab_plan_estudios.Size = New System.Drawing.Size(15, 15)
        Me.lab_plan_estudios.TabIndex = 0
        Me.lab_plan_estudios.Text = "?"
        Me.lab_plan_estudios.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(3, 128)
        Me.Label8.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 13)
        Me.Label8.TabIndex = 0
        Me.Label8.Text = "Carrera"
        '
        'lab_carrera
        '
        Me.lab_carrera.AutoSize = True
        Me.lab_carrera.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.lab_carrera.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_carrera.Location = New System.Drawing.Point(5, 145)
        Me.lab_carrera.Margin = New System.Windows.Forms.Padding(5, 2, 3, 0)
        Me.lab_carrera.Name = "lab_carrera"
        Me.lab_carrera.Size = New System.Drawing.Size(15, 15)
        Me.lab_carrera.TabIndex = 0
        Me.lab_carrera.Text = "?"
        Me.lab_carrera.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tb_clave_unica_tl
        '
        Me.tb_clave_unica_tl.BackColor = System.Drawing.Color.Beige
        Me.tb_clave_unica_tl.Dock = System.Windows.Forms.DockStyle.Left
        Me.tb_clave_unica_tl.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.tb_clave_unica_tl.ForeColor = System.Drawing.Color.Black
        Me.tb_clave_unica_tl.Location = New System.Drawing.Point(123, 198)
        Me.tb_clave_unica_tl.Margin = New System.Windows.Forms.Padding(12, 14, 3, 3)
        Me.tb_clave_unica_tl.MaxLength = 7
        Me.tb_clave_unica_tl.Name = "tb_clave_unica_tl"
        Me.tb_clave_unica_tl.Size = New System.Drawing.Size(96, 26)
        Me.tb_clave_unica_tl.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.tb_clave_unica_tl, "Escriba la clave unica del alumno")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.Blue
        Me.Label3.Location = New System.Drawing.Point(8, 191)
        Me.Label3.Margin = New System.Windows.Forms.Padding(3, 7, 1, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(102, 39)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Escribe la " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Clave Unica y Presiona ENTER"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'pb_alumno
        '
        Me.pb_alumno.BackColor = System.Drawing.Color.White
        Me.pb_alumno.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pb_alumno.Image = My.Resources.Resources.nfoto
        Me.pb_alumno.Location = New System.Drawing.Point(8, 17)
        Me.pb_alumno.Margin = New System.Windows.Forms.Padding(3, 12, 3, 3)
        Me.pb_alumno.Name = "pb_alumno"
        Me.pb_alumno.Size = New System.Drawing.Size(92, 113)
        Me.pb_alumno.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.pb_alumno.TabIndex = 0
        Me.pb_alumno.TabStop = False
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel4, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.Label2, 0, 3)
        Me.TableLayoutPanel1.Controls.Add(Me.lv_grupo0, 0, 2)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(436, 7)
        Me.TableLayoutPanel1.Margin = New System.Windows.Forms.Padding(15, 4, 3, 3)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 4
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 3.669725!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 38.95582!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 51.80723!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 6.024096!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(375, 249)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.ColumnCount = 2
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 73.29377!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 285.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.lab_nombre0, 1, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.PictureBox1, 0, 0)
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(3, 9)
        Me.TableLayoutPanel4.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(369, 92)
        Me.TableLayoutPanel4.TabIndex = 2
        '
        'lab_nombre0
        '
        Me.lab_nombre0.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_nombre0.Location = New System.Drawing.Point(89, 20)
        Me.lab_nombre0.Margin = New System.Windows.Forms.Padding(5, 20, 3, 0)
        Me.lab_nombre0.Name = "lab_nombre0"
        Me.lab_nombre0.Size = New System.Drawing.Size(275, 38)
        Me.lab_nombre0.TabIndex = 0
        Me.lab_nombre0.Text = "profesor"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(78, 86)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(3, 235)
        Me.Label2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(31, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "cupo"
        '
        'lv_grupo0
        '
        Me.lv_grupo0.Alignment = System.Windows.Forms.ListViewAlignment.SnapToGrid
        Me.lv_grupo0.AutoArrange = False
        Me.lv_grupo0.BackColor = System.Drawing.Color.White
        Me.lv_grupo0.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader3, Me.ColumnHeader2})
        Me.lv_grupo0.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lv_grupo0.ForeColor = System.Drawing.Color.Black
        Me.lv_grupo0.FullRowSelect = True
        Me.lv_grupo0.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lv_grupo0.LabelWrap = False
        Me.lv_grupo0.Location = New System.Drawing.Point(3, 110)
        Me.lv_grupo0.Margin = New System.Windows.Forms.Padding(3, 5, 3, 3)
        Me.lv_grupo0.MultiSelect = False
        Me.lv_grupo0.Name = "lv_grupo0"
        Me.lv_grupo0.Size = New System.Drawing.Size(369, 120)
        Me.lv_grupo0.TabIndex = 0
        Me.lv_grupo0.UseCompatibleStateImageBehavior = False
        Me.lv_grupo0.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "No."
        Me.ColumnHeader1.Width = 40
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Clave Unica"
        Me.ColumnHeader3.Width = 74
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Alumnos"
        Me.ColumnHeader2.Width = 230
        '
        'lab_nombre_carrera
        '
        Me.lab_nombre_carrera.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.lab_nombre_carrera.Font = New System.Drawing.Font("Arial", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lab_nombre_carrera.ForeColor = System.Drawing.Color.Black
        Me.lab_nombre_carrera.Location = New System.Drawing.Point(258, 51)
        Me.lab_nombre_carrera.Name = "lab_nombre_carrera"
        Me.lab_nombre_carrera.Size = New System.Drawing.Size(749, 22)
        Me.lab_nombre_carrera.TabIndex = 0
        Me.lab_nombre_carrera.Text = "?"
        Me.lab_nombre_carrera.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Dock = System.Windows.Forms.DockStyle.None
        Me.MenuStrip1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuToolStripMenuItem, Me.ActualizarToolStripMenuItem, Me.CerrarToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(361, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'MenuToolStripMenuItem
        '
        Me.MenuToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CambiarNivelDeInscripciónToolStripMenuItem, Me.CambiarTipoDeCupoToolStripMenuItem})
        Me.MenuToolStripMenuItem.Name = "MenuToolStripMenuItem"
        Me.MenuToolStripMenuItem.Size = New System.Drawing.Size(106, 20)
        Me.MenuToolStripMenuItem.Text = "Elige Opciones"
        '
        'CambiarNivelDeInscripciónToolStripMenuItem
        '
        Me.CambiarNivelDeInscripciónToolStripMenuItem.Name = "CambiarNivelDeInscripciónToolStripMenuItem"
        Me.CambiarNivelDeInscripciónToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.CambiarNivelDeInscripciónToolStripMenuItem.Text = "Cambiar Nivel de Taller"
        '
        'CambiarTipoDeCupoToolStripMenuItem
        '
        Me.CambiarTipoDeCupoToolStripMenuItem.Name = "CambiarTipoDeCupoToolStripMenuItem"
        Me.CambiarTipoDeCupoToolStripMenuItem.Size = New System.Drawing.Size(210, 22)
        Me.CambiarTipoDeCupoToolStripMenuItem.Text = "Cambiar Tipo de Cupo"
        Me.CambiarTipoDeCupoToolStripMenuItem.Visible = False
        '
        'ActualizarToolStripMenuItem
        '
        Me.ActualizarToolStripMenuItem.ForeColor = System.Drawing.Color.Blue
        Me.ActualizarToolStripMenuItem.Name = "ActualizarToolStripMenuItem"
        Me.ActualizarToolStripMenuItem.Size = New System.Drawing.Size(191, 20)
        Me.ActualizarToolStripMenuItem.Text = "Actualizar Datos en Pantalla"
        '
        'CerrarToolStripMenuItem
        '
        Me.CerrarToolStripMenuItem.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.CerrarToolStripMenuItem.ForeColor = System.Drawing.Color.Red
        Me.CerrarToolStripMenuItem.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.CerrarToolStripMenuItem.Name = "CerrarToolStripMenuItem"
        Me.CerrarToolStripMenuItem.Size = New System.Drawing.Size(56, 20)
        Me.CerrarToolStripMenuItem.Text = "Cerrar"
        Me.CerrarToolStripMenuItem.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.Label1.Font = New System.Drawing.Font("Arial", 13.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(404, 113)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(141, 21)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Nivel de Taller"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lab_nivel_taller
        '
        Me.lab_nivel_taller.AutoSize = True
        Me.lab_nivel_taller.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.lab_nivel_taller.Font = New System.Drawing.Font("Arial", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lab_nivel_taller.ForeColor = System.Drawing.Color.Blue
        Me.lab_nivel_taller.Location = New System.Drawing.Point(550, 113)
        Me.lab_nivel_taller.Name = "lab_nivel_taller"
        Me.lab_nivel_taller.Size = New System.Drawing.Size(21, 21)
        Me.lab_nivel_taller.TabIndex = 0
        Me.lab_nivel_taller.Text = "?"
        Me.lab_nivel_taller.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lab_esperar
        '
        Me.lab_esperar.BackColor = System.Drawing.Color.White
        Me.lab_esperar.Font = New System.Drawing.Font("Arial", 13.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_esperar.Location = New System.Drawing.Point(1, 168)
        Me.lab_esperar.Name = "lab_esperar"
        Me.lab_esperar.Size = New System.Drawing.Size(1260, 787)
        Me.lab_esperar.TabIndex = 0
        Me.lab_esperar.Text = Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
            Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) &
            "VALIDANDO SU INSCRIPCIÓN, ESPERE . . . ."
        Me.lab_esperar.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.lab_esperar.Visible = False
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.White
        Me.Label9.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Italic)
        Me.Label9.ForeColor = System.Drawing.Color.Blue
        Me.Label9.Location = New System.Drawing.Point(353, 141)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(724, 19)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Escribir la Clave Unica del Alumno, presionar la tecla ENTER y hacer click sobre " & _
            "el Grupo a Inscribir." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(188, 141)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(159, 20)
        Me.Label10.TabIndex = 2
        Me.Label10.Text = "INSTRUCCIONES:"
        '
        'pb_fondo
        '
        Me.pb_fondo.BackColor = System.Drawing.SystemColors.Control
        Me.pb_fondo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.pb_fondo.Location = New System.Drawing.Point(0, 24)
        Me.pb_fondo.Margin = New System.Windows.Forms.Padding(3, 0, 3, 3)
        Me.pb_fondo.Name = "pb_fondo"
        Me.pb_fondo.Size = New System.Drawing.Size(1260, 934)
        Me.pb_fondo.TabIndex = 1
        Me.pb_fondo.TabStop = False
        '
        'F_InscripcionTaller
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(1264, 964)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.lab_esperar)
        Me.Controls.Add(Me.lab_nombre_carrera)
        Me.Controls.Add(Me.lab_nivel_taller)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.panel_principal)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Controls.Add(Me.pb_fondo)
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(1270, 992)
        Me.MinimumSize = New System.Drawing.Size(1156, 988)
        Me.Name = "F_InscripcionTaller"
        Me.ShowIcon = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "  INSCRIPCIONES DE TALLER"
        Me.panel_principal.ResumeLayout(False)
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        CType(Me.pb_alumno, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.TableLayoutPanel4.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.pb_fondo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
