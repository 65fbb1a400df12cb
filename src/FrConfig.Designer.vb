<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrConfig
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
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

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrConfig))
        Me.Ch_Auto = New System.Windows.Forms.CheckBox()
        Me.ListEmP = New System.Windows.Forms.ListBox()
        Me.botFoldEmp = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ClFolderEmp = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.ClFolder = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Aceptar = New System.Windows.Forms.Button()
        Me.CanCelar = New System.Windows.Forms.Button()
        Me.Ch_dia1 = New System.Windows.Forms.CheckBox()
        Me.Ch_Dia2 = New System.Windows.Forms.CheckBox()
        Me.Ch_Dia3 = New System.Windows.Forms.CheckBox()
        Me.Ch_Dia4 = New System.Windows.Forms.CheckBox()
        Me.Ch_Dia5 = New System.Windows.Forms.CheckBox()
        Me.Ch_Dia6 = New System.Windows.Forms.CheckBox()
        Me.Ch_Dia7 = New System.Windows.Forms.CheckBox()
        Me.Ch_Dia8 = New System.Windows.Forms.CheckBox()
        Me.LTiempos = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.LTipoTiempos = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.LDHora = New System.Windows.Forms.ComboBox()
        Me.LHhora = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.FrDias = New System.Windows.Forms.GroupBox()
        Me.List_PvP = New System.Windows.Forms.CheckedListBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.List_Historicos = New System.Windows.Forms.CheckedListBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ListDatosATraspasar = New System.Windows.Forms.CheckedListBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ClFiltrosEspeciales = New System.Windows.Forms.TextBox()
        Me.FrDias.SuspendLayout()
        Me.SuspendLayout()
        '
        'Ch_Auto
        '
        Me.Ch_Auto.AutoSize = True
        Me.Ch_Auto.Location = New System.Drawing.Point(33, 337)
        Me.Ch_Auto.Name = "Ch_Auto"
        Me.Ch_Auto.Size = New System.Drawing.Size(193, 17)
        Me.Ch_Auto.TabIndex = 11
        Me.Ch_Auto.Text = "Sincronizar Datos automáticamente"
        Me.Ch_Auto.UseVisualStyleBackColor = True
        '
        'ListEmP
        '
        Me.ListEmP.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.ListEmP.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ListEmP.FormattingEnabled = True
        Me.ListEmP.ItemHeight = 14
        Me.ListEmP.Location = New System.Drawing.Point(33, 139)
        Me.ListEmP.Name = "ListEmP"
        Me.ListEmP.SelectionMode = System.Windows.Forms.SelectionMode.MultiSimple
        Me.ListEmP.Size = New System.Drawing.Size(533, 86)
        Me.ListEmP.TabIndex = 21
        '
        'botFoldEmp
        '
        Me.botFoldEmp.BackColor = System.Drawing.Color.Silver
        Me.botFoldEmp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.botFoldEmp.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.botFoldEmp.ForeColor = System.Drawing.Color.White
        Me.botFoldEmp.Location = New System.Drawing.Point(536, 98)
        Me.botFoldEmp.Name = "botFoldEmp"
        Me.botFoldEmp.Size = New System.Drawing.Size(27, 35)
        Me.botFoldEmp.TabIndex = 22
        Me.botFoldEmp.Text = "..."
        Me.botFoldEmp.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.botFoldEmp.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.ForeColor = System.Drawing.Color.Black
        Me.Label3.Location = New System.Drawing.Point(30, 75)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(275, 13)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "1) Escoja Carpeta y Empresas a sincronizar con la Tablet"
        '
        'ClFolderEmp
        '
        Me.ClFolderEmp.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.AllUrl
        Me.ClFolderEmp.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ClFolderEmp.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClFolderEmp.Location = New System.Drawing.Point(36, 104)
        Me.ClFolderEmp.Name = "ClFolderEmp"
        Me.ClFolderEmp.Size = New System.Drawing.Size(494, 16)
        Me.ClFolderEmp.TabIndex = 24
        '
        'Label2
        '
        Me.Label2.AutoEllipsis = True
        Me.Label2.BackColor = System.Drawing.Color.Gainsboro
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Black
        Me.Label2.Image = CType(resources.GetObject("Label2.Image"), System.Drawing.Image)
        Me.Label2.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label2.Location = New System.Drawing.Point(12, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(771, 43)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "        Traspasos Zalterio Droid"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label4.Location = New System.Drawing.Point(33, 96)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(533, 39)
        Me.Label4.TabIndex = 31
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.Black
        Me.Label1.Location = New System.Drawing.Point(33, 255)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(305, 13)
        Me.Label1.TabIndex = 32
        Me.Label1.Text = "2) Indique una carpeta donde se alojarán los datos de la Tablet"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.Silver
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(537, 276)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(27, 35)
        Me.Button1.TabIndex = 33
        Me.Button1.Text = "..."
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Button1.UseVisualStyleBackColor = False
        '
        'ClFolder
        '
        Me.ClFolder.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.AllUrl
        Me.ClFolder.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ClFolder.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ClFolder.Location = New System.Drawing.Point(36, 282)
        Me.ClFolder.Name = "ClFolder"
        Me.ClFolder.Size = New System.Drawing.Size(494, 16)
        Me.ClFolder.TabIndex = 34
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Label5.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label5.Location = New System.Drawing.Point(33, 274)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(533, 39)
        Me.Label5.TabIndex = 35
        '
        'Aceptar
        '
        Me.Aceptar.BackColor = System.Drawing.Color.DeepSkyBlue
        Me.Aceptar.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.Aceptar.FlatAppearance.BorderSize = 0
        Me.Aceptar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Aceptar.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Aceptar.ForeColor = System.Drawing.Color.White
        Me.Aceptar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Aceptar.Location = New System.Drawing.Point(12, 487)
        Me.Aceptar.Name = "Aceptar"
        Me.Aceptar.Size = New System.Drawing.Size(565, 28)
        Me.Aceptar.TabIndex = 36
        Me.Aceptar.Text = "Aceptar"
        Me.Aceptar.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Aceptar.UseVisualStyleBackColor = False
        '
        'CanCelar
        '
        Me.CanCelar.BackColor = System.Drawing.Color.Silver
        Me.CanCelar.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.CanCelar.FlatAppearance.BorderSize = 0
        Me.CanCelar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.CanCelar.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CanCelar.ForeColor = System.Drawing.Color.White
        Me.CanCelar.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CanCelar.Location = New System.Drawing.Point(583, 487)
        Me.CanCelar.Name = "CanCelar"
        Me.CanCelar.Size = New System.Drawing.Size(200, 28)
        Me.CanCelar.TabIndex = 37
        Me.CanCelar.Text = "Cancelar"
        Me.CanCelar.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.CanCelar.UseVisualStyleBackColor = False
        '
        'Ch_dia1
        '
        Me.Ch_dia1.AutoSize = True
        Me.Ch_dia1.Location = New System.Drawing.Point(15, 19)
        Me.Ch_dia1.Name = "Ch_dia1"
        Me.Ch_dia1.Size = New System.Drawing.Size(55, 17)
        Me.Ch_dia1.TabIndex = 39
        Me.Ch_dia1.Text = "Lunes"
        Me.Ch_dia1.UseVisualStyleBackColor = True
        '
        'Ch_Dia2
        '
        Me.Ch_Dia2.AutoSize = True
        Me.Ch_Dia2.Location = New System.Drawing.Point(15, 42)
        Me.Ch_Dia2.Name = "Ch_Dia2"
        Me.Ch_Dia2.Size = New System.Drawing.Size(58, 17)
        Me.Ch_Dia2.TabIndex = 40
        Me.Ch_Dia2.Text = "Martes"
        Me.Ch_Dia2.UseVisualStyleBackColor = True
        '
        'Ch_Dia3
        '
        Me.Ch_Dia3.AutoSize = True
        Me.Ch_Dia3.Location = New System.Drawing.Point(15, 65)
        Me.Ch_Dia3.Name = "Ch_Dia3"
        Me.Ch_Dia3.Size = New System.Drawing.Size(71, 17)
        Me.Ch_Dia3.TabIndex = 41
        Me.Ch_Dia3.Text = "Miércoles"
        Me.Ch_Dia3.UseVisualStyleBackColor = True
        '
        'Ch_Dia4
        '
        Me.Ch_Dia4.AutoSize = True
        Me.Ch_Dia4.Location = New System.Drawing.Point(15, 88)
        Me.Ch_Dia4.Name = "Ch_Dia4"
        Me.Ch_Dia4.Size = New System.Drawing.Size(60, 17)
        Me.Ch_Dia4.TabIndex = 42
        Me.Ch_Dia4.Text = "Jueves"
        Me.Ch_Dia4.UseVisualStyleBackColor = True
        '
        'Ch_Dia5
        '
        Me.Ch_Dia5.AutoSize = True
        Me.Ch_Dia5.Location = New System.Drawing.Point(114, 19)
        Me.Ch_Dia5.Name = "Ch_Dia5"
        Me.Ch_Dia5.Size = New System.Drawing.Size(61, 17)
        Me.Ch_Dia5.TabIndex = 43
        Me.Ch_Dia5.Text = "Viernes"
        Me.Ch_Dia5.UseVisualStyleBackColor = True
        '
        'Ch_Dia6
        '
        Me.Ch_Dia6.AutoSize = True
        Me.Ch_Dia6.Location = New System.Drawing.Point(114, 42)
        Me.Ch_Dia6.Name = "Ch_Dia6"
        Me.Ch_Dia6.Size = New System.Drawing.Size(63, 17)
        Me.Ch_Dia6.TabIndex = 44
        Me.Ch_Dia6.Text = "Sábado"
        Me.Ch_Dia6.UseVisualStyleBackColor = True
        '
        'Ch_Dia7
        '
        Me.Ch_Dia7.AutoSize = True
        Me.Ch_Dia7.Location = New System.Drawing.Point(114, 65)
        Me.Ch_Dia7.Name = "Ch_Dia7"
        Me.Ch_Dia7.Size = New System.Drawing.Size(68, 17)
        Me.Ch_Dia7.TabIndex = 45
        Me.Ch_Dia7.Text = "Domingo"
        Me.Ch_Dia7.UseVisualStyleBackColor = True
        '
        'Ch_Dia8
        '
        Me.Ch_Dia8.AutoSize = True
        Me.Ch_Dia8.Location = New System.Drawing.Point(114, 88)
        Me.Ch_Dia8.Name = "Ch_Dia8"
        Me.Ch_Dia8.Size = New System.Drawing.Size(96, 17)
        Me.Ch_Dia8.TabIndex = 46
        Me.Ch_Dia8.Text = "Todos los días"
        Me.Ch_Dia8.UseVisualStyleBackColor = True
        '
        'LTiempos
        '
        Me.LTiempos.FormattingEnabled = True
        Me.LTiempos.Location = New System.Drawing.Point(288, 17)
        Me.LTiempos.Name = "LTiempos"
        Me.LTiempos.Size = New System.Drawing.Size(39, 21)
        Me.LTiempos.TabIndex = 47
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.ForeColor = System.Drawing.Color.Black
        Me.Label6.Location = New System.Drawing.Point(247, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(35, 13)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "Cada "
        '
        'LTipoTiempos
        '
        Me.LTipoTiempos.FormattingEnabled = True
        Me.LTipoTiempos.Items.AddRange(New Object() {"Minutos", "Horas"})
        Me.LTipoTiempos.Location = New System.Drawing.Point(333, 17)
        Me.LTipoTiempos.Name = "LTipoTiempos"
        Me.LTipoTiempos.Size = New System.Drawing.Size(69, 21)
        Me.LTipoTiempos.TabIndex = 49
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.ForeColor = System.Drawing.Color.Black
        Me.Label7.Location = New System.Drawing.Point(244, 51)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(38, 13)
        Me.Label7.TabIndex = 50
        Me.Label7.Text = "Desde"
        '
        'LDHora
        '
        Me.LDHora.FormattingEnabled = True
        Me.LDHora.Location = New System.Drawing.Point(288, 48)
        Me.LDHora.Name = "LDHora"
        Me.LDHora.Size = New System.Drawing.Size(106, 21)
        Me.LDHora.TabIndex = 51
        '
        'LHhora
        '
        Me.LHhora.FormattingEnabled = True
        Me.LHhora.Location = New System.Drawing.Point(288, 80)
        Me.LHhora.Name = "LHhora"
        Me.LHhora.Size = New System.Drawing.Size(106, 21)
        Me.LHhora.TabIndex = 53
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.BackColor = System.Drawing.Color.Transparent
        Me.Label8.ForeColor = System.Drawing.Color.Black
        Me.Label8.Location = New System.Drawing.Point(244, 83)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(35, 13)
        Me.Label8.TabIndex = 52
        Me.Label8.Text = "Hasta"
        '
        'FrDias
        '
        Me.FrDias.Controls.Add(Me.LHhora)
        Me.FrDias.Controls.Add(Me.Label8)
        Me.FrDias.Controls.Add(Me.LDHora)
        Me.FrDias.Controls.Add(Me.Label7)
        Me.FrDias.Controls.Add(Me.LTipoTiempos)
        Me.FrDias.Controls.Add(Me.Label6)
        Me.FrDias.Controls.Add(Me.LTiempos)
        Me.FrDias.Controls.Add(Me.Ch_Dia8)
        Me.FrDias.Controls.Add(Me.Ch_Dia7)
        Me.FrDias.Controls.Add(Me.Ch_Dia6)
        Me.FrDias.Controls.Add(Me.Ch_Dia5)
        Me.FrDias.Controls.Add(Me.Ch_Dia4)
        Me.FrDias.Controls.Add(Me.Ch_Dia3)
        Me.FrDias.Controls.Add(Me.Ch_Dia2)
        Me.FrDias.Controls.Add(Me.Ch_dia1)
        Me.FrDias.Location = New System.Drawing.Point(51, 360)
        Me.FrDias.Name = "FrDias"
        Me.FrDias.Size = New System.Drawing.Size(421, 121)
        Me.FrDias.TabIndex = 54
        Me.FrDias.TabStop = False
        Me.FrDias.Text = "Opciones"
        Me.FrDias.Visible = False
        '
        'List_PvP
        '
        Me.List_PvP.FormattingEnabled = True
        Me.List_PvP.Location = New System.Drawing.Point(585, 112)
        Me.List_PvP.Name = "List_PvP"
        Me.List_PvP.Size = New System.Drawing.Size(200, 34)
        Me.List_PvP.TabIndex = 55
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.ForeColor = System.Drawing.Color.Black
        Me.Label9.Location = New System.Drawing.Point(581, 96)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(203, 13)
        Me.Label9.TabIndex = 56
        Me.Label9.Text = "Traspasar sólo los precios aquí marcados"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(582, 159)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(103, 13)
        Me.Label10.TabIndex = 58
        Me.Label10.Text = "Traspasar Históricos"
        '
        'List_Historicos
        '
        Me.List_Historicos.FormattingEnabled = True
        Me.List_Historicos.Location = New System.Drawing.Point(586, 175)
        Me.List_Historicos.Name = "List_Historicos"
        Me.List_Historicos.Size = New System.Drawing.Size(200, 34)
        Me.List_Historicos.TabIndex = 59
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.LightSeaGreen
        Me.Label11.Location = New System.Drawing.Point(581, 68)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(156, 20)
        Me.Label11.TabIndex = 60
        Me.Label11.Text = "Extras Configuración"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label12.ForeColor = System.Drawing.Color.Black
        Me.Label12.Location = New System.Drawing.Point(583, 224)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(94, 13)
        Me.Label12.TabIndex = 61
        Me.Label12.Text = "Datos a Traspasar"
        '
        'ListDatosATraspasar
        '
        Me.ListDatosATraspasar.FormattingEnabled = True
        Me.ListDatosATraspasar.Location = New System.Drawing.Point(585, 240)
        Me.ListDatosATraspasar.Name = "ListDatosATraspasar"
        Me.ListDatosATraspasar.Size = New System.Drawing.Size(200, 94)
        Me.ListDatosATraspasar.TabIndex = 62
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.BackColor = System.Drawing.Color.Transparent
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.Label13.ForeColor = System.Drawing.Color.Black
        Me.Label13.Location = New System.Drawing.Point(583, 350)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(88, 13)
        Me.Label13.TabIndex = 63
        Me.Label13.Text = "Filtros Especiales"
        '
        'ClFiltrosEspeciales
        '
        Me.ClFiltrosEspeciales.Location = New System.Drawing.Point(582, 366)
        Me.ClFiltrosEspeciales.Multiline = True
        Me.ClFiltrosEspeciales.Name = "ClFiltrosEspeciales"
        Me.ClFiltrosEspeciales.Size = New System.Drawing.Size(200, 89)
        Me.ClFiltrosEspeciales.TabIndex = 64
        '
        'FrConfig
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(796, 529)
        Me.Controls.Add(Me.ClFiltrosEspeciales)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.ListDatosATraspasar)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.List_Historicos)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.List_PvP)
        Me.Controls.Add(Me.FrDias)
        Me.Controls.Add(Me.CanCelar)
        Me.Controls.Add(Me.Aceptar)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ClFolder)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.botFoldEmp)
        Me.Controls.Add(Me.ListEmP)
        Me.Controls.Add(Me.Ch_Auto)
        Me.Controls.Add(Me.ClFolderEmp)
        Me.Controls.Add(Me.Label4)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrConfig"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuración "
        Me.FrDias.ResumeLayout(False)
        Me.FrDias.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Ch_Auto As System.Windows.Forms.CheckBox
    Friend WithEvents ListEmP As System.Windows.Forms.ListBox
    Friend WithEvents botFoldEmp As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ClFolderEmp As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents ClFolder As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Aceptar As System.Windows.Forms.Button
    Friend WithEvents CanCelar As System.Windows.Forms.Button
    Friend WithEvents Ch_dia1 As System.Windows.Forms.CheckBox
    Friend WithEvents Ch_Dia2 As System.Windows.Forms.CheckBox
    Friend WithEvents Ch_Dia3 As System.Windows.Forms.CheckBox
    Friend WithEvents Ch_Dia4 As System.Windows.Forms.CheckBox
    Friend WithEvents Ch_Dia5 As System.Windows.Forms.CheckBox
    Friend WithEvents Ch_Dia6 As System.Windows.Forms.CheckBox
    Friend WithEvents Ch_Dia7 As System.Windows.Forms.CheckBox
    Friend WithEvents Ch_Dia8 As System.Windows.Forms.CheckBox
    Friend WithEvents LTiempos As System.Windows.Forms.ComboBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents LTipoTiempos As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents LDHora As System.Windows.Forms.ComboBox
    Friend WithEvents LHhora As System.Windows.Forms.ComboBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents FrDias As System.Windows.Forms.GroupBox
    Friend WithEvents List_PvP As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents List_Historicos As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents ListDatosATraspasar As System.Windows.Forms.CheckedListBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents ClFiltrosEspeciales As System.Windows.Forms.TextBox
End Class
