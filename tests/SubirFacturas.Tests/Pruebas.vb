Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' What the tests share: the program's forms on a thread of their own, the modal dialogs they
''' open, both databases and the INI file.
''' </summary>
Friend Module Pruebas
    Public ReadOnly Tablas As String() = {"datos1.remisiones", "datos1.remisionesdetalle", "datos1.auto_servicio",
        "datos1.facturas", "datos1.facturasdetalle", "base_web.pedidos", "base_web.pedidosdetalle",
        "base_web.auto_servicio", "base_web.Usuarios", "base_web.facturas", "base_web.facturasdetalle"}

    ''' <summary>The program's default form instances (Form3, frmDatosDeConexion, ...) on this thread.</summary>
    Public ReadOnly Property Formas As Subir_Facturas.My.MyProject.MyForms
        Get
            Return Subir_Facturas.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>
    ''' Empties both databases, puts the shipped INI where the program reads it and runs Cuerpo on
    ''' a thread of its own, where the default form instances are new; closes its forms after.
    ''' </summary>
    Public Sub EnHilo(ByVal Cuerpo As Action)
        For Each Tabla As String In Tablas
            Ejecuta("Delete from " & Tabla)
        Next
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Inicial", "Subir Facturas.ini"), pbArchivoIni, True)

        Dim Falla As Exception = Nothing
        Dim Hilo As New Thread(Sub()
                                   Try
                                       Cuerpo()
                                   Catch ex As TargetInvocationException
                                       Falla = ex.InnerException
                                   Catch ex As Exception
                                       Falla = ex
                                   Finally
                                       For Each Ventana As Form In Application.OpenForms.Cast(Of Form).ToList()
                                           Ventana.Dispose()
                                       Next
                                   End Try
                               End Sub)
        Hilo.SetApartmentState(ApartmentState.STA)
        Hilo.Start()
        If Not Hilo.Join(TimeSpan.FromMinutes(3)) Then Throw New TimeoutException("La prueba no terminó")
        If Falla IsNot Nothing Then Throw New Exception(Falla.ToString(), Falla)
    End Sub

    ''' <summary>Shows Form3 as the program starts it: its Load reads the INI and connects.</summary>
    Public Function Arranca() As Form3
        Formas.Form3.Show()
        Application.DoEvents()
        SynchronizationContext.SetSynchronizationContext(New ContextoDelHilo())
        Return Formas.Form3
    End Function

    ''' <summary>Calls a private method of a form, as its event would.</summary>
    Public Function Invoca(ByVal Objeto As Object, ByVal Metodo As String, ByVal ParamArray Argumentos() As Object) As Object
        Return Objeto.GetType().GetMethod(Metodo, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(Objeto, Argumentos)
    End Function

    Public Function Campo(ByVal Objeto As Object, ByVal Nombre As String) As Object
        Return Objeto.GetType().GetField(Nombre, BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Objeto)
    End Function

    Private Function Conexion() As OdbcConnection
        Dim Conn As New OdbcConnection("DRIVER={MySQL ODBC 3.51 Driver};SERVER=localhost;PORT=3306;UID=subir_facturas;PWD=subir_facturas")
        Conn.Open()
        Return Conn
    End Function

    ''' <summary>Runs SQL with ? parameters on this machine's MariaDB (tables named with their database).</summary>
    Public Sub Ejecuta(ByVal Sql As String, ByVal ParamArray Valores() As Object)
        Using Conn As OdbcConnection = Conexion(), Comando As New OdbcCommand(Sql, Conn)
            For Each Valor As Object In Valores
                Comando.Parameters.AddWithValue("@p", Valor)
            Next
            Comando.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>The rows a query gives, each as its values joined by "|".</summary>
    Public Function Filas(ByVal Sql As String) As String()
        Using Conn As OdbcConnection = Conexion(), Adaptador As New OdbcDataAdapter(Sql, Conn)
            Dim Tabla As New DataTable
            Adaptador.Fill(Tabla)
            Return Tabla.Rows.Cast(Of DataRow).Select(Function(Fila) String.Join("|", Fila.ItemArray)).ToArray()
        End Using
    End Function
End Module

''' <summary>
''' Ends a BackgroundWorker on the thread that started it, as WinForms does on the program's own
''' thread (Mono's WinForms context sends everything to the first thread that used WinForms).
''' </summary>
Friend Class ContextoDelHilo
    Inherits SynchronizationContext

    Private ReadOnly Marcador As New Control

    Public Sub New()
        ' BeginInvoke needs the control's window: asking for its handle creates it on this thread.
        Marcador.Handle.ToString()
    End Sub

    Public Overrides Sub Post(ByVal d As SendOrPostCallback, ByVal state As Object)
        Marcador.BeginInvoke(d, state)
    End Sub
End Class

''' <summary>
''' Answers the modal dialogs that the code under test opens, from a WinForms timer on the test's
''' thread: each message box is noted and closed with the next answer given (OK when none is
''' left); a modal form that an action was given for gets that action, which closes it.
''' </summary>
Friend Class Dialogos
    Implements IDisposable

    Private WithEvents Reloj As New System.Windows.Forms.Timer With {.Interval = 50}
    Private ReadOnly Respuestas As Queue(Of DialogResult)
    Private ReadOnly Acciones As New Dictionary(Of Type, Action(Of Form))
    Private ReadOnly Atendidas As New HashSet(Of Form)
    Public ReadOnly Mensajes As New List(Of String)
    Private Falla As Exception

    Public Sub New(ByVal ParamArray Respuestas() As DialogResult)
        Me.Respuestas = New Queue(Of DialogResult)(Respuestas)
        Reloj.Start()
    End Sub

    Public Sub Al(Of T As Form)(ByVal Accion As Action(Of T))
        Acciones(GetType(T)) = Sub(Ventana) Accion(DirectCast(Ventana, T))
    End Sub

    Private Sub Reloj_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Reloj.Tick
        For Each Ventana As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not Ventana.Modal OrElse Not Ventana.Visible OrElse Atendidas.Contains(Ventana) Then Continue For
            If Ventana.GetType().Name = "MessageBoxForm" Then
                Atendidas.Add(Ventana)
                Mensajes.Add(CStr(Ventana.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(Ventana)))
                Ventana.DialogResult = If(Respuestas.Count > 0, Respuestas.Dequeue(), DialogResult.OK)
                Ventana.Close()
            ElseIf Acciones.ContainsKey(Ventana.GetType()) Then
                ' Posted, not run here: a dialog that the action opens needs this timer again.
                Atendidas.Add(Ventana)
                Dim Accion As Action(Of Form) = Acciones(Ventana.GetType())
                Ventana.BeginInvoke(Sub()
                                        Try
                                            Accion(Ventana)
                                        Catch ex As Exception
                                            Falla = ex
                                            Ventana.Close()
                                        End Try
                                    End Sub)
            End If
        Next
    End Sub

    ''' <summary>Stops answering; a failure inside an action is thrown here.</summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Reloj.Dispose()
        If Falla IsNot Nothing Then Throw New Exception("Falló la acción sobre un diálogo", Falla)
    End Sub
End Class
