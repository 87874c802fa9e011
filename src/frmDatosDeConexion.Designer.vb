<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDatosDeConexion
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.txtServidorPZP = New System.Windows.Forms.TextBox
        Me.txtUsuarioPZP = New System.Windows.Forms.TextBox
        Me.txtPasswordPZP = New System.Windows.Forms.TextBox
        Me.txtPuertoPZP = New System.Windows.Forms.TextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.txtBdDPZP = New System.Windows.Forms.TextBox
        Me.Label7 = New System.Windows.Forms.Label
        Me.txtServidorWeb = New System.Windows.Forms.TextBox
        Me.txtUsuarioWeb = New System.Windows.Forms.TextBox
        Me.txtPasswordWeb = New System.Windows.Forms.TextBox
        Me.txtPuertoWeb = New System.Windows.Forms.TextBox
        Me.txtBdDWeb = New System.Windows.Forms.TextBox
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(34, 60)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(49, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Servidor:"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(34, 96)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(46, 13)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Usuario:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(34, 131)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(64, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Contraseña:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(34, 167)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Puerto:"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(443, 262)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(77, 37)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "Grabar"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtServidorPZP
        '
        Me.txtServidorPZP.Location = New System.Drawing.Point(130, 57)
        Me.txtServidorPZP.Name = "txtServidorPZP"
        Me.txtServidorPZP.Size = New System.Drawing.Size(209, 20)
        Me.txtServidorPZP.TabIndex = 5
        '
        'txtUsuarioPZP
        '
        Me.txtUsuarioPZP.Location = New System.Drawing.Point(130, 93)
        Me.txtUsuarioPZP.Name = "txtUsuarioPZP"
        Me.txtUsuarioPZP.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUsuarioPZP.Size = New System.Drawing.Size(209, 20)
        Me.txtUsuarioPZP.TabIndex = 6
        '
        'txtPasswordPZP
        '
        Me.txtPasswordPZP.Location = New System.Drawing.Point(130, 128)
        Me.txtPasswordPZP.Name = "txtPasswordPZP"
        Me.txtPasswordPZP.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswordPZP.Size = New System.Drawing.Size(209, 20)
        Me.txtPasswordPZP.TabIndex = 7
        '
        'txtPuertoPZP
        '
        Me.txtPuertoPZP.Location = New System.Drawing.Point(130, 164)
        Me.txtPuertoPZP.Name = "txtPuertoPZP"
        Me.txtPuertoPZP.Size = New System.Drawing.Size(79, 20)
        Me.txtPuertoPZP.TabIndex = 8
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(218, 262)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(77, 37)
        Me.Button2.TabIndex = 15
        Me.Button2.Text = "Probar"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(73, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(169, 17)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Conexión a PuntoZero"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(464, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(143, 17)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "Conexión a la Web"
        '
        'txtBdDPZP
        '
        Me.txtBdDPZP.Location = New System.Drawing.Point(130, 207)
        Me.txtBdDPZP.Name = "txtBdDPZP"
        Me.txtBdDPZP.Size = New System.Drawing.Size(209, 20)
        Me.txtBdDPZP.TabIndex = 9
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(34, 210)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 13)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "Base de datos:"
        '
        'txtServidorWeb
        '
        Me.txtServidorWeb.Location = New System.Drawing.Point(443, 57)
        Me.txtServidorWeb.Name = "txtServidorWeb"
        Me.txtServidorWeb.Size = New System.Drawing.Size(209, 20)
        Me.txtServidorWeb.TabIndex = 10
        '
        'txtUsuarioWeb
        '
        Me.txtUsuarioWeb.Location = New System.Drawing.Point(443, 93)
        Me.txtUsuarioWeb.Name = "txtUsuarioWeb"
        Me.txtUsuarioWeb.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtUsuarioWeb.Size = New System.Drawing.Size(209, 20)
        Me.txtUsuarioWeb.TabIndex = 11
        '
        'txtPasswordWeb
        '
        Me.txtPasswordWeb.Location = New System.Drawing.Point(443, 128)
        Me.txtPasswordWeb.Name = "txtPasswordWeb"
        Me.txtPasswordWeb.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPasswordWeb.Size = New System.Drawing.Size(209, 20)
        Me.txtPasswordWeb.TabIndex = 12
        '
        'txtPuertoWeb
        '
        Me.txtPuertoWeb.Location = New System.Drawing.Point(443, 164)
        Me.txtPuertoWeb.Name = "txtPuertoWeb"
        Me.txtPuertoWeb.Size = New System.Drawing.Size(79, 20)
        Me.txtPuertoWeb.TabIndex = 13
        '
        'txtBdDWeb
        '
        Me.txtBdDWeb.Location = New System.Drawing.Point(443, 207)
        Me.txtBdDWeb.Name = "txtBdDWeb"
        Me.txtBdDWeb.Size = New System.Drawing.Size(209, 20)
        Me.txtBdDWeb.TabIndex = 14
        '
        'frmDatosDeConexion
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(709, 311)
        Me.Controls.Add(Me.txtBdDWeb)
        Me.Controls.Add(Me.txtPuertoWeb)
        Me.Controls.Add(Me.txtPasswordWeb)
        Me.Controls.Add(Me.txtUsuarioWeb)
        Me.Controls.Add(Me.txtServidorWeb)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.txtBdDPZP)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.txtPuertoPZP)
        Me.Controls.Add(Me.txtPasswordPZP)
        Me.Controls.Add(Me.txtUsuarioPZP)
        Me.Controls.Add(Me.txtServidorPZP)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmDatosDeConexion"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Datos de conexión"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents txtServidorPZP As System.Windows.Forms.TextBox
    Friend WithEvents txtUsuarioPZP As System.Windows.Forms.TextBox
    Friend WithEvents txtPasswordPZP As System.Windows.Forms.TextBox
    Friend WithEvents txtPuertoPZP As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtBdDPZP As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtServidorWeb As System.Windows.Forms.TextBox
    Friend WithEvents txtUsuarioWeb As System.Windows.Forms.TextBox
    Friend WithEvents txtPasswordWeb As System.Windows.Forms.TextBox
    Friend WithEvents txtPuertoWeb As System.Windows.Forms.TextBox
    Friend WithEvents txtBdDWeb As System.Windows.Forms.TextBox
End Class
