' The strings that the code keeps in this table are not supplied with these sources: every id
' gives an empty string.
Namespace Global.Resources
    Public Class StringTable
        Public Shared Function GetString(ByVal id As Integer) As String
            Return ""
        End Function
    End Class
End Namespace
