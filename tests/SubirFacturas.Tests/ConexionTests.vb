Imports JLpz5gj

''' <summary>
''' Tests how connection data goes through frmDatosDeConexion, the INI and the ODBC registry entry,
''' across repeated starts of Form3.
''' </summary>
Public Class ConexionTests
    ''' <summary>
    ''' These are the INI section names. LeeIni matches them ignoring case.
    ''' </summary>
    Private Const Web As String = "Conexión web"
    Private Const PZP As String = "Conexión a PZP"

    <Fact>
    Public Sub Grabar_AlFallarLaConexion_ElSiguienteArranqueConectaConLoGrabado()
        EnHilo(Sub()
                   ' INI values are stored encrypted, so the port is written through Encripta.
                   ' Port 1 makes the first web connection fail.
                   Call New libJLCM().EscribeIni(Web, "Puerto", New Utilerias().Encripta("1"), pbArchivoIni)
                   ' The single Yes answers the failed-connection box; any later box gets OK.
                   Using Avisos As New Dialogos(DialogResult.Yes)
                       Avisos.Al(Of frmDatosDeConexion)(Sub(Datos)
                                                            ' Opened by the failing start, the form has
                                                            ' blEntrando set; opened from Button3 in the next
                                                            ' test, it does not.
                                                            Assert.True(Datos.blEntrando)
                                                            ' The form shows the decrypted INI value.
                                                            Assert.Equal("1", Datos.txtPuertoWeb.Text)
                                                            Datos.txtServidorWeb.Text = "127.0.0.1"
                                                            ' The spaces check trimming: the next start reads
                                                            ' back "3306", as asserted below.
                                                            Datos.txtPuertoWeb.Text = " 3306 "
                                                            Datos.Button1.PerformClick()
                                                        End Sub)
                       ' Disposing makes the next Arranca get a fresh default Form3, so Load runs
                       ' again.
                       Arranca().Dispose()
                       Assert.Equal(1, Avisos.Mensajes.Count)
                       Assert.StartsWith("No fue posible conectar", Avisos.Mensajes(0))
                       ' Saving also writes the server into the HKCU ODBC entry ServidorWeb.
                       Using Llave = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\ODBC\ODBC.INI\ServidorWeb")
                           Assert.Equal("127.0.0.1", Llave.GetValue("SERVER"))
                       End Using

                       ' Wrong values in memory show below that the second start reloads the
                       ' globals from the INI rather than keeping them.
                       pbServidorWeb = "otro"
                       pbPuertoWeb = "0"
                       Dim Principal As Form3 = Arranca()

                       ' Still one message: the second start connected without complaint.
                       Assert.Equal(1, Avisos.Mensajes.Count)
                       Assert.Equal("127.0.0.1", pbServidorWeb)
                       Assert.Equal("3306", pbPuertoWeb)
                       Assert.Equal(ConnectionState.Open, DirectCast(Campo(Principal, "BaseConnWeb"), OdbcConnection).State)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Grabar_ContrasenaVacia_SeGuardaComoMarcaYSeLeeVacia()
        EnHilo(Sub()
                   Using Avisos As New Dialogos()
                       ' Opened from Button3 after a good start, so blEntrando is false.
                       Avisos.Al(Of frmDatosDeConexion)(Sub(Datos)
                                                            Assert.False(Datos.blEntrando)
                                                            Datos.txtPasswordPZP.Text = ""
                                                            Datos.Button1.PerformClick()
                                                        End Sub)
                       Arranca().Button3.PerformClick()

                       Assert.Empty(Avisos.Mensajes)
                       Assert.Equal("", pbPasswPZP)
                       ' An empty password is stored as the encrypted marker "DATO VACÍO", not as
                       ' an empty value, yet pbPasswPZP reads back "".
                       Assert.Equal(New Utilerias().Encripta("DATO VACÍO"), New libJLCM().LeeIni(PZP, "Contraseña", pbArchivoIni))
                       ' Reading through LeeEscribeInI also turns the marker into "" instead of
                       ' giving back the "otra" passed in.
                       Assert.Equal("", LeeEscribeInI(PZP, "Contraseña", "otra", True))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub PrimerArranque_SinIni_EscribeCadaDatoConSuValorPorOmisionYLoLee()
        EnHilo(Sub()
                   ' With no INI, Load takes the first-start path and writes every key with its
                   ' default.
                   IO.File.Delete(pbArchivoIni)
                   ' The globals are reset to the defaults the start needs to connect, since
                   ' earlier tests may have changed them.
                   pbServidorPZP = "localhost"
                   pbUsuarioPZP = "subir_facturas"
                   pbPasswPZP = "subir_facturas"
                   pbServidorWeb = "localhost"
                   pbUsuarioWeb = "subir_facturas"
                   pbPasswWeb = "subir_facturas"
                   Using Avisos As New Dialogos()
                       Dim Principal As Form3 = Arranca()

                       Assert.Empty(Avisos.Mensajes)
                       Assert.Equal(ConnectionState.Open, DirectCast(Campo(Principal, "BaseConnWeb"), OdbcConnection).State)
                       ' Defaults land encrypted in their sections, for example "base_web" and
                       ' "3306".
                       Assert.Equal(New Utilerias().Encripta("base_web"), New libJLCM().LeeIni(Web, "Base de datos", pbArchivoIni))
                       Assert.Equal(New Utilerias().Encripta("3306"), New libJLCM().LeeIni(PZP, "Puerto", pbArchivoIni))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Probar_NombraElServidorQueFallaYDevuelveLosValoresEnUso()
        EnHilo(Sub()
                   Using Avisos As New Dialogos()
                       Avisos.Al(Of frmDatosDeConexion)(Sub(Datos)
                                                            ' Only the web port is wrong, so Probar names only
                                                            ' the web server.
                                                            Datos.txtPuertoWeb.Text = "1"
                                                            Datos.Button2.PerformClick()
                                                            ' A failed probe leaves the port in use at 3306;
                                                            ' probing never saves the text boxes' values.
                                                            Assert.Equal("3306", pbPuertoWeb)
                                                            Datos.txtPuertoWeb.Text = "3306"
                                                            Datos.txtPuertoPZP.Text = "1"
                                                            Datos.Button2.PerformClick()
                                                            Assert.Equal("3306", pbPuertoPZP)
                                                            Datos.txtPuertoPZP.Text = "3306"
                                                            Datos.Button2.PerformClick()
                                                            Datos.Close()
                                                        End Sub)
                       Arranca().Button3.PerformClick()

                       ' The double space in the PuntoZero message is how the program shows it.
                       Assert.Equal({"No es posible conectar al servidor Web",
                                     "No es posible conectar al servidor  de PuntoZero",
                                     "Conexión correcta a los servidores indicados"}, Avisos.Mensajes)
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub JlEnter_AplicaCadaPlantilla()
        EnHilo(Sub()
                   Dim Tecla As New KeyPressEventArgs("a"c)
                   ' Under template "9", a letter is turned into Chr(27).
                   jlEnter(Tecla, "9")
                   Assert.Equal(Chr(27), Tecla.KeyChar)
                   ' Digits, the point, the minus sign and backspace pass through unchanged under
                   ' "9".
                   For Each Permitida As Char In "7.-" & Chr(8)
                       Tecla = New KeyPressEventArgs(Permitida)
                       jlEnter(Tecla, "9")
                       Assert.Equal(Permitida, Tecla.KeyChar)
                   Next
                   Tecla = New KeyPressEventArgs("D"c)
                   jlEnter(Tecla, "¡")
                   ' Template "¡" lowercases letters.
                   Assert.Equal("d"c, Tecla.KeyChar)
                   Tecla = New KeyPressEventArgs("'"c)
                   jlEnter(Tecla, "¡")
                   ' Under "¡" the quote becomes Chr(0); under an empty template it passes.
                   Assert.Equal(Chr(0), Tecla.KeyChar)
                   Tecla = New KeyPressEventArgs("'"c)
                   jlEnter(Tecla, "")
                   Assert.Equal("'"c, Tecla.KeyChar)

                   ' Enter is taken and sent on as Tab (SendKeys moves the focus where a window manager
                   ' keeps an active window; Xvfb alone has none).
                   Tecla = New KeyPressEventArgs(ChrW(13))
                   jlEnter(Tecla, "")
                   ' Enter is marked handled, so the text box never receives it.
                   Assert.True(Tecla.Handled)
               End Sub)
    End Sub
End Class
