Imports System.Data.OleDb
''' <summary>
''' Translates a form's texts from the table Traducciones (Texto, Traduccion) of a database.
''' </summary>
Public Class IdiomasNet
    ''' <summary>
    ''' Replaces the texts of the form and of all its controls, nested ones too. A text with no
    ''' translation stays as it is.
    ''' </summary>
    Public Sub TraducirFormulario(ByVal conexion As OleDbConnection, ByVal formulario As Control)
        Using cmd As New OleDbCommand("SELECT Traduccion FROM Traducciones WHERE Texto=?", conexion)
            cmd.Parameters.AddWithValue("?", formulario.Text)
            Using dr As OleDbDataReader = cmd.ExecuteReader()
                If dr.Read Then
                    formulario.Text = dr.Item("Traduccion")
                End If
            End Using
        End Using
        For Each control As Control In formulario.Controls
            TraducirFormulario(conexion, control)
        Next
    End Sub
End Class
