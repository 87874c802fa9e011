Imports System.Data.Odbc

''' <summary>
''' Searches the web Usuarios table for the names that hold the text typed in TextBox1; the one
''' picked in ListBox1 (Enter or double click) goes into Form3's TextBox1.
''' </summary>
Public Class Busqueda
    ''' <summary>
    ''' Opened once in Load and closed in FormClosing, so every search while the form is open shares
    ''' this one connection.
    ''' </summary>
    Dim BaseConnWeb As New OdbcConnection

    Private Sub Busqueda_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AbreConexion(BaseConnWeb, True, False)
    End Sub

    Private Sub Busqueda_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        BaseConnWeb.Close()
    End Sub

    Private Sub TextBox1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TextBox1.TextChanged
        ' ODBC binds the ? by position; the "@Usuario" name given below is not matched against the
        ' SQL.
        Dim robUsu As New Odbc.OdbcDataAdapter("Select Usuario from Usuarios Where Usuario like ? order by Usuario", BaseConnWeb)
        Dim promUsu As New DataSet

        ' The % on each side makes it a substring match: "ab" also finds "xaby", and an empty box
        ' lists every user.
        robUsu.SelectCommand.Parameters.AddWithValue("@Usuario", "%" & TextBox1.Text & "%")
        robUsu.Fill(promUsu, "Usuarios")
        ' The list is rebuilt from the new result on every keystroke, so stale names never remain.
        ListBox1.Items.Clear()
        For Each Fila As DataRow In promUsu.Tables("Usuarios").Rows
            ListBox1.Items.Add(Fila("Usuario").ToString)
        Next
    End Sub

    Private Sub Elegir()
        ' With nothing selected, Enter or a double click does nothing and the form stays open.
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        ' This writes into Form3's default instance, the one the program shows.
        Form3.TextBox1.Text = ListBox1.Text
        Me.Close()
    End Sub

    Private Sub ListBox1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListBox1.DoubleClick
        Elegir()
    End Sub

    Private Sub ListBox1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListBox1.KeyDown
        If e.KeyCode = Keys.Return Then
            Elegir()
        End If
    End Sub
End Class
