''' <summary>Form2's upload of facturas, opened from Form3's "Subir facturas" button.</summary>
Public Class FacturasTests
    ''' <summary>
    ''' Factura is 500 plus Id, so Id 2 gives 502. A FechaDelPago of Nothing becomes DBNull, so the
    ''' column is NULL.
    ''' </summary>
    Private Shared Sub Factura(ByVal Base As String, ByVal Id As Integer, Optional ByVal FechaDelPago As Object = Nothing)
        Ejecuta("Insert into " & Base & ".facturas (Id, Factura, Fecha, Hora, Vence, Nombre, Subtotal, FechaDelPago) values (?, ?, ?, ?, ?, ?, ?, ?)",
                Id, 500 + Id, "2026-12-01", "09:15:00", "2026-12-31", "Cliente " & Id, 10.25, If(FechaDelPago, DBNull.Value))
    End Sub

    ''' <summary>
    ''' Detail rows always go to datos1. Remision is 40 plus Id, so Id 3 gives 43, and Cantidad is
    ''' always 3.
    ''' </summary>
    Private Shared Sub Detalle(ByVal Id As Integer, ByVal Partida As Integer, ByVal Descripcion As String)
        Ejecuta("Insert into datos1.facturasdetalle (Id, Partida, Descripcion, Cantidad, Remision) values (?, ?, ?, ?, ?)",
                Id, Partida, Descripcion, 3, 40 + Id)
    End Sub

    ''' <summary>
    ''' Neconomico is "E-" plus the plates. A missing service date goes in as NULL.
    ''' </summary>
    Private Shared Sub Auto(ByVal Placas As String, ByVal Fechaultimoservicio As Object)
        Ejecuta("Insert into datos1.auto_servicio (Fecha, Placas, Neconomico, Fechaultimoservicio) values (?, ?, ?, ?)",
                "2026-02-01", Placas, "E-" & Placas, If(Fechaultimoservicio, DBNull.Value))
    End Sub

    ''' <summary>Opens Form2 from Form3 as a person does, presses Subir and closes it; gives Label1's text.</summary>
    Private Shared Function SubirFacturas(ByVal Avisos As Dialogos) As String
        ' Dialogos only acts on modal forms, so Form2 is shown modally. Etiqueta is therefore set
        ' before Button4's PerformClick returns.
        Dim Etiqueta As String = Nothing
        Avisos.Al(Of Form2)(Sub(Facturas)
                                Facturas.Button1.PerformClick()
                                Etiqueta = Facturas.Label1.Text
                                Facturas.Close()
                            End Sub)
        Arranca().Button4.PerformClick()
        Return Etiqueta
    End Function

    <Fact>
    Public Sub Subir_CopiaLasFacturasNuevasSuDetalleYLosAutos()
        EnHilo(Sub()
                   ' The web has one invoice and datos1 has three. Only Ids 2 and 3 are copied,
                   ' with their details, and Id 1 in the web is left alone.
                   Factura("base_web", 1)
                   Factura("datos1", 1)
                   Factura("datos1", 2, "2026-12-10")
                   Factura("datos1", 3)
                   Detalle(2, 1, "Aceite")
                   Detalle(3, 1, "Filtro")
                   Detalle(3, 2, "Balata")
                   Auto("ABC123", "2026-11-01")
                   Auto("XYZ999", Nothing)
                   ' This row is gone after the upload, as shown below: the web's auto table is
                   ' replaced by datos1's.
                   Ejecuta("Insert into base_web.auto_servicio (Placas) values ('VIEJA')")
                   Using Avisos As New Dialogos()
                       Assert.Equal("Finalizado", SubirFacturas(Avisos))

                       Assert.Equal({"A finalizo la transferencia de informacion"}, Avisos.Mensajes)
                   End Using

                   ' The web's own Id 1 keeps its NULL payment date, which prints as empty. Id 2
                   ' arrives with its date.
                   Assert.Equal({"1|501|", "2|502|2026-12-10", "3|503|"},
                                Filas("Select Id, Factura, Date_Format(FechaDelPago, '%Y-%m-%d') from base_web.facturas order by Id"))
                   Assert.Equal({"2|1|Aceite|3|42", "3|1|Filtro|3|43", "3|2|Balata|3|43"},
                                Filas("Select Id, Partida, Descripcion, Cantidad, Remision from base_web.facturasdetalle order by Id, Partida"))
                   Assert.Equal({"2026-02-01|ABC123|E-ABC123|2026-11-01", "2026-02-01|XYZ999|E-XYZ999|"},
                                Filas("Select Fecha, Placas, Neconomico, Date_Format(Fechaultimoservicio, '%Y-%m-%d') from base_web.auto_servicio order by Placas"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Subir_ConLaWebVacia_LasSubeTodasConIdsGrandesYFracciones()
        EnHilo(Sub()
                   ' Large Ids carry through: Factura 40500 and Remision 40040. The fractions
                   ' below must arrive unrounded.
                   Factura("datos1", 40000)
                   Detalle(40000, 1, "Aceite")
                   Ejecuta("Update datos1.facturas set RetencionPorcen=10.6667")
                   Ejecuta("Update datos1.facturasdetalle set ParidadCompra=17.25")
                   Using Avisos As New Dialogos()
                       Assert.Equal("Finalizado", SubirFacturas(Avisos))
                   End Using

                   Assert.Equal({"40000|40500|10.6667"}, Filas("Select Id, Factura, RetencionPorcen from base_web.facturas"))
                   Assert.Equal({"40000|1|40040|17.25"}, Filas("Select Id, Partida, Remision, ParidadCompra from base_web.facturasdetalle"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Subir_ConUnaFilaMala_DeshaceTodoYMuestraElError()
        EnHilo(Sub()
                   Factura("base_web", 1)
                   Factura("datos1", 1)
                   Factura("datos1", 2)
                   Detalle(2, 1, "Aceite")
                   ' The web already holds detail (2, 1), which collides with the row that
                   ' Detalle(2, 1) is to copy.
                   Ejecuta("Insert into base_web.facturasdetalle (Id, Partida, Descripcion) values (2, 1, 'Ya en la web')")
                   Auto("ABC123", "2026-11-01")
                   Ejecuta("Insert into base_web.auto_servicio (Placas) values ('VIEJA')")
                   Using Avisos As New Dialogos()
                       ' The label stops at the detail stage, and the one message is the error,
                       ' with no success message.
                       Assert.Equal("Subiendo F.Detalle", SubirFacturas(Avisos))

                       Assert.Equal(1, Avisos.Mensajes.Count)
                       Assert.DoesNotContain("A finalizo la transferencia de informacion", Avisos.Mensajes)
                   End Using

                   ' Nothing from the failed run remains. Invoice 2 is absent and the autos are
                   ' still VIEJA, so earlier steps are undone too.
                   Assert.Equal({"1"}, Filas("Select Id from base_web.facturas"))
                   Assert.Equal({"2|Ya en la web"}, Filas("Select Id, Descripcion from base_web.facturasdetalle"))
                   Assert.Equal({"VIEJA"}, Filas("Select Placas from base_web.auto_servicio"))
               End Sub)
    End Sub

    <Fact>
    Public Sub Subir_ConIgualNumeroDeFacturas_NoHaceNada()
        EnHilo(Sub()
                   ' The Ids differ but the counts are equal (one each). Nothing is uploaded, not
                   ' even the autos, and the label keeps its initial text.
                   Factura("base_web", 1)
                   Factura("datos1", 5)
                   Auto("ABC123", "2026-11-01")
                   Using Avisos As New Dialogos()
                       Assert.Equal("Subir Informacion", SubirFacturas(Avisos))

                       Assert.Empty(Avisos.Mensajes)
                   End Using

                   Assert.Equal({"1"}, Filas("Select Id from base_web.facturas"))
                   Assert.Empty(Filas("Select Placas from base_web.auto_servicio"))
               End Sub)
    End Sub
End Class
