' Stand-in for JLpz5gj.DelRegistro, part of an outside library that can't be had.
Imports Microsoft.Win32

Public Class DelRegistro
    ''' <summary>Writes a string value under Llave in the hive that Raiz gives by its Win32 value
    ''' (&amp;H80000001 is HKEY_CURRENT_USER).</summary>
    Public Sub GrabarCadena(ByVal Llave As String, ByVal Nombre As String, ByVal Valor As String, ByVal Raiz As Integer)
        Using Base As RegistryKey = RegistryKey.OpenBaseKey(CType(Raiz, RegistryHive), RegistryView.Default)
            Using Clave As RegistryKey = Base.CreateSubKey(Llave)
                Clave.SetValue(Nombre, Valor, RegistryValueKind.String)
            End Using
        End Using
    End Sub
End Class
