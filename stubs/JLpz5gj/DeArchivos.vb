' Stand-in for JLpz5gj.DeArchivos, part of an outside library that can't be had.
Public Class DeArchivos
    Public Function HayArchivo(ByVal Archivo As String) As Boolean
        Return System.IO.File.Exists(Archivo)
    End Function
End Class
