' Copies invoice data from a local ODBC database to a second, web ODBC database when Button1 is
' clicked. The load handler prepares both connections through AbreConexion, so it must run before
' any click. The click handler opens either connection if it is closed and compares the two
' facturas tables. An upload happens only when the local facturas table has more rows than the web
' one. Then every local invoice and detail row whose Id is above the web's highest invoice Id is
' inserted into the web database, and the web auto_servicio table is emptied and refilled from the
' local one, all in one web transaction that is committed at the end or rolled back on the first
' exception.
Imports System.Data.Odbc
Public Class Form2

    ''' <summary>
    ''' Both connections are fields, reused on every click of Button1 and closed with the form.
    ''' </summary>
    Dim BaseConnDatos As New OdbcConnection
    Dim BaseConnWeb As New OdbcConnection

    ''' <summary>
    ''' Calling Close on an OdbcConnection that is already closed does nothing, so this runs without
    ''' error even if Button1 was never clicked.
    ''' </summary>
    Private Sub Form2_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Button1_Click opens them again if the form is shown once more.
        BaseConnDatos.Close()
        BaseConnWeb.Close()
    End Sub

    ''' <summary>
    ''' Button1_Click never sets a connection string and calls Open only when a connection is
    ''' Closed, so it depends on these two calls having prepared BaseConnDatos and BaseConnWeb; the
    ''' two calls differ only in the first flag passed.
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call AbreConexion(BaseConnDatos, False, False)
        Call AbreConexion(BaseConnWeb, True, False)
    End Sub

    ''' <summary>
    ''' Runs entirely on the UI thread, so the form does not respond until every insert is done. The
    ''' steps are: compare the counts, read the local rows to send inside a local transaction, write
    ''' them inside a web transaction, and then commit both at the end or roll both back.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' These are shown before any database work and are hidden again only after a successful
        ' commit, so an error, or a run with nothing to send, leaves them visible.
        ProgressBar1.Visible = True
        Label2.Visible = True
        ' Both connections must be open before BeginTransaction further down, which throws on a
        ' closed connection.
        If BaseConnDatos.State = ConnectionState.Closed Then
            BaseConnDatos.Open()
        End If
        If BaseConnWeb.State = ConnectionState.Closed Then
            BaseConnWeb.Open()
        End If
        ' Whole tables are read here only to learn their row counts and their top Id; sorting by
        ' Id descending puts the highest Id in Rows(0). These reads run before any transaction
        ' exists, so their commands need no Transaction set.
        Dim FacDatosWeb As OdbcDataAdapter = New OdbcDataAdapter("Select * From facturas order by Id desc", BaseConnWeb)
        Dim MaxFactuasWeb As DataSet = New System.Data.DataSet
        FacDatosWeb.Fill(MaxFactuasWeb, "facturas")

        Dim FacturasApatir As OdbcDataAdapter = New OdbcDataAdapter("Select * from facturas order by Id desc", BaseConnDatos)
        Dim MaxFacturas As DataSet = New System.Data.DataSet
        FacturasApatir.Fill(MaxFacturas, "facturas")

        ' An empty table leaves its Id at 0, so on the first upload every local row is new.
        Dim IdFacturasDatos As Integer
        Dim IdFacturasWeb As Integer
        ' The Id text is turned into an Integer by implicit conversion; Rows(0) holds the highest
        ' Id because of the descending sort.
        If MaxFacturas.Tables("facturas").Rows.Count > 0 Then IdFacturasDatos = MaxFacturas.Tables("facturas").Rows(0).Item("Id").ToString
        ' Example: if the web table's Ids are 498, 499 and 500, Rows(0) holds 500 and
        ' IdFacturasWeb becomes 500, which becomes the threshold for the local reads below.
        If MaxFactuasWeb.Tables("facturas").Rows.Count > 0 Then IdFacturasWeb = MaxFactuasWeb.Tables("facturas").Rows(0).Item("Id").ToString

        Dim ContRegWeb As Integer = MaxFactuasWeb.Tables("facturas").Rows.Count
        Dim ContRegDatos As Integer = MaxFacturas.Tables("facturas").Rows.Count
        Dim ContAS As Integer
        ' Whether anything is sent depends on the row counts, but which rows are sent depends on
        ' the web's highest Id. Example: 120 local rows against 100 web rows whose top Id is 500
        ' passes both tests and sends the local rows with Id 501 and up. Local rows with an Id of
        ' 500 or less are never sent, even if the web lacks them. Equal counts, or more rows on
        ' the web, end the click with no reads, no writes and no message.
        If ContRegDatos <> ContRegWeb Then
            If ContRegDatos > ContRegWeb Then
                ' Row holders are declared once and overwritten for every row. The typed ones
                ' (Integer, Short, Double) get their values by implicit conversion from the column
                ' text, which throws for text that is not a number.
                Dim FacturaS As Integer, SerieS As String, ClienteS As String, FechaS As String, HoraS As String, VenceS As String, NombreS As String, TelefonoS As String, DomicilioS As String, Cps As String, ColoniaS As String, CiudadS As String
                Dim EstadoS As String, RFCs As String, DESCUENTOS As Double, SUBTOTALs As Double, IVAS As Double, IMPUESTOADS As Double, DESC1S As Double, DESC2S As Double, DESC3S As Double, DESC4S As Double, DESC5S As Double
                ' Columns held in Short variables, such as Moneda, Pagos and Cancelada, throw an
                ' overflow error for values outside -32768 to 32767, which sends the run to the
                ' Catch.
                Dim NotaF1S As String, NotaF2S As String, NotaF3S As String, NotaF4S As String, NotaF5S As String, NotaS As String, MONEDAS As Short, PARIDADS As Double, VENDEDORS As String, COMISIONS As Double, PAGOSS As Short
                Dim SALDOS As Double, CANCELADAS As Short, FormaPagoS As String, FolioPagoS As Integer, OtroSaldoS As Double, MotivocancelacionS As String, USUARIOS As String, AfectadaS As Short, PdeVS As Short, INTERESESS As Double
                Dim PorcenInteresS As Double, Cargo1ConceptoS As String, Cargo2ConceptoS As String, Cargo3ConceptoS As String, Cargo1CantidadS As Double, Cargo2CantidadS As Double, Cargo3CantidadS As Double, PlazoIntereseS As Short
                Dim PorAnticipoS As Short, DisponibleS As Double, SaldoAfavorS As Double, AnticipoS As Double, UsoSaldoAfavorS As Double, FechaDelPagoS As String, RetencionS As Double, RetencionPorcenS As Double, PlacasS As String
                Dim CadenaOriginalS As String, SelloDigitalS As String, SerieCertificadoS As String, NumeroAprobacionS As String, AnioAprobacionS As String
                Dim CalleS As String, NumExteriorS As String, NumInteriorS As String, ReferenciaDomicS As String, LocalidadS As String, PaisS As String, EmailS As String, IdS As Integer
                ' These hold one detail row at a time. PdeVS, declared with the invoice holders
                ' above, is reused for the detail PdeV column.
                Dim Id As Integer, Partida As Short, Producto As String, Descripcion As String, Cantidad As Double, PrecioBruto As Double, PrecioNeto As Double, NOTAF0 As String, DESC1 As Double, DESC2 As Double, DESC3 As Double
                Dim MONEDA As Short, IVA As Double, IMPUESTOAD As Double, PARIDAD As Double, PEDIDOs As Integer, PARTIDAP As Short, REMISION As Integer, PARTIDAR As Short, costopromediO As Double, PRECIO1 As Double, DEVUELTOS As Double
                Dim NOTARENGLON As String, CLAVEALTERNA As String, MONEDACOMPRA As Short, PARIDADCOMPRA As Double, PartidaPdeVS As Short, IdExternaS As String, FacturaXanticipoS As Short, BultosS As Double, NumeroDePrecioS As Short
                ' The auto_servicio values are all kept as String and passed on as text.
                Dim Fecha As String, Clave As String, Cliente As String, Nserie As String, Marcas As String, Submarca As String, Modelo As String, Placas As String, Neconomico As String, Fechaultimoservicio As String
                ' Both transactions begin before the Try, so the Catch always has both to roll
                ' back. The local one covers only the reads below; the web one covers every insert
                ' and the delete.
                Dim Transaction As OdbcTransaction = BaseConnDatos.BeginTransaction(IsolationLevel.ReadCommitted)
                Dim Transaction2 As OdbcTransaction = BaseConnWeb.BeginTransaction(IsolationLevel.ReadCommitted)
                Try
                    ' The threshold is the Integer read above, so only digits are concatenated into
                    ' the query text.
                    Dim dataFacturas As OdbcDataAdapter = New OdbcDataAdapter("Select* from facturas Where Id >" & IdFacturasWeb & "", BaseConnDatos)
                    ' While a transaction is pending on the connection, an OdbcCommand must have
                    ' its Transaction set or executing it throws, so each local adapter's
                    ' SelectCommand is tied to Transaction.
                    dataFacturas.SelectCommand.Transaction = Transaction
                    Dim dsFacturas As New System.Data.DataSet
                    dataFacturas.Fill(dsFacturas, "facturas")
                    ' Detail rows use the same threshold on their own Id column, so a detail row
                    ' is sent exactly when its Id is above the web's top invoice Id.
                    Dim dataF_Detalle As OdbcDataAdapter = New OdbcDataAdapter("Select * from FacturasDetalle Where Id> " & IdFacturasWeb & "", BaseConnDatos)
                    dataF_Detalle.SelectCommand.Transaction = Transaction
                    Dim dsF_detalle As New System.Data.DataSet
                    dataF_Detalle.Fill(dsF_detalle, "facturasdetalle")

                    Dim ContFacturas As Integer = dsFacturas.Tables("facturas").Rows.Count
                    Dim ContF_detalle As Integer = dsF_detalle.Tables("facturasdetalle").Rows.Count

                    ' No threshold applies here: every local auto_servicio row is read, because
                    ' the web copy is replaced as a whole further down.
                    Dim DataAutoServ As OdbcDataAdapter = New OdbcDataAdapter("select * from auto_servicio", BaseConnDatos)
                    DataAutoServ.SelectCommand.Transaction = Transaction
                    Dim DsAutoServ As DataSet = New DataSet
                    DataAutoServ.Fill(DsAutoServ, "auto_servicio")

                    ' ContAS is the number of rows the refill loop will insert into the web
                    ' auto_servicio table.
                    ContAS = DsAutoServ.Tables("auto_servicio").Rows.Count

                    ' The loop counter is an Integer, like the counts it runs to.
                    For i As Integer = 0 To ContFacturas - 1
                        Label1.Text = ("Subiendo Facturas")
                        ' IdS is sent as the web row's Id, so the web invoice keeps the local Id,
                        ' and the next run's threshold continues from the highest one sent.
                        IdS = dsFacturas.Tables("Facturas").Rows(i).Item("Id").ToString
                        FacturaS = dsFacturas.Tables("Facturas").Rows(i).Item("Factura").ToString
                        SerieS = dsFacturas.Tables("Facturas").Rows(i).Item("Serie").ToString
                        ClienteS = dsFacturas.Tables("Facturas").Rows(i).Item("Cliente").ToString
                        ' Fecha and vence are kept as the text ToString produces and are turned
                        ' into dates only when the parameters are built.
                        FechaS = dsFacturas.Tables("Facturas").Rows(i).Item("Fecha").ToString
                        HoraS = dsFacturas.Tables("Facturas").Rows(i).Item("Hora").ToString
                        VenceS = dsFacturas.Tables("Facturas").Rows(i).Item("vence").ToString
                        NombreS = dsFacturas.Tables("Facturas").Rows(i).Item("Nombre").ToString
                        TelefonoS = dsFacturas.Tables("Facturas").Rows(i).Item("Telefono").ToString
                        DomicilioS = dsFacturas.Tables("Facturas").Rows(i).Item("Domicilio").ToString
                        Cps = dsFacturas.Tables("Facturas").Rows(i).Item("CP").ToString
                        ColoniaS = dsFacturas.Tables("Facturas").Rows(i).Item("Colonia").ToString
                        CiudadS = dsFacturas.Tables("Facturas").Rows(i).Item("Ciudad").ToString
                        EstadoS = dsFacturas.Tables("Facturas").Rows(i).Item("Estado").ToString
                        RFCs = dsFacturas.Tables("Facturas").Rows(i).Item("RFC").ToString
                        ' A null column gives an empty string through ToString. Converting that
                        ' empty string to a number throws, so a null in any numeric column
                        ' ends in the Catch and rolls back the whole run.
                        DESCUENTOS = dsFacturas.Tables("Facturas").Rows(i).Item("Descuento").ToString
                        SUBTOTALs = dsFacturas.Tables("Facturas").Rows(i).Item("Subtotal").ToString
                        IVAS = dsFacturas.Tables("Facturas").Rows(i).Item("Iva").ToString
                        IMPUESTOADS = dsFacturas.Tables("Facturas").Rows(i).Item("ImpuestoAd").ToString
                        DESC1S = dsFacturas.Tables("Facturas").Rows(i).Item("Desc1").ToString
                        DESC2S = dsFacturas.Tables("Facturas").Rows(i).Item("Desc2").ToString
                        DESC3S = dsFacturas.Tables("Facturas").Rows(i).Item("Desc3").ToString
                        DESC4S = dsFacturas.Tables("Facturas").Rows(i).Item("Desc4").ToString
                        DESC5S = dsFacturas.Tables("Facturas").Rows(i).Item("Desc5").ToString
                        NotaF1S = dsFacturas.Tables("Facturas").Rows(i).Item("NotaF1").ToString
                        NotaF2S = dsFacturas.Tables("Facturas").Rows(i).Item("NotaF2").ToString
                        NotaF3S = dsFacturas.Tables("Facturas").Rows(i).Item("NotaF3").ToString
                        NotaF4S = dsFacturas.Tables("Facturas").Rows(i).Item("NotaF4").ToString
                        NotaF5S = dsFacturas.Tables("Facturas").Rows(i).Item("NotaF5").ToString
                        NotaS = dsFacturas.Tables("Facturas").Rows(i).Item("Nota").ToString
                        MONEDAS = dsFacturas.Tables("Facturas").Rows(i).Item("Moneda").ToString
                        PARIDADS = dsFacturas.Tables("Facturas").Rows(i).Item("Paridad").ToString
                        VENDEDORS = dsFacturas.Tables("Facturas").Rows(i).Item("Vendedor").ToString
                        COMISIONS = dsFacturas.Tables("Facturas").Rows(i).Item("Comision").ToString
                        PAGOSS = dsFacturas.Tables("Facturas").Rows(i).Item("Pagos").ToString
                        SALDOS = dsFacturas.Tables("Facturas").Rows(i).Item("Saldo").ToString
                        CANCELADAS = dsFacturas.Tables("Facturas").Rows(i).Item("Cancelada").ToString
                        FormaPagoS = dsFacturas.Tables("Facturas").Rows(i).Item("FormaPago").ToString
                        ' FolioPago is held as an Integer, so its text must be a number within
                        ' Integer range or the conversion throws.
                        FolioPagoS = dsFacturas.Tables("Facturas").Rows(i).Item("FolioPago").ToString
                        OtroSaldoS = dsFacturas.Tables("Facturas").Rows(i).Item("OtroSaldo").ToString
                        MotivocancelacionS = dsFacturas.Tables("Facturas").Rows(i).Item("MotivoCancelacion").ToString
                        USUARIOS = dsFacturas.Tables("Facturas").Rows(i).Item("Usuario").ToString
                        AfectadaS = dsFacturas.Tables("Facturas").Rows(i).Item("Afectada").ToString
                        PdeVS = dsFacturas.Tables("Facturas").Rows(i).Item("PdeV").ToString
                        INTERESESS = dsFacturas.Tables("Facturas").Rows(i).Item("Intereses").ToString
                        PorcenInteresS = dsFacturas.Tables("Facturas").Rows(i).Item("PorcenInteres").ToString
                        Cargo1ConceptoS = dsFacturas.Tables("Facturas").Rows(i).Item("Cargo1Concepto").ToString
                        Cargo2ConceptoS = dsFacturas.Tables("Facturas").Rows(i).Item("Cargo2Concepto").ToString
                        Cargo3ConceptoS = dsFacturas.Tables("Facturas").Rows(i).Item("Cargo3Concepto").ToString
                        Cargo1CantidadS = dsFacturas.Tables("Facturas").Rows(i).Item("Cargo1Cantidad").ToString
                        Cargo2CantidadS = dsFacturas.Tables("Facturas").Rows(i).Item("Cargo2Cantidad").ToString
                        Cargo3CantidadS = dsFacturas.Tables("Facturas").Rows(i).Item("Cargo3Cantidad").ToString
                        PlazoIntereseS = dsFacturas.Tables("Facturas").Rows(i).Item("PlazoIntereses").ToString
                        PorAnticipoS = dsFacturas.Tables("Facturas").Rows(i).Item("PorAnticipo").ToString
                        DisponibleS = dsFacturas.Tables("Facturas").Rows(i).Item("Disponible").ToString
                        SaldoAfavorS = dsFacturas.Tables("Facturas").Rows(i).Item("SaldoAfavor").ToString
                        AnticipoS = dsFacturas.Tables("Facturas").Rows(i).Item("Anticipo").ToString
                        UsoSaldoAfavorS = dsFacturas.Tables("Facturas").Rows(i).Item("UsoSaldoAfavor").ToString
                        FechaDelPagoS = dsFacturas.Tables("Facturas").Rows(i).Item("FechaDelPago").ToString
                        RetencionS = dsFacturas.Tables("Facturas").Rows(i).Item("Retencion").ToString
                        RetencionPorcenS = dsFacturas.Tables("Facturas").Rows(i).Item("RetencionPorcen").ToString
                        PlacasS = dsFacturas.Tables("Facturas").Rows(i).Item("Placas").ToString
                        CadenaOriginalS = dsFacturas.Tables("Facturas").Rows(i).Item("CadenaOriginal").ToString
                        SelloDigitalS = dsFacturas.Tables("Facturas").Rows(i).Item("SelloDigital").ToString
                        SerieCertificadoS = dsFacturas.Tables("Facturas").Rows(i).Item("SerieCertificado").ToString
                        NumeroAprobacionS = dsFacturas.Tables("Facturas").Rows(i).Item("NumeroAprobacion").ToString
                        AnioAprobacionS = dsFacturas.Tables("Facturas").Rows(i).Item("AnioAprobacion").ToString
                        CalleS = dsFacturas.Tables("Facturas").Rows(i).Item("Calle").ToString
                        NumExteriorS = dsFacturas.Tables("Facturas").Rows(i).Item("NumExterior").ToString
                        NumInteriorS = dsFacturas.Tables("Facturas").Rows(i).Item("NumInterior").ToString
                        ReferenciaDomicS = dsFacturas.Tables("Facturas").Rows(i).Item("ReferenciaDomic").ToString
                        LocalidadS = dsFacturas.Tables("Facturas").Rows(i).Item("Localidad").ToString
                        PaisS = dsFacturas.Tables("Facturas").Rows(i).Item("Pais").ToString
                        EmailS = dsFacturas.Tables("Facturas").Rows(i).Item("Email").ToString


                        Dim CadSqlFacturas As String
                        ' A null FechaDelPago reads back as an empty string. In that case the
                        ' column is left out of the insert, giving 73 columns and 73 markers
                        ' instead of 74, and the web table gives that column whatever it assigns
                        ' to an omitted column.
                        If FechaDelPagoS = "" Then
                            ' Enumerable.Repeat builds the comma-separated list of ? markers, and
                            ' that count must equal both the number of columns listed and the
                            ' number of parameters added below.
                            CadSqlFacturas = "Insert into facturas (Id, Factura, Serie, Cliente, Fecha, Hora, vence, Nombre, Telefono, Domicilio, cp, Colonia," &
                                            "ciudad, Estado, RFC, Descuento, Subtotal, Iva, ImpuestoAd, Desc1, Desc2, Desc3, Desc4, Desc5, NotaF1, NotaF2, NotaF3," &
                                            "NotaF4, NotaF5, Nota, Moneda, Paridad, Vendedor, Comision, Pagos, Saldo, Cancelada, FormaPago, FolioPago, OtroSaldo," &
                                            "MotivoCancelacion, Usuario, Afectada, PdeV, Intereses, PorcenInteres, Cargo1Concepto, Cargo2Concepto, Cargo3Concepto," &
                                            "Cargo1Cantidad, Cargo2Cantidad, Cargo3Cantidad, PlazoIntereses, PorAnticipo, Disponible, SaldoAfavor, Anticipo," &
                                            "UsoSaldoAfavor, Retencion, RetencionPorcen, Placas, CadenaOriginal, SelloDigital, SerieCertificado, NumeroAprobacion," &
                                            "AnioAprobacion, Calle, NumExterior, NumInterior, ReferenciaDomic, Localidad, Pais, Email) Values     (" &
                                            String.Join(", ", Enumerable.Repeat("?", 73)) & ")"
                        Else
                            ' This is the same list with FechaDelPago placed between
                            ' UsoSaldoAfavor and Retencion, the same position its parameter takes
                            ' below.
                            CadSqlFacturas = "Insert into facturas (Id, Factura, Serie, Cliente, Fecha, Hora, vence, Nombre, Telefono, Domicilio, cp, Colonia," &
                                                     "ciudad, Estado, RFC, Descuento, Subtotal, Iva, ImpuestoAd, Desc1, Desc2, Desc3, Desc4, Desc5, NotaF1, NotaF2, NotaF3," &
                                                     "NotaF4, NotaF5, Nota, Moneda, Paridad, Vendedor, Comision, Pagos, Saldo, Cancelada, FormaPago, FolioPago, OtroSaldo," &
                                                     "MotivoCancelacion, Usuario, Afectada, PdeV, Intereses, PorcenInteres, Cargo1Concepto, Cargo2Concepto, Cargo3Concepto," &
                                                     "Cargo1Cantidad, Cargo2Cantidad, Cargo3Cantidad, PlazoIntereses, PorAnticipo, Disponible, SaldoAfavor, Anticipo," &
                                                     "UsoSaldoAfavor, FechaDelPago,Retencion, RetencionPorcen, Placas, CadenaOriginal, SelloDigital, SerieCertificado, NumeroAprobacion," &
                                                     "AnioAprobacion, Calle, NumExterior, NumInterior, ReferenciaDomic, Localidad, Pais, Email) Values     (" &
                                                     String.Join(", ", Enumerable.Repeat("?", 74)) & ")"
                        End If
                        If BaseConnWeb.State = ConnectionState.Closed Then BaseConnWeb.Open()
                        ' A new command per row starts with no parameters, so the markers and the
                        ' values added match for this row alone.
                        Dim SqlComand As New OdbcCommand
                        With SqlComand
                            .Connection = BaseConnWeb
                            .Transaction = Transaction2
                            .CommandType = CommandType.Text
                            .CommandText = CadSqlFacturas
                            ' ODBC binds parameters by position to the ? markers and ignores these
                            ' names, so the AddWithValue calls must stay in the same order as the
                            ' column list above.
                            .Parameters.AddWithValue("@Id", IdS)
                            .Parameters.AddWithValue("@Factura", FacturaS)
                            .Parameters.AddWithValue("@Serie", SerieS)
                            .Parameters.AddWithValue("@Cliente", ClienteS)
                            ' DateValue parses the text and keeps only the date, and Format
                            ' rewrites it as a four-digit year, month and day joined by hyphens.
                            ' An empty or unreadable date makes DateValue throw, which rolls back
                            ' the run.
                            .Parameters.AddWithValue("@Fecha", Format(DateValue(FechaS), "yyyy-MM-dd"))
                            ' Hora goes up as the raw text read from the local row, with no date
                            ' conversion.
                            .Parameters.AddWithValue("@Hora", HoraS)
                            .Parameters.AddWithValue("@vence", Format(DateValue(VenceS), "yyyy-MM-dd"))
                            .Parameters.AddWithValue("@Nombre", NombreS)
                            .Parameters.AddWithValue("@Telefono", TelefonoS)
                            .Parameters.AddWithValue("@Domicilio", DomicilioS)
                            .Parameters.AddWithValue("@cp", Cps)
                            .Parameters.AddWithValue("@Colonia", ColoniaS)
                            .Parameters.AddWithValue("@ciudad", CiudadS)
                            .Parameters.AddWithValue("@Estado", EstadoS)
                            .Parameters.AddWithValue("@RFC", RFCs)
                            .Parameters.AddWithValue("@Descuento", DESCUENTOS)
                            .Parameters.AddWithValue("@Subtotal", SUBTOTALs)
                            .Parameters.AddWithValue("@Iva", IVAS)
                            .Parameters.AddWithValue("@ImpuestoAd", IMPUESTOADS)
                            .Parameters.AddWithValue("@Desc1", DESC1S)
                            .Parameters.AddWithValue("@Desc2", DESC2S)
                            .Parameters.AddWithValue("@Desc3", DESC3S)
                            .Parameters.AddWithValue("@Desc4", DESC4S)
                            .Parameters.AddWithValue("@Desc5", DESC5S)
                            .Parameters.AddWithValue("@NotaF1", NotaF1S)
                            .Parameters.AddWithValue("@NotaF2", NotaF2S)
                            .Parameters.AddWithValue("@NotaF3", NotaF3S)
                            .Parameters.AddWithValue("@NotaF4", NotaF4S)
                            .Parameters.AddWithValue("@NotaF5", NotaF5S)
                            .Parameters.AddWithValue("@Nota", NotaS)
                            .Parameters.AddWithValue("@Moneda", MONEDAS)
                            .Parameters.AddWithValue("@Paridad", PARIDADS)
                            .Parameters.AddWithValue("@Vendedor", VENDEDORS)
                            .Parameters.AddWithValue("@Comision", COMISIONS)
                            .Parameters.AddWithValue("@Pagos", PAGOSS)
                            .Parameters.AddWithValue("@Saldo", SALDOS)
                            .Parameters.AddWithValue("@Cancelada", CANCELADAS)
                            .Parameters.AddWithValue("@FormaPago", FormaPagoS)
                            .Parameters.AddWithValue("@FolioPago", FolioPagoS)
                            .Parameters.AddWithValue("@OtroSaldo", OtroSaldoS)
                            .Parameters.AddWithValue("@MotivoCancelacion", MotivocancelacionS)
                            .Parameters.AddWithValue("@Usuario", USUARIOS)
                            .Parameters.AddWithValue("@Afectada", AfectadaS)
                            .Parameters.AddWithValue("@PdeV", PdeVS)
                            .Parameters.AddWithValue("@Intereses", INTERESESS)
                            .Parameters.AddWithValue("@PorcenInteres", PorcenInteresS)
                            .Parameters.AddWithValue("@Cargo1Concepto", Cargo1ConceptoS)
                            .Parameters.AddWithValue("@Cargo2Concepto", Cargo2ConceptoS)
                            .Parameters.AddWithValue("@Cargo3Concepto", Cargo3ConceptoS)
                            .Parameters.AddWithValue("@Cargo1Cantidad", Cargo1CantidadS)
                            .Parameters.AddWithValue("@Cargo2Cantidad", Cargo2CantidadS)
                            .Parameters.AddWithValue("@Cargo3Cantidad", Cargo3CantidadS)
                            .Parameters.AddWithValue("@PlazoIntereses", PlazoIntereseS)
                            .Parameters.AddWithValue("@PorAnticipo", PorAnticipoS)
                            .Parameters.AddWithValue("@Disponible", DisponibleS)
                            .Parameters.AddWithValue("@SaldoAfavor", SaldoAfavorS)
                            .Parameters.AddWithValue("@Anticipo", AnticipoS)
                            .Parameters.AddWithValue("@UsoSaldoAfavor", UsoSaldoAfavorS)
                            ' This parameter is added only in the branch whose column list
                            ' includes FechaDelPago, which keeps the parameter count equal to the
                            ' marker count.
                            If FechaDelPagoS <> "" Then
                                .Parameters.AddWithValue("@FechaDelPago", Format(DateValue(FechaDelPagoS), "yyyy-MM-dd"))
                            End If
                            .Parameters.AddWithValue("@Retencion", RetencionS)
                            .Parameters.AddWithValue("@RetencionPorcen", RetencionPorcenS)
                            .Parameters.AddWithValue("@Placas", PlacasS)
                            .Parameters.AddWithValue("@CadenaOriginal", CadenaOriginalS)
                            .Parameters.AddWithValue("@SelloDigital", SelloDigitalS)
                            .Parameters.AddWithValue("@SerieCertificado", SerieCertificadoS)
                            .Parameters.AddWithValue("@NumeroAprobacion", NumeroAprobacionS)
                            .Parameters.AddWithValue("@AnioAprobacion", AnioAprobacionS)
                            .Parameters.AddWithValue("@Calle", CalleS)
                            .Parameters.AddWithValue("@NumExterior", NumExteriorS)
                            .Parameters.AddWithValue("@NumInterior", NumInteriorS)
                            .Parameters.AddWithValue("@ReferenciaDomic", ReferenciaDomicS)
                            .Parameters.AddWithValue("@Localidad", LocalidadS)
                            .Parameters.AddWithValue("@Pais", PaisS)
                            .Parameters.AddWithValue("@Email", EmailS)
                        End With
                        ' Any error the web database raises for this row throws into the Catch,
                        ' which undoes every row already inserted in this run.
                        SqlComand.ExecuteNonQuery()
                        ' Maximum is set before Value because assigning a Value above Maximum
                        ' throws. On the last row Value reaches ContFacturas - 1.
                        ProgressBar1.Maximum = ContFacturas
                        ProgressBar1.Value = i
                    Next
                    ' Lowering Maximum to 0 also pulls Value down to 0, which empties the bar
                    ' before the detail loop sets its own maximum.
                    ProgressBar1.Maximum = 0

                    ' Runs after all invoices are inserted, inside the same web transaction.
                    For i As Integer = 0 To ContF_detalle - 1
                        Label1.Text = ("Subiendo F.Detalle")
                        ' The same number conversions apply here. A null numeric column
                        ' in a detail row throws and rolls back the invoices already inserted.
                        Id = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Id").ToString
                        Partida = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Partida").ToString
                        Producto = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Producto").ToString
                        Descripcion = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Descripcion").ToString
                        Cantidad = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Cantidad").ToString
                        PrecioBruto = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("PrecioBruto").ToString
                        PrecioNeto = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("PrecioNeto").ToString
                        NOTAF0 = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Nota").ToString
                        DESC1 = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Desc1").ToString
                        DESC2 = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Desc2").ToString
                        DESC3 = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Desc3").ToString
                        MONEDA = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Moneda").ToString
                        IVA = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Iva").ToString
                        IMPUESTOAD = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("ImpuestoAd").ToString
                        PARIDAD = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Paridad").ToString
                        ' Pedido and Remision are held as Integer, while PartidaPedido and
                        ' PartidaRemision are Short and follow the same overflow rule as the
                        ' invoice columns.
                        PEDIDOs = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Pedido").ToString
                        PARTIDAP = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("PartidaPedido").ToString
                        REMISION = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Remision").ToString
                        PARTIDAR = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("PartidaRemision").ToString
                        costopromediO = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("CostoPromedio").ToString
                        PRECIO1 = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Precio1").ToString
                        DEVUELTOS = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Devueltos").ToString
                        NOTARENGLON = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("NotaRenglon").ToString
                        CLAVEALTERNA = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("ClaveAlterna").ToString
                        MONEDACOMPRA = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("MonedaCompra").ToString
                        PARIDADCOMPRA = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("ParidadCompra").ToString
                        PdeVS = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("PdeV").ToString
                        PartidaPdeVS = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("PartidaPdeV").ToString
                        IdExternaS = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("IdExterna").ToString
                        FacturaXanticipoS = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("FacturaXanticipo").ToString
                        BultosS = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("Bultos").ToString
                        NumeroDePrecioS = dsF_detalle.Tables("FacturasDetalle").Rows(i).Item("NumeroDePrecio").ToString
                        ' 32 columns, 32 markers and 32 parameters below, bound by position in
                        ' this order.
                        Dim CadSqlF_Detalle As String = "Insert into facturasdetalle (ID, Partida, Producto, Descripcion, Cantidad, PrecioBruto, PrecioNeto," &
                                       "Nota, Desc1, Desc2, Desc3, Moneda, Iva, ImpuestoAd, Paridad, Pedido, PartidaPedido, Remision, PartidaRemision, CostoPromedio," &
                                       "Precio1, Devueltos, NotaRenglon, ClaveAlterna, MonedaCompra, ParidadCompra, PdeV, PartidaPdeV, IdExterna, FacturaXanticipo," &
                                       "Bultos, NumeroDePrecio)  Values  (" & String.Join(", ", Enumerable.Repeat("?", 32)) & ")"
                        If BaseConnWeb.State = ConnectionState.Closed Then BaseConnWeb.Open()
                        Dim SqlComand2 As New OdbcCommand
                        With SqlComand2
                            ' Sharing Transaction2 means the detail inserts commit or roll back
                            ' together with the invoices.
                            .Connection = BaseConnWeb : .Transaction = Transaction2
                            .CommandType = CommandType.Text : .CommandText = CadSqlF_Detalle
                            .Parameters.AddWithValue("@ID", Id)
                            .Parameters.AddWithValue("@Partida", Partida)
                            .Parameters.AddWithValue("@Producto", Producto)
                            .Parameters.AddWithValue("@Descripcion", Descripcion)
                            .Parameters.AddWithValue("@Cantidad", Cantidad)
                            .Parameters.AddWithValue("@PrecioBruto", PrecioBruto)
                            .Parameters.AddWithValue("@PrecioNeto", PrecioNeto)
                            .Parameters.AddWithValue("@Nota", NOTAF0)
                            .Parameters.AddWithValue("@Desc1", DESC1)
                            .Parameters.AddWithValue("@Desc2", DESC2)
                            .Parameters.AddWithValue("@Desc3", DESC3)
                            .Parameters.AddWithValue("@Moneda", MONEDA)
                            .Parameters.AddWithValue("@Iva", IVA)
                            .Parameters.AddWithValue("@ImpuestoAd", IMPUESTOAD)
                            .Parameters.AddWithValue("@Paridad", PARIDAD)
                            .Parameters.AddWithValue("@Pedido", PEDIDOs)
                            .Parameters.AddWithValue("@PartidaPedido", PARTIDAP)
                            .Parameters.AddWithValue("@Remision", REMISION)
                            .Parameters.AddWithValue("@PartidaRemision", PARTIDAR)
                            .Parameters.AddWithValue("@CostoPromedio", costopromediO)
                            .Parameters.AddWithValue("@Precio1", PRECIO1)
                            .Parameters.AddWithValue("@Devueltos", DEVUELTOS)
                            .Parameters.AddWithValue("@NotaRenglon", NOTARENGLON)
                            .Parameters.AddWithValue("@ClaveAlterna", CLAVEALTERNA)
                            .Parameters.AddWithValue("@MonedaCompra", MONEDACOMPRA)
                            .Parameters.AddWithValue("@ParidadCompra", PARIDADCOMPRA)
                            .Parameters.AddWithValue("@PdeV", PdeVS)
                            .Parameters.AddWithValue("@PartidaPdeV", PartidaPdeVS)
                            .Parameters.AddWithValue("@IdExterna", IdExternaS)
                            .Parameters.AddWithValue("@FacturaXanticipo", FacturaXanticipoS)
                            .Parameters.AddWithValue("@Bultos", BultosS)
                            .Parameters.AddWithValue("@NumeroDePrecio", NumeroDePrecioS)
                        End With
                        SqlComand2.ExecuteNonQuery()
                        ' Same order as in the invoice loop: Maximum first, then Value.
                        ProgressBar1.Maximum = ContF_detalle
                        ProgressBar1.Value = i
                    Next
                    Label1.Text = ("Reestableciendo B.Autos")
                    If BaseConnWeb.State = ConnectionState.Closed Then BaseConnWeb.Open()
                    ' Deletes every web auto_servicio row inside Transaction2; the old rows stay
                    ' until commit and return on rollback. An empty local table therefore leaves
                    ' the web table empty once committed.
                    Dim Cadsqlbautos As String = "delete from auto_servicio"
                    Dim SqlComand3 As New OdbcCommand
                    With SqlComand3
                        .Connection = BaseConnWeb : .Transaction = Transaction2
                        .CommandType = CommandType.Text : .CommandText = Cadsqlbautos
                    End With
                    SqlComand3.ExecuteNonQuery()
                    ' The bar is emptied here and is not updated during the auto_servicio loop.
                    ProgressBar1.Maximum = 0
                    For i As Integer = 0 To ContAS - 1
                        Label1.Text = ("Subiendo B.Autos")
                        Fecha = DsAutoServ.Tables("auto_servicio").Rows(i).Item("Fecha").ToString
                        Clave = DsAutoServ.Tables("auto_servicio").Rows(i).Item("Clave").ToString
                        Cliente = DsAutoServ.Tables("auto_servicio").Rows(i).Item("Cliente").ToString
                        Nserie = DsAutoServ.Tables("auto_servicio").Rows(i).Item("Nserie").ToString
                        Marcas = DsAutoServ.Tables("auto_servicio").Rows(i).Item("Marcas").ToString
                        Submarca = DsAutoServ.Tables("auto_servicio").Rows(i).Item("Submarca").ToString
                        Modelo = DsAutoServ.Tables("auto_servicio").Rows(i).Item("Modelo").ToString
                        Placas = DsAutoServ.Tables("auto_servicio").Rows(i).Item("Placas").ToString
                        Neconomico = DsAutoServ.Tables("auto_servicio").Rows(i).Item("Neconomico").ToString
                        Fechaultimoservicio = DsAutoServ.Tables("auto_servicio").Rows(i).Item("Fechaultimoservicio").ToString
                        ' CadSqlBautos is the variable declared for the delete above, since Visual
                        ' Basic names ignore case; it is overwritten with the insert text on every
                        ' row.
                        CadSqlBautos = "Insert into auto_servicio (Fecha, Clave, Cliente, Nserie, Marcas, Submarca, Modelo,Placas, Neconomico, Fechaultimoservicio) Values (?, ?, ?, ?, ?, ?, ?, ?, ?, ?)"
                        If BaseConnWeb.State = ConnectionState.Closed Then BaseConnWeb.Open()
                        Dim SqlComand4 As New OdbcCommand
                        With SqlComand4
                            .Connection = BaseConnWeb : .Transaction = Transaction2
                            .CommandType = CommandType.Text : .CommandText = CadSqlBautos
                            ' Fecha goes up as raw text, unlike Fechaultimoservicio below, which
                            ' is reformatted.
                            .Parameters.AddWithValue("@Fecha", Fecha)
                            .Parameters.AddWithValue("@Clave", Clave)
                            .Parameters.AddWithValue("@Cliente", Cliente)
                            .Parameters.AddWithValue("@Nserie", Nserie)
                            .Parameters.AddWithValue("@Marcas", Marcas)
                            .Parameters.AddWithValue("@Submarca", Submarca)
                            .Parameters.AddWithValue("@Modelo", Modelo)
                            .Parameters.AddWithValue("@Placas", Placas)
                            .Parameters.AddWithValue("@Neconomico", Neconomico)
                            ' A car with no last service yet keeps the column null.
                            .Parameters.AddWithValue("@Fechaultimoservicio", If(Fechaultimoservicio = "", DBNull.Value, Format(DateValue(Fechaultimoservicio), "yyyy-MM-dd")))
                        End With
                        SqlComand4.ExecuteNonQuery()
                    Next
                    ' The local transaction held only reads, so committing it first changes no
                    ' data. The web commit then makes the new invoices, the details and the
                    ' refilled auto_servicio visible together.
                    Transaction.Commit()
                    Transaction2.Commit()
                    MsgBox("A finalizo la transferencia de informacion", MsgBoxStyle.Information)
                    ProgressBar1.Value = 0
                    ProgressBar1.Visible = False
                    Label2.Visible = False
                    Label1.Text = "Finalizado"
                Catch ex As Exception
                    Transaction2.Rollback()
                    Transaction.Rollback()
                    MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
            End If ' cierre de SI CONTREG es mayor al reg web
        End If 'cierre de SI es diferente
    End Sub

End Class
