' Stand-in for one member of System.Diagnostics.Process, Start(fileName), away from Windows.
' Windows hands the name to the shell, which opens a web address; Mono 6 on Linux finds xdg-open
' for it and then never runs it. The program's bare Process binds to this class in the root
' namespace ahead of the imported one, and behaves as that one in all else.
Public Class Process
    Inherits System.Diagnostics.Process

    ''' <summary>
    ''' A name holding "://" goes to xdg-open. Any other starts through Mono's own Start, as before.
    ''' </summary>
    Public Shared Overloads Function Start(ByVal fileName As String) As Process
        Dim proceso As New Process()
        If fileName.Contains("://") Then
            proceso.StartInfo = New ProcessStartInfo("xdg-open", """" & fileName & """") With {.UseShellExecute = False}
        Else
            proceso.StartInfo = New ProcessStartInfo(fileName)
        End If
        If proceso.Start() Then
            Return proceso
        End If
        Return Nothing
    End Function
End Class
