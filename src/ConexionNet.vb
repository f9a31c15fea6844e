Imports System.Data.OleDb
''' <summary>
''' Runs statements on one open connection.
''' </summary>
Public Class ConexionNet
    ' Found in the connection string of a framework connection, whose DataSource is not a file.
    Public Const ConnectionStringMarcoTrabajo As String = "initial catalog="
    ' The help database's file and options, after ProveedorAccess and Data.DataDirectory.
    Public Const StringADO As String = "\ArbolAyuda.accdb;Persist Security Info=True;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER"
    Public _conexion As OleDbConnection

    Public Sub New(ByVal conexion As OleDbConnection)
        _conexion = conexion
    End Sub

    ''' <summary>
    ''' Opens the application's help database. An open error reaches the caller.
    ''' </summary>
    Public Shared Function AbrirConexion() As ConexionNet
        Dim conexion As New OleDbConnection(ProveedorAccess & Data.DataDirectory & StringADO)
        conexion.Open()
        Return New ConexionNet(conexion)
    End Function

    Public Function ConsultaBD(ByVal sql As String) As OleDbDataReader
        Return New OleDbCommand(sql, _conexion).ExecuteReader()
    End Function

    ''' <summary>
    ''' Returns the number of rows affected.
    ''' </summary>
    Public Function GrabacionBD(ByVal sql As String) As Integer
        Return New OleDbCommand(sql, _conexion).ExecuteNonQuery()
    End Function
End Class

''' <summary>
''' Where the help database lies.
''' </summary>
Public Class Data
    Public Shared ReadOnly Property DataDirectory As String
        Get
            Return Application.StartupPath & "\Contenido"
        End Get
    End Property
End Class
