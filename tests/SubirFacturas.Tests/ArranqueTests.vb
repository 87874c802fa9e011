''' <summary>
''' Starts Form3 as the program does, with the shipped INI in place, and checks the state it leaves.
''' The start must show no message box. The PZP user and the web server globals must hold the values
''' asserted here. Both ODBC connections must be open, and the title must carry the version.
''' </summary>
Public Class ArranqueTests
    <Fact>
    Public Sub Form3_AlCargar_LeeElIniYAbreAmbasConexiones()
        EnHilo(Sub()
                   Using Avisos As New Dialogos()
                       Dim Principal As Form3 = Arranca()

                       Assert.Empty(Avisos.Mensajes)
                       Assert.Equal("subir_facturas", pbUsuarioPZP)
                       Assert.Equal("localhost", pbServidorWeb)
                       Assert.Equal(ConnectionState.Open, DirectCast(Campo(Principal, "BaseConnDatos"), OdbcConnection).State)
                       Assert.Equal(ConnectionState.Open, DirectCast(Campo(Principal, "BaseConnWeb"), OdbcConnection).State)
                       Assert.Equal("Informacion Web   v 1.0.0.0", Principal.Text)
                   End Using
               End Sub)
    End Sub
End Class
