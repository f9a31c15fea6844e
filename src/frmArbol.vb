' Shows a help tree in a tree view and, for the selected entry, the text and client answer stored
' for it in an OLE DB database. Either constructor sets up the connection, the database name,
' colouring and sizing before the controls are created. Instance hands out a single open form, and
' FormClosing clears it. On load the database name picks a set of tree, text and audio tables,
' CargarTablas fills the shared DataSet Respuesta, and CargarArbol turns its rows into nodes by
' following parent ids down from 0. A search copies the matching rows and all their ancestors into
' a search table, reloads Respuesta from it and rebuilds the tree the same way, and Button1
' restores the full tree.
Imports System.Data.OleDb
Public Class frmArbol
    Private conexionBD As OleDbConnection
    Private conexionDatos As ConexionNet
    Private unidadDisco As String
    Private Maquina As String
    Private Redimensionar As RedimensionarNet
    Private nombreBD As String = ""
    Private nombreMaquina As String = ""
    Private traducir As String = ""

    Private colores As ColorearNet
    Private promedioVocerCliente As Double
    Private promedioVocerDocente As Double
    Private Instalacion As String
    Private traductor As IdiomasNet
    Private codigoProceso As String
    ''' <summary>
    ''' Holds the only form handed out by Instance; FormClosing sets it back to Nothing.
    ''' </summary>
    Private Shared _Instance As frmArbol
    ''' <summary>
    ''' When a form already exists it is only activated, and the arguments of this call are ignored,
    ''' so a different connection or size has no effect until that form is closed.
    ''' </summary>
    Public Shared ReadOnly Property Instance(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As RedimensionarNet, ByVal idiomaTrad As String) As frmArbol
        Get
            If _Instance Is Nothing Then
                _Instance = New frmArbol(conexion, disco, proc, tamaño, idiomaTrad)
            Else
                _Instance.Activate()
            End If
            Return _Instance
        End Get
    End Property

    ''' <summary>
    ''' Uses the caller's open connection and sizing object. Order matters: colores and
    ''' Redimensionar must be set before lanzarPrincipal, which uses both. traducirFormularios must
    ''' come after it, because the controls to translate only exist once InitializeComponent has
    ''' run.
    ''' </summary>
    Public Sub New(ByVal conexion As OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal tamaño As RedimensionarNet, ByVal idiomaTrad As String)
        conexionBD = conexion
        unidadDisco = disco
        Maquina = proc
        Redimensionar = tamaño
        Instalacion = idiomaTrad
        ' The process code is the plain concatenation of the disk and machine strings.
        codigoProceso = unidadDisco + Maquina
        conexionDatos = New ConexionNet(conexionBD)
        nombreBD = obtenerNombreBD()
        ' The key passed to ColorearNet joins the assembly name, Constantes.Guion and the full
        ' type name of this form.
        colores = New ColorearNet(conexionBD, unidadDisco, Maquina, Reflection.Assembly.GetExecutingAssembly().GetName().Name & Constantes.Guion & Me.GetType.ToString())
        lanzarPrincipal()
        traducirFormularios()
    End Sub
    ''' <summary>
    ''' Reads the disk and machine from the local station table, opens the connection through
    ''' ConexionNet.AbrirConexion and builds its own sizing object. Unlike the other constructor it
    ''' never calls traducirFormularios.
    ''' </summary>
    Public Sub New()
        ObtenerDisco_Procesador(unidadDisco, Maquina)
        conexionDatos = ConexionNet.AbrirConexion
        conexionBD = conexionDatos._conexion
        Redimensionar = New RedimensionarNet(conexionBD, unidadDisco, Maquina)
        colores = New ColorearNet(conexionBD, unidadDisco, Maquina, Reflection.Assembly.GetExecutingAssembly().GetName().Name & Constantes.Guion & Me.GetType.ToString())
        nombreBD = obtenerNombreBD()
        lanzarPrincipal()
    End Sub

    ''' <summary>
    ''' Creates the controls, then colours the form and scales it from its designed size to the
    ''' working area of the primary screen.
    ''' </summary>
    Public Sub lanzarPrincipal()
        InitializeComponent()
        colores.ColorearFormulario(Me)
        Redimensionar.CambiarTamaño(Me, Me.Width, Me.Height, Screen.PrimaryScreen.WorkingArea.Width, Screen.PrimaryScreen.WorkingArea.Height, True)
    End Sub
    ''' <summary>
    ''' On return both outputs hold the CodigoProceso and IdActivoNumero columns of the first row of
    ''' the station table. They are empty strings when there is no row or any step throws.
    ''' </summary>
    Public Sub ObtenerDisco_Procesador(ByRef disco As String, ByRef procesador As String)
        disco = ""
        procesador = ""
        ' The connection string joins the provider, the startup folder, the default database
        ' folder and the data file name.
        Dim cadenaConexion As String = Constantes.ProveedorAccess + Application.StartupPath + Constantes.RutaBaseDatosDefecto + Constantes.BDDatos
        Try
            Dim conexion As New System.Data.OleDb.OleDbConnection(cadenaConexion)
            conexion.Open()
            Dim accesoDatos As New ConexionNet(conexion)
            Dim registro As OleDbDataReader
            Dim sentencia As String = Consultas.NombreTablaEstacionTrabajo
            registro = accesoDatos.ConsultaBD(sentencia)
            ' Only the first row is read; any further rows in the station table are ignored.
            If registro.Read Then
                disco = registro.Item(Constantes.CodigoProceso)
                procesador = registro.Item(Constantes.IdActivoNumero)
            End If
            conexion.Close()
        Catch ex As Exception
            ' Any exception, including a missing database file, starts the program at the default
            ' creation path instead of reporting the error, and both outputs stay empty.
            Process.Start(Application.StartupPath + Constantes.RutaCreacionBDDefecto)
        End Try
    End Sub
    ''' <summary>
    ''' For a file-based source the name is the file name of DataSource up to the first
    ''' Constantes.Punto. When the connection string mentions the server name or the framework
    ''' marker, the Database property is used instead. The result is upper-cased, and the table
    ''' choice in Load and CargarTablas rests on substring tests of it.
    ''' </summary>
    Public Function obtenerNombreBD() As String
        Dim nombreBD As String = ""
        nombreBD = Split(IO.Path.GetFileName(conexionBD.DataSource), Constantes.Punto)(0)
        If (LCase(conexionBD.ConnectionString).Contains(LCase(BaseDatos.Servidor.ToString)) Or LCase(conexionBD.ConnectionString).Contains(ConexionNet.ConnectionStringMarcoTrabajo)) Then
            nombreBD = conexionBD.Database
        End If
        Return UCase(nombreBD)
    End Function
    ''' <summary>
    ''' Translation runs only when Instalacion differs from Constantes.Traducido_; the translator
    ''' receives the connection and this form.
    ''' </summary>
    Private Sub traducirFormularios()
        If Instalacion <> Constantes.Traducido_ Then
            traductor = New IdiomasNet()
            traductor.TraducirFormulario(conexionBD, Me)
        End If
    End Sub
    Private Respuesta As DataSet
    Private dtview As DataTable
    Public lstCategoria As List(Of Categoria)
    ''' <summary>
    ''' The first AfterSelect event after the form is built is ignored and only sets this flag to
    ''' False; every later selection fills the answer boxes.
    ''' </summary>
    Private esCargando As Boolean = True
    ''' <summary>
    ''' Values 1 to 5 choose the table set in CargarTablas. The initial table names below match
    ''' value 1.
    ''' </summary>
    Dim disponibilidad As Integer = 1
    Dim tablaRespuesta As String = Constantes.Tablas.ArbolAyudaNet.ToString()
    Dim tablaAudio As String = Constantes.Tablas.AudioLenguaje.ToString()
    Dim tablaTexto As String = Constantes.Tablas.TextoWebTraducido.ToString()
    Private nivelSeleccionado As Integer = -1
    Private guidNodo As String = ""
    ''' <summary>
    ''' Nodes collected by Buscar and RecorrerArbolBusqueda while filtering the tree in memory.
    ''' </summary>
    Private lstNodos As New List(Of TreeNode)

    Private Sub frmArbol_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        txtRespuestaCliente.BackColor = Color.White
        txtBuscar.BackColor = Color.White
        txtRespuestaTexto.BackColor = Color.White
        ' The name is lower-cased and tested with Contains, so the first group that matches wins.
        ' For example, a name that passes both the DTP test and the PROCDTP test gets 2, not 3.
        If nombreBD.ToLower.Contains(Constantes.Bases.DTP) = True Or nombreBD.ToLower.Contains(Constantes.Bases.MASTER) = True Or nombreBD.ToLower.Contains(Constantes.Bases.SADT) = True Then
            disponibilidad = 2
        ElseIf nombreBD.ToLower.Contains(Constantes.Bases.PROCMASTER) = True Or nombreBD.ToLower.Contains(Constantes.Bases.PROCDTP) = True Or nombreBD.ToLower.Contains(Constantes.Bases.PROCSADT) = True Then
            disponibilidad = 3
        ElseIf nombreBD.ToLower.Contains(Constantes.Bases.Plantilla) = True Then
            disponibilidad = 4
        ElseIf nombreBD.ToLower.Contains(Constantes.Bases.PROCPLANTILLA) = True Then
            disponibilidad = 5
        Else
            disponibilidad = 1
        End If
        ' CargarTablas must run first, because CargarArbol reads the DataSet it fills; parent id 0
        ' marks the root rows.
        CargarTablas()
        CargarArbol(0, Nothing)
    End Sub

    Private Sub CargarTablas()
        Dim recursos As Integer = 0
        Dim tipoBase As Integer = 0
        ' The resource code comes from the upper-cased name: PROCMASTER gives Master_, PROCDTP
        ' gives DTP_, and any other name gives SADT_.
        If nombreBD.ToUpper.Contains(Constantes.Bases.PROCMASTER) = True Then
            recursos = Constantes.Colores.Master_
        ElseIf nombreBD.ToUpper.Contains(Constantes.Bases.PROCDTP) = True Then
            recursos = Constantes.Colores.DTP_
        Else
            recursos = Constantes.Colores.SADT_
        End If
        Select Case disponibilidad
            Case 1
                tablaRespuesta = Constantes.Tablas.ArbolAyudaNet.ToString()
                tablaTexto = Constantes.Tablas.TextoWebTraducido.ToString()
                tablaAudio = Constantes.Tablas.AudioLenguaje.ToString()
                ' Only value 1 sets tipoBase, and only by an exact match of the whole upper-cased
                ' name against these lists. For any other name, and for values 2 to 5, tipoBase
                ' stays 0 and the query asks for idTipoBase=0.
                Select Case nombreBD.ToUpper
                    Case Constantes.Bases.PROCDTP, Constantes.Bases.DTP + Constantes.Bases.Master, Constantes.Bases.MasterMaster03,
                         Constantes.Bases.MasterMaster04, Constantes.Bases.MasterMaster05, Constantes.Bases.MasterMaster06,
                         Constantes.Bases.MasterMaster07, Constantes.Bases.MasterMaster08, Constantes.Bases.MasterMaster09,
                         Constantes.Bases.MasterMaster10
                        tipoBase = Constantes.TipoBase.Master_Master
                    Case Constantes.Bases.DTP + Constantes.Bases.DTP, Constantes.Bases.DtpDtp02, Constantes.Bases.DtpDtp03,
                         Constantes.Bases.DtpDtp04, Constantes.Bases.DtpDtp05, Constantes.Bases.DtpDtp06,
                         Constantes.Bases.DtpDtp07, Constantes.Bases.DtpDtp08
                        tipoBase = Constantes.TipoBase.DTP_DTP
                    Case Constantes.Bases.DTP + Constantes.Bases.SADT, Constantes.Bases.SadtSadt02, Constantes.Bases.SadtSadt03,
                         Constantes.Bases.SadtSadt04, Constantes.Bases.SadtSadt05, Constantes.Bases.SadtSadt06,
                         Constantes.Bases.SadtSadt07, Constantes.Bases.SadtSadt08, Constantes.Bases.SadtSadt09
                        tipoBase = Constantes.TipoBase.SADT_SADT
                End Select
            Case 2
                tablaRespuesta = Constantes.Tablas.ArbolAyudaNetBD.ToString()
                tablaTexto = Constantes.Tablas.TextoWebLenguajeBD.ToString()
                tablaAudio = Constantes.Tablas.audioLenguajeBD.ToString()
            Case 3
                tablaRespuesta = Constantes.Tablas.ArbolAyudaNetProceso.ToString()
                tablaTexto = Constantes.Tablas.TextoWebLenguajeProceso.ToString()
                tablaAudio = Constantes.Tablas.audioLenguajeProceso.ToString()
            Case 4
                tablaRespuesta = Constantes.Tablas.ArbolAyudaNetPlantilla.ToString()
                tablaTexto = Constantes.Tablas.TextoWebLenguajePlantilla.ToString()
                tablaAudio = Constantes.Tablas.audioLenguajePlantilla.ToString()
            Case 5
                tablaRespuesta = Constantes.Tablas.ArbolAyudaNetProcesoPlantilla.ToString()
                tablaTexto = Constantes.Tablas.TextoWebLenguajeProcesoPlantilla.ToString()
                tablaAudio = Constantes.Tablas.audioLenguajeProcesoPlantilla.ToString()
        End Select
        ' If the connection can't be opened, Respuesta keeps whatever it held before.
        Dim conexion As OleDbConnection = Nothing
        If AbrirConexionNuevo(conexion) Then
            ' Rows are ordered by idArbolAyuda, and the DataView keeps that order, so siblings
            ' appear in the tree by ascending id.
            Dim sentencia As String = "Select * from " + tablaRespuesta + " where idTipoBase=" + tipoBase.ToString() + " and idRecurso=" + recursos.ToString + " order by idArbolAyuda"
            Dim dataAdapter As New OleDbDataAdapter(sentencia, conexion)
            Respuesta = New DataSet(Constantes.Respuesta)
            Respuesta.Reset()
            dataAdapter.Fill(Respuesta, Constantes.Respuesta)
            conexion.Close()
        End If
    End Sub
    ''' <summary>
    ''' Builds the tree depth first. For each row whose parent id equals idPadre it adds a node
    ''' under nodo, or at the top level when nodo is Nothing, then recurses with that row's own id.
    ''' For example, rows 1 (parent 0), 4 (parent 1) and 7 (parent 0) give top nodes 1 and 7, with 4
    ''' under 1. A row whose parent chain never reaches 0 is not shown.
    ''' </summary>
    Private Sub CargarArbol(ByVal idPadre As Integer, ByVal nodo As TreeNode)
        Dim conjuntoTabla As New DataView(Respuesta.Tables(Constantes.Respuesta))
        conjuntoTabla.RowFilter = Respuesta.Tables(Constantes.Respuesta).Columns(Constantes.Tablas.IdArbolPadre.ToString).ColumnName & Constantes.Igual & idPadre.ToString()

        For Each drView As System.Data.DataRowView In conjuntoTabla
            ' A null text or audio id becomes -1; AfterSelect treats a text id of 0 or less as
            ' having no text.
            Dim idTextoInt As Integer = -1
            If Not IsDBNull(drView(Constantes.Tablas.IdTexto.ToString)) Then
                idTextoInt = Integer.Parse(drView(Constantes.Tablas.IdTexto.ToString).ToString)
            End If
            Dim idAudioInt As Integer = -1
            If Not IsDBNull(drView(Constantes.Tablas.IdAudio.ToString)) Then
                idAudioInt = Integer.Parse(drView(Constantes.Tablas.IdAudio.ToString).ToString)
            End If
            Dim nuevoNodo As New TreeNode
            nuevoNodo.Text = drView(Constantes.Tablas.Descripcion.ToString).ToString.Trim()
            nuevoNodo.Name = drView(Constantes.Tablas.Descripcion.ToString).ToString.Trim()
            ' Position and user-answer id are parsed with Integer.Parse without a null check, so
            ' those columns are expected to hold numbers in every row.
            nuevoNodo.Tag = New Categoria(Integer.Parse(drView(Constantes.Tablas.IdArbolAyuda.ToString).ToString),
                                 Integer.Parse(drView(Constantes.Tablas.IdArbolPadre.ToString).ToString),
                                 drView(Constantes.Tablas.Descripcion.ToString).ToString.Trim(),
                                 Integer.Parse(drView(Constantes.General.Posicion.ToString).ToString),
                                 Integer.Parse(drView(Constantes.Tablas.IdRespuestaUsuario.ToString).ToString),
                                 idAudioInt,
                                 idTextoInt)
            If nodo Is Nothing Then
                Me.trvEnlaces.Nodes.Add(nuevoNodo)
            Else
                nodo.Nodes.Add(nuevoNodo)
            End If
            CargarArbol(Integer.Parse(drView(Constantes.Tablas.IdArbolAyuda.ToString).ToString), nuevoNodo)
        Next
    End Sub

    ''' <summary>
    ''' Builds a new connection on each call from ProveedorAccess, Data.DataDirectory and
    ''' ConexionNet.StringADO, and returns whether Open succeeded. The caller owns the connection
    ''' and closes it; on False the ByRef argument still holds the unopened connection.
    ''' </summary>
    Public Function AbrirConexionNuevo(ByRef conexion As OleDbConnection) As Boolean
        Dim cadenaConexion As String = ProveedorAccess + Data.DataDirectory + ConexionNet.StringADO
        conexion = New OleDbConnection(cadenaConexion)
        Dim conectado = True
        Try
            conexion.Open()
        Catch ex As Exception
            conectado = False
        End Try
        Return conectado
    End Function

    Private Sub trvEnlaces_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles trvEnlaces.AfterSelect
        If esCargando = False Then
            LimpiarFormulario()
            Dim cat As Categoria = CType(e.Node.Tag, Categoria)
            ' The text id is kept in the box's Tag alongside the displayed text.
            txtRespuestaTexto.Tag = cat.idTexto
            If cat.idTexto > 0 Then
                ' The plain text always comes from TextoWebLenguaje, whatever table set Load
                ' chose.
                txtRespuestaTexto.Text = obtenerRespuestaSinHTML(cat.idTexto)
            Else
                txtRespuestaTexto.Text = ""
            End If
            lblPregunta.Text = e.Node.Text

            ' The client answer is looked up by the node's answer id in the active text table.
            ' Dark red marks a non-empty answer, which Button2 can open.
            txtRespuestaCliente.Text = obtenerRespuesta(cat.idRespuesta)
            If txtRespuestaCliente.Text.Length > 0 Then
                txtRespuestaCliente.ForeColor = Color.DarkRed
            Else
                txtRespuestaCliente.ForeColor = Color.Black
            End If
        End If
        esCargando = False

    End Sub

    ''' <summary>
    ''' Two-step lookup. The inner query finds the IdTextoRef of the row whose IdTexto is the given
    ''' id, and the outer query returns every row whose IdTexto equals that reference. Their Texto
    ''' values are joined in IdTexto order. The result is empty when the connection fails or nothing
    ''' matches.
    ''' </summary>
    Private Function obtenerRespuesta(ByVal idTexto As Long) As String
        Dim texto As String = ""
        Dim conexion As OleDbConnection = Nothing
        If AbrirConexionNuevo(conexion) Then
            Dim sentencia As String = "SELECT * FROM " + tablaTexto + " Where " + tablaTexto + "." + Constantes.Tablas.IdTexto.ToString + "=(Select " +
                                     tablaTexto + "." + Constantes.Tablas.IdTextoRef.ToString() + " from " + tablaTexto + " where " + Constantes.Tablas.IdTexto.ToString + "=" + idTexto.ToString
            sentencia += ") order by " + tablaTexto + "." + Constantes.Tablas.IdTexto.ToString
            Dim condicion As New OleDbCommand(sentencia, conexion)
            Dim registro As OleDbDataReader
            registro = condicion.ExecuteReader
            While registro.Read
                texto &= registro.Item(Constantes.Tablas.Texto.ToString)
            End While
            registro.Close()
            conexion.Close()
        End If
        Return texto
    End Function

    ''' <summary>
    ''' Same lookup as obtenerRespuesta, but always against TextoWebLenguaje instead of the table
    ''' chosen for this database.
    ''' </summary>
    Private Function obtenerRespuestaSinHTML(ByVal idTexto As Long) As String
        Dim _tablaTexto As String = Constantes.Tablas.TextoWebLenguaje.ToString()
        Dim texto As String = ""
        Dim conexion As OleDbConnection = Nothing
        If AbrirConexionNuevo(conexion) Then
            Dim sentencia As String = "SELECT * FROM " + _tablaTexto + " Where " + _tablaTexto + "." + Constantes.Tablas.IdTexto.ToString + "=(Select " +
                                     _tablaTexto + "." + Constantes.Tablas.IdTextoRef.ToString() + " from " + _tablaTexto + " where " + Constantes.Tablas.IdTexto.ToString + "=" + idTexto.ToString
            sentencia += ") order by " + _tablaTexto + "." + Constantes.Tablas.IdTexto.ToString
            Dim condicion As New OleDbCommand(sentencia, conexion)
            Dim registro As OleDbDataReader
            registro = condicion.ExecuteReader
            While registro.Read
                texto &= registro.Item(Constantes.Tablas.Texto.ToString)
            End While
            registro.Close()
            conexion.Close()
        End If
        Return texto
    End Function

    ''' <summary>
    ''' An empty search box does nothing. Otherwise the search table is rebuilt, the tree cleared,
    ''' Respuesta replaced with the search rows and the tree rebuilt from its roots. Respuesta then
    ''' holds only search results until Button1 reloads the full tables.
    ''' </summary>
    Private Sub cmdBuscar_Click(sender As Object, e As EventArgs) Handles cmdBuscar.Click
        If txtBuscar.Text.Length > 0 Then
            LimpiarFormulario()
            BuscarTablaArbol(txtBuscar.Text.ToLower)
            trvEnlaces.Nodes.Clear()
            CargarTablaBusqueda()
            CargarArbol(0, Nothing)
            If trvEnlaces.Nodes.Count > 0 Then
                lblNoEncontrado.Visible = False

            Else
                lblNoEncontrado.Visible = True

            End If
        End If
    End Sub
    ''' <summary>
    ''' Empties ArbolAyudaBusqueda, then copies into it every row of the active tree table whose
    ''' description contains texto, together with each one's chain of ancestors, so the rebuilt tree
    ''' reaches every match from a root. Unlike CargarTablas, this query has no idTipoBase or
    ''' idRecurso condition. Each existence check and ancestor copy opens its own connection while
    ''' this reader stays open.
    ''' </summary>
    Public Sub BuscarTablaArbol(ByVal texto As String)
        Dim accesoDatos As ConexionNet = Nothing
        Dim conexion As OleDbConnection = Nothing
        If AbrirConexionNuevo(conexion) = True Then
            accesoDatos = New ConexionNet(conexion)
            accesoDatos.GrabacionBD("DELETE FROM [" + Constantes.Tablas.ArbolAyudaBusqueda.ToString() + "]")
            ' Single quotes in the search text are doubled so the LIKE literal stays closed.
            Dim sentencia As String = "SELECT * FROM " + tablaRespuesta + Constantes.WhereTildado + Constantes.Tablas.Descripcion.ToString + " like '%" + Replace(texto, "'", "''") + "%'"
            Dim registro As OleDbDataReader = accesoDatos.ConsultaBD(sentencia)
            While registro.Read
                Dim idArbolAyuda As Integer = registro.Item(Constantes.Tablas.IdArbolAyuda.ToString)
                Dim idPadre As Integer = registro.Item(Constantes.Tablas.IdArbolPadre.ToString)
                Dim descripcion As String = registro.Item(Constantes.Tablas.Descripcion.ToString)
                Dim idTexto As Integer = IIf(IsDBNull(registro.Item(Constantes.Tablas.IdTexto.ToString)), -1, registro.Item(Constantes.Tablas.IdTexto.ToString))
                Dim idAudio As Integer = IIf(IsDBNull(registro.Item(Constantes.Tablas.IdAudio.ToString)), -1, registro.Item(Constantes.Tablas.IdAudio.ToString))
                Dim idRespuesta As Integer = registro.Item(Constantes.Tablas.IdRespuestaUsuario.ToString)
                ' The values are positional, so their order must match the column order of
                ' ArbolAyudaBusqueda. A null text or audio id is stored as -1. A match already
                ' copied as the ancestor of an earlier match is not inserted again.
                Dim sentenciaInsert As String = "INSERT INTO " + Constantes.Tablas.ArbolAyudaBusqueda.ToString() + " values(" + idPadre.ToString + "," + idArbolAyuda.ToString + ",'" + Replace(descripcion, "'", "''") + "'," + 1.ToString + "," + idTexto.ToString + "," + idAudio.ToString + "," + idRespuesta.ToString + ")"
                If Not ExisteNodoPadre(idArbolAyuda) Then
                    accesoDatos.GrabacionBD(sentenciaInsert)
                End If
                ' Example: match 12 sits under 5, which sits under root 0. Row 12 is inserted; 5
                ' is not yet present, so GuardarPadreTablaArbol(5) copies it and stops because its
                ' parent is 0. A later match under 5 then finds 5 present and copies nothing more.
                If idPadre > 0 Then
                    If Not ExisteNodoPadre(idPadre) Then
                        GuardarPadreTablaArbol(idPadre)
                    End If
                End If
            End While
            registro.Close()
            conexion.Close()
        End If
    End Sub
    ''' <summary>
    ''' True when the search table already has a row with this id. It is also False when the
    ''' connection can't be opened.
    ''' </summary>
    Public Function ExisteNodoPadre(ByVal idPadre As Integer) As Boolean
        Dim existe As Boolean = False
        Dim accesoDatos As ConexionNet = Nothing
        Dim conexion As OleDbConnection = Nothing
        If AbrirConexionNuevo(conexion) = True Then
            accesoDatos = New ConexionNet(conexion)
            Dim sentencia As String = "SELECT * FROM " + Constantes.Tablas.ArbolAyudaBusqueda.ToString() + Constantes.WhereTildado + Constantes.Tablas.IdArbolAyuda.ToString + Constantes.Igual + idPadre.ToString
            Dim registro As OleDbDataReader = accesoDatos.ConsultaBD(sentencia)

            If registro.Read Then
                existe = True
            End If
            registro.Close()
            conexion.Close()
        End If
        Return existe
    End Function
    ''' <summary>
    ''' Copies the row with this id from the active table into the search table, then climbs to its
    ''' parent. The climb stops at parent 0 or at an ancestor already copied, since that ancestor's
    ''' own ancestors were copied with it. If no row has this id, nothing is inserted and the climb
    ''' stops.
    ''' </summary>
    Public Sub GuardarPadreTablaArbol(ByVal idPadre As Integer)
        Dim accesoDatos As ConexionNet = Nothing
        Dim conexion As OleDbConnection = Nothing
        If AbrirConexionNuevo(conexion) = True Then
            accesoDatos = New ConexionNet(conexion)
            Dim sentencia As String = "SELECT * FROM " + tablaRespuesta + Constantes.WhereTildado + Constantes.Tablas.IdArbolAyuda.ToString + " = " + idPadre.ToString
            Dim registro As OleDbDataReader = accesoDatos.ConsultaBD(sentencia)
            If registro.Read Then
                Dim idArbolAyuda As Integer = registro.Item(Constantes.Tablas.IdArbolAyuda.ToString)
                Dim idPadre2 As Integer = registro.Item(Constantes.Tablas.IdArbolPadre.ToString)
                Dim descripcion As String = registro.Item(Constantes.Tablas.Descripcion.ToString)
                Dim idTexto As Integer = IIf(IsDBNull(registro.Item(Constantes.Tablas.IdTexto.ToString)), -1, registro.Item(Constantes.Tablas.IdTexto.ToString))
                Dim idAudio As Integer = IIf(IsDBNull(registro.Item(Constantes.Tablas.IdAudio.ToString)), -1, registro.Item(Constantes.Tablas.IdAudio.ToString))
                Dim idRespuesta As Integer = registro.Item(Constantes.Tablas.IdRespuestaUsuario.ToString)
                ' As with matches, ancestors are stored with position 1 and with -1 for a null
                ' text or audio id.
                Dim sentenciaInsert As String = "INSERT INTO " + Constantes.Tablas.ArbolAyudaBusqueda.ToString() + " values(" + idPadre2.ToString + "," + idArbolAyuda.ToString + ",'" + Replace(descripcion, "'", "''") + "'," + 1.ToString + "," + idTexto.ToString + "," + idAudio.ToString + "," + idRespuesta.ToString + ")"
                accesoDatos.GrabacionBD(sentenciaInsert)
                If idPadre2 > 0 Then
                    If Not ExisteNodoPadre(idPadre2) Then
                        GuardarPadreTablaArbol(idPadre2)
                    End If
                End If
            End If
            registro.Close()
            conexion.Close()
        End If

    End Sub

    ''' <summary>
    ''' Replaces Respuesta with every row of the search table, under the same table name, so
    ''' CargarArbol reads it unchanged.
    ''' </summary>
    Private Sub CargarTablaBusqueda()
        Dim conexion As OleDbConnection = Nothing
        Dim sentencia As String = Consultas.Seleccionar + Constantes.Tablas.ArbolAyudaBusqueda.ToString() + Consultas.WhereOrder + Constantes.Tablas.idArbolAyuda.ToString
        If AbrirConexionNuevo(conexion) Then
            Dim dataAdapter As New OleDbDataAdapter(sentencia, conexion)
            Respuesta = New DataSet(Constantes.Respuesta)
            Respuesta.Reset()
            dataAdapter.Fill(Respuesta, Constantes.Respuesta)
            conexion.Close()
        End If
    End Sub


    ''' <summary>
    ''' Filters the nodes already in the tree, comparing lower-cased descriptions with cadena, so
    ''' cadena is expected in lower case. The first pass collects matching top-level nodes and,
    ''' through RecorrerArbolBusqueda, matching nodes and parents of matching children. The tree is
    ''' then cleared and refilled with collected nodes, and the second pass prunes leaves that don't
    ''' match.
    ''' </summary>
    Private Sub Buscar(cadena As String)
        lstNodos.Clear()
        For Each tnd As TreeNode In Me.trvEnlaces.Nodes

            If tnd IsNot Nothing Then

                Dim cat As Categoria = DirectCast(tnd.Tag, Categoria)
                If cat.Descripcion.ToLower().Contains(cadena) Then

                    Me.lstNodos.Add(tnd)

                End If
                RecorrerArbolBusqueda(tnd, cadena, False)

            End If
        Next

        trvEnlaces.Nodes.Clear()
        For Each tnd As TreeNode In lstNodos
            ' Find with True searches every level, so a collected node whose name already appears
            ' inside an added node is not added again at the top.
            Dim nodos As TreeNode() = Me.trvEnlaces.Nodes.Find(tnd.Name, True)
            If nodos.Length = 0 Then
                trvEnlaces.Nodes.Add(tnd)
            End If
        Next

        For Each tnd As TreeNode In Me.trvEnlaces.Nodes

            If tnd IsNot Nothing Then

                Dim cat As Categoria = DirectCast(tnd.Tag, Categoria)
                If cat.Descripcion.ToLower().Contains(cadena) Then

                    Me.lstNodos.Add(tnd)

                End If
                RecorrerArbolBusqueda(tnd, cadena, True)

            End If
        Next

    End Sub
    ''' <summary>
    ''' With esPadre False it collects the node if it matches, and the node itself for each child
    ''' that matches. With esPadre True it removes leaves that don't match. In both modes it
    ''' recurses into every child.
    ''' </summary>
    Private Sub RecorrerArbolBusqueda(tnd As TreeNode, cadena As String, esPadre As Boolean)

        Dim cat As Categoria = DirectCast(tnd.Tag, Categoria)
        If cat.Descripcion.ToLower().Contains(cadena) Then
            If esPadre = False Then
                Me.lstNodos.Add(tnd)
            End If
        Else
            If esPadre = True Then
                If tnd.Nodes.Count = 0 Then
                    tnd.Remove()
                End If
            End If
        End If
        If tnd.Nodes.Count > 0 Then
            For Each temp As TreeNode In tnd.Nodes

                If temp IsNot Nothing Then
                    Dim categoriaTemp As Categoria = DirectCast(temp.Tag, Categoria)
                    If categoriaTemp.Descripcion.ToLower().Contains(cadena) Then
                        If esPadre = False Then
                            Me.lstNodos.Add(tnd)
                        End If
                    Else
                        If esPadre = True Then
                            If temp.Nodes.Count = 0 Then
                                temp.Remove()
                            End If
                        End If
                    End If

                    RecorrerArbolBusqueda(temp, cadena, esPadre)
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' The search box turns yellow while it has focus and white again when it loses focus.
    ''' </summary>
    Private Sub txtBuscar_GotFocus(sender As Object, e As EventArgs) Handles txtBuscar.GotFocus
        sender.BackColor = Color.Yellow
    End Sub

    Private Sub txtBuscar_LostFocus(sender As Object, e As EventArgs) Handles txtBuscar.LostFocus
        sender.BackColor = Color.White
    End Sub

    Private Sub txtBuscar_KeyPress(sender As Object, e As KeyPressEventArgs) Handles txtBuscar.KeyPress
        ' Enter runs the search as the button does; Nothing is passed because cmdBuscar_Click
        ' never reads its event arguments.
        If e.KeyChar = ControlChars.Cr Then
            cmdBuscar_Click(cmdBuscar, Nothing)
        End If
    End Sub

    ''' <summary>
    ''' Clears both answer boxes, restores the heading text and hides the not-found label; the
    ''' search box and the tree are left as they are.
    ''' </summary>
    Private Sub LimpiarFormulario()
        txtRespuestaCliente.Text = ""
        txtRespuestaTexto.Text = ""

        lblPregunta.Text = "Arbol de Ayuda"
        lblNoEncontrado.Visible = False
    End Sub

    Private Sub cmd_Salir_Click(sender As Object, e As EventArgs) Handles cmd_Salir.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Data each tree node carries in its Tag: its id, parent id, description, position,
    ''' user-answer id, and audio and text ids, which hold -1 when absent.
    ''' </summary>
    Public Class Categoria
        Public Sub New(_IdCategoria As Integer, _IdCategoriaPadre As Integer, _Descripcion As String, _
                       _Posicion As Integer, _idRespuesta As Integer, _idAudio As Integer, _idTexto As Integer)
            Me.IdCategoria = _IdCategoria
            Me.IdCategoriaPadre = _IdCategoriaPadre
            Me.Descripcion = _Descripcion
            Me.Posicion = _Posicion
            Me.idRespuesta = _idRespuesta
            Me.idAudio = _idAudio
            Me.idTexto = _idTexto

        End Sub

        Public Property IdCategoria() As Int32
            Get
                Return Me.m_IdCategoria
            End Get
            Set
                Me.m_IdCategoria = Value
            End Set
        End Property
        Private m_IdCategoria As Int32

        Public Property IdCategoriaPadre() As Int32
            Get
                Return Me.m_IdCategoriaPadre
            End Get
            Set
                Me.m_IdCategoriaPadre = Value
            End Set
        End Property
        Private m_IdCategoriaPadre As Int32

        Public Property Descripcion() As String
            Get
                Return Me.m_Descripcion
            End Get
            Set
                Me.m_Descripcion = Value
            End Set
        End Property
        Private m_Descripcion As String

        Public Property Posicion() As Int32
            Get
                Return Me.m_Posicion
            End Get
            Set
                Me.m_Posicion = Value
            End Set
        End Property
        Private m_Posicion As Int32

        Public Property idRespuesta() As Int32
            Get
                Return Me.idRep
            End Get
            Set
                Me.idRep = Value
            End Set
        End Property
        Private idRep As Int32
        Public Property idAudio() As Int32
            Get
                Return Me._idAudio
            End Get
            Set(ByVal value As Int32)
                Me._idAudio = value
            End Set
        End Property
        Private _idAudio As Int32
        Public Property idTexto() As Int32
            Get
                Return Me._idTexto
            End Get
            Set(ByVal value As Int32)
                Me._idTexto = value
            End Set
        End Property
        Private _idTexto As Int32

    End Class

    ''' <summary>
    ''' Restores the full tree after a search. It reloads the tables with the availability chosen in
    ''' Load and rebuilds the tree, discarding the search results held in Respuesta.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        LimpiarFormulario()
        trvEnlaces.Nodes.Clear()
        CargarTablas()
        CargarArbol(0, Nothing)
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' The answer text is passed to Process.Start, so the shell opens it as a file, address or
        ' program; nothing happens when the box is empty.
        If txtRespuestaCliente.Text.Length > 0 Then
            Process.Start(txtRespuestaCliente.Text)
        End If
    End Sub

    Private Sub frmArbol_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Clearing the shared instance lets the next Instance call create a new form instead of
        ' activating a closed one.
        _Instance = Nothing
    End Sub

End Class
