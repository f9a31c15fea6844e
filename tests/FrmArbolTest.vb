Imports System.Data.OleDb

Public Class FrmArbolTest
    Implements IDisposable
    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts from help and station
    ''' databases that CrearBases has just emptied and refilled. Tests share these files and PATH,
    ''' which is why the assembly turns off parallel tests.
    ''' </summary>
    Private ReadOnly ayuda As OleDbConnection = CrearBases()
    Private ReadOnly formularios As New List(Of Form)

    ''' <summary>
    ''' Shows a new frmArbol and records it, so that Dispose closes it when the test ends.
    ''' </summary>
    Private Function Mostrar() As frmArbol
        Dim formulario As New frmArbol()
        formularios.Add(formulario)
        formulario.Show()
        ' What earlier forms left behind is finalised now, not while a test counts connections.
        GC.Collect()
        GC.WaitForPendingFinalizers()
        Return formulario
    End Function

    ''' <summary>
    ''' Closes and disposes every form the test showed, so that no form and none of its connections
    ''' outlive the test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        For Each formulario As Form In formularios
            formulario.Close()
            formulario.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub Start_ShowsTheTreeOfTheDatabaseAndFillsTheWorkingArea()
        Dim formulario = Mostrar()

        ' Rows of another idTipoBase or idRecurso, and a row whose parent is missing, stay out.
        Assert.Equal({"Clientes", "Clientes/Alta de cliente", "Facturas", "Facturas/Facturas pendientes"}, Ramas(formulario))
        ' Bounds must equal the working area, location included, so the form sits at the area's
        ' corner and covers all of it.
        Assert.Equal(Screen.PrimaryScreen.WorkingArea, formulario.Bounds)
        ' The tree keeps its designed share of the form's width (415 of 1008 and the borders).
        Assert.InRange(Buscar(Of TreeView)(formulario, "trvEnlaces").Width / formulario.Width, 0.4, 0.42)
    End Sub

    <Fact>
    Public Sub SelectingATopic_ShowsItsTitleHelpTextAndReply()
        Dim formulario = Mostrar()
        Dim arbol = Buscar(Of TreeView)(formulario, "trvEnlaces")
        Dim titulo = Buscar(Of Label)(formulario, "lblPregunta")
        Dim texto = Buscar(Of TextBox)(formulario, "txtRespuestaTexto")
        Dim respuesta = Buscar(Of TextBox)(formulario, "txtRespuestaCliente")
        Dim conexiones As Integer = Abiertas()

        arbol.SelectedNode = arbol.Nodes(1)
        Assert.Equal("Arbol de Ayuda", titulo.Text)

        ' IdTexto 21 and IdAudio 5 differ: the help text is IdTexto's.
        arbol.SelectedNode = arbol.Nodes(0).Nodes(0)
        Assert.Equal("Alta de cliente", titulo.Text)
        Assert.Equal("Como dar de alta", texto.Text)
        ' Alta de cliente's row holds 0 where Clientes holds 10, the key whose TextoWebTraducido
        ' row leads through 40 to the reply. With no reply the box is expected to be empty and
        ' black.
        Assert.Equal("", respuesta.Text)
        Assert.Equal(Color.Black, respuesta.ForeColor)

        ' An IdTexto with no IdAudio.
        arbol.SelectedNode = arbol.Nodes(0)
        Assert.Equal("Clientes", titulo.Text)
        ' IdTexto 20 leads to the two rows of id 30, and their texts are joined in order: "Texto
        ' de ayuda. " followed by "Segunda parte.".
        Assert.Equal("Texto de ayuda. Segunda parte.", texto.Text)
        Assert.Equal("https://ayuda.invalid/clientes", respuesta.Text)
        Assert.Equal(Color.DarkRed, respuesta.ForeColor)

        arbol.SelectedNode = arbol.Nodes(1)
        Assert.Equal("Facturas", titulo.Text)
        ' Facturas has a NULL IdTexto and a 0 reply key, so both boxes are expected to be empty.
        Assert.Equal("", texto.Text)
        Assert.Equal("", respuesta.Text)
        Assert.Equal(conexiones, Abiertas())
    End Sub

    <Fact>
    Public Sub Search_ShowsTheMatchesWithTheirAncestorsAndVerModificacionesBringsTheTreeBack()
        Dim formulario = Mostrar()
        Dim caja = Buscar(Of TextBox)(formulario, "txtBuscar")
        Dim boton = Buscar(Of Button)(formulario, "cmdBuscar")
        Dim noEncontrado = Buscar(Of Label)(formulario, "lblNoEncontrado")
        Dim arbol = Buscar(Of TreeView)(formulario, "trvEnlaces")
        Dim respuesta = Buscar(Of TextBox)(formulario, "txtRespuestaCliente")
        Dim conexiones As Integer = Abiertas()

        ' Upper-case ALTA is expected to find Alta de cliente, so the search must ignore letter
        ' case. The match shows under its ancestor Clientes.
        caja.Text = "ALTA"
        boton.PerformClick()
        Assert.Equal({"Clientes", "Clientes/Alta de cliente"}, Ramas(formulario))
        Assert.False(noEncontrado.Visible)
        ' An ancestor of a match, and then a match, keep their reply.
        arbol.SelectedNode = arbol.Nodes(0).Nodes(0)
        arbol.SelectedNode = arbol.Nodes(0)
        Assert.Equal("https://ayuda.invalid/clientes", respuesta.Text)
        ' Here the match is the top-level node itself, which has no ancestor above it.
        caja.Text = "Clientes"
        boton.PerformClick()
        arbol.SelectedNode = arbol.Nodes(0)
        Assert.Equal("https://ayuda.invalid/clientes", respuesta.Text)

        caja.Text = "pendientes"
        ' Reflection reaches the protected OnKeyPress, raising KeyPress with character 13. This
        ' checks that Enter in the box runs the search the way the button does.
        GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(caja, {New KeyPressEventArgs(ChrW(13))})
        Assert.Equal({"Facturas", "Facturas/Facturas pendientes"}, Ramas(formulario))

        caja.Text = "ninguno"
        boton.PerformClick()
        Assert.Empty(Ramas(formulario))
        Assert.True(noEncontrado.Visible)

        ' An empty search text is expected to leave the not-found label showing.
        caja.Text = ""
        boton.PerformClick()
        Assert.True(noEncontrado.Visible)

        Buscar(Of Button)(formulario, "Button1").PerformClick()
        ' Button1 is expected to restore the full tree of four paths and to hide the label.
        Assert.Equal(4, Ramas(formulario).Length)
        Assert.False(noEncontrado.Visible)
        Assert.Equal(conexiones, Abiertas())
    End Sub

    <Fact>
    Public Sub IrALaDireccion_OpensTheReply()
        ' An xdg-open of the test's own first on PATH writes down its argument.
        Dim carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "ArbolAyudaAbrir")
        Dim marca As String = IO.Path.Combine(carpeta, "abierto")
        Dim ruta As String = Environment.GetEnvironmentVariable("PATH")
        ' The script writes to a .parte file and then renames it. The marker therefore appears
        ' only when it is complete, and Esperar never reads half a line.
        ProgramaPropio(carpeta, "xdg-open", "echo ""$1"" > """ & marca & ".parte"" && mv """ & marca & ".parte"" """ & marca & """")
        ' Removes the marker left by an earlier run, so that only this click can create it.
        IO.File.Delete(marca)
        Dim formulario = Mostrar()
        Dim arbol = Buscar(Of TreeView)(formulario, "trvEnlaces")
        arbol.SelectedNode = arbol.Nodes(1)
        arbol.SelectedNode = arbol.Nodes(0)

        ' A reply holding "://" goes through Process.Start to xdg-open, and the test's own script
        ' is the first one on PATH.
        Buscar(Of Button)(formulario, "Button2").PerformClick()
        ' PATH can be restored here because the Process.Start call has already looked up xdg-open.
        ' The script itself finishes in the background, which is why Esperar follows.
        Environment.SetEnvironmentVariable("PATH", ruta)

        Esperar(Function() IO.File.Exists(marca))
        Assert.Equal("https://ayuda.invalid/clientes", IO.File.ReadAllText(marca).Trim())
    End Sub

    <Fact>
    Public Sub Restrictions_DisableTheButtonOfTheStationUntilTheRowIsGone()
        ' The third value is disk C and machine M1 joined, the station that CrearBases writes to
        ' EstacionTrabajo. The last value names the control to restrict.
        Ejecutar(ayuda, "INSERT INTO rvr_cartera_restrcccion VALUES('ArbolAyuda ','frmArbol','CM1','cmdBuscar')")
        Dim formulario = Mostrar()
        Dim colores As New ColorearNet(ayuda, "C", "M1", Llamador)

        Assert.False(Buscar(Of Button)(formulario, "cmdBuscar").Enabled)
        ' Button1 is not named in any row, so it stays enabled.
        Assert.True(Buscar(Of Button)(formulario, "Button1").Enabled)
        Assert.False(colores.ObtenerRestriccionModificar("frmArbol"))

        Ejecutar(ayuda, "DELETE FROM rvr_cartera_restrcccion")
        ' After the row is deleted, applying the restrictions again must re-enable cmdBuscar. The
        ' rows are read on each call rather than kept from the first one.
        colores.AplicarRestricciones(formulario)
        Assert.True(Buscar(Of Button)(formulario, "cmdBuscar").Enabled)
        Assert.True(colores.ObtenerRestriccionModificar("frmArbol"))

        ' A caller whose name holds "campos" is restricted on the object Ficha_Campos.
        Ejecutar(ayuda, "INSERT INTO rvr_cartera_restrcccion VALUES('Fichas ','Ficha_Campos','CM1','cmdBuscar')")
        Assert.False(New ColorearNet(ayuda, "C", "M1", "Fichas - Campos").ObtenerRestriccionModificar("frmArbol"))
    End Sub

    <Fact>
    Public Sub HostedOpen_TranslatesAndShowsTheTreeOfTheCallersTipoBaseInOneWindow()
        ' The caller's database copies the help schema and adds two Traducciones rows: Buscar
        ' becomes Search, and the form's title becomes Help tree.
        Dim llamador = CrearBase(Application.StartupPath & "/DTPDTP.accdb", "ArbolAyuda.sql", "INSERT INTO Traducciones VALUES('Buscar','Search'),('frmArbol','Help tree')")
        Dim tamaño As New RedimensionarNet(llamador, "C", "M1")
        Dim formulario = frmArbol.Instance(llamador, "C", "M1", tamaño, "en")
        formularios.Add(formulario)
        formulario.Show()

        Assert.Equal("Help tree", formulario.Text)
        Assert.Equal("Search", Buscar(Of Button)(formulario, "cmdBuscar").Text)
        ' Salir has no Traducciones row, so its text stays as designed.
        Assert.Equal("Salir", Buscar(Of Button)(formulario, "cmd_Salir").Text)
        ' Only the row with idTipoBase 2, DTP_DTP, is expected in the tree.
        Assert.Equal({"Base DTP"}, Ramas(formulario))
        ' While the form is open, Instance returns that same form, even when called with another
        ' language argument.
        Assert.Same(formulario, frmArbol.Instance(llamador, "C", "M1", tamaño, Traducido_))

        Buscar(Of Button)(formulario, "cmd_Salir").PerformClick()
        Dim nuevo = frmArbol.Instance(llamador, "C", "M1", tamaño, Traducido_)
        formularios.Add(nuevo)
        nuevo.Show()
        Assert.NotSame(formulario, nuevo)
        ' After cmd_Salir closes the form, Instance builds a new one. With Traducido_ as the
        ' argument, its texts stay untranslated.
        Assert.Equal("Buscar", Buscar(Of Button)(nuevo, "cmdBuscar").Text)
    End Sub

    <Fact>
    Public Sub SearchBox_TurnsYellowWithTheFocus()
        Dim formulario = Mostrar()
        Dim caja = Buscar(Of TextBox)(formulario, "txtBuscar")

        caja.Focus()
        ' The box is expected to turn yellow while it has the focus and back to white once the
        ' tree takes it.
        Assert.Equal(Color.Yellow, caja.BackColor)
        Buscar(Of TreeView)(formulario, "trvEnlaces").Focus()
        Assert.Equal(Color.White, caja.BackColor)
    End Sub
End Class
