' Stand-in for JLpz5gj.libJLCM, part of an outside library that can't be had: reads and writes
' keys of a plain INI file ("[Seccion]" lines, then "Dato=Valor" lines), in UTF-8.
Imports System.Collections.Generic
Imports System.IO

Public Class libJLCM
    ''' <summary>The value of Dato in Seccion, or "" where the file, the section or the key is missing.</summary>
    Public Function LeeIni(ByVal Seccion As String, ByVal Dato As String, ByVal Archivo As String) As String
        If Not File.Exists(Archivo) Then Return ""
        Dim Lineas As List(Of String) = New List(Of String)(File.ReadAllLines(Archivo))
        Dim Renglon As Integer = BuscaDato(Lineas, BuscaSeccion(Lineas, Seccion), Dato)
        If Renglon < 0 Then Return ""
        Dim Linea As String = Lineas(Renglon)
        Return Linea.Substring(Linea.IndexOf("="c) + 1).Trim()
    End Function

    ''' <summary>Sets Dato in Seccion to Valor, adding the section, the key or the file where missing.</summary>
    Public Sub EscribeIni(ByVal Seccion As String, ByVal Dato As String, ByVal Valor As String, ByVal Archivo As String)
        Dim Lineas As New List(Of String)
        If File.Exists(Archivo) Then Lineas.AddRange(File.ReadAllLines(Archivo))
        Dim Inicio As Integer = BuscaSeccion(Lineas, Seccion)
        If Inicio < 0 Then
            Lineas.Add("[" & Seccion & "]")
            Inicio = Lineas.Count - 1
        End If
        Dim Renglon As Integer = BuscaDato(Lineas, Inicio, Dato)
        If Renglon >= 0 Then
            Lineas(Renglon) = Dato & "=" & Valor
        Else
            ' After the last key of the section.
            Dim Fin As Integer = Inicio
            For i As Integer = Inicio + 1 To Lineas.Count - 1
                If EsSeccion(Lineas(i)) Then Exit For
                If Lineas(i).Trim() <> "" Then Fin = i
            Next
            Lineas.Insert(Fin + 1, Dato & "=" & Valor)
        End If
        File.WriteAllLines(Archivo, Lineas.ToArray())
    End Sub

    Private Shared Function EsSeccion(ByVal Linea As String) As Boolean
        Dim Texto As String = Linea.Trim()
        Return Texto.StartsWith("[") AndAlso Texto.EndsWith("]")
    End Function

    ''' <summary>The line of "[Seccion]", or -1.</summary>
    Private Shared Function BuscaSeccion(ByVal Lineas As List(Of String), ByVal Seccion As String) As Integer
        For i As Integer = 0 To Lineas.Count - 1
            Dim Texto As String = Lineas(i).Trim()
            If EsSeccion(Texto) AndAlso _
               String.Equals(Texto.Substring(1, Texto.Length - 2).Trim(), Seccion, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function

    ''' <summary>The line of Dato in the section that starts at Inicio, or -1.</summary>
    Private Shared Function BuscaDato(ByVal Lineas As List(Of String), ByVal Inicio As Integer, ByVal Dato As String) As Integer
        If Inicio < 0 Then Return -1
        For i As Integer = Inicio + 1 To Lineas.Count - 1
            If EsSeccion(Lineas(i)) Then Exit For
            Dim Pos As Integer = Lineas(i).IndexOf("="c)
            If Pos > 0 AndAlso String.Equals(Lineas(i).Substring(0, Pos).Trim(), Dato, StringComparison.OrdinalIgnoreCase) Then Return i
        Next
        Return -1
    End Function
End Class
