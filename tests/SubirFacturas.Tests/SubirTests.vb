Imports System.ComponentModel
Imports System.Diagnostics

''' <summary>Form3's upload of remisiones as web pedidos (Button1's BackgroundWorker1).</summary>
Public Class SubirTests
    ''' <summary>
    ''' Clave is "C-" plus the plates. Remisions are uploaded only when their plates have a
    ''' non-empty Neconomico here.
    ''' </summary>
    Private Shared Sub Auto(ByVal Placas As String, ByVal Neconomico As String)
        Ejecuta("Insert into datos1.auto_servicio (Fecha, Clave, Placas, Neconomico, Fechaultimoservicio) values (?, ?, ?, ?, ?)",
                "2026-01-15", "C-" & Placas, Placas, Neconomico, "2026-11-01")
    End Sub

    ''' <summary>
    ''' Factura is 100 plus Id. Each partida gets its own number as PartidaPedido and Cantidad 2, so
    ''' (1, "ABC123", "Aceite", "Filtro") gives details (1,1) and (1,2).
    ''' </summary>
    Private Shared Sub Remision(ByVal Id As Integer, ByVal Placas As String, ByVal ParamArray Partidas() As String)
        Ejecuta("Insert into datos1.remisiones (Id, Factura, Fecha, Hora, Nombre, Subtotal, Placas) values (?, ?, ?, ?, ?, ?, ?)",
                Id, 100 + Id, "2026-12-01", "10:00:00", "Cliente " & Id, 50.5, Placas)
        For Partida As Integer = 1 To Partidas.Length
            Ejecuta("Insert into datos1.remisionesdetalle (Id, Partida, Descripcion, Cantidad, PartidaPedido) values (?, ?, ?, ?, ?)",
                    Id, Partida, Partidas(Partida - 1), 2, Partida)
        Next
    End Sub

    ''' <summary>What Button1 runs in BackgroundWorker1 (its end, which closes the program, aside).</summary>
    Private Shared Sub Subir()
        Dim Principal As Form3 = Arranca()
        ' DoWork is run directly on the test thread, so RunWorkerCompleted never runs. Disposing
        ' the form lets the next Arranca build a new one.
        Invoca(Principal, "BackgroundWorker1_DoWork", Principal.BackgroundWorker1, New DoWorkEventArgs(Nothing))
        Principal.Dispose()
    End Sub

    <Fact>
    Public Sub Subir_LlevaRemisionesDetalleYAutosALaWeb()
        EnHilo(Sub()
                   Auto("ABC123", "E-1")
                   Auto("XYZ999", "E-2")
                   Remision(1, "ABC123", "Aceite", "Filtro")
                   Remision(2, "XYZ999", "Llanta")
                   ' Only remision 1 has a retention; remision 2 shows up as 0 in the web.
                   Ejecuta("Update datos1.remisiones set RetencionPorcen=10.6667 where Id=1")
                   ' This web row disappears: the upload replaces the web's autos with datos1's.
                   Ejecuta("Insert into base_web.auto_servicio (Placas, Neconomico) values ('VIEJA', 'E-0')")
                   Using Avisos As New Dialogos()
                       Subir()

                       Assert.Empty(Avisos.Mensajes)
                   End Using

                   Assert.Equal({"1|101|Cliente 1|10:00:00|50.5|ABC123|10.6667", "2|102|Cliente 2|10:00:00|50.5|XYZ999|0"},
                                Filas("Select Id, Factura, Nombre, Hora, Subtotal, Placas, RetencionPorcen from base_web.pedidos order by Id"))
                   ' PartidaPedido arrives as PartidaCotizacion.
                   Assert.Equal({"1|1|Aceite|2|1", "1|2|Filtro|2|2", "2|1|Llanta|2|1"},
                                Filas("Select Id, Partida, Descripcion, Cantidad, PartidaCotizacion from base_web.pedidosdetalle order by Id, Partida"))
                   Assert.Equal({"2026-01-15|C-ABC123|ABC123|E-1", "2026-01-15|C-XYZ999|XYZ999|E-2"},
                                Filas("Select Fecha, Clave, Placas, Neconomico from base_web.auto_servicio order by Placas"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Subir_SinNumeroEconomicoDeLasPlacas_NoSubeLaRemision()
        EnHilo(Sub()
                   Auto("ABC123", "E-1")
                   ' Four cases: good plates, an empty Neconomico, plates missing from autos, and
                   ' no plates. Only remision 1 qualifies.
                   Auto("SIN111", "")
                   Remision(1, "ABC123", "Aceite")
                   Remision(2, "SIN111", "Llanta")
                   Remision(3, "NOESTA", "Balata")
                   Remision(4, "", "Bujia")
                   Using Avisos As New Dialogos()
                       Subir()

                       Assert.Empty(Avisos.Mensajes)
                   End Using

                   Assert.Equal({"1"}, Filas("Select Id from base_web.pedidos"))
                   Assert.Equal({"1|Aceite"}, Filas("Select Id, Descripcion from base_web.pedidosdetalle"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Subir_OtraVez_SubeDeNuevoLasCambiadasOCanceladasYDejaLasDemas()
        EnHilo(Sub()
                   Auto("ABC123", "E-1")
                   Remision(40000, "ABC123", "Aceite")
                   Remision(2, "ABC123", "Llanta")
                   Remision(3, "ABC123", "Balata")
                   Using Avisos As New Dialogos()
                       Subir()
                       ' Between runs, 40000 changes and 2 is cancelled, both in datos1. Pedido 3
                       ' changes only in the web.
                       Ejecuta("Update datos1.remisiones set Hora='11:30:00' where Id=40000")
                       Ejecuta("Update datos1.remisionesdetalle set Descripcion='Aceite sintetico' where Id=40000")
                       Ejecuta("Update datos1.remisiones set Cancelada=1, FechaCancelacion='2026-12-14' where Id=2")
                       Ejecuta("Update datos1.remisionesdetalle set Descripcion='Llanta cancelada' where Id=2")
                       Ejecuta("Update base_web.pedidos set Nombre='Solo en la web' where Id=3")
                       Ejecuta("Update base_web.pedidosdetalle set Descripcion='Solo en la web' where Id=3")
                       ' The second run must finish within ten seconds.
                       Dim Tiempo As Stopwatch = Stopwatch.StartNew()
                       Subir()

                       Assert.True(Tiempo.Elapsed < TimeSpan.FromSeconds(10))
                       Assert.Empty(Avisos.Mensajes)
                   End Using

                   ' 40000 and 2 are uploaded again with their changes. Pedido 3 keeps its
                   ' web-only edits. An uncancelled row shows FechaCancelacion as 0000-00-00.
                   Assert.Equal({"2|10:00:00|1|2026-12-14|Cliente 2", "3|10:00:00|0|0000-00-00|Solo en la web", "40000|11:30:00|0|0000-00-00|Cliente 40000"},
                                Filas("Select Id, Hora, Cancelada, Date_Format(FechaCancelacion, '%Y-%m-%d'), Nombre from base_web.pedidos order by Id"))
                   Assert.Equal({"2|Llanta cancelada", "3|Solo en la web", "40000|Aceite sintetico"},
                                Filas("Select Id, Descripcion from base_web.pedidosdetalle order by Id"))
               End Sub)
    End Sub

    ''' <summary>Runs the click's BackgroundWorker to its end, which a Retry answer leaves on the form.</summary>
    Private Shared Sub Espera(ByVal Boton As Button)
        ' Pumping messages lets the worker's completion, posted through ContextoDelHilo, run and
        ' re-enable the button.
        Do Until Boton.Enabled
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
    End Sub

    <Fact>
    Public Sub Subir_SinConexion_MuestraElErrorYDejaReintentar()
        EnHilo(Sub()
                   ' The Retry answer keeps the program open on the error instead of ending it.
                   Using Avisos As New Dialogos(DialogResult.Retry)
                       Dim Principal As Form3 = Arranca()
                       ' The bad port is set after Load has connected, so only the worker's
                       ' connection fails.
                       pbPuertoWeb = "1"
                       Principal.Button1.PerformClick()
                       ' Button2 is disabled while Button1's worker runs.
                       Assert.False(Principal.Button2.Enabled)
                       Espera(Principal.Button1)

                       Assert.True(Principal.Button2.Enabled)
                       Assert.Equal(1, Avisos.Mensajes.Count)
                       Assert.StartsWith("ERROR", Avisos.Mensajes(0))
                   End Using
               End Sub)
    End Sub

    <Fact>
    Public Sub Revisar_SubeLasPartidasQueFaltanEnLaWebYMuestraElError()
        EnHilo(Sub()
                   ' Split passes strings, which the database converts. The web holds only (1, 1),
                   ' so Revisar must add (0,1), (0,2), (1,2) and (1,3) and leave (1,1) as it is.
                   For Each Linea As String In {"0|1|A", "0|2|B", "1|1|C", "1|2|D", "1|3|E"}
                       Ejecuta("Insert into datos1.remisionesdetalle (Id, Partida, Descripcion, Moneda) values (?, ?, ?, 2)", Linea.Split("|"c))
                   Next
                   Ejecuta("Insert into base_web.pedidosdetalle (Id, Partida, Descripcion, Moneda) values (1, 1, 'C', 2)")
                   Using Avisos As New Dialogos()
                       Dim Principal As Form3 = Arranca()
                       ' The click handler is called directly; Espera then waits for Button2 to
                       ' come back enabled.
                       Invoca(Principal, "Button2_Click", Principal.Button2, EventArgs.Empty)
                       Espera(Principal.Button2)
                       Assert.Equal({"0|1|A|2", "0|2|B|2", "1|1|C|2", "1|2|D|2", "1|3|E|2"},
                                    Filas("Select Id, Partida, Descripcion, Moneda from base_web.pedidosdetalle order by Id, Partida"))

                       ' The completion handler, given an error, first reports the end of the
                       ' check and then shows the error's text.
                       Invoca(Principal, "BackgroundWorker2_RunWorkerCompleted", Principal.BackgroundWorker2,
                              New RunWorkerCompletedEventArgs(Nothing, New Exception("Sin conexión"), False))
                       Assert.Equal({"Ha terminado de revisar", "Sin conexión"}, Avisos.Mensajes)
                   End Using
               End Sub)
    End Sub
End Class
