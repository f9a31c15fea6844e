Imports System.Data.OleDb

''' <summary>
''' Makes the program's databases in the test output folder from the shipped schema, and finds the
''' form's controls by name.
''' </summary>
Public Module BasesPrueba
    Public Const Llamador As String = "ArbolAyuda - ArbolAyuda.frmArbol"
    Public ReadOnly Ayuda As String = Application.StartupPath & "/Contenido/ArbolAyuda.accdb"

    ''' <summary>
    ''' The help database with a small tree (idRecurso 2 is the SADT_ that the name ArbolAyuda
    ''' picks), and the station database of disk C and machine M1.
    ''' </summary>
    Public Function CrearBases() As OleDbConnection
        CrearBase(Application.StartupPath & "/Datos/Estacion.accdb", "Estacion.sql", "INSERT INTO EstacionTrabajo VALUES('C','M1')")
        Return CrearBase(Ayuda, "ArbolAyuda.sql",
            "INSERT INTO ArbolAyudaNet VALUES(1,0,'Clientes',1,10,20,NULL,0,2),(2,1,'Alta de cliente',2,0,21,5,0,2),(3,0,'Facturas',1,0,NULL,NULL,0,2)," &
            "(4,3,'Facturas pendientes',1,0,NULL,NULL,0,2),(5,0,'Base DTP',1,0,NULL,NULL,2,2),(6,0,'Otro recurso',1,0,NULL,NULL,0,1),(7,99,'Huerfano',1,0,NULL,NULL,0,2)",
            "INSERT INTO TextoWebLenguaje VALUES(20,30,NULL),(30,0,'Texto de ayuda. '),(30,0,'Segunda parte.'),(21,31,NULL),(31,0,'Como dar de alta'),(5,32,NULL),(32,0,'Texto del audio')",
            "INSERT INTO TextoWebTraducido VALUES(10,40,NULL),(40,0,'https://ayuda.invalid/clientes')")
    End Function

    Public Function CrearBase(ByVal ruta As String, ByVal esquema As String, ByVal ParamArray filas() As String) As OleDbConnection
        IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(ruta))
        IO.File.WriteAllBytes(ruta, New Byte() {})
        Dim conexion As New OleDbConnection(ProveedorAccess & ruta)
        conexion.Open()
        Ejecutar(conexion, IO.File.ReadAllText(Application.StartupPath & "/Esquema/" & esquema))
        For Each fila As String In filas
            Ejecutar(conexion, fila)
        Next
        Return conexion
    End Function

    Public Function Ejecutar(ByVal conexion As OleDbConnection, ByVal sql As String) As Integer
        Return New ConexionNet(conexion).GrabacionBD(sql)
    End Function

    ''' <summary>
    ''' Puts a shell script of the test's own, named as a program that the code starts, in carpeta,
    ''' and carpeta first on PATH.
    ''' </summary>
    Public Sub ProgramaPropio(ByVal carpeta As String, ByVal nombre As String, ByVal orden As String)
        Dim programa As String = IO.Path.Combine(carpeta, nombre)
        IO.Directory.CreateDirectory(carpeta)
        IO.File.WriteAllText(programa, "#!/bin/sh" & vbLf & orden & vbLf)
        Diagnostics.Process.Start("chmod", "+x " & programa).WaitForExit()
        Environment.SetEnvironmentVariable("PATH", carpeta & ":" & Environment.GetEnvironmentVariable("PATH"))
    End Sub

    ''' <summary>
    ''' Waits up to 20 seconds for what a program started in the background does.
    ''' </summary>
    Public Sub Esperar(ByVal hecho As Func(Of Boolean))
        Dim limite As Date = Date.Now.AddSeconds(20)
        While Not hecho() AndAlso Date.Now < limite
            Threading.Thread.Sleep(50)
        End While
    End Sub

    ''' <summary>
    ''' How many files that this process holds open are the help database: one for each open
    ''' connection to it.
    ''' </summary>
    Public Function Abiertas() As Integer
        Dim info As New Diagnostics.ProcessStartInfo("find", "/proc/" & Diagnostics.Process.GetCurrentProcess().Id & "/fd -lname *ArbolAyuda.accdb") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using find As Diagnostics.Process = Diagnostics.Process.Start(info)
            Return find.StandardOutput.ReadToEnd().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Length
        End Using
    End Function

    Public Function Buscar(Of T As Control)(ByVal formulario As Form, ByVal nombre As String) As T
        Return CType(formulario.Controls.Find(nombre, True)(0), T)
    End Function

    ''' <summary>
    ''' The texts of the tree's nodes, each behind its ancestors' texts and "/".
    ''' </summary>
    Public Function Ramas(ByVal formulario As Form) As String()
        Dim lista As New List(Of String)
        Dim recorrer As Action(Of TreeNodeCollection, String) = Nothing
        recorrer = Sub(nodos, camino)
                       For Each nodo As TreeNode In nodos
                           lista.Add(camino & nodo.Text)
                           recorrer(nodo.Nodes, camino & nodo.Text & "/")
                       Next
                   End Sub
        recorrer(Buscar(Of TreeView)(formulario, "trvEnlaces").Nodes, "")
        Return lista.ToArray()
    End Function
End Module
