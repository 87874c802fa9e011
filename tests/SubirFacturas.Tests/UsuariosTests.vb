''' <summary>Form3's tab "Usuarios" on the web Usuarios table, and the search form Busqueda.</summary>
Public Class UsuariosTests
    ''' <summary>
    ''' Hands the key combination to Form3's TextBox1_KeyDown handler through Invoca, so the tests
    ''' take the same path as typing in the user box: Return loads or starts the typed user,
    ''' Shift+F1 opens the search form.
    ''' </summary>
    Private Shared Sub Tecla(ByVal Principal As Form3, ByVal Teclas As Keys)
        Invoca(Principal, "TextBox1_KeyDown", Principal.TextBox1, New KeyEventArgs(Teclas))
    End Sub

    ''' <summary>
    ''' The assertions compare each row as "Usuario|Contraseña|Valor", and the order by Usuario
    ''' keeps multi-row results comparable with a fixed array.
    ''' </summary>
    Private Shared Function Usuarios() As String()
        Return Filas("Select Usuario, Contraseña, Valor from base_web.Usuarios order by Usuario")
    End Function

    <Fact>
    Public Sub Usuarios_CrearBuscarCambiarYEliminar()
        EnHilo(Sub()
                   ' Dialogos answers the dialogs in queue order: Yes to the creation prompt, OK
                   ' to each of the two saved notices, and Yes to the delete confirmation;
                   ' Mensajes keeps the texts shown.
                   Using Avisos As New Dialogos(DialogResult.Yes, DialogResult.OK, DialogResult.OK, DialogResult.Yes)
                       Dim Principal As Form3 = Arranca()
                       Principal.TextBox1.Text = "ana"
                       Tecla(Principal, Keys.Return)
                       ' A user that does not exist yet starts with RadioButton1 checked, which is
                       ' saved as Valor 1 and reported as a new administrator.
                       Assert.True(Principal.RadioButton1.Checked)
                       Principal.TextBox2.Text = "clave1"
                       Principal.GuardarToolStripMenuItem.PerformClick()
                       Assert.Equal({"ana|clave1|1"}, Usuarios())
                       ' A successful save clears the user box, so the same name must be typed and
                       ' entered again to reopen the record.
                       Assert.Equal("", Principal.TextBox1.Text)

                       Principal.TextBox1.Text = "ana"
                       Tecla(Principal, Keys.Return)
                       Assert.Equal("clave1", Principal.TextBox2.Text)
                       Assert.Equal("*"c, Principal.TextBox2.PasswordChar)
                       Assert.True(Principal.RadioButton1.Checked)
                       ' An existing user is loaded with its password masked and the user box
                       ' disabled, so only the password and level can change.
                       Assert.False(Principal.TextBox1.Enabled)
                       Principal.TextBox2.Text = "clave2"
                       ' Switching to RadioButton2 rewrites the same row with Valor 2, and the
                       ' notice becomes "Nuevo Usuario almacenado" even though the row already
                       ' existed.
                       Principal.RadioButton2.Checked = True
                       Principal.GuardarToolStripMenuItem.PerformClick()
                       Assert.Equal({"ana|clave2|2"}, Usuarios())

                       Principal.TextBox1.Text = "ana"
                       Tecla(Principal, Keys.Return)
                       Assert.True(Principal.RadioButton2.Checked)
                       Principal.EliminarToolStripMenuItem.PerformClick()
                       Assert.Empty(Usuarios())

                       Assert.Equal({"¿Deseas crear un nuevo usuario?", "Nuevo administrador almacenado",
                                     "Nuevo Usuario almacenado", "¿Deseas eliminar este usuario?"}, Avisos.Mensajes)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Guardar_SinUsuarioOContrasena_NoGuardaYLoDice()
        EnHilo(Sub()
                   ' Only the creation prompt needs an answer; both failed saves only show a
                   ' notice and leave the table empty.
                   Using Avisos As New Dialogos(DialogResult.Yes)
                       Dim Principal As Form3 = Arranca()
                       Principal.TextBox1.Text = "luis"
                       Tecla(Principal, Keys.Return)
                       ' The password is still empty here, so this save stops on the password
                       ' check before any write.
                       Principal.GuardarToolStripMenuItem.PerformClick()
                       Principal.TextBox1.Text = ""
                       Principal.TextBox2.Text = "clave"
                       ' With the user emptied and a password filled, the user check fires
                       ' instead.
                       Principal.GuardarToolStripMenuItem.PerformClick()

                       Assert.Equal({"¿Deseas crear un nuevo usuario?", "Ingrese Contraseña para continuar",
                                     "Ingrese Usuario para continuar"}, Avisos.Mensajes)
                       Assert.Empty(Usuarios())
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Salir_ConUsuarioAbiertoLimpia_SinElPreguntaYCierra()
        EnHilo(Sub()
                   Ejecuta("Insert into base_web.Usuarios (Usuario, Contraseña, Valor) values ('ana', 'clave', 1)")
                   Using Avisos As New Dialogos(DialogResult.No, DialogResult.Yes)
                       Dim Principal As Form3 = Arranca()
                       Principal.TextBox1.Text = "ana"
                       Tecla(Principal, Keys.Return)
                       ' With a user open, the first Salir resets the tab without asking: both
                       ' boxes empty, the user box enabled and Guardar disabled.
                       Principal.SalirToolStripMenuItem.PerformClick()
                       Assert.Equal("", Principal.TextBox1.Text)
                       Assert.Equal("", Principal.TextBox2.Text)
                       Assert.True(Principal.TextBox1.Enabled)
                       Assert.False(Principal.GuardarToolStripMenuItem.Enabled)
                       Assert.Empty(Avisos.Mensajes)

                       ' With nothing open, Salir asks "¿Deseas salir?"; the queued No keeps the
                       ' form visible and the following Yes hides it.
                       Principal.SalirToolStripMenuItem.PerformClick()
                       Assert.True(Principal.Visible)
                       Principal.SalirToolStripMenuItem.PerformClick()
                       Assert.False(Principal.Visible)
                       Assert.Equal({"¿Deseas salir?", "¿Deseas salir?"}, Avisos.Mensajes)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Busqueda_ListaLosQueContienenElTextoYPasaElElegido()
        EnHilo(Sub()
                   For Each Nombre As String In {"ana", "mariana", "pedro"}
                       ' The ? placeholder is bound to Nombre, so the three rows differ only in
                       ' Usuario.
                       Ejecuta("Insert into base_web.Usuarios (Usuario, Contraseña, Valor) values (?, 'clave', 2)", Nombre)
                   Next
                   Dim Principal As Form3 = Arranca()
                   Tecla(Principal, Keys.F1 Or Keys.Shift)
                   Dim Buscar As Busqueda = Formas.Busqueda
                   Assert.True(Buscar.Visible)

                   ' The list keeps names that contain the text anywhere: "ana" matches ana and
                   ' mariana but not pedro.
                   Buscar.TextBox1.Text = "ana"
                   Assert.Equal({"ana", "mariana"}, Buscar.ListBox1.Items.Cast(Of String))
                   Buscar.ListBox1.SelectedIndex = 1
                   ' Return on the list copies the chosen name into Form3's user box and disposes
                   ' the search form.
                   Invoca(Buscar, "ListBox1_KeyDown", Buscar.ListBox1, New KeyEventArgs(Keys.Return))

                   Assert.Equal("mariana", Principal.TextBox1.Text)
                   Assert.True(Buscar.IsDisposed)
               End Sub)
    End Sub
End Class
