' Edits two sets of connection settings, one for PZP and one for the web, that are kept in the
' shared pb variables. On load, each shared value is copied into its text box's Tag and Text, so
' the Tag keeps the value the form opened with. Saving copies the trimmed text into the shared
' variables, writes both INI sections encrypted and then calls GuardaEnODBCs. Testing makes the
' same copy, tries both connections and then restores the shared variables from the Tags.
Imports System.Data.Odbc

Public Class frmDatosDeConexion
    ''' <summary>
    ''' When True, saving just closes the form. When False, a changed server value shows a restart
    ''' notice and ends the program.
    ''' </summary>
    Public blEntrando As Boolean

    Private Sub frmDatosDeConexion_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The Tags keep the values from load, so Button2_Click can restore them after a test and
        ' Button1_Click can tell whether a server changed.
        txtServidorPZP.Tag = pbServidorPZP
        txtUsuarioPZP.Tag = pbUsuarioPZP
        txtPasswordPZP.Tag = pbPasswPZP
        txtPuertoPZP.Tag = pbPuertoPZP
        txtBdDPZP.Tag = pbBaseDDPZP
        txtServidorPZP.Text = txtServidorPZP.Tag
        txtUsuarioPZP.Text = txtUsuarioPZP.Tag
        txtPasswordPZP.Text = txtPasswordPZP.Tag
        txtPuertoPZP.Text = txtPuertoPZP.Tag
        txtBdDPZP.Text = txtBdDPZP.Tag

        txtServidorWeb.Tag = pbServidorWeb
        txtUsuarioWeb.Tag = pbUsuarioWeb
        txtPasswordWeb.Tag = pbPasswWeb
        txtPuertoWeb.Tag = pbPuertoWeb
        txtBdDWeb.Tag = pbBaseDDWeb
        txtServidorWeb.Text = txtServidorWeb.Tag
        txtUsuarioWeb.Text = txtUsuarioWeb.Tag
        txtPasswordWeb.Text = txtPasswordWeb.Tag
        txtPuertoWeb.Text = txtPuertoWeb.Tag
        txtBdDWeb.Text = txtBdDWeb.Tag
    End Sub

    Private Sub PasarAqui()
        ' Trimming turns a password box that holds only spaces into Space(0), which GrabaIni then
        ' writes as DATO VACÍO.
        pbServidorPZP = txtServidorPZP.Text.Trim()
        pbUsuarioPZP = txtUsuarioPZP.Text.Trim()
        pbPasswPZP = txtPasswordPZP.Text.Trim()
        pbPuertoPZP = txtPuertoPZP.Text.Trim()
        pbBaseDDPZP = txtBdDPZP.Text.Trim()

        pbServidorWeb = txtServidorWeb.Text.Trim()
        pbUsuarioWeb = txtUsuarioWeb.Text.Trim()
        pbPasswWeb = txtPasswordWeb.Text.Trim()
        pbPuertoWeb = txtPuertoWeb.Text.Trim()
        pbBaseDDWeb = txtBdDWeb.Text.Trim()
    End Sub

    ''' <summary>
    ''' Writes one section per call, chosen by blPZP, and passes every value through Encripta before
    ''' EscribeIni stores it in pbArchivoIni. It reads the shared variables, so PasarAqui must run
    ''' first.
    ''' </summary>
    Private Sub GrabaIni(ByVal blPZP As Boolean)
        ' Aquí se graban los datos en el archivo INI.
        Dim dbINI1 As New JLpz5gj.libJLCM
        Dim dbUtil As New JLpz5gj.Utilerias
        Dim lpSeccionINI As String

        If blPZP Then
            lpSeccionINI = "Conexión a PZP"
            dbINI1.EscribeIni(lpSeccionINI, "Servidor", dbUtil.Encripta(pbServidorPZP), pbArchivoIni)
            dbINI1.EscribeIni(lpSeccionINI, "Base de datos", dbUtil.Encripta(pbBaseDDPZP), pbArchivoIni)
            dbINI1.EscribeIni(lpSeccionINI, "Usuario", dbUtil.Encripta(pbUsuarioPZP), pbArchivoIni)
            ' An empty password is stored as the text "DATO VACÍO" rather than as an empty value.
            dbINI1.EscribeIni(lpSeccionINI, "Contraseña", dbUtil.Encripta(IIf(pbPasswPZP = Space(0), "DATO VACÍO", pbPasswPZP)), pbArchivoIni)
            dbINI1.EscribeIni(lpSeccionINI, "Puerto", dbUtil.Encripta(pbPuertoPZP), pbArchivoIni)

        Else
            lpSeccionINI = "Conexión web"
            dbINI1.EscribeIni(lpSeccionINI, "Servidor", dbUtil.Encripta(pbServidorWeb), pbArchivoIni)
            dbINI1.EscribeIni(lpSeccionINI, "Base de datos", dbUtil.Encripta(pbBaseDDWeb), pbArchivoIni)
            dbINI1.EscribeIni(lpSeccionINI, "Usuario", dbUtil.Encripta(pbUsuarioWeb), pbArchivoIni)
            dbINI1.EscribeIni(lpSeccionINI, "Contraseña", dbUtil.Encripta(IIf(pbPasswWeb = Space(0), "DATO VACÍO", pbPasswWeb)), pbArchivoIni)
            dbINI1.EscribeIni(lpSeccionINI, "Puerto", dbUtil.Encripta(pbPuertoWeb), pbArchivoIni)

        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Se quiere grabar estos datos.
        ' Hay que hacer tres cosas.
        ' pasar lo del textbox a las variables
        ' modificar el ini, que tiene que estar cifrado
        ' modificar los ODBC para que apunten al server nuevo.

        PasarAqui()
        ' Both sections are written on every save, even if only one set of fields changed.
        GrabaIni(True)
        GrabaIni(False)
        GuardaEnODBCs()

        If blEntrando Then
            Me.Close()
        Else
            ' The Tags still hold the servers from load, so this compares old with new. Only the
            ' two servers are checked, so changing only the user, password, port or database
            ' closes the form without the notice.
            If txtServidorPZP.Tag = pbServidorPZP And txtServidorWeb.Tag = pbServidorWeb Then
                ' Cierre normal
                Me.Close()
            Else
                ' End stops the whole program right after the message, so no later form code runs.
                MsgBox("Es necesario reiniciar este programa para que los cambios surtan efecto", _
                  MsgBoxStyle.Information, "El programa se cerrará")
                End
            End If
        End If
    End Sub

    Private Sub txtServidorPZP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtServidorPZP.KeyPress
        ' Each text box passes its key to jlEnter. The port boxes pass "9", the database boxes
        ' pass "¡" and the others pass an empty second argument.
        jlEnter(e, "")
    End Sub

    Private Sub txtUsuarioPZP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUsuarioPZP.KeyPress
        jlEnter(e, "")
    End Sub

    Private Sub txtPasswordPZP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPasswordPZP.KeyPress
        jlEnter(e, "")
    End Sub

    Private Sub txtPuertoPZP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPuertoPZP.KeyPress
        jlEnter(e, "9")
    End Sub

    Private Sub frmDatosDeConexion_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Focus is set here because a control cannot take focus until the form is visible, which
        ' it is not yet during Load.
        txtServidorPZP.Focus()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' hay que ver que si se puede conectar vale por tanto dos
        Dim cnProbando As New OdbcConnection
        Dim blConexorPZP As Boolean
        Dim blConexorweb As Boolean
        ' The typed values go into the shared variables only for the two AbreConexion calls, and
        ' both calls use the same OdbcConnection.
        PasarAqui()
        blConexorPZP = AbreConexion(cnProbando, False, False)
        blConexorweb = AbreConexion(cnProbando, True, False)

        ' Copying the Tags back undoes PasarAqui, so after a test the shared variables hold the
        ' values from load again and only Button1_Click keeps new values.
        pbServidorPZP = txtServidorPZP.Tag
        pbUsuarioPZP = txtUsuarioPZP.Tag
        pbPasswPZP = txtPasswordPZP.Tag
        pbPuertoPZP = txtPuertoPZP.Tag
        pbBaseDDPZP = txtBdDPZP.Tag
        pbServidorWeb = txtServidorWeb.Tag
        pbUsuarioWeb = txtUsuarioWeb.Tag
        pbPasswWeb = txtPasswordWeb.Tag
        pbPuertoWeb = txtPuertoWeb.Tag
        pbBaseDDWeb = txtBdDWeb.Tag

        If blConexorPZP And blConexorweb Then
            MsgBox("Conexión correcta a los servidores indicados", MsgBoxStyle.Information, "Atención")
        Else
            ' Example: if the web test succeeds and PZP fails, the message ends "de PuntoZero". If
            ' PZP succeeds and web fails, it ends "Web". If both fail, it ends "Web ni al de
            ' PuntoZero".
            MsgBox("No es posible conectar al servidor " + IIf(blConexorweb, " de PuntoZero", IIf(blConexorPZP, "Web", "Web ni al de PuntoZero")), _
               MsgBoxStyle.Exclamation, "Error")
        End If
    End Sub

    Private Sub txtBdDPZP_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBdDPZP.KeyPress
        jlEnter(e, "¡")
    End Sub

    Private Sub txtServidorWeb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtServidorWeb.KeyPress
        jlEnter(e, "")
    End Sub

    Private Sub txtUsuarioWeb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtUsuarioWeb.KeyPress
        jlEnter(e, "")
    End Sub

    Private Sub txtPasswordWeb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPasswordWeb.KeyPress
        jlEnter(e, "")
    End Sub

    Private Sub txtPuertoWeb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPuertoWeb.KeyPress
        jlEnter(e, "9")
    End Sub

    Private Sub txtBdDWeb_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtBdDWeb.KeyPress
        ' This uses the same argument as txtBdDPZP, so both database boxes get the same jlEnter
        ' handling.
        jlEnter(e, "¡")
    End Sub
End Class
