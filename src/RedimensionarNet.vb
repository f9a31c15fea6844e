Imports System.Data.OleDb
''' <summary>
''' Fits a form to the screen.
''' </summary>
Public Class RedimensionarNet
    ' The connection and the station codes are taken as the callers hand them; scaling needs none.
    Public Sub New(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String)
    End Sub

    ''' <summary>
    ''' Scales the form from its designed size (ancho, alto) to the screen's working area, placed at
    ''' its corner. With escalarControles the controls, nested ones too, keep their proportions.
    ''' </summary>
    Public Sub CambiarTamaño(ByVal formulario As Form, ByVal ancho As Integer, ByVal alto As Integer, ByVal anchoPantalla As Integer, ByVal altoPantalla As Integer, ByVal escalarControles As Boolean)
        If escalarControles Then
            Dim factor As New SizeF(anchoPantalla / ancho, altoPantalla / alto)
            For Each control As Control In formulario.Controls
                control.Scale(factor)
            Next
        End If
        formulario.Bounds = New Rectangle(Screen.PrimaryScreen.WorkingArea.Location, New Size(anchoPantalla, altoPantalla))
    End Sub
End Class
