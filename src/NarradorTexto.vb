' Loads a help text for a node id and speaks it with a desktop voice. The text comes either from a
' cached .act file in the program's Temp folder or from the Acceso table of an Access database.
' The constructor fills the audio field through CargarAudios, so Reproducir speaks only if loading
' found text. Before speaking, Reproducir also marks the row as read. Cache files whose creation
' time is 90 or more days old are queried again, and the file is rewritten only when the query
' returns text.
Imports System.Speech.Synthesis
Public Class NarradorTexto
    Dim resp As Boolean
    Dim id As String = ""
    Dim audio As String = ""
    Public  Sub New(ByVal _id As String)
        id = _id
        ' With an empty id nothing is loaded, audio stays empty, and Reproducir does nothing.
        If id.Length > 0 Then
            CargarAudios()
        End If
    End Sub

    Public sub CargarAudios()


        Dim rutaCarpeta As String = Application.StartupPath & "\Temp"

        Dim ruta As String = Application.StartupPath & "\Temp\" & id & ".act"

        If Not IO.Directory.Exists(rutaCarpeta) Then
            'Crea la carpeta
            IO.Directory.CreateDirectory(rutaCarpeta)
        End If
        If IO.File.Exists(ruta) Then
            Dim Datos As IO.FileInfo
            'Obtenemos un FileInfo con la ruta del archivo
            Datos = My.Computer.FileSystem.GetFileInfo(ruta)
            ' A file created 100 days ago meets CreationTime <= Now - 90 days, so the text is
            ' queried again; one created 10 days ago is read from disk. If the new query returns
            ' empty, the old file is left in place but audio stays empty for this instance.
            If Datos.CreationTime <= DateTime.Now.AddDays(-90) Then
                audio = EjecutarConsulta()
                If audio.Length > 0 Then
                    CrearArchivo()
                End If
            Else
                audio = LeerVoz()
            End If
        Else
            audio = EjecutarConsulta()
            If audio.Length > 0 Then
                CrearArchivo()
            End If
        End If
    End Sub
    Private Function LeerVoz() As String
        Dim resp As String = ""

        Dim ruta As String = Application.StartupPath & "\Temp\" & id & ".act"

        If IO.File.Exists(ruta) Then
            resp = IO.File.ReadAllText(ruta)
        End If
        Return resp

    End Function
    Public Sub CrearArchivo()
        Dim ruta As String = Application.StartupPath & "\Temp\" & id & ".act"
        Dim m_stream As IO.FileStream = IO.File.Create(ruta)
        ' GetBytes emits only the encoded text, with no byte-order mark, and LeerVoz's ReadAllText
        ' reads it back as UTF-8 by default.
        Dim info As Byte() = (New System.Text.UTF8Encoding(True)).GetBytes(audio)
        m_stream.Write(info, 0, info.Length)
        m_stream.Close()
    End Sub
    Public Sub Reproducir()
        Try
            If audio.Length > 0 Then
                ' The leido flag is set before speaking, whatever happens next; its Boolean result
                ' is ignored.
                ejecutarComando()
                Dim synthesizer As New SpeechSynthesizer()
                synthesizer.SelectVoice("Microsoft Helen Desktop")
                synthesizer.Rate = 0
                synthesizer.SpeakAsync(audio)
            End If
        Catch ex As Exception
            Dim rsp As MsgBoxResult = MsgBox("No existe la voz. ¿Desea Instalarla?", MsgBoxStyle.YesNo, "Instalación de Voz")
            If rsp = vbYes Then
                If System.IO.File.Exists(Application.StartupPath & "\mspch.exe") Then
                    Try
                        Dim p As New Process()
                        p.StartInfo.FileName = Application.StartupPath & "\mspch.exe"
                        AddHandler p.Exited, AddressOf myprocess_Exited
                        p.Start()
                        resp = True
                        ' Same blocking wait as in the Id narrator: it polls every 10 ms until the
                        ' launched process exits.
                        While resp
                            p.Refresh()
                            System.Threading.Thread.Sleep(10)
                            If p.HasExited Then
                                resp = False
                            End If
                        End While
                        If System.IO.File.Exists(Application.StartupPath & "\mscht.exe") Then
                            Process.Start(Application.StartupPath & "\mscht.exe")
                        End If
                    Catch exx As Exception
                        MsgBox(exx.Message)
                    End Try
                End If
            End If

        End Try
    End Sub

    Private Sub myprocess_Exited(ByVal sender As Object, ByVal e As EventArgs)
        resp = False
    End Sub
    Public Function EjecutarConsulta() As String
        Dim conn As OleDb.OleDbConnection = Nothing
        Dim tabla As String
        Dim resp As String = ""
        tabla = "Acceso"

        If AbrirConexionNuevo(conn) Then
            ' The id is bound through the positional ? placeholder, because OleDb matches
            ' parameters by order, not by the @id_nodo name. Only the first matching row is read,
            ' and a DBNull value becomes an empty string.
            Dim cmd As New OleDb.OleDbCommand("SELECT [texto_ayuda] from " & tabla & " where [id_nodo]=?", conn)
            cmd.Parameters.AddWithValue("@id_nodo", id)
            Dim rta As OleDb.OleDbDataReader = cmd.ExecuteReader()
            If rta.Read Then
                resp = IIf(IsDBNull(rta.Item("texto_ayuda")), "", rta.Item("texto_ayuda"))
            End If
            rta.Close()
            conn.Close()
        End If
        Return resp
    End Function
    Public Function AbrirConexionNuevo(ByRef conexion As OleDb.OleDbConnection) As Boolean
        Dim cadena As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source=" & Application.StartupPath & "\Contenido\ArbolAyuda.accdb;Persist Security Info=True;Jet OLEDB:Database Password=DB_PASSWORD_PLACEHOLDER"
        ' conexion is assigned even when Open fails, so callers must check the returned Boolean
        ' before using it; a failure also shows the full exception text.
        conexion = New OleDb.OleDbConnection(cadena)
        Dim conex As Boolean = True
        Try
            conexion.Open()
        Catch ex As Exception
            MsgBox(ex.ToString)
            conex = False
        End Try
        Return conex
    End Function
    Public Function ejecutarComando() As Boolean
        Dim exito As Boolean = False

        Dim tabla As String
        Dim conn As OleDb.OleDbConnection = Nothing
        tabla = "Acceso"
        If AbrirConexionNuevo(conn) Then
            Dim consulta As String = "UPDATE " & tabla & " SET [leido]=Yes WHERE [id_nodo]=?"
            Dim cmd As New OleDb.OleDbCommand(consulta, conn)
            cmd.Parameters.AddWithValue("@id_nodo", id)
            ' The result is True only when at least one row was updated, so an id with no row in
            ' Acceso yields False.
            If cmd.ExecuteNonQuery > 0 Then
                exito = True
            End If
            conn.Close()
        End If
        Return exito
    End Function
End Class
