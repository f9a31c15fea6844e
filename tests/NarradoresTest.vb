Imports System.Data.OleDb

''' <summary>
''' The narrators, with an espeak-ng of the test's own first on PATH that writes down what it is
''' given to speak, a file each time.
''' </summary>
Public Class NarradoresTest
    Implements IDisposable
    Private ReadOnly ayuda As OleDbConnection = CrearBases()
    Private ReadOnly carpeta As String = IO.Path.Combine(IO.Path.GetTempPath(), "ArbolAyudaVoz")
    ''' <summary>
    ''' The copy of node 7's help text that NarradorTexto keeps under Temp.
    ''' </summary>
    Private ReadOnly copia As String = Application.StartupPath & "/Temp/7.act"
    Private ReadOnly ruta As String = Environment.GetEnvironmentVariable("PATH")

    Public Sub New()
        ' $0 is the script's own path and $$ its process id, so each run writes a file of its own.
        ' Renaming .parte to .dicho makes a text visible only when complete.
        ProgramaPropio(carpeta, "espeak-ng", "cat > ""$0.$$.parte"" && mv ""$0.$$.parte"" ""$0.$$.dicho""")
        For Each archivo As String In IO.Directory.GetFiles(carpeta, "*.dicho")
            IO.File.Delete(archivo)
        Next
        ' leido is left to its column default. The test expects it to read 0 before anything is
        ' spoken.
        Ejecutar(ayuda, "INSERT INTO Acceso(id_nodo, texto_ayuda) VALUES(7,'Texto hablado')")
        ' Deleting the copy forces the next NarradorTexto to write it afresh.
        IO.File.Delete(copia)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("PATH", ruta)
    End Sub

    ''' <summary>
    ''' What was spoken, once something was, and a moment later.
    ''' </summary>
    Private Function Dicho() As String()
        Esperar(Function() IO.Directory.GetFiles(carpeta, "*.dicho").Length > 0)
        ' The pause lets a second, unwanted utterance appear too, so the exact-array asserts can
        ' catch it.
        Threading.Thread.Sleep(300)
        Return Array.ConvertAll(IO.Directory.GetFiles(carpeta, "*.dicho"), AddressOf IO.File.ReadAllText)
    End Function

    Private Function Leido() As Object
        Using lector = New ConexionNet(ayuda).ConsultaBD("SELECT leido FROM Acceso WHERE id_nodo=7")
            lector.Read()
            Return lector.Item(0)
        End Using
    End Function

    <Fact>
    Public Sub NarradorId_SpeaksTheText()
        ' The empty text is expected to produce no espeak-ng run at all, so only Hola is recorded.
        Call New NarradorId("").Reproducir()
        Call New NarradorId("Hola").Reproducir()
        Assert.Equal({"Hola"}, Dicho())
    End Sub

    <Fact>
    Public Sub NarradorTexto_LoadsTheHelpTextKeepsACopyAndMarksItReadWhenSpoken()
        Dim narrador As New NarradorTexto("7")
        Assert.Equal("Texto hablado", IO.File.ReadAllText(copia))
        ' SQLite returns its integers as Int64, so the expected value must be 0L and not 0.
        Assert.Equal(0L, Leido())

        narrador.Reproducir()
        Assert.Equal({"Texto hablado"}, Dicho())
        Assert.Equal(1L, Leido())
    End Sub

    <Fact>
    Public Sub NarradorTexto_ReadsACopyUnder90DaysOldAndReloadsAnOlderOne()
        Dim primero As New NarradorTexto("7")
        Ejecutar(ayuda, "UPDATE Acceso SET texto_ayuda='Texto nuevo'")

        ' The copy is under 90 days old, so the old text is spoken and the updated row is ignored.
        Call New NarradorTexto("7").Reproducir()
        Assert.Equal({"Texto hablado"}, Dicho())

        ' Mono takes a file's creation time from its last write.
        IO.File.SetLastWriteTime(copia, Date.Now.AddDays(-91))
        ' At 91 days the copy counts as too old, so it is rewritten from the row.
        Dim recargado As New NarradorTexto("7")
        Assert.Equal("Texto nuevo", IO.File.ReadAllText(copia))
    End Sub

    <Fact>
    Public Sub NarradorTexto_AnIdWithNoRowWritesNoCopyAndAnEmptyIdSpeaksNothing()
        Dim sinFila As New NarradorTexto("8")
        Assert.False(IO.File.Exists(Application.StartupPath & "/Temp/8.act"))

        Call New NarradorTexto("").Reproducir()
        ' NarradorId gives Dicho something to wait for. The single Nada then shows that the empty
        ' id spoke nothing.
        Call New NarradorId("Nada").Reproducir()
        Assert.Equal({"Nada"}, Dicho())
    End Sub
End Class
