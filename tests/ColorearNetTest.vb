<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ColorearNetTest
    <Fact>
    Public Sub CambiarColorLetra_RecoloursOnlyTheLabelsDirectlyInThePanel()
        ' Only etiqueta sits directly in panel, and anidada is one level down inside interior. The
        ' test can then tell direct children from nested ones, while boton shows that controls
        ' other than labels keep their colour.
        Dim panel As New Panel(), interior As New Panel()
        Dim etiqueta As New Label(), anidada As New Label(), boton As New Button()
        panel.Controls.AddRange(New Control() {etiqueta, interior, boton})
        interior.Controls.Add(anidada)
        Dim antes As Color = anidada.ForeColor

        Call New ColorearNet(Nothing, "D", "P", "ArbolAyuda - ArbolAyuda.frmArbol").CambiarColorLetra(panel, Color.Red)

        Assert.Equal(Color.Red, etiqueta.ForeColor)
        Assert.Equal(antes, anidada.ForeColor)
        Assert.NotEqual(Color.Red, boton.ForeColor)
    End Sub
End Class
