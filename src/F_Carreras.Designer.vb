<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F_Carreras
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lab_nombre = New System.Windows.Forms.Label
        Me.cb_carreras = New System.Windows.Forms.ComboBox
        Me.b_aceptar = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lab_nombre
        '
        Me.lab_nombre.AutoSize = True
        Me.lab_nombre.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lab_nombre.Location = New System.Drawing.Point(22, 33)
        Me.lab_nombre.Name = "lab_nombre"
        Me.lab_nombre.Text = "SELECCIONA LA CARRERA"
        '
        'cb_carreras
        '
        Me.cb_carreras.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cb_carreras.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cb_carreras.Location = New System.Drawing.Point(25, 66)
        Me.cb_carreras.Name = "cb_carreras"
        Me.cb_carreras.Size = New System.Drawing.Size(370, 24)
        Me.cb_carreras.TabIndex = 1
        '
        'b_aceptar
        '
        Me.b_aceptar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.b_aceptar.Location = New System.Drawing.Point(308, 115)
        Me.b_aceptar.Name = "b_aceptar"
        Me.b_aceptar.Size = New System.Drawing.Size(87, 29)
        Me.b_aceptar.TabIndex = 2
        Me.b_aceptar.Text = "Aceptar"
        '
        'F_Carreras
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(416, 156)
        Me.Controls.Add(Me.b_aceptar)
        Me.Controls.Add(Me.cb_carreras)
        Me.Controls.Add(Me.lab_nombre)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "F_Carreras"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = " Carrera"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lab_nombre As System.Windows.Forms.Label
    Friend WithEvents cb_carreras As System.Windows.Forms.ComboBox
    Friend WithEvents b_aceptar As System.Windows.Forms.Button
End Class
