Imports System.ComponentModel

''' <summary>Form3's upload of remisiones as web pedidos (Button1's BackgroundWorker1).</summary>
Public Class SubirTests
    Private Shared Sub Auto(ByVal Placas As String, ByVal Neconomico As String)
        Ejecuta("Insert into datos1.auto_servicio (Fecha, Clave, Placas, Neconomico, Fechaultimoservicio) values (?, ?, ?, ?, ?)",
                "2026-01-15", "C-" & Placas, Placas, Neconomico, "2026-11-01")
    End Sub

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
                   Ejecuta("Insert into base_web.auto_servicio (Placas, Neconomico) values ('VIEJA', 'E-0')")
                   Using Avisos As New Dialogos()
                       Subir()

                       Assert.Empty(Avisos.Mensajes)
                   End Using

                   Assert.Equal({"1|101|Cliente 1|10:00:00|50.5|ABC123", "2|102|Cliente 2|10:00:00|50.5|XYZ999"},
                                Filas("Select Id, Factura, Nombre, Hora, Subtotal, Placas from base_web.pedidos order by Id"))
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
                   Remision(1, "ABC123", "Aceite")
                   Remision(2, "ABC123", "Llanta")
                   Remision(3, "ABC123", "Balata")
                   Using Avisos As New Dialogos()
                       Subir()
                       Ejecuta("Update datos1.remisiones set Hora='11:30:00' where Id=1")
                       Ejecuta("Update datos1.remisionesdetalle set Descripcion='Aceite sintetico' where Id=1")
                       Ejecuta("Update datos1.remisiones set Cancelada=1, FechaCancelacion='2026-12-14' where Id=2")
                       Ejecuta("Update datos1.remisionesdetalle set Descripcion='Llanta cancelada' where Id=2")
                       Ejecuta("Update base_web.pedidos set Nombre='Solo en la web' where Id=3")
                       Ejecuta("Update base_web.pedidosdetalle set Descripcion='Solo en la web' where Id=3")
                       Subir()

                       Assert.Empty(Avisos.Mensajes)
                   End Using

                   Assert.Equal({"1|11:30:00|0|0000-00-00|Cliente 1", "2|10:00:00|1|2026-12-14|Cliente 2", "3|10:00:00|0|0000-00-00|Solo en la web"},
                                Filas("Select Id, Hora, Cancelada, Date_Format(FechaCancelacion, '%Y-%m-%d'), Nombre from base_web.pedidos order by Id"))
                   Assert.Equal({"1|Aceite sintetico", "2|Llanta cancelada", "3|Solo en la web"},
                                Filas("Select Id, Descripcion from base_web.pedidosdetalle order by Id"))
               End Sub)
    End Sub
End Class
