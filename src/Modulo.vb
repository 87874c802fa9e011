' Keeps connection settings for two MySQL servers, a local one and a web one, in module fields
' with built-in defaults. AbreConexion builds an ODBC connection string from either set and opens
' it, and GuardaEnODBCs copies both sets into two named ODBC data source entries in the registry.
' LeeEscribeInI reads a key from the ini file in the program's folder, writing the default there
' first if the key is absent. jlEnter is a keystroke filter for text boxes.
Imports System.Data.Odbc
Imports System.Windows.Forms

Module Modulo
    'Dir App Convertir Facturas
    Public pbArchivoIni As String = My.Application.Info.DirectoryPath & "\" & _
                                    "Subir Facturas.ini"

    'Valores de Default PZP que serán actualizados por LeeIni
    Public pbServidorPZP As String = "localhost"
    Public pbBaseDDPZP = "datos1"
    Public pbUsuarioPZP = "root"
    Public pbPasswPZP = Space(0)
    Public pbPuertoPZP = "3306"

    Public pbServidorWeb As String = "203.0.113.10"
    Public pbBaseDDWeb = "base_web"
    Public pbUsuarioWeb = "usuario_web"
    Public pbPasswWeb = "<PASSWORD>"
    Public pbPuertoWeb = "3306"

    Private Sub GuardaDeODBC(ByVal Dato As String, ByVal Valor As String, _
                             ByVal byVez As Byte)
        Dim ClvRegistro = New JLpz5gj.DelRegistro
        Dim strLlave As String = "Software\ODBC\ODBC.INI\"

        ' A byVez of 1 selects the local data source entry, and any other value selects the web
        ' one.
        If byVez = 1 Then
            strLlave &= "myodbc3-test"
        Else
            strLlave &= "ServidorWeb"
        End If
        ClvRegistro.GrabarCadena(strLlave, Dato, Valor, &H80000001)
        ClvRegistro = Nothing
    End Sub

    ''' <summary>
    ''' Returns False when Open throws, but odbConn is still set to the unopened connection, so
    ''' callers must check the result before using it. When blSoloConectar is true, the DATABASE
    ''' part is left out and the server is reached without selecting a schema.
    ''' </summary>
    Public Function AbreConexion(ByRef odbConn As OdbcConnection, _
                                    Optional ByVal blWeb As Boolean = _
                                    False, _
                                 Optional ByVal blSoloConectar As Boolean = _
                                    False) As Boolean
        Dim Servidor As String
        Dim strBase, strUsuario, strPassw, strPuerto As String

        If blWeb Then
            Servidor = pbServidorWeb
            strBase = pbBaseDDWeb
            strUsuario = pbUsuarioWeb
            strPassw = pbPasswWeb
            strPuerto = pbPuertoWeb
        Else   'trae los de default de PZP o los de Leeini
            Servidor = pbServidorPZP
            strBase = pbBaseDDPZP
            strUsuario = pbUsuarioPZP
            strPassw = pbPasswPZP
            strPuerto = pbPuertoPZP
        End If

        ' Success is assumed here and is cleared only in the Catch below.
        AbreConexion = True
        Dim strCadena As String = "DRIVER={MySQL ODBC 3.51 Driver};" & _
                                  "SERVER=" & Servidor
        strCadena &= ";PORT=" & strPuerto
        If Not blSoloConectar Then
            strCadena &= ";DATABASE=" & strBase
        End If
        strCadena &= ";UID=" & strUsuario
        strCadena &= ";PWD=" & strPassw
        strCadena &= ";OPTION=18475"

        odbConn = New OdbcConnection
        odbConn.ConnectionString = strCadena
        Try
            ' The connection was created just above, so it is always Closed and Open is always
            ' attempted.
            If odbConn.State = ConnectionState.Closed Then
                odbConn.Open()
            End If
        Catch ex As Exception
            AbreConexion = False
        End Try
    End Function

    ''' <summary>
    ''' Writes the same five keys for each entry, first the local settings and then the web
    ''' settings.
    ''' </summary>
    Public Sub GuardaEnODBCs()
        GuardaDeODBC("SERVER", pbServidorPZP, 1)
        GuardaDeODBC("DATABASE", pbBaseDDPZP, 1)
        GuardaDeODBC("UID", pbUsuarioPZP, 1)
        GuardaDeODBC("PWD", pbPasswPZP, 1)
        GuardaDeODBC("PORT", pbPuertoPZP, 1)

        GuardaDeODBC("SERVER", pbServidorWeb, 2)
        GuardaDeODBC("DATABASE", pbBaseDDWeb, 2)
        GuardaDeODBC("UID", pbUsuarioWeb, 2)
        GuardaDeODBC("PWD", pbPasswWeb, 2)
        GuardaDeODBC("PORT", pbPuertoWeb, 2)
    End Sub

    Public Sub jlEnter(ByRef Tecla As System.Windows.Forms.KeyPressEventArgs, _
                       Optional ByVal Plantilla As String = "")
        Dim Key As Short = Asc(Tecla.KeyChar)

        ' Enter (13) is swallowed and turned into a Tab, moving focus to the next control. This
        ' runs even without a template.
        If Key = 13 Then
            Tecla.Handled = True
            SendKeys.Send("{TAB}")
        ElseIf Plantilla <> Space(0) Then
            ' For any non-empty template, a single quote is replaced with Chr(0).
            If Tecla.KeyChar = "'" Then
                Tecla.KeyChar = Chr(0)
            End If

            ' A template not listed below leaves the key unchanged.
            Select Case Plantilla
                Case "!"
                    Tecla.KeyChar = UCase(Tecla.KeyChar)
                    ' After upper-casing, a backslash is discarded.
                    If Tecla.KeyChar = "\" Then
                        Tecla.Handled = True
                    End If
                Case "¡"
                    Tecla.KeyChar = LCase(Tecla.KeyChar)
                    If Tecla.KeyChar = "\" Then
                        Tecla.Handled = True
                    End If

                Case "9"
                    ' Allows backspace (8), period (46), minus (45) and the digits 48 to 57.
                    If Not (Key = 8 Or Key = 46 Or Key = 45 Or _
                            (Key >= 48 And Key <= 57)) Then
                        ' A rejected key is replaced with Chr(27) rather than marked Handled, and
                        ' a beep sounds.
                        Tecla.KeyChar = Chr(27)
                        Beep()
                    End If
                Case "T"
                    ' Like "9" but without minus, and with 58 (colon) allowed for time entry.
                    If Not (Key = 8 Or Key = 46 Or _
                            (Key >= 48 And Key <= 58)) Then
                        Tecla.KeyChar = Chr(27)
                        Beep()
                    End If
            End Select
        End If
    End Sub

    ''' <summary>
    ''' The text "DATO VACÍO" stores an empty value as non-empty. For example, an absent key with
    ''' default "" is written as that marker, then read back on the second pass and returned as "".
    ''' </summary>
    Public Function LeeEscribeInI(ByVal Seccion As String, _
                                  ByVal Dato As String, _
                                  ByVal ValorDefault As String, _
                                  Optional ByVal Encriptar As Boolean = _
                                  False) As String
        Dim ClvLeeIni = New JLpz5gj.libJLCM
        Dim ClvEn = New JLpz5gj.Utilerias
        Dim strValor As String
        Dim blEscrito As Boolean

        ' A missing key is written first and then read again, passing through the same decrypt and
        ' marker steps as a stored one. Where that write did not last, the value written is used.
        Do
            strValor = Trim(ClvLeeIni.LeeIni(Seccion, Dato, pbArchivoIni))
            ' blEscrito ensures the write happens only once, so the loop runs at most twice.
            If strValor = Space(0) And Not blEscrito Then
                If ValorDefault = Space(0) Then ValorDefault = "DATO VACÍO"
                'no estaba en el ini, lo va a escribir como es
                If Encriptar Then _
                    ValorDefault = ClvEn.Encripta(ValorDefault)
                ClvLeeIni.EscribeIni(Seccion, Dato, ValorDefault, pbArchivoIni)
                blEscrito = True
            Else     'está en el ini
                ' When Encriptar is true, ValorDefault is already encrypted at this point, so the
                ' DesEncripta below recovers the plain default.
                If strValor = Space(0) Then strValor = ValorDefault
                If Encriptar Then _
                    strValor = ClvEn.DesEncripta(strValor)
                If strValor = "DATO VACÍO" Then strValor = Space(0)
                Exit Do
            End If
        Loop

        LeeEscribeInI = strValor
        ClvLeeIni = Nothing
        ClvEn = Nothing
    End Function
End Module
