<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmIncidencias
    Inherits System.Windows.Forms.Form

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
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.BtnSalir = New System.Windows.Forms.Button()
        Me.BtnCrearInc = New System.Windows.Forms.Button()
        Me.BtnGuardarCambios = New System.Windows.Forms.Button()
        Me.BtnCerrarInc = New System.Windows.Forms.Button()
        Me.BtnXLS = New System.Windows.Forms.Button()
        Me.BtnKML = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.TextBoxMotivo = New System.Windows.Forms.TextBox()
        Me.TextBoxFecha = New System.Windows.Forms.TextBox()
        Me.TextBoxDesc = New System.Windows.Forms.TextBox()
        Me.TextBoxID = New System.Windows.Forms.TextBox()
        Me.RadioBtnAbiertas = New System.Windows.Forms.RadioButton()
        Me.RadioBtnCerradas = New System.Windows.Forms.RadioButton()
        Me.DTPickerFiltrar = New System.Windows.Forms.DateTimePicker()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "Selecciona xlsx"
        '
        'BtnSalir
        '
        Me.BtnSalir.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnSalir.Location = New System.Drawing.Point(728, 446)
        Me.BtnSalir.Name = "BtnSalir"
        Me.BtnSalir.Size = New System.Drawing.Size(81, 32)
        Me.BtnSalir.TabIndex = 25
        Me.BtnSalir.Text = "Salir"
        Me.BtnSalir.UseVisualStyleBackColor = True
        '
        'BtnCrearInc
        '
        Me.BtnCrearInc.Location = New System.Drawing.Point(23, 25)
        Me.BtnCrearInc.Name = "BtnCrearInc"
        Me.BtnCrearInc.Size = New System.Drawing.Size(114, 23)
        Me.BtnCrearInc.TabIndex = 27
        Me.BtnCrearInc.Text = "Crear incidencia"
        Me.BtnCrearInc.UseVisualStyleBackColor = True
        '
        'BtnGuardarCambios
        '
        Me.BtnGuardarCambios.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnGuardarCambios.Location = New System.Drawing.Point(587, 446)
        Me.BtnGuardarCambios.Name = "BtnGuardarCambios"
        Me.BtnGuardarCambios.Size = New System.Drawing.Size(120, 33)
        Me.BtnGuardarCambios.TabIndex = 28
        Me.BtnGuardarCambios.Text = "Guardar cambios"
        Me.BtnGuardarCambios.UseVisualStyleBackColor = True
        '
        'BtnCerrarInc
        '
        Me.BtnCerrarInc.Location = New System.Drawing.Point(157, 25)
        Me.BtnCerrarInc.Name = "BtnCerrarInc"
        Me.BtnCerrarInc.Size = New System.Drawing.Size(109, 23)
        Me.BtnCerrarInc.TabIndex = 29
        Me.BtnCerrarInc.Text = "Cerrar incidencia"
        Me.BtnCerrarInc.UseVisualStyleBackColor = True
        '
        'BtnXLS
        '
        Me.BtnXLS.Location = New System.Drawing.Point(288, 25)
        Me.BtnXLS.Name = "BtnXLS"
        Me.BtnXLS.Size = New System.Drawing.Size(82, 23)
        Me.BtnXLS.TabIndex = 30
        Me.BtnXLS.Text = "Cargar XLS"
        Me.BtnXLS.UseVisualStyleBackColor = True
        '
        'BtnKML
        '
        Me.BtnKML.Location = New System.Drawing.Point(394, 25)
        Me.BtnKML.Name = "BtnKML"
        Me.BtnKML.Size = New System.Drawing.Size(90, 23)
        Me.BtnKML.TabIndex = 31
        Me.BtnKML.Text = "Exportar KML"
        Me.BtnKML.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowDrop = True
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AllowUserToOrderColumns = True
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(23, 69)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(531, 340)
        Me.DataGridView1.TabIndex = 32
        '
        'TextBoxMotivo
        '
        Me.TextBoxMotivo.AllowDrop = True
        Me.TextBoxMotivo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxMotivo.Location = New System.Drawing.Point(584, 199)
        Me.TextBoxMotivo.Multiline = True
        Me.TextBoxMotivo.Name = "TextBoxMotivo"
        Me.TextBoxMotivo.Size = New System.Drawing.Size(225, 20)
        Me.TextBoxMotivo.TabIndex = 33
        '
        'TextBoxFecha
        '
        Me.TextBoxFecha.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxFecha.Location = New System.Drawing.Point(584, 143)
        Me.TextBoxFecha.Name = "TextBoxFecha"
        Me.TextBoxFecha.Size = New System.Drawing.Size(121, 20)
        Me.TextBoxFecha.TabIndex = 34
        '
        'TextBoxDesc
        '
        Me.TextBoxDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxDesc.Location = New System.Drawing.Point(584, 254)
        Me.TextBoxDesc.Multiline = True
        Me.TextBoxDesc.Name = "TextBoxDesc"
        Me.TextBoxDesc.Size = New System.Drawing.Size(225, 155)
        Me.TextBoxDesc.TabIndex = 35
        '
        'TextBoxID
        '
        Me.TextBoxID.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextBoxID.CausesValidation = False
        Me.TextBoxID.Location = New System.Drawing.Point(585, 93)
        Me.TextBoxID.Name = "TextBoxID"
        Me.TextBoxID.Size = New System.Drawing.Size(48, 20)
        Me.TextBoxID.TabIndex = 36
        '
        'RadioBtnAbiertas
        '
        Me.RadioBtnAbiertas.AutoSize = True
        Me.RadioBtnAbiertas.Location = New System.Drawing.Point(87, 428)
        Me.RadioBtnAbiertas.Name = "RadioBtnAbiertas"
        Me.RadioBtnAbiertas.Size = New System.Drawing.Size(100, 18)
        Me.RadioBtnAbiertas.TabIndex = 37
        Me.RadioBtnAbiertas.TabStop = True
        Me.RadioBtnAbiertas.Text = "Abiertas Desde"
        Me.RadioBtnAbiertas.UseVisualStyleBackColor = True
        '
        'RadioBtnCerradas
        '
        Me.RadioBtnCerradas.AutoSize = True
        Me.RadioBtnCerradas.Location = New System.Drawing.Point(87, 458)
        Me.RadioBtnCerradas.Name = "RadioBtnCerradas"
        Me.RadioBtnCerradas.Size = New System.Drawing.Size(104, 18)
        Me.RadioBtnCerradas.TabIndex = 38
        Me.RadioBtnCerradas.TabStop = True
        Me.RadioBtnCerradas.Text = "Cerradas Desde"
        Me.RadioBtnCerradas.UseVisualStyleBackColor = True
        '
        'DTPickerFiltrar
        '
        Me.DTPickerFiltrar.Location = New System.Drawing.Point(212, 444)
        Me.DTPickerFiltrar.Name = "DTPickerFiltrar"
        Me.DTPickerFiltrar.Size = New System.Drawing.Size(200, 20)
        Me.DTPickerFiltrar.TabIndex = 42
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(584, 71)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(81, 14)
        Me.Label1.TabIndex = 39
        Me.Label1.Text = "Id de incidencia"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(584, 182)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(38, 14)
        Me.Label2.TabIndex = 40
        Me.Label2.Text = "Motivo"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(584, 126)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(79, 14)
        Me.Label3.TabIndex = 41
        Me.Label3.Text = "Fecha de inicio"
        '
        'frmIncidencias
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(836, 497)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DTPickerFiltrar)
        Me.Controls.Add(Me.RadioBtnCerradas)
        Me.Controls.Add(Me.RadioBtnAbiertas)
        Me.Controls.Add(Me.TextBoxID)
        Me.Controls.Add(Me.TextBoxDesc)
        Me.Controls.Add(Me.TextBoxFecha)
        Me.Controls.Add(Me.TextBoxMotivo)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.BtnKML)
        Me.Controls.Add(Me.BtnXLS)
        Me.Controls.Add(Me.BtnCerrarInc)
        Me.Controls.Add(Me.BtnGuardarCambios)
        Me.Controls.Add(Me.BtnCrearInc)
        Me.Controls.Add(Me.BtnSalir)
        Me.Font = New System.Drawing.Font("Arial", 8.25!)
        Me.Location = New System.Drawing.Point(158, 422)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmIncidencias"
        Me.Text = "Gestor de incidencias"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents BtnSalir As System.Windows.Forms.Button
    Friend WithEvents BtnCrearInc As System.Windows.Forms.Button
    Friend WithEvents BtnGuardarCambios As System.Windows.Forms.Button
    Friend WithEvents BtnCerrarInc As System.Windows.Forms.Button
    Friend WithEvents BtnXLS As System.Windows.Forms.Button
    Friend WithEvents BtnKML As System.Windows.Forms.Button
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents TextBoxMotivo As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxFecha As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxDesc As System.Windows.Forms.TextBox
    Friend WithEvents TextBoxID As System.Windows.Forms.TextBox
    Friend WithEvents RadioBtnAbiertas As System.Windows.Forms.RadioButton
    Friend WithEvents RadioBtnCerradas As System.Windows.Forms.RadioButton
    Friend WithEvents DTPickerFiltrar As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog

End Class
