' Stand-in for JLpz5gj.Utilerias, part of an outside library that can't be had. Its own reversible
' scheme: the UTF-8 bytes of the text, each XORed with a byte of a fixed key, written as
' hexadecimal digits, so the result fits one INI line.
Imports System.Text

Public Class Utilerias
    Private Shared ReadOnly Clave As Byte() = Encoding.ASCII.GetBytes("JLpz5gj")

    Public Function Encripta(ByVal Texto As String) As String
        Dim Bytes As Byte() = Encoding.UTF8.GetBytes(Texto)
        Dim Salida As New StringBuilder
        For i As Integer = 0 To Bytes.Length - 1
            Salida.Append((Bytes(i) Xor Clave(i Mod Clave.Length)).ToString("X2"))
        Next
        Return Salida.ToString()
    End Function

    Public Function DesEncripta(ByVal Texto As String) As String
        Dim Bytes(Texto.Length \ 2 - 1) As Byte
        For i As Integer = 0 To Bytes.Length - 1
            Bytes(i) = Convert.ToByte(Texto.Substring(i * 2, 2), 16) Xor Clave(i Mod Clave.Length)
        Next
        Return Encoding.UTF8.GetString(Bytes)
    End Function
End Class
