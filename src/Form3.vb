Imports System.Data.Odbc

''' <summary>
''' Form3 keeps both database connections as fields, and several background-worker fields act as the
''' shared channel between the worker threads and Timer1. BaseConnDatos is the connection that the
''' adapters read remisiones, remisionesdetalle and auto_servicio from. BaseConnWeb carries every
''' command built by ComandoWeb, together with the pedidos lookups and the Usuarios maintenance.
''' </summary>
Public Class Form3
    Private Declare Function SQLConfigDataSource Lib "ODBCCP32.DLL" _
    (ByVal hwndParent As Integer, _
    ByVal fRequest As Integer, _
    ByVal lpszDriver As String, _
    ByVal lpszAttributes As String) As Integer

    ' Declaracion de conexion.
    Dim BaseConnDatos As New OdbcConnection
    Dim BaseConnWeb As New OdbcConnection
    ''' <summary>
    ''' Holds the loop index of the row the upload worker reached last. Timer1 reads it on the UI
    ''' thread. A value of 0 hides Label2, and RunWorkerCompleted resets it to 0 for that reason.
    ''' </summary>
    Dim var As Integer 'variable que tendrá el numero de registros pedidos
    ''' <summary>
    ''' Holds the name of the current upload stage. Timer1 treats an empty string as idle and then
    ''' shows the default caption in Label1.
    ''' </summary>
    Dim Subiendo As String 'BACKGROUND1 Que esta subiendo
    ''' <summary>
    ''' Holds the row count of the current stage. Timer1 shows it next to the stage name, and it is
    ''' reassigned before each of the first three loops.
    ''' </summary>
    Dim Ctot As Integer 'BACKGROUND1 Cantidad total que se va a subir
    ''' <summary>
    ''' Stays 0 when a run ends normally and becomes 1 when an error was caught. It is reset at the
    ''' start of each DoWork and read in RunWorkerCompleted.
    ''' </summary>
    Dim cance As Integer 'BACKGROUND1 cancelar proceso
    ''' <summary>
    ''' Holds the button picked in the Retry/Cancel error box. Retry lets the user start the upload
    ''' again, and Cancel ends the program.
    ''' </summary>
    Dim Rein As DialogResult 'BACKGROUND1 Reincorporar
    ''' <summary>
    ''' Timer1 shows this value as "Revisando id" while in review mode. When it is 0, Label2 stays
    ''' hidden.
    ''' </summary>
    Dim Ni As Integer = 0 'BACKGROUND2 este es el valor del ID que se esta buscando para 
    ''' <summary>
    ''' Chooses which progress display Timer1 renders. Button1 sets it to 0 and Button2 sets it to
    ''' 1.
    ''' </summary>
    Dim QPrecione As Short = 0 '0= Button1 Subir Informacion, 1 =  Button2 Buscar Registros
    ''' <summary>
    ''' Holds 1 when RadioButton1 is checked and 2 when RadioButton2 is checked. Guardar writes it
    ''' into the Valor column.
    ''' </summary>
    Dim ValorChek As Short 'valor del nivel de escancia
    ''' <summary>
    ''' Holds the user name exactly as it was loaded by TextBox1_KeyDown. The Update uses it in its
    ''' WHERE clause, so the row is still found after the name in TextBox1 is edited.
    ''' </summary>
    Dim UsuAnte As String
    ''' <summary>
    ''' Is 0 when Guardar should insert a new user and 1 when it should update a loaded one.
    ''' TextBox1_KeyDown sets it to 1, and Guardar and Salir reset it to 0.
    ''' </summary>
    Friend Actu As Short

    ''' <summary>
    ''' Builds the attribute list that SQLConfigDataSource expects: key=value pairs, each ended by
    ''' Chr(0). The null terminator of the marshalled string then closes the list. The method makes
    ''' two calls with the same DSN name, so an existing entry is replaced and not duplicated.
    ''' </summary>
    Private Sub CrearODBC(ByVal sDsnName As String, _
                          ByVal sServidor As String, _
                          ByVal sBaseDD As String, _
                          ByVal sUsuario As String, _
                          ByVal sPassword As String, _
                          ByVal sPuerto As String)

        ' Crea (o modifica) un acceso ODBC de win32 para conectar (via ODBC) a MySQL.
        ' Le tienes que indicar estos parametros obligatorios:
        '
        '   sDsnName:   Nombre del origen de datos (DSN).
        '   sServidor:  Maquina que sirve MySQL.
        '   sBaseDD:    Base de datos por defecto. Al conectar, esta será la base donde estemos.
        '   sUsuario:   Nombre de cuenta MySQL con la que se conectará.

        Dim sDriver As String
        Dim sAttributes As String
        Dim sApp As String

        ' Creamos el ODBC para conectar con MySQL
        sApp = "MySQL ODBC 3.51 TEST DSN"
        ' This string must match the name of the installed ODBC driver exactly, or both
        ' configuration calls fail.
        sDriver = "MySQL ODBC 3.51 Driver"
        ' The first list holds only DSN, Server and Description, which is enough to identify the
        ' entry for the request-3 call that follows.
        sAttributes = "DSN=" & sDsnName & Chr(0)
        sAttributes = sAttributes & "Server=" & sServidor & Chr(0)
        ' Request 3 is ODBC_REMOVE_DSN, so the call below deletes any user DSN with this name. The
        ' window handle 0 means no dialog is shown, and when no such DSN exists the call simply
        ' has nothing to remove.
        sAttributes = sAttributes & "Description=" & sApp & Chr(0)
        ' Definimos ODBC para conectar al servidor MySQL sin base definida
        SQLConfigDataSource(0, 3, sDriver, sAttributes)

        ' Definimos ODBC para conectar al servidor MySQL con base definida
        sAttributes = "DSN=" & sDsnName & Chr(0)
        ' The second list repeats the identifying pairs and then adds the database, user, port and
        ' password that the add request stores.
        sAttributes = sAttributes & "Server=" & sServidor & Chr(0)
        sAttributes = sAttributes & "Description=" & sApp & Chr(0)
        sAttributes = sAttributes & "Database=" & sBaseDD & Chr(0)
        sAttributes = sAttributes & "User=" & sUsuario & Chr(0)
        sAttributes = sAttributes & "Port=" & sPuerto & Chr(0)
        sAttributes = sAttributes & "Password=" & sPassword & Chr(0)
        sAttributes = sAttributes & "Trusted_Connection=True" & Chr(0)
        ' Request 1 is ODBC_ADD_DSN, which creates the user DSN with the full attribute list.
        ' Neither call's result is read, so a failure here only shows up later, when HayConexiones
        ' tries to open the connections.
        SQLConfigDataSource(0, 1, sDriver, sAttributes)

    End Sub
    ''' <summary>
    ''' Closes only BaseConnWeb. The local connection is closed at the end of a successful upload in
    ''' BackgroundWorker1_RunWorkerCompleted.
    ''' </summary>
    Private Sub Form3_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        BaseConnWeb.Close()
    End Sub
    ''' <summary>
    ''' Refreshes the five shared connection settings of one server from one INI section. Each
    ''' LeeEscribeInI call receives the variable's current value and overwrites that variable with
    ''' its result, so the settings change in place.
    ''' </summary>
    Private Sub LeerConexion(ByVal blPZP As Boolean)
        Dim stSeccion As String

        ' True selects the local server's section and variables. False selects the web server's.
        ' HayConexiones calls both branches on every pass.
        If blPZP Then
            stSeccion                   = "Conexión a PZP"

            pbServidorPZP               = LeeEscribeInI(stSeccion, "Servidor", pbServidorPZP, True)
            pbBaseDDPZP                 = LeeEscribeInI(stSeccion, "Base de datos", pbBaseDDPZP, True)
            pbUsuarioPZP                = LeeEscribeInI(stSeccion, "Usuario", pbUsuarioPZP, True)
            pbPasswPZP                  = LeeEscribeInI(stSeccion, "Contraseña", pbPasswPZP, True)
            pbPuertoPZP                 = LeeEscribeInI(stSeccion, "Puerto", pbPuertoPZP, True)

        Else
            stSeccion                   = "Conexión web"

            pbServidorWeb               = LeeEscribeInI(stSeccion, "Servidor", pbServidorWeb, True)
            pbBaseDDWeb                 = LeeEscribeInI(stSeccion, "Base de datos", pbBaseDDWeb, True)
            pbUsuarioWeb                = LeeEscribeInI(stSeccion, "Usuario", pbUsuarioWeb, True)
            pbPasswWeb                  = LeeEscribeInI(stSeccion, "Contraseña", pbPasswWeb, True)
            pbPuertoWeb                 = LeeEscribeInI(stSeccion, "Puerto", pbPuertoWeb, True)

        End If

    End Sub
    ''' <summary>
    ''' Returns True only when the user presses Yes. MsgBoxStyle.OkOnly is 0, so when blNoDefault is
    ''' False adding it leaves Yes as the default button. When blNoDefault is True, DefaultButton2
    ''' makes No the default, so pressing Enter declines.
    ''' </summary>
    Private Function SiOno(ByVal stTexto As String, _
                           ByVal stTitulo As String, _
               Optional ByVal blNoDefault As Boolean = True) As Boolean

        Return MsgBox(stTexto, MsgBoxStyle.YesNo + MsgBoxStyle.Question + IIf(blNoDefault, MsgBoxStyle.DefaultButton2, MsgBoxStyle.OkOnly), stTitulo) = MsgBoxResult.Yes

    End Function
    Private Function ComandoWeb(ByVal stSql As String, ByVal ParamArray aoValores() As Object) As OdbcCommand
        Dim loComando As New OdbcCommand(stSql, BaseConnWeb)

        ' With no values the loop does not run, and the command carries no parameters.
        For lnIndice As Integer = 0 To aoValores.Length - 1
            loComando.Parameters.AddWithValue("@p" & lnIndice, aoValores(lnIndice))
        Next

        Return loComando
    End Function
    ''' <summary>
    ''' Keeps retrying until both connections open or the user declines. Each pass rereads both INI
    ''' sections, so values saved in frmDatosDeConexion are used on the next attempt. Once the
    ''' dialog closes, the loop simply tries again.
    ''' </summary>
    Private Function HayConexiones() As Boolean
        Dim blLocal As Boolean
        Dim blWeb   As Boolean

        Do
            LeerConexion(True)
            LeerConexion(False)

            ' Both opens are attempted on every pass, even when the first fails, so each flag
            ' reflects its own server.
            blLocal                     = AbreConexion(BaseConnDatos, False, True)
            blWeb                       = AbreConexion(BaseConnWeb, True, True)

            ' VB's And evaluates both flags here, so the method returns True only when both
            ' servers opened.
            If blLocal And blWeb Then
                Return True
            End If

            ' Passing False leaves Yes as the default button, so pressing Enter opens the
            ' connection dialog.
            If SiOno("No fue posible conectar con alguno de los servidores de MySQL que usa este programa." & vbCrLf & _
                     "¿Desea definir los datos de conexión?", "Conexión fallida", False) Then
                ' This is set to True before the dialog is shown from here. Button3 sets it to
                ' False before showing the same dialog.
                frmDatosDeConexion.blEntrando = True

                frmDatosDeConexion.ShowDialog(Me)

            Else
                ' Returning False makes Form3_Load end the program.
                Return False
            End If

        Loop


    End Function
    Private Sub Form3_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objDeArchivos As New JLpz5gj.DeArchivos
        Me.Text = Me.Text + "   v " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Build & "." & My.Application.Info.Version.Revision

        ' When HayArchivo returns False for pbArchivoIni, both DSNs are rebuilt from the pb*
        ' values as they stand, before any INI section has been read.
        If Not objDeArchivos.HayArchivo(pbArchivoIni) Then
            CrearODBC("myodbc3-test", pbServidorPZP, pbBaseDDPZP, pbUsuarioPZP, pbPasswPZP, pbPuertoPZP)
            CrearODBC("ServidorWeb", pbServidorWeb, pbBaseDDWeb, pbUsuarioWeb, pbPasswWeb, pbPuertoWeb)
        End If

        ' If the user gives up on connecting, End stops the process at once, and no later form
        ' event runs.
        If HayConexiones() Then
            AbreConexion(BaseConnDatos, False, False)
            AbreConexion(BaseConnWeb, True, False)

        Else
            End
        End If
    End Sub
    ''' <summary>
    ''' Starts the upload worker. It sets QPrecione to 0 so Timer1 shows upload progress, and
    ''' disables both buttons so neither worker can be started on top of it. The buttons come back
    ''' only through the Retry path of RunWorkerCompleted, because a successful upload ends the
    ''' program.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        QPrecione = 0
        ' Calling RunWorkerAsync on a busy BackgroundWorker throws InvalidOperationException, so
        ' the call is skipped and the user is only told.
        If BackgroundWorker1.IsBusy Then 'Saber si el BACKGROUND1 esta ocupado

            MsgBox("Se esta subiendo la informacion")
            Exit Sub
        Else
            Button1.Enabled = False
            Button2.Enabled = False
            BackgroundWorker1.RunWorkerAsync() 'Si no esta ocupado entonces correr el BACKGROUND1
        End If

    End Sub
    ''' <summary>
    ''' Decides whether a remision may be uploaded. It must exist locally, have a non-blank Placas,
    ''' and the first auto_servicio row with that plate must have a non-empty Neconomico. For
    ''' example, Id 120 with Placas " ABC123 " is looked up as "ABC123", and an empty Neconomico on
    ''' that vehicle gives False.
    ''' </summary>
    Private Function RemisionCorrecta(ByVal lnIdRemision As Integer) As Boolean
        Dim rob As New Odbc.OdbcDataAdapter("Select * from remisiones where Id=" & lnIdRemision, BaseConnDatos)
        Dim ROM As New DataSet
        Dim lnPlaca As String
        Dim lnNumEco As String

        ' Assigning to the function name sets the default result, so every check that fails leaves
        ' False.
        RemisionCorrecta = False
        rob.Fill(ROM, "remisiones")
        If ROM.Tables("remisiones").Rows.Count > 0 Then
            lnPlaca = ROM.Tables("remisiones").Rows(0)("Placas").ToString
            ' Space(0) is the empty string, and the plate is trimmed first, so a value made only
            ' of spaces counts as blank.
            If Not lnPlaca.Trim = Space(0) Then
                Dim rom2 As New Odbc.OdbcDataAdapter("Select * from auto_servicio where Placas=?", BaseConnDatos)
                Dim ROM2Vie As New DataSet

                rom2.SelectCommand.Parameters.AddWithValue("@Placas", lnPlaca.Trim)
                rom2.Fill(ROM2Vie, "auto_servicio")
                If ROM2Vie.Tables("auto_servicio").Rows.Count > 0 Then
                    lnNumEco = ROM2Vie.Tables("auto_servicio").Rows(0)("Neconomico").ToString
                    ' Neconomico is compared without Trim, so a value made only of spaces still
                    ' counts as present.
                    If Not lnNumEco = Space(0) Then
                        RemisionCorrecta = True
                    End If
                End If
            End If
        End If

    End Function
    ''' <summary>
    ''' Runs on a worker thread in four stages. New remisiones go to pedidos, new remisionesdetalle
    ''' rows go to pedidosdetalle, auto_servicio is replaced, and then remisiones already on the web
    ''' are re-sent when they changed. Progress travels through var, Subiendo and Ctot, which Timer1
    ''' polls. An error in the first three stages is caught into cance and Rein, and the fourth
    ''' stage still runs. An error outside that Try reaches RunWorkerCompleted as e.Error.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        ' Resetting cance at the start keeps an error from an earlier run from being reported
        ' again.
        cance = 0 'nos define que el proceso no se ha cancelado
        Subiendo = "Consultando informacion..."
        Dim lnInsert As String
        Dim lnID As Integer 'id
        Dim lnFactura As Integer 'factura
        Dim lnPartida As Integer 'partida
        Dim lnDescripcion As String 'Descripcion
        Dim lnCantidad As Double 'cantidad
        Dim lnInsertPa As String

        'Modulo Remisiones
        Dim lnNombre As String
        Dim lnDomicilio As String
        Dim lnCP As String
        Dim lnColonia As String
        Dim lnCiudad As String
        Dim lnEstado As String
        Dim lnRFC As String
        Dim lnDescuento As Double
        Dim lnSubtotal As Double
        Dim lnDesc4 As Double
        Dim lnDesc5 As Double
        Dim lnNotaF1 As String
        Dim lnNotaF2 As String
        Dim lnNotaF3 As String
        Dim lnNotaF4 As String
        Dim lnNotaF5 As String

        'Para Detalle Remisiones
        Dim lnProducto As String
        Dim lnPrecioBruto As Double
        Dim lnPrecioNeto As Double
        Dim lnNota As String
        Dim lnDesc1 As Double
        Dim lnDesc2 As Double
        Dim lnDesc3 As Double
        Dim lnMoneda As Integer
        Dim lnIva As Double
        Dim lnImpExc As Double
        Dim lnParidad As Double
        Dim lnPedido As Integer
        Dim lnNotaRenglon As String
        Dim lnClaveAlterna As String
        Dim lnIdExterna As String
        Dim lnBultos As Double
        Dim lnNumeroDePrecio As Integer

        'Final detalle Remisiones

        'Autos Sevicios:
        Dim lnFecha As String
        Dim lnClave As String
        Dim lnCliente As String
        Dim lnNivServic As String
        Dim lnMarca As String
        Dim lnPlaca As String
        Dim lnModelo As String
        Dim lnNumEco As String
        Dim lnSubmarca As String
        Dim lnFechultimoservicio As String
        'Fin Autos Servicios

        Dim Lc As Long = -9
        'remisiones:
        Dim lnVendedor As String
        Dim lnComision As Double
        Dim lnPagos As Integer
        Dim lnCancelada As Integer
        Dim lnUsuario As String
        Dim lnAfectada As Integer

        Dim lnVence As String
        Dim lnTel As String
        Dim lnSerie As String
        Dim lnSaldoaFavor As Double

        Dim ContaFilas As Integer 'variable para saber cuantos registros tiene la sentencia SQL
        Dim ContSub As Integer
        Dim ContFil3 As Integer
        Dim lnHora As String
        Dim lnCargo1Concepto As String = String.Empty
        Dim lnCargo1Cantidad As Double = 0
        Dim lnCargo2Concepto As String = String.Empty
        Dim lnCargo2Cantidad As Double = 0
        Dim lnCargo3Concepto As String = String.Empty
        Dim lnCargo3Cantidad As Double = 0

        Dim lnMonedaD As Integer

        Dim lnPartidaPedido As Integer

        Dim lnRetencion As Double
        Dim lnRetencionPorcen As Double
        Dim lnPlacaRemis As String
        Dim lnFechaCancela As String
        ' Starts as "0000-00-00", which IsDate rejects, so the first valid Fecha uploaded in stage
        ' one replaces it and later ones move it only forward. Lc starts at the sentinel -9 and
        ' takes the Id of the first remision uploaded. Together they build the stage-four query.
        Dim lnFechaFiltro As String = "0000-00-00"
        ' Holds each pedidos insert of stage one. It is built by ComandoWeb, so it runs on
        ' BaseConnWeb.
        Dim ComandasBaseLocalSql As OdbcCommand

        ' Both connections are opened again inside the worker so the stages can run even if one
        ' was closed after Form3_Load.
        AbreConexion(BaseConnDatos, False, False)
        AbreConexion(BaseConnWeb, True, False)

        '**[Obtener el ultimo pedido insertado]******************************************************************************************************************************************************************************
        Dim lnUltIdInsertadoPed As Integer
        ' The highest pedidos Id on the web server serves as the watermark. Only remisiones with a
        ' greater Id count as new. For example, a top Id of 500 selects local Ids 501 and up, and
        ' an empty pedidos table gives 0, which selects every remision.
        Dim qryultid As New Odbc.OdbcDataAdapter("Select * from pedidos order by Id desc Limit 1", BaseConnWeb)
        Dim ultimor As New DataSet

        qryultid.Fill(ultimor, "pedidos")
        If ultimor.Tables("pedidos").Rows.Count > 0 Then
            ' ToString followed by the implicit conversion to Integer turns the Id column into the
            ' watermark.
            lnUltIdInsertadoPed = ultimor.Tables("pedidos").Rows(0)("Id").ToString
        Else
            lnUltIdInsertadoPed = 0
        End If
        '*********************************************************************************************************************************************************************************************************************

        '**[Obtener el ultimo indice de renglon de la tabla pedidosdetalle]***************************************************************************
        Dim lnUltIdInsertadoDet As Integer
        ' Max(Id) always returns one row. On an empty table its value is NULL, ToString gives "",
        ' and converting that to Integer throws. The Catch below turns that case into 0.
        Dim qryultiddet As New Odbc.OdbcDataAdapter("Select Max(Id) as 'ID' from pedidosdetalle", BaseConnWeb)
        Dim ultimordet As New DataSet

        qryultiddet.Fill(ultimordet, "pedidosdetalle")
        Try
            ' A watermark of 0 makes the next query select every remisionesdetalle row.
            lnUltIdInsertadoDet = ultimordet.Tables("pedidosdetalle").Rows(0)("ID").ToString
        Catch ex As Exception
            lnUltIdInsertadoDet = 0
        End Try
        '**********************************************************************************************************************************************


        '**[Insertar Remisiones]****************************************************************************
        Dim rob As New Odbc.OdbcDataAdapter("Select * from remisiones where Id>" & lnUltIdInsertadoPed, BaseConnDatos)
        Dim prome As New DataSet

        rob.Fill(prome, "remisiones") 'Llenamos el DataSet prome con la sentencia SQL rob
        ContaFilas = prome.Tables("remisiones").Rows.Count
        '**************************************************************************************************

        '**[Insertar Remisiones Detalle]****************************************************************************
        Dim rob2 As New Odbc.OdbcDataAdapter("Select * from remisionesdetalle where Id>" & lnUltIdInsertadoDet, BaseConnDatos)
        Dim prome2 As New DataSet

        rob2.Fill(prome2, "remisionesdetalle") 'Llenamos el DataSet prome2 con la sentencia SQL rob2
        ContSub = prome2.Tables("remisionesdetalle").Rows.Count
        '**************************************************************************************************
        
        '**[Insertar datos Autos]****************************************************************************
        Dim rob5 As New Odbc.OdbcDataAdapter("Select * from auto_servicio", BaseConnDatos)
        Dim prome5 As New DataSet
        Dim lnBorrarDatosAutos As String
        Dim ComandoBorarAutos As OdbcCommand

        rob5.Fill(prome5, "auto_servicio")

        ContFil3 = prome5.Tables("auto_servicio").Rows.Count 'Numero de registros
        '**********************************************************************************************

        '**[Tablas].*******************************************************************************************************************************************************
        Subiendo = "remisiones"
        Ctot = ContaFilas
        Try
            ' Rows that fail RemisionCorrecta are still counted for progress and still sleep. Each
            ' row costs one or two extra local queries for that check.
            For i = 0 To ContaFilas - 1

                lnID = prome.Tables("remisiones").Rows(i)("Id").ToString 'id

                ' Only remisiones whose plate matches a vehicle with an economic number are sent.
                ' The rest remain local and are looked at again by stage four.
                If RemisionCorrecta(lnID) Then

                    ' The -9 sentinel ensures only the first uploaded Id is kept. If nothing
                    ' qualifies, Lc stays -9 and stage four's "Id>=-9" condition matches every
                    ' remision.
                    If Lc = -9 Then
                        Lc = lnID
                    End If

                    lnFactura = prome.Tables("remisiones").Rows(i)("Factura").ToString 'factura
                    lnSerie = prome.Tables("remisiones").Rows(i)("Serie").ToString
                    lnCliente = prome.Tables("remisiones").Rows(i)("Cliente").ToString
                    lnFecha = prome.Tables("remisiones").Rows(i)("Fecha").ToString

                    ' The filter keeps the latest valid Fecha among the uploaded rows. For rows
                    ' dated D1, D3 and D2 with D1 < D2 < D3, it ends at D3, whatever the row
                    ' order. Invalid dates never change it.
                    If IsDate(lnFecha) Then
                        If IsDate(lnFechaFiltro) Then
                            If DateValue(lnFechaFiltro) < DateValue(lnFecha) Then
                                lnFechaFiltro = lnFecha
                            End If
                        Else
                            lnFechaFiltro = lnFecha
                        End If
                        ' Dates are reformatted as yyyy-MM-dd text. Values that IsDate rejects are
                        ' sent as the placeholder "0000-00-00".
                        lnFecha = Format(DateValue(lnFecha), "yyyy-MM-dd")
                    Else
                        lnFecha = "0000-00-00"
                    End If

                    ' Hora is copied as raw text. Stage four compares this same text to detect
                    ' edits.
                    lnHora = prome.Tables("remisiones").Rows(i)("Hora").ToString
                    lnVence = prome.Tables("remisiones").Rows(i)("vence").ToString
                    If IsDate(lnVence) Then
                        lnVence = Format(DateValue(lnVence), "yyyy-MM-dd")
                    Else
                        lnVence = "0000-00-00"
                    End If

                    lnNombre = prome.Tables("remisiones").Rows(i)("Nombre").ToString
                    lnTel = prome.Tables("remisiones").Rows(i)("Telefono").ToString
                    lnDomicilio = prome.Tables("remisiones").Rows(i)("Domicilio").ToString
                    lnCP = prome.Tables("remisiones").Rows(i)("CP").ToString
                    lnColonia = prome.Tables("remisiones").Rows(i)("Colonia").ToString
                    lnCiudad = prome.Tables("remisiones").Rows(i)("Ciudad").ToString
                    lnEstado = prome.Tables("remisiones").Rows(i)("Estado").ToString
                    lnRFC = prome.Tables("remisiones").Rows(i)("RFC").ToString
                    ' The numeric fields are filled from ToString text through implicit
                    ' conversion. A NULL column gives "", which throws when converted, and the
                    ' Catch then stops all remaining rows and stages up to stage four.
                    lnDescuento = prome.Tables("remisiones").Rows(i)("Descuento").ToString
                    lnSubtotal = prome.Tables("remisiones").Rows(i)("Subtotal").ToString
                    lnIva = prome.Tables("remisiones").Rows(i)("Iva").ToString
                    lnImpExc = prome.Tables("remisiones").Rows(i)("ImpuestoAd").ToString
                    lnDesc1 = prome.Tables("remisiones").Rows(i)("Desc1").ToString
                    lnDesc2 = prome.Tables("remisiones").Rows(i)("Desc2").ToString
                    lnDesc3 = prome.Tables("remisiones").Rows(i)("Desc3").ToString
                    lnDesc4 = prome.Tables("remisiones").Rows(i)("Desc4").ToString
                    lnDesc5 = prome.Tables("remisiones").Rows(i)("Desc5").ToString
                    lnNotaF1 = prome.Tables("remisiones").Rows(i)("NotaF1").ToString
                    lnNotaF2 = prome.Tables("remisiones").Rows(i)("NotaF2").ToString
                    lnNotaF3 = prome.Tables("remisiones").Rows(i)("NotaF3").ToString
                    lnNotaF4 = prome.Tables("remisiones").Rows(i)("NotaF4").ToString
                    lnNotaF5 = prome.Tables("remisiones").Rows(i)("NotaF5").ToString
                    lnNota = prome.Tables("remisiones").Rows(i)("Nota").ToString
                    lnMoneda = prome.Tables("remisiones").Rows(i)("Moneda").ToString
                    lnParidad = prome.Tables("remisiones").Rows(i)("Paridad").ToString
                    lnVendedor = prome.Tables("remisiones").Rows(i)("Vendedor").ToString
                    lnComision = prome.Tables("remisiones").Rows(i)("Comision").ToString
                    lnPagos = prome.Tables("remisiones").Rows(i)("Pagos").ToString
                    lnCancelada = prome.Tables("remisiones").Rows(i)("Cancelada").ToString
                    lnUsuario = prome.Tables("remisiones").Rows(i)("Usuario").ToString
                    lnAfectada = prome.Tables("remisiones").Rows(i)("Afectada").ToString
                    lnSaldoaFavor = prome.Tables("remisiones").Rows(i)("saldoafavor").ToString
                    lnCargo1Concepto = prome.Tables("remisiones").Rows(i)("Cargo1Concepto").ToString
                    lnCargo2Concepto = prome.Tables("remisiones").Rows(i)("Cargo2Concepto").ToString
                    lnCargo3Concepto = prome.Tables("remisiones").Rows(i)("Cargo3Concepto").ToString
                    lnCargo1Cantidad = prome.Tables("remisiones").Rows(i)("Cargo1Cantidad").ToString
                    lnCargo2Cantidad = prome.Tables("remisiones").Rows(i)("Cargo2Cantidad").ToString
                    lnCargo3Cantidad = prome.Tables("remisiones").Rows(i)("Cargo3Cantidad").ToString
                    lnRetencion = prome.Tables("remisiones").Rows(i)("Retencion").ToString
                    lnRetencionPorcen = prome.Tables("remisiones").Rows(i)("RetencionPorcen").ToString
                    lnPlacaRemis = prome.Tables("remisiones").Rows(i)("Placas").ToString
                    lnFechaCancela = prome.Tables("remisiones").Rows(i)("FechaCancelacion").ToString
                    If IsDate(lnFechaCancela) Then
                        lnFechaCancela = Format(DateValue(lnFechaCancela), "yyyy-MM-dd")
                    Else
                        lnFechaCancela = "0000-00-00"
                    End If

                    ' The 49 columns are listed in the same order as the values passed to
                    ' ComandoWeb below. The Placas value comes before Saldoafavor in both lists,
                    ' so adding or moving a column means changing both.
                    lnInsert = "Insert into pedidos (Id,Factura,Serie,Cliente,Fecha,Hora,Vence,Nombre,Telefono,Domicilio,CP,Colonia,Ciudad,Estado,RFC,Descuento,Subtotal,IVA,ImpuestoAd,Desc1,Desc2,Desc3,Desc4,Desc5,NotaF1,NotaF2,NotaF3,NotaF4,NotaF5,Nota,Moneda,Paridad,Vendedor,Comision,Pagos,Cancelada,Usuario,Afectada,Cargo1Concepto,Cargo2Concepto,Cargo3Concepto,Cargo1Cantidad,Cargo2Cantidad,Cargo3Cantidad,Retencion,RetencionPorcen,Placas,Saldoafavor,FechaCancelacion) values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                    ' The connection is reopened whenever it is closed before a write, so a
                    ' dropped web connection is recovered on the next row.
                    If BaseConnWeb.State = ConnectionState.Closed Then
                        BaseConnWeb.Open()
                    End If

                    ComandasBaseLocalSql = ComandoWeb(lnInsert, lnID, lnFactura, lnSerie, lnCliente, lnFecha, lnHora, lnVence, lnNombre, lnTel, lnDomicilio, lnCP, lnColonia, lnCiudad, lnEstado, lnRFC, lnDescuento, lnSubtotal, lnIva, lnImpExc, lnDesc1, lnDesc2, lnDesc3, lnDesc4, lnDesc5, lnNotaF1, lnNotaF2, lnNotaF3, lnNotaF4, lnNotaF5, lnNota, lnMoneda, lnParidad, lnVendedor, lnComision, lnPagos, lnCancelada, lnUsuario, lnAfectada, lnCargo1Concepto, lnCargo2Concepto, lnCargo3Concepto, lnCargo1Cantidad, lnCargo2Cantidad, lnCargo3Cantidad, lnRetencion, lnRetencionPorcen, lnPlacaRemis, lnSaldoaFavor, lnFechaCancela)
                    ComandasBaseLocalSql.ExecuteNonQuery()
                End If

                ' The ProgressChanged handler is empty. Visible progress comes only from var,
                ' which Timer1 polls.
                BackgroundWorker1.ReportProgress(i)
                ' Sleeps one millisecond per row of the result set after each row. With 300 new
                ' remisiones, each row waits 300 ms, about 90 seconds for the whole loop.
                System.Threading.Thread.Sleep(ContaFilas)
                var = i
            Next
            ' Stage two reuses var and Ctot, so Timer1 switches to the detail count.
            Subiendo = "Total de Remisiones Detalle"
            Ctot = ContSub
            '----------------------------------------------------------------------------------------------
            For i = 0 To ContSub - 1
                lnID = prome2.Tables("remisionesdetalle").Rows(i)("Id").ToString 'id

                ' A detail row's Id is its parent remision's Id, so details are sent only when the
                ' parent qualifies, by the same plate rule.
                If RemisionCorrecta(lnID) Then
                    lnPartida = prome2.Tables("remisionesdetalle").Rows(i)("Partida").ToString 'Partida
                    lnProducto = prome2.Tables("remisionesdetalle").Rows(i)("Producto").ToString
                    lnDescripcion = prome2.Tables("remisionesdetalle").Rows(i)("Descripcion").ToString 'Descripcion
                    lnCantidad = prome2.Tables("remisionesdetalle").Rows(i)("Cantidad").ToString 'cantidad
                    lnPrecioBruto = prome2.Tables("remisionesdetalle").Rows(i)("PrecioBruto").ToString
                    lnPrecioNeto = prome2.Tables("remisionesdetalle").Rows(i)("PrecioNeto").ToString
                    lnNota = prome2.Tables("remisionesdetalle").Rows(i)("Nota").ToString
                    lnDesc1 = prome2.Tables("remisionesdetalle").Rows(i)("Desc1").ToString
                    lnDesc2 = prome2.Tables("remisionesdetalle").Rows(i)("Desc2").ToString
                    lnDesc3 = prome2.Tables("remisionesdetalle").Rows(i)("Desc3").ToString
                    lnMonedaD = prome2.Tables("remisionesdetalle").Rows(i)("Moneda").ToString
                    lnIva = prome2.Tables("remisionesdetalle").Rows(i)("Iva").ToString
                    lnImpExc = prome2.Tables("remisionesdetalle").Rows(i)("ImpuestoAd").ToString
                    lnParidad = prome2.Tables("remisionesdetalle").Rows(i)("Paridad").ToString
                    lnPedido = prome2.Tables("remisionesdetalle").Rows(i)("Pedido").ToString
                    lnNotaRenglon = prome2.Tables("remisionesdetalle").Rows(i)("NotaRenglon").ToString
                    lnClaveAlterna = prome2.Tables("remisionesdetalle").Rows(i)("ClaveAlterna").ToString
                    lnIdExterna = prome2.Tables("remisionesdetalle").Rows(i)("IdExterna").ToString
                    lnBultos = prome2.Tables("remisionesdetalle").Rows(i)("Bultos").ToString
                    lnNumeroDePrecio = prome2.Tables("remisionesdetalle").Rows(i)("NumeroDePrecio").ToString
                    lnPartidaPedido = prome2.Tables("remisionesdetalle").Rows(i)("PartidaPedido").ToString


                    ' There are 22 columns. The local PartidaPedido value is bound to the
                    ' PartidaCotizacion column by its position in the argument list.
                    lnInsertPa = "Insert into pedidosdetalle (Id,Partida,Producto,Descripcion,Cantidad,PrecioBruto,PrecioNeto,Nota,Desc1,Desc2,Desc3,Moneda,IVA,ImpuestoAd,Paridad,Pedido,PartidaCotizacion,NotaRenglon,ClaveAlterna,IdExterna,Bultos,NumeroDePrecio) Values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                    If BaseConnWeb.State = ConnectionState.Closed Then
                        BaseConnWeb.Open()
                    End If
                    'Insertar los productos del detalle.
                    Dim comcotDet As OdbcCommand = ComandoWeb(lnInsertPa, lnID, lnPartida, lnProducto, lnDescripcion, lnCantidad, lnPrecioBruto, lnPrecioNeto, lnNota, lnDesc1, lnDesc2, lnDesc3, lnMonedaD, lnIva, lnImpExc, lnParidad, lnPedido, lnPartidaPedido, lnNotaRenglon, lnClaveAlterna, lnIdExterna, lnBultos, lnNumeroDePrecio)


                    comcotDet.ExecuteNonQuery()
                End If

                BackgroundWorker1.ReportProgress(i)
                System.Threading.Thread.Sleep(ContSub)
                var = i
            Next
            ' Stage three always processes the full local auto_servicio table.
            Subiendo = "Datos Autos"
            Ctot = ContFil3
            '----------------------------------------------------------------------------------------------
            If BaseConnWeb.State = ConnectionState.Closed Then
                BaseConnWeb.Open()
            End If
            ' Every web row is deleted before the reinsert. If an insert fails partway, the web
            ' table is left holding only the rows inserted up to that point.
            lnBorrarDatosAutos = "Delete from auto_servicio"
            ComandoBorarAutos = New Odbc.OdbcCommand(lnBorrarDatosAutos, BaseConnWeb)
            ComandoBorarAutos.ExecuteNonQuery()
            For i = 0 To ContFil3 - 1
                lnFecha = prome5.Tables("auto_servicio").Rows(i)("Fecha").ToString
                lnClave = prome5.Tables("auto_servicio").Rows(i)("Clave").ToString
                lnCliente = prome5.Tables("auto_servicio").Rows(i)("Cliente").ToString
                lnNivServic = prome5.Tables("auto_servicio").Rows(i)("Nserie").ToString
                lnMarca = prome5.Tables("auto_servicio").Rows(i)("Marcas").ToString
                lnSubmarca = prome5.Tables("auto_servicio").Rows(i)("Submarca").ToString
                lnModelo = prome5.Tables("auto_servicio").Rows(i)("Modelo").ToString
                lnPlaca = prome5.Tables("auto_servicio").Rows(i)("Placas").ToString
                lnNumEco = prome5.Tables("auto_servicio").Rows(i)("Neconomico").ToString
                lnFechultimoservicio = prome5.Tables("auto_servicio").Rows(i)("Fechaultimoservicio").ToString
                ' When Fechaultimoservicio is empty the column is left out, so the server's
                ' default for it applies, and only nine markers are bound.
                If lnFechultimoservicio = "" Then
                    lnInsert = "Insert into auto_servicio (Fecha,Clave,Cliente,Nserie,Marcas,Submarca,Modelo,Placas,Neconomico) Values (?,?,?,?,?,?,?,?,?)"
                Else
                    lnInsert = "Insert into auto_servicio (Fecha,Clave,Cliente,Nserie,Marcas,Submarca,Modelo,Placas,Neconomico,Fechaultimoservicio) Values (?,?,?,?,?,?,?,?,?,?)"
                End If

                If BaseConnWeb.State = ConnectionState.Closed Then
                    BaseConnWeb.Open()
                End If

                Dim comando2 As OdbcCommand = ComandoWeb(lnInsert, lnFecha, lnClave, lnCliente, lnNivServic, lnMarca, lnSubmarca, lnModelo, lnPlaca, lnNumEco)
                ' ComandoWeb already bound @p0 through @p8, so this tenth parameter fills the
                ' tenth marker by position. DateValue throws on text that is not a date, and the
                ' Catch then ends the stage.
                If lnFechultimoservicio <> "" Then comando2.Parameters.AddWithValue("@p9", Format(DateValue(lnFechultimoservicio), "yyyy-MM-dd"))
                comando2.ExecuteNonQuery()

                BackgroundWorker1.ReportProgress(i)
                ' The pause grows with the table size. With 200 vehicles, each insert waits 200
                ' ms.
                System.Threading.Thread.Sleep(ContFil3) 'sirve para dar tiempo

                var = i
            Next
        Catch Excep As Exception
            ' This error box is shown from the worker thread. The button pressed is kept in Rein
            ' and cance becomes 1, and stage four below still runs.
            Rein = MessageBox.Show(Excep.Message, "Error", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            cance = 1
        End Try
        '*********************************************************************************************************************************************************************************************************************************
        '**[Rutina para actualizar registros modificados]**************************************************************************
        Subiendo = "Actualizando Datos"
        ' Stage four re-sends remisiones that already exist in pedidos but changed locally. The
        ' query covers rows cancelled on or after the latest uploaded Fecha, plus all rows from
        ' the first uploaded Id onward.
        Dim cadenaBaseRem As String

        If BaseConnWeb.State = ConnectionState.Closed Then
            BaseConnWeb.Open()
        End If
        '**[Hacer la consulta]*****************************************************************************************************
        cadenaBaseRem = "Select * from remisiones where "
        ' For example, with Lc = 501 and a valid filter date D, the query reads
        ' "FechaCancelacion>='D' or Id>=501 order by Id". When nothing was uploaded, the filter
        ' stays "0000-00-00", IsDate fails, and the query reads "Id>=-9", which selects every
        ' remision.
        If IsDate(lnFechaFiltro) Then
            cadenaBaseRem = cadenaBaseRem & "FechaCancelacion>='" & Format(DateValue(lnFechaFiltro), "yyyy-MM-dd") & "' or "
        End If
        cadenaBaseRem = cadenaBaseRem & "Id>=" & Lc.ToString & " order by Id"

        '*****************************************************************************************************************************

        Dim robEnSol As New Odbc.OdbcDataAdapter(cadenaBaseRem, BaseConnDatos)
        Dim promEnSol As New DataSet
        Dim lnIdaXAct As String
        Dim lnHora2 As String
        Dim lnHora3 As String
        Dim lnCancelada2 As Short
        Dim lnFechCanel2 As String
        Dim lnCancelada3 As Short
        Dim lnFechCanel3 As String
        Dim lnBorPendientes3 As String 'Cadena para borar pendientes
        Dim lnInserPendientes3 As String 'Cadena para insertar pendientes
        Dim lnBorPendientesDet3 As String 'Cadena para borar pendientes
        Dim lnInserPendientesDet3 As String 'Cadena para insertar pendientes detalle

        robEnSol.Fill(promEnSol, "remisiones") 'Llena la tabla con la consulta
        ContaFilas = promEnSol.Tables("remisiones").Rows.Count '# Reg Encontrados
        For i = 0 To ContaFilas - 1 'Recorrer uno x uno los resultados de encontrados

            lnIdaXAct = promEnSol.Tables("remisiones").Rows(i)("Id").ToString
            ' Remisiones that fail the plate rule are skipped here too, so the web copy of a
            ' remision whose plate was later cleared is left as it is.
            If Not RemisionCorrecta(lnIdaXAct) Then Continue For

            lnHora2 = promEnSol.Tables("remisiones").Rows(i)("Hora").ToString
            lnID = promEnSol.Tables("remisiones").Rows(i)("Id").ToString
            lnCancelada2 = promEnSol.Tables("remisiones").Rows(i)("Cancelada").ToString
            lnFechCanel2 = promEnSol.Tables("remisiones").Rows(i)("FechaCancelacion").ToString

            '**[Revisar si existe este pedido]****************************************************************************************************************************************************************************
            Dim QryPedido As New Odbc.OdbcDataAdapter("Select * from pedidos where Id=" & lnIdaXAct, BaseConnWeb)
            Dim CantUlti As New DataSet

            QryPedido.Fill(CantUlti, "pedidos")

            If CantUlti.Tables("pedidos").Rows.Count > 0 Then 'si hay algo

                ' Hora, Cancelada and FechaCancelacion from both sides are compared as ToString
                ' text. Any difference in text form counts as a change and triggers the delete and
                ' reinsert below.
                lnHora3 = CantUlti.Tables("pedidos").Rows(0)("Hora").ToString
                lnCancelada3 = CantUlti.Tables("pedidos").Rows(0)("Cancelada").ToString
                lnFechCanel3 = CantUlti.Tables("pedidos").Rows(0)("FechaCancelacion").ToString

                'Si cambió la hora, la cancelación o la fecha de cancelación, se vuelve a subir.
                If Not (lnHora2 = lnHora3) Or Not (lnCancelada2 = lnCancelada3) Or Not (lnFechCanel2 = lnFechCanel3) Then

                    'remisiones:
                    lnBorPendientes3 = "Delete from pedidos where Id=" & lnIdaXAct
                    ' The header and its detail rows are deleted first, so the reinsert with the
                    ' same explicit Id meets no existing row.
                    Dim comando6 As New OdbcCommand(lnBorPendientes3, BaseConnWeb)  'Llenamos el comando del query
                    comando6.ExecuteNonQuery()

                    lnBorPendientesDet3 = "Delete from pedidosdetalle where Id=" & lnIdaXAct
                    Dim comando9 As New OdbcCommand(lnBorPendientesDet3, BaseConnWeb)

                    comando9.ExecuteNonQuery()

                    '**[Insertando en la misma tabla de Pedidos en el servidor remoto]********************************************************************************************************************************************
                    lnID = lnIdaXAct 'id

                    ' The same field mapping as stage one, read from the changed row.
                    ' lnFechaFiltro is not updated in this stage.
                    lnFactura = promEnSol.Tables("remisiones").Rows(i)("Factura").ToString 'factura
                    lnSerie = promEnSol.Tables("remisiones").Rows(i)("Serie").ToString
                    lnCliente = promEnSol.Tables("remisiones").Rows(i)("Cliente").ToString
                    lnFecha = promEnSol.Tables("remisiones").Rows(i)("Fecha").ToString
                    If IsDate(lnFecha) Then
                        lnFecha = Format(DateValue(lnFecha), "yyyy-MM-dd")
                    Else
                        lnFecha = "0000-00-00"
                    End If
                    lnHora = promEnSol.Tables("remisiones").Rows(i)("Hora").ToString
                    lnVence = promEnSol.Tables("remisiones").Rows(i)("vence").ToString
                    If IsDate(lnVence) Then
                        lnVence = Format(DateValue(lnVence), "yyyy-MM-dd")
                    Else
                        lnVence = "0000-00-00"
                    End If

                    lnNombre = promEnSol.Tables("remisiones").Rows(i)("Nombre").ToString
                    lnTel = promEnSol.Tables("remisiones").Rows(i)("Telefono").ToString
                    lnDomicilio = promEnSol.Tables("remisiones").Rows(i)("Domicilio").ToString
                    lnCP = promEnSol.Tables("remisiones").Rows(i)("CP").ToString
                    lnColonia = promEnSol.Tables("remisiones").Rows(i)("Colonia").ToString
                    lnCiudad = promEnSol.Tables("remisiones").Rows(i)("Ciudad").ToString
                    lnEstado = promEnSol.Tables("remisiones").Rows(i)("Estado").ToString
                    lnRFC = promEnSol.Tables("remisiones").Rows(i)("RFC").ToString
                    lnDescuento = promEnSol.Tables("remisiones").Rows(i)("Descuento").ToString
                    lnSubtotal = promEnSol.Tables("remisiones").Rows(i)("Subtotal").ToString
                    ' The column is written "IVA" here and "Iva" in stage one. DataRow lookup by
                    ' name ignores case when there is a single match, so both read the same
                    ' column.
                    lnIva = promEnSol.Tables("remisiones").Rows(i)("IVA").ToString
                    lnImpExc = promEnSol.Tables("remisiones").Rows(i)("ImpuestoAd").ToString
                    lnDesc1 = promEnSol.Tables("remisiones").Rows(i)("Desc1").ToString
                    lnDesc2 = promEnSol.Tables("remisiones").Rows(i)("Desc2").ToString
                    lnDesc3 = promEnSol.Tables("remisiones").Rows(i)("Desc3").ToString
                    lnDesc4 = promEnSol.Tables("remisiones").Rows(i)("Desc4").ToString
                    lnDesc5 = promEnSol.Tables("remisiones").Rows(i)("Desc5").ToString
                    lnNotaF1 = promEnSol.Tables("remisiones").Rows(i)("NotaF1").ToString
                    lnNotaF2 = promEnSol.Tables("remisiones").Rows(i)("NotaF2").ToString
                    lnNotaF3 = promEnSol.Tables("remisiones").Rows(i)("NotaF3").ToString
                    lnNotaF4 = promEnSol.Tables("remisiones").Rows(i)("NotaF4").ToString
                    lnNotaF5 = promEnSol.Tables("remisiones").Rows(i)("NotaF5").ToString
                    lnNota = promEnSol.Tables("remisiones").Rows(i)("Nota").ToString
                    lnMoneda = promEnSol.Tables("remisiones").Rows(i)("Moneda").ToString
                    lnParidad = promEnSol.Tables("remisiones").Rows(i)("Paridad").ToString
                    lnVendedor = promEnSol.Tables("remisiones").Rows(i)("Vendedor").ToString
                    lnComision = promEnSol.Tables("remisiones").Rows(i)("Comision").ToString
                    lnPagos = promEnSol.Tables("remisiones").Rows(i)("Pagos").ToString
                    lnCancelada = promEnSol.Tables("remisiones").Rows(i)("Cancelada").ToString
                    lnUsuario = promEnSol.Tables("remisiones").Rows(i)("Usuario").ToString
                    lnAfectada = promEnSol.Tables("remisiones").Rows(i)("Afectada").ToString
                    lnSaldoaFavor = promEnSol.Tables("remisiones").Rows(i)("saldoafavor").ToString
                    lnCargo1Concepto = promEnSol.Tables("remisiones").Rows(i)("Cargo1Concepto").ToString
                    lnCargo2Concepto = promEnSol.Tables("remisiones").Rows(i)("Cargo2Concepto").ToString
                    lnCargo3Concepto = promEnSol.Tables("remisiones").Rows(i)("Cargo3Concepto").ToString
                    lnCargo1Cantidad = promEnSol.Tables("remisiones").Rows(i)("Cargo1Cantidad").ToString
                    lnCargo2Cantidad = promEnSol.Tables("remisiones").Rows(i)("Cargo2Cantidad").ToString
                    lnCargo3Cantidad = promEnSol.Tables("remisiones").Rows(i)("Cargo3Cantidad").ToString
                    lnRetencion = promEnSol.Tables("remisiones").Rows(i)("Retencion").ToString
                    lnRetencionPorcen = promEnSol.Tables("remisiones").Rows(i)("RetencionPorcen").ToString
                    lnPlacaRemis = promEnSol.Tables("remisiones").Rows(i)("Placas").ToString
                    lnFechaCancela = promEnSol.Tables("remisiones").Rows(i)("FechaCancelacion").ToString
                    If IsDate(lnFechaCancela) Then
                        lnFechaCancela = Format(DateValue(lnFechaCancela), "yyyy-MM-dd")
                    Else
                        lnFechaCancela = "0000-00-00"
                    End If


                    ' Same column list and argument order as the stage-one insert. Both must be
                    ' changed together.
                    lnInserPendientes3 = ("Insert into pedidos (Id,Factura,Serie,Cliente,Fecha,Hora,Vence,Nombre,Telefono,Domicilio,CP,Colonia,Ciudad,Estado,RFC,Descuento,Subtotal,IVA,ImpuestoAd,Desc1,Desc2,Desc3,Desc4,Desc5,NotaF1,NotaF2,NotaF3,NotaF4,NotaF5,Nota,Moneda,Paridad,Vendedor,Comision,Pagos,Cancelada,Usuario,Afectada,Cargo1Concepto,Cargo2Concepto,Cargo3Concepto,Cargo1Cantidad,Cargo2Cantidad,Cargo3Cantidad,Retencion,RetencionPorcen,Placas,Saldoafavor,FechaCancelacion) values(?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)")

                    If BaseConnWeb.State = ConnectionState.Closed Then
                        BaseConnWeb.Open()
                    End If

                    Dim comando7 As OdbcCommand = ComandoWeb(lnInserPendientes3, lnID, lnFactura, lnSerie, lnCliente, lnFecha, lnHora, lnVence, lnNombre, lnTel, lnDomicilio, lnCP, lnColonia, lnCiudad, lnEstado, lnRFC, lnDescuento, lnSubtotal, lnIva, lnImpExc, lnDesc1, lnDesc2, lnDesc3, lnDesc4, lnDesc5, lnNotaF1, lnNotaF2, lnNotaF3, lnNotaF4, lnNotaF5, lnNota, lnMoneda, lnParidad, lnVendedor, lnComision, lnPagos, lnCancelada, lnUsuario, lnAfectada, lnCargo1Concepto, lnCargo2Concepto, lnCargo3Concepto, lnCargo1Cantidad, lnCargo2Cantidad, lnCargo3Cantidad, lnRetencion, lnRetencionPorcen, lnPlacaRemis, lnSaldoaFavor, lnFechaCancela) 'Llenamos el comando del query
                    comando7.ExecuteNonQuery()
                    '**********************************************************************************************************************************************************************************************************************************************************************************************************


                    '**[Actualizando el detalle]******************************************************************************************************************************************************************************************************************************************************************************************************************
                    Dim robDet As New Odbc.OdbcDataAdapter("Select * from remisionesdetalle where Id=" & lnIdaXAct, BaseConnDatos)
                    Dim promDet As New DataSet

                    robDet.Fill(promDet, "remisionesdetalle") 'Llenamos el DataSet promDet con la sentencia SQL robDet
                    Dim lnContDet As Integer = promDet.Tables("remisionesdetalle").Rows.Count

                    For j = 0 To lnContDet - 1
                        lnID = promDet.Tables("remisionesdetalle").Rows(j)("Id").ToString 'id
                        lnPartida = promDet.Tables("remisionesdetalle").Rows(j)("Partida").ToString 'Partida
                        lnProducto = promDet.Tables("remisionesdetalle").Rows(j)("Producto").ToString
                        lnDescripcion = promDet.Tables("remisionesdetalle").Rows(j)("Descripcion").ToString 'Descripcion
                        lnCantidad = promDet.Tables("remisionesdetalle").Rows(j)("Cantidad").ToString 'cantidad
                        lnPrecioBruto = promDet.Tables("remisionesdetalle").Rows(j)("PrecioBruto").ToString
                        lnPrecioNeto = promDet.Tables("remisionesdetalle").Rows(j)("PrecioNeto").ToString
                        lnNota = promDet.Tables("remisionesdetalle").Rows(j)("Nota").ToString
                        lnDesc1 = promDet.Tables("remisionesdetalle").Rows(j)("Desc1").ToString
                        lnDesc2 = promDet.Tables("remisionesdetalle").Rows(j)("Desc2").ToString
                        lnDesc3 = promDet.Tables("remisionesdetalle").Rows(j)("Desc3").ToString
                        lnMonedaD = promDet.Tables("remisionesdetalle").Rows(j)("Moneda").ToString
                        lnIva = promDet.Tables("remisionesdetalle").Rows(j)("Iva").ToString
                        lnImpExc = promDet.Tables("remisionesdetalle").Rows(j)("ImpuestoAd").ToString
                        lnParidad = promDet.Tables("remisionesdetalle").Rows(j)("Paridad").ToString
                        lnPedido = promDet.Tables("remisionesdetalle").Rows(j)("Pedido").ToString
                        lnNotaRenglon = promDet.Tables("remisionesdetalle").Rows(j)("NotaRenglon").ToString
                        lnClaveAlterna = promDet.Tables("remisionesdetalle").Rows(j)("ClaveAlterna").ToString
                        lnIdExterna = promDet.Tables("remisionesdetalle").Rows(j)("IdExterna").ToString
                        lnBultos = promDet.Tables("remisionesdetalle").Rows(j)("Bultos").ToString
                        lnNumeroDePrecio = promDet.Tables("remisionesdetalle").Rows(j)("NumeroDePrecio").ToString
                        lnPartidaPedido = promDet.Tables("remisionesdetalle").Rows(j)("PartidaPedido").ToString


                        lnInserPendientesDet3 = "Insert into pedidosdetalle (Id,Partida,Producto,Descripcion,Cantidad,PrecioBruto,PrecioNeto,Nota,Desc1,Desc2,Desc3,Moneda,IVA,ImpuestoAd,Paridad,Pedido,PartidaCotizacion,NotaRenglon, ClaveAlterna, IdExterna,Bultos,NumeroDePrecio) Values (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                        If BaseConnWeb.State = ConnectionState.Closed Then
                            BaseConnWeb.Open()
                        End If
                        Dim comcotDet As OdbcCommand = ComandoWeb(lnInserPendientesDet3, lnID, lnPartida, lnProducto, lnDescripcion, lnCantidad, lnPrecioBruto, lnPrecioNeto, lnNota, lnDesc1, lnDesc2, lnDesc3, lnMonedaD, lnIva, lnImpExc, lnParidad, lnPedido, lnPartidaPedido, lnNotaRenglon, lnClaveAlterna, lnIdExterna, lnBultos, lnNumeroDePrecio) 'Llenamos el comando del query

                        comcotDet.ExecuteNonQuery()
                        ' Progress is reported with the outer index, and each partida waits one
                        ' millisecond per detail row of this remision.
                        BackgroundWorker1.ReportProgress(i)
                        System.Threading.Thread.Sleep(lnContDet)
                    Next
                End If
            End If
        Next
        '*****************************************************************************************************************************
    End Sub
    ''' <summary>
    ''' Left empty. Timer1 reads the shared fields instead of relying on this event.
    ''' </summary>
    Private Sub BackgroundWorker1_ProgressChanged(ByVal sender As System.Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged


    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the upload worker finishes. An exception outside the worker's
    ''' Try arrives in e.Error and is handled like a caught one, with the same Retry/Cancel choice.
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Error IsNot Nothing Then 'Un error fuera del Try tambien se trata como error
            Rein = MessageBox.Show(e.Error.Message, "Error", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            cance = 1
        End If
        If cance <> 0 Then 'El proceso se cancelo
            If cance = 1 Then 'Es un error
                ' CancelAsync sets CancellationPending, which the check below reads to skip the
                ' success path. Retry restores the buttons and labels so Button1 can start a fresh
                ' run, and Cancel ends the program.
                BackgroundWorker1.CancelAsync()

                If Rein = DialogResult.Retry Then 'Reintentar
                    Button1.Enabled = True
                    Button2.Enabled = True
                    var = 0
                    Subiendo = ""
                    Label1.Text = "Subir informacion"
                ElseIf Rein = DialogResult.Cancel Then 'Cancelar
                    End
                End If
            End If

        End If
        ' Without an error, the user is told that the upload finished, the local connection is
        ' closed, and End stops the program. A successful upload therefore closes the application.
        If BackgroundWorker1.CancellationPending Then
            Exit Sub
        Else
            MsgBox("Proceso terminado de subir informacion", MsgBoxStyle.Information)
            var = 0
            Subiendo = ""
            Label1.Text = "Proceso Finalizado"
            BaseConnDatos.Close()

            End ' Termino de publicar informacion
        End If


        'rutina que se corre cuando el proceso background1 se termina, es decir cuando el background1 se detiene ya sea cancelado o completado
    End Sub

    ''' <summary>
    ''' Starts the review worker with QPrecione set to 1, so Timer1 shows review progress. Both
    ''' buttons are disabled until BackgroundWorker2_RunWorkerCompleted turns them back on.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        QPrecione = 1
        If BackgroundWorker2.IsBusy Then

            MsgBox("Se esta subiendo la informacion")
            Exit Sub
        Else
            Button2.Enabled = False
            Button1.Enabled = False
            BackgroundWorker2.RunWorkerAsync()
        End If
    End Sub

    ''' <summary>
    ''' Polls the fields shared with the workers and renders them on the UI thread. In upload mode,
    ''' var = 37, Subiendo = "remisiones" and Ctot = 120 show "Num. de remisiones 37" in Label2 and
    ''' "remisiones 120" in Label1. In review mode, Label1 changes only while Subiendo is empty.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If QPrecione = 0 Then
            Label2.Text = var
            ' A value of 0 means no row has been processed yet, or a run ended, so the counter is
            ' hidden.
            If var = 0 Then
                Label2.Visible = False
            Else
                Label2.Visible = True
                Label2.Text = ""
                Label2.Text = "Num. de " & Subiendo & " " & var
            End If

            ' An empty stage name restores the idle caption in Label1.
            If Subiendo = "" Then
                Label1.Text = "Subir Informacion"
            Else
                Label1.Text = ""
                Label1.Text = Subiendo & " " & Ctot
            End If

        ElseIf QPrecione = 1 Then ' Revisar Informacion
            Label2.Text = Ni
            If Ni = 0 Then
                Label2.Visible = False
            Else
                Label2.Visible = True
                Label2.Text = ""
                Label2.Text = "Revisando id " & Ni
            End If


            If Subiendo = "" Then
                Label1.Text = ""
                Label1.Text = "Revisando Informacion"

            End If

        End If

    End Sub

    ''' <summary>
    ''' For each Id from 0 to the total number of local detail rows minus one, it compares how many
    ''' partidas that Id has locally and on the web. It then inserts the local rows the web lacks.
    ''' With 1000 detail rows, Ids 0 to 999 are checked, and higher Ids are not examined.
    ''' </summary>
    Private Sub BackgroundWorker2_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        Dim CuatNavRev As Integer = 0 ' Cantidad de registros revisados
        ''***Remisiones Detalle
        '*********************Obtener la total de registros de la tabla
        Dim QryUltDet As New Odbc.OdbcDataAdapter("Select count(Id) as 'ID' from remisionesdetalle", BaseConnDatos)
        Dim CantidarDet As New DataSet
        Dim CantidadReal As Integer
        QryUltDet.Fill(CantidarDet, "remisionesdetalle")
        CantidadReal = CantidarDet.Tables("remisionesdetalle").Rows(0)("ID").ToString
        '************************************************
        '*************************leer registro por registro***************
        For i = 0 To CantidadReal - 1
            ' Two count queries run per Id, one on each server, so the cost grows with the number
            ' of detail rows.
            Dim QryUltD As New Odbc.OdbcDataAdapter("Select count(Partida) as 'Partida' from remisionesdetalle Where ID=" & i & "", BaseConnDatos)
            Dim CantidarD As New DataSet
            Dim CantidadRealL As Integer

            QryUltD.Fill(CantidarD, "remisionesdetalle")
            CantidadRealL = CantidarD.Tables("remisionesdetalle").Rows(0)("Partida").ToString

            Dim QryUltDr As New Odbc.OdbcDataAdapter("Select count(Partida) as 'Partida' from pedidosdetalle Where ID=" & i & "", BaseConnWeb)
            Dim CantidarDr As New DataSet
            Dim CantidadRealLr As Integer
            ' The DataSet table name is local to this DataSet. The count itself comes from the web
            ' pedidosdetalle table.
            QryUltDr.Fill(CantidarDr, "remisionesdetalle")
            CantidadRealLr = CantidarDr.Tables("remisionesdetalle").Rows(0)("Partida").ToString

            ' When the counts match, the Id is skipped without comparing the content of its rows.
            If CantidadRealL <> CantidadRealLr Then
                '******************************

                If CantidadRealLr = 0 Then
                    For j = 0 To CantidadRealL - 1
                        ' The query is run again for each j, and row j of the result ordered by
                        ' Partida is taken. With 3 local partidas and none on the web, rows 0, 1
                        ' and 2 are inserted in that order.
                        Dim Qrys As New Odbc.OdbcDataAdapter("Select * from remisionesdetalle Where id=" + i.ToString + " order by Partida", BaseConnDatos)
                        Dim Dats As New DataSet


                        Qrys.Fill(Dats, "remisionesdetalle")
                        If Dats.Tables("remisionesdetalle").Rows.Count > 0 Then
                            CuatNavRev += 1
                            Dim var_id As Object = Dats.Tables("remisionesdetalle").Rows(j)("Id").ToString
                            Dim var_partida As Object = Dats.Tables("remisionesdetalle").Rows(j)("Partida").ToString
                            Dim var_producto As String = Dats.Tables("remisionesdetalle").Rows(j)("Producto").ToString
                            Dim var_descripcion As String = Dats.Tables("remisionesdetalle").Rows(j)("Descripcion").ToString
                            Dim var_cantidad As Double = Dats.Tables("remisionesdetalle").Rows(j)("Cantidad").ToString
                            Dim var_preciobruto As Double = Dats.Tables("remisionesdetalle").Rows(j)("PrecioBruto").ToString
                            Dim var_precioneto As Double = Dats.Tables("remisionesdetalle").Rows(j)("PrecioNeto").ToString
                            Dim var_nota As String = Dats.Tables("remisionesdetalle").Rows(j)("Nota").ToString
                            Dim var_desc1 As Double = Dats.Tables("remisionesdetalle").Rows(j)("Desc1").ToString
                            Dim var_desc2 As Double = Dats.Tables("remisionesdetalle").Rows(j)("Desc2").ToString
                            Dim var_desc3 As Double = Dats.Tables("remisionesdetalle").Rows(j)("Desc3").ToString
                            Dim var_moneda As Object = Dats.Tables("remisionesdetalle").Rows(j)("Moneda").ToString
                            Dim var_iva As Double = Dats.Tables("remisionesdetalle").Rows(j)("Iva").ToString
                            Dim var_impuestoad As Double = Dats.Tables("remisionesdetalle").Rows(j)("ImpuestoAd").ToString
                            Dim var_paridad As Double = Dats.Tables("remisionesdetalle").Rows(j)("Paridad").ToString
                            Dim var_pedido As Integer = Dats.Tables("remisionesdetalle").Rows(j)("Pedido").ToString
                            Dim var_notarenglon As String = Dats.Tables("remisionesdetalle").Rows(j)("NotaRenglon").ToString
                            Dim var_clavealterna As String = Dats.Tables("remisionesdetalle").Rows(j)("ClaveAlterna").ToString
                            Dim var_idexterna As String = Dats.Tables("remisionesdetalle").Rows(j)("IdExterna").ToString
                            Dim var_bultos As Double = Dats.Tables("remisionesdetalle").Rows(j)("Bultos").ToString
                            Dim var_numeroprecio As Integer = Dats.Tables("remisionesdetalle").Rows(j)("NumeroDePrecio").ToString
                            Dim var_partidapedido As Integer = Dats.Tables("remisionesdetalle").Rows(j)("PartidaPedido").ToString
                            Dim sSql As String = "Insert into pedidosdetalle (ID, Partida, Producto, Descripcion, Cantidad, PrecioBruto, PrecioNeto,Nota, Desc1, Desc2, Desc3, Moneda, Iva, ImpuestoAd, Paridad, Pedido, PartidaCotizacion,NotaRenglon, ClaveAlterna, IdExterna,Bultos, NumeroDePrecio) " & _
" Values " & _
" (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"
                            If BaseConnWeb.State = ConnectionState.Closed Then
                                BaseConnWeb.Open()
                            End If
                            ' The local PartidaPedido value goes into PartidaCotizacion by
                            ' position, the same mapping as the upload worker uses.
                            Dim comando1 As OdbcCommand = ComandoWeb(sSql, var_id, var_partida, var_producto, var_descripcion, var_cantidad, var_preciobruto, var_precioneto, var_nota, var_desc1, var_desc2, var_desc3, var_moneda, var_iva, var_impuestoad, var_paridad, var_pedido, var_partidapedido, var_notarenglon, var_clavealterna, var_idexterna, var_bultos, var_numeroprecio)
                            comando1.ExecuteNonQuery()
                            BackgroundWorker1.ReportProgress(i)
                            ' Each insert waits one millisecond per local detail row. With 1000
                            ' rows, that is one second per insert.
                            System.Threading.Thread.Sleep(CantidadReal)
                        End If
                    Next
                ElseIf CantidadRealLr <> 0 Then
                    ' The web rows are assumed to be the first ones in Partida order. With 4 local
                    ' and 2 web partidas, rows 2 and 3 are inserted. When the web has more rows
                    ' than the local table, the range is empty and nothing is inserted.
                    For j = CantidadRealLr To CantidadRealL - 1 'las que faltan en la web, despues de las que ya tiene
                        Dim Qrys As New Odbc.OdbcDataAdapter("Select * from remisionesdetalle Where id=" + i.ToString + " order by Partida", BaseConnDatos)
                        Dim Dats As New DataSet


                        Qrys.Fill(Dats, "remisionesdetalle")
                        If Dats.Tables("remisionesdetalle").Rows.Count > 0 Then
                            CuatNavRev += 1
                            Dim var_id As Object = Dats.Tables("remisionesdetalle").Rows(j)("Id").ToString
                            Dim var_partida As Object = Dats.Tables("remisionesdetalle").Rows(j)("Partida").ToString
                            Dim var_producto As String = Dats.Tables("remisionesdetalle").Rows(j)("Producto").ToString
                            Dim var_descripcion As String = Dats.Tables("remisionesdetalle").Rows(j)("Descripcion").ToString
                            Dim var_cantidad As Double = Dats.Tables("remisionesdetalle").Rows(j)("Cantidad").ToString
                            Dim var_preciobruto As Double = Dats.Tables("remisionesdetalle").Rows(j)("PrecioBruto").ToString
                            Dim var_precioneto As Double = Dats.Tables("remisionesdetalle").Rows(j)("PrecioNeto").ToString
                            Dim var_nota As String = Dats.Tables("remisionesdetalle").Rows(j)("Nota").ToString
                            Dim var_desc1 As Double = Dats.Tables("remisionesdetalle").Rows(j)("Desc1").ToString
                            Dim var_desc2 As Double = Dats.Tables("remisionesdetalle").Rows(j)("Desc2").ToString
                            Dim var_desc3 As Double = Dats.Tables("remisionesdetalle").Rows(j)("Desc3").ToString
                            Dim var_moneda As Object = Dats.Tables("remisionesdetalle").Rows(j)("Moneda").ToString
                            Dim var_iva As Double = Dats.Tables("remisionesdetalle").Rows(j)("Iva").ToString
                            Dim var_impuestoad As Double = Dats.Tables("remisionesdetalle").Rows(j)("ImpuestoAd").ToString
                            Dim var_paridad As Double = Dats.Tables("remisionesdetalle").Rows(j)("Paridad").ToString
                            Dim var_pedido As Integer = Dats.Tables("remisionesdetalle").Rows(j)("Pedido").ToString
                            Dim var_notarenglon As String = Dats.Tables("remisionesdetalle").Rows(j)("NotaRenglon").ToString
                            Dim var_clavealterna As String = Dats.Tables("remisionesdetalle").Rows(j)("ClaveAlterna").ToString
                            Dim var_idexterna As String = Dats.Tables("remisionesdetalle").Rows(j)("IdExterna").ToString
                            Dim var_bultos As Double = Dats.Tables("remisionesdetalle").Rows(j)("Bultos").ToString
                            Dim var_numeroprecio As Integer = Dats.Tables("remisionesdetalle").Rows(j)("NumeroDePrecio").ToString
                            Dim var_partidapedido As Integer = Dats.Tables("remisionesdetalle").Rows(j)("PartidaPedido").ToString
                            Dim sSql As String = "Insert into pedidosdetalle (ID, Partida, Producto, Descripcion, Cantidad, PrecioBruto, PrecioNeto,Nota, Desc1, Desc2, Desc3, Moneda, Iva, ImpuestoAd, Paridad, Pedido, PartidaCotizacion,NotaRenglon, ClaveAlterna, IdExterna,Bultos, NumeroDePrecio) " & _
" Values " & _
" (?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?,?)"

                            If BaseConnWeb.State = ConnectionState.Closed Then
                                BaseConnWeb.Open()
                            End If
                            Dim comando1 As OdbcCommand = ComandoWeb(sSql, var_id, var_partida, var_producto, var_descripcion, var_cantidad, var_preciobruto, var_precioneto, var_nota, var_desc1, var_desc2, var_desc3, var_moneda, var_iva, var_impuestoad, var_paridad, var_pedido, var_partidapedido, var_notarenglon, var_clavealterna, var_idexterna, var_bultos, var_numeroprecio)
                            comando1.ExecuteNonQuery()
                            BackgroundWorker1.ReportProgress(i)
                            System.Threading.Thread.Sleep(CantidadReal)

                        End If
                    Next
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Runs on the UI thread after the review worker. It reports either the error or completion,
    ''' then restores both buttons and the idle labels. Unlike a successful upload, a review leaves
    ''' the program running.
    ''' </summary>
    Private Sub BackgroundWorker2_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker2.RunWorkerCompleted
        If e.Error IsNot Nothing Then
            MessageBox.Show(e.Error.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            MsgBox("Ha terminado de revisar", MsgBoxStyle.Information)
        End If
        Button1.Enabled = True
        Button2.Enabled = True
        Label1.Text = "Subir Informacion"
        Label2.Text = "0"
        Label2.Visible = False

    End Sub

    ''' <summary>
    ''' Pressing Enter looks up the typed user in the web Usuarios table. When the user exists, the
    ''' form is filled with the stored password and level, and Actu is set to 1 so Guardar updates.
    ''' When it doesn't, the user can choose to create it, and Guardar then inserts while Actu is 0.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown
        If e.KeyCode = Keys.Return Then


            Dim rob12 As New Odbc.OdbcDataAdapter("Select * from Usuarios Where Usuario=?", BaseConnWeb)
            Dim prome12 As New DataSet
            Dim Niv As Short


            rob12.SelectCommand.Parameters.AddWithValue("@Usuario", TextBox1.Text)
            rob12.Fill(prome12, "Usuarios")
            ' DataSet table lookup ignores case when only one table matches, so "usuarios" finds
            ' the "Usuarios" table filled above.
            If prome12.Tables("usuarios").Rows.Count > 0 Then
                TextBox1.Text = prome12.Tables("Usuarios").Rows(0)("Usuario").ToString
                UsuAnte = prome12.Tables("Usuarios").Rows(0)("Usuario").ToString
                TextBox2.Text = prome12.Tables("Usuarios").Rows(0)("contraseña").ToString
                ' A Valor of 1 checks RadioButton1 and 2 checks RadioButton2. Any other value
                ' leaves both unchecked.
                Niv = prome12.Tables("Usuarios").Rows(0)("Valor").ToString
                Actu = 1
                TextBox2.Enabled = True
                RadioButton1.Enabled = True
                RadioButton2.Enabled = True

                If Niv = 1 Then
                    RadioButton1.Checked = True
                ElseIf Niv = 2 Then
                    RadioButton2.Checked = True
                End If
                RadioButton1.Enabled = True
                RadioButton2.Enabled = True
                TextBox1.Enabled = False
                TextBox2.Focus()
                GuardarToolStripMenuItem.Enabled = True
                EliminarToolStripMenuItem.Enabled = True
                SalirToolStripMenuItem.Enabled = True


            Else
                Dim Respuesta As MsgBoxResult = MsgBox("¿Deseas crear un nuevo usuario?", MsgBoxStyle.Information + MsgBoxStyle.YesNo)

                ' For a new user RadioButton1 is preselected, so a save without changing it stores
                ' level 1.
                If Respuesta = vbYes Then
                    TextBox2.Enabled = True
                    RadioButton1.Enabled = True
                    RadioButton2.Enabled = True
                    GuardarToolStripMenuItem.Enabled = True
                    SalirToolStripMenuItem.Enabled = True
                    TextBox1.Enabled = False
                    TextBox2.Focus()
                    RadioButton1.Checked = True
                Else
                    ' Declining leaves the name field enabled and both menu actions off, so the
                    ' user can type another name.
                    TextBox2.Enabled = False
                    RadioButton1.Enabled = False
                    RadioButton2.Enabled = False
                    GuardarToolStripMenuItem.Enabled = False
                    EliminarToolStripMenuItem.Enabled = False
                    SalirToolStripMenuItem.Enabled = False
                End If
            End If

        End If
        ' Shift+F1 opens the Busqueda form whether or not Enter was pressed. "=" binds tighter
        ' than And in VB, so this reads as Shift and (key is F1).
        If e.Shift And e.KeyCode = Keys.F1 Then

            Busqueda.Show()
            Busqueda.TextBox1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Saves the user after checking that both fields are filled. The level comes from the radio
    ''' buttons. If neither is checked, ValorChek keeps its previous value, which starts at 0.
    ''' Parameters bind by position: name, password, and for updates the original name used in the
    ''' WHERE clause.
    ''' </summary>
    Private Sub GuardarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GuardarToolStripMenuItem.Click


        If TextBox1.Text = "" Then
            MsgBox("Ingrese Usuario para continuar")
            Exit Sub
        End If
        If TextBox2.Text = "" Then
            MsgBox("Ingrese Contraseña para continuar")
            Exit Sub
        End If

        If RadioButton1.Checked = True Then
            ValorChek = 1
        End If
        If RadioButton2.Checked = True Then
            ValorChek = 2
        End If
        Dim qry As String
        Dim Ctas As OdbcCommand
        If Actu = 0 Then
            qry = "Insert Into Usuarios (Usuario, Contraseña, Valor) Values (?, ?, " & ValorChek & ")"
        ElseIf Actu = 1 Then
            ' The WHERE uses UsuAnte and not the edited text, so renaming a user updates the same
            ' row.
            qry = "Update Usuarios set Usuario=?, Contraseña=?, Valor='" & ValorChek & "' Where Usuario=?"
        End If
        Ctas = New OdbcCommand(qry, BaseConnWeb)
        Ctas.Parameters.AddWithValue("@Usuario", TextBox1.Text)
        Ctas.Parameters.AddWithValue("@Contrasena", TextBox2.Text)
        ' Only the update has a third marker, so the original name is added only when Actu is 1.
        If Actu = 1 Then
            Ctas.Parameters.AddWithValue("@UsuAnte", UsuAnte)
        End If
        Ctas.ExecuteNonQuery()
        ' RadioButton1 is reported as an administrator and RadioButton2 as a regular user.
        If RadioButton1.Checked = True Then
            MsgBox("Nuevo administrador almacenado")
        ElseIf RadioButton2.Checked = True Then
            MsgBox("Nuevo Usuario almacenado")
        End If
        ' The form goes back to its entry state, and Actu returns to 0, so the next save is an
        ' insert unless a user is loaded again.
        TextBox1.Text = ""
        TextBox2.Text = ""
        TextBox1.Focus()
        TextBox1.Enabled = True
        TextBox2.Enabled = False
        RadioButton1.Checked = False
        RadioButton2.Checked = False
        RadioButton1.Enabled = False
        RadioButton2.Enabled = False
        GuardarToolStripMenuItem.Enabled = False
        EliminarToolStripMenuItem.Enabled = False
        Actu = 0
    End Sub

    ''' <summary>
    ''' Deletes every Usuarios row whose name equals TextBox1 after the user confirms. It then
    ''' returns the form to its entry state.
    ''' </summary>
    Private Sub EliminarToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EliminarToolStripMenuItem.Click
        Dim Respuesta As MsgBoxResult = MsgBox("¿Deseas eliminar este usuario?", MsgBoxStyle.Critical + MsgBoxStyle.YesNo + MsgBoxStyle.Question)
        If Respuesta = vbYes Then
            Dim qry As String = "Delete from Usuarios Where usuario=?"
            Dim Ctas As New OdbcCommand(qry, BaseConnWeb)
            Ctas.Parameters.AddWithValue("@Usuario", TextBox1.Text)
            Ctas.ExecuteNonQuery()
            TextBox1.Text = ""
            TextBox2.Text = ""
            TextBox1.Focus()
            TextBox1.Enabled = True
            TextBox2.Enabled = False
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton1.Enabled = False
            RadioButton2.Enabled = False
            GuardarToolStripMenuItem.Enabled = False
            EliminarToolStripMenuItem.Enabled = False
        Else
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' And binds tighter than Or, and the two TextBox2 tests cover both cases, so the condition
    ''' reduces to "TextBox1 is disabled". While a user is being edited, Salir clears the form.
    ''' Otherwise, it asks whether to close the window.
    ''' </summary>
    Private Sub SalirToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SalirToolStripMenuItem.Click
        If TextBox1.Enabled = False And TextBox2.Text = "" Or TextBox1.Enabled = False And Not (TextBox2.Text = "") Then
            TextBox1.Text = ""
            TextBox2.Text = ""
            TextBox1.Enabled = True
            TextBox2.Enabled = False
            RadioButton1.Checked = False
            RadioButton2.Checked = False
            RadioButton1.Enabled = False
            RadioButton2.Enabled = False
            GuardarToolStripMenuItem.Enabled = False
            EliminarToolStripMenuItem.Enabled = False
            TextBox1.Focus()
            Actu = 0
        Else
            Dim Respuesta As MsgBoxResult = MsgBox("¿Deseas salir?", MsgBoxStyle.Information + MsgBoxStyle.YesNo)
            If Respuesta = vbYes Then
                ' Closing the form raises FormClosing, which closes BaseConnWeb.
                Me.Close()
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Opens the connection dialog with blEntrando set to False, while HayConexiones sets it to
    ''' True before showing the same dialog.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        frmDatosDeConexion.blEntrando = False
        frmDatosDeConexion.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Form2 is shown modally with this form as its owner, so Form3 stays blocked until it closes.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Form2.ShowDialog(Me)
    End Sub

End Class
