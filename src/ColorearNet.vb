' Applies a colour scheme and access restrictions to a Windows Forms form. Colour settings are
' read from the database as "R|G|B" strings and cached in fields. ColorearFormulario and
' ColoreaBucle walk the control tree recursively, colouring each control by its type, name and
' nesting depth. While walking, they enable buttons and disable any button or DateTimePicker
' listed as restricted for the caller context, object and disk, and collect control texts
' containing "sql". ColorearFormulario loads the restriction list and then the colours before
' walking, so that order must be kept; the remaining members read or write related tables through
' the same shared connection.
Imports System.Data.OleDb
Imports System.Text.RegularExpressions
Imports Resources
Public Class ColorearNet

    ''' <summary>
    ''' Each colour field holds a "R|G|B" string that Extraercoloresctx fills from one database row.
    ''' The field is Nothing until that load runs, and holds "0" when the column was NULL.
    ''' </summary>
    Dim ColorPadre As String
    Dim ColorHijo As String
    Dim Colornieto As String
    Dim colorbisnieto As String
    Dim ColorTextbox As String
    Dim ColorFondoBoton As String
    Dim Colorletra1 As String
    Dim ColorZoom1 As String
    Dim ColorZoom2 As String
    Dim ColorZoom3 As String
    Dim ColorZoom4 As String
    Dim Color_Barras As String
    Dim Color_Foco As String
    Dim Color_Resalto As String
    Dim Color_MarcoBoton As String
    ''' <summary>
    ''' Collects control and column texts that contain "sql". GuardaValorColumnas appends to it and
    ''' guardaContextosCsq writes it to CXC_Csqs.
    ''' </summary>
    Dim listaContextoCsq As New List(Of String)
    Dim Conexion As OleDbConnection
    Dim NombreDisco As String
    Dim Procedimiento As String
    Dim NombreLlamador As String
    ''' <summary>
    ''' When False, every control visited during colouring also passes through RecogerTextos. The
    ''' constructor sets it to False, so text harvesting runs on every colouring pass.
    ''' </summary>
    Dim coloracion As Boolean = True

    Dim indicecol As Long
    ''' <summary>
    ''' Names of controls to disable, read from the "Elemento" column. The list is reloaded by
    ''' AplicarRestricciones and ColorearFormulario before each tree walk, and
    ''' AplicarRestriccionesHijos reads whatever list is loaded at that moment.
    ''' </summary>
    Dim listaContextoObjetosRestriccion As List(Of String)
    ''' <summary>
    ''' The caller name chooses the restriction context and the "Ficha_Campos" override. The disk
    ''' and procedure are concatenated into the Disco value for restriction queries and index
    ''' updates.
    ''' </summary>
    Public Sub New(ByVal Conexion As OleDbConnection, ByVal disco As String, ByVal proc As String, ByVal llamador As String)
        NombreLlamador = llamador
        Me.Conexion = Conexion
        Me.NombreDisco = disco
        Me.Procedimiento = proc
        ' Overrides the True field initializer, which turns text harvesting on for every later
        ' colouring call.
        Me.coloracion = False
    End Sub

    ''' <summary>
    ''' Every colour property follows the same pattern: it splits the stored string on "|" and
    ''' builds an opaque colour from the first three parts. Any failure falls back to a fixed
    ''' default colour.
    ''' </summary>
    Public ReadOnly Property ObtenerColorPadre() As Color
        Get
            Try
                ' Split replaces this array with its own result, so the declared size has no
                ' effect.
                Dim sColorArray(3) As String
                sColorArray = Split(ColorPadre, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.WhiteSmoke
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorHijo() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(ColorHijo, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property


    Public ReadOnly Property ObtenercolorNieto() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(Colornieto, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.DarkGray
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorBisNieto() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(colorbisnieto, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.WhiteSmoke
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorTextBox() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(ColorTextbox, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.White
            End Try
        End Get
    End Property
    Public ReadOnly Property ObtenercolorFondoBoton() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(ColorFondoBoton, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.White
            End Try
        End Get
    End Property
    Public ReadOnly Property Obtenercolorletra() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(Colorletra1, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.Black
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorZoom1() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(ColorZoom1, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorZoom2() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(ColorZoom2, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorZoom3() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(ColorZoom3, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenercolorZoom4() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(ColorZoom4, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Barras() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(Color_Barras, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.Gray
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Foco() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(Color_Foco, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.Yellow
            End Try
        End Get
    End Property

    Public ReadOnly Property ObtenerColor_Resalto() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(Color_Resalto, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.Yellow
            End Try
        End Get
    End Property

    ''' <summary>
    ''' The parsed border colour is applied to button FlatAppearance borders during colouring.
    ''' </summary>
    Public ReadOnly Property ObtenerColor_MarcoBoton() As Color
        Get
            Try
                Dim sColorArray(3) As String
                sColorArray = Split(Color_MarcoBoton, "|")
                Return Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
            Catch ex As Exception
                Return Color.Silver
            End Try
        End Get
    End Property
    ''' <summary>
    ''' Fixed at 1, so colours are always loaded for index 1 and AumentarIndicecol always counts
    ''' from 1.
    ''' </summary>
    Public Function ObtenerIndicecol() As Integer
        Return 1
    End Function
    ''' <summary>
    ''' Reads one settings row and copies its fifteen colour columns into the fields. Any error is
    ''' swallowed, which leaves the fields as they were, so the properties then return their
    ''' defaults.
    ''' </summary>
    Private Sub Extraercoloresctx(iOk As Integer)
        Dim vSql As String
        Dim dtrDM As OleDbCommand = New OleDbCommand
        Dim dtrDR As OleDbDataReader = Nothing
        Try
            ' The key is appended to the resource text as a literal, not passed as a parameter.
            vSql = StringTable.GetString(47) & iOk
            dtrDM = New OleDbCommand(vSql, Me.Conexion)
            dtrDR = dtrDM.ExecuteReader()
            If dtrDR.Read Then
                ' A Select with only Case Else assigns the same columns for every key value.
                Select Case iOk
                    Case Else
                        ' A NULL column stores 0, which becomes the string "0". Later parsing of
                        ' "0" fails on index 1, so the defaults are used.
                        Me.ColorPadre = IIf(IsDBNull(dtrDR.Item("ColorFormularios")) = True, 0, dtrDR.Item("ColorFormularios"))
                        Me.ColorHijo = IIf(IsDBNull(dtrDR.Item("Color_Hijos")) = True, 0, dtrDR.Item("Color_Hijos"))
                        Me.Colornieto = IIf(IsDBNull(dtrDR.Item("Color_Nietos")) = True, 0, dtrDR.Item("Color_Nietos"))
                        Me.colorbisnieto = IIf(IsDBNull(dtrDR.Item("ColorBisNietos")) = True, 0, dtrDR.Item("ColorBisNietos"))
                        Me.ColorTextbox = IIf(IsDBNull(dtrDR.Item("ColorCajas")) = True, 0, dtrDR.Item("ColorCajas"))
                        Me.Colorletra1 = IIf(IsDBNull(dtrDR.Item("ColorLetra")) = True, 0, dtrDR.Item("ColorLetra"))
                        Me.ColorFondoBoton = IIf(IsDBNull(dtrDR.Item("ColorBotones")) = True, 0, dtrDR.Item("ColorBotones"))
                        Me.ColorZoom1 = IIf(IsDBNull(dtrDR.Item("ColorZoom1")) = True, 0, dtrDR.Item("ColorZoom1"))
                        Me.ColorZoom2 = IIf(IsDBNull(dtrDR.Item("ColorZoom2")) = True, 0, dtrDR.Item("ColorZoom2"))
                        Me.ColorZoom3 = IIf(IsDBNull(dtrDR.Item("ColorZoom3")) = True, 0, dtrDR.Item("ColorZoom3"))
                        Me.ColorZoom4 = IIf(IsDBNull(dtrDR.Item("ColorZoom4")) = True, 0, dtrDR.Item("ColorZoom4"))
                        Me.Color_Barras = IIf(IsDBNull(dtrDR.Item("Color_Barras")) = True, 0, dtrDR.Item("Color_Barras"))
                        Me.Color_Foco = IIf(IsDBNull(dtrDR.Item("Color_FocoRegistros")) = True, 0, dtrDR.Item("Color_FocoRegistros"))
                        Me.Color_Resalto = IIf(IsDBNull(dtrDR.Item("Color_Letras_Resalto")) = True, 0, dtrDR.Item("Color_Letras_Resalto"))
                        Me.Color_MarcoBoton = IIf(IsDBNull(dtrDR.Item("ColorMarcoBoton")) = True, 0, dtrDR.Item("ColorMarcoBoton"))
                End Select
            End If
        Catch ex As Exception

        End Try
        ' Cleanup runs after the Try block, so it also happens when the query failed.
        If dtrDM IsNot Nothing Then dtrDM.Dispose()
        If dtrDR IsNot Nothing Then dtrDR.Close()
    End Sub

    ''' <summary>
    ''' Returns False as soon as any restriction row matches the context, object and disk, and True
    ''' otherwise. An empty result therefore allows modification.
    ''' </summary>
    Public Function ObtenerRestriccionModificar(formulario As String) As Boolean
        Dim resultadoSQL As Boolean = True

        Dim consultaSQL As String = ""
        Dim contexto = Me.NombreLlamador
        ' Any caller whose name contains "campos" in any letter case is checked against the shared
        ' object name "Ficha_Campos" instead of the form passed in.
        If LCase(Me.NombreLlamador).Contains(LCase("campos")) Then
            formulario = "Ficha_Campos"
        End If
        ' Keeps the text before the first hyphen, including any trailing space. For example,
        ' "Clientes - Alta" gives the context "Clientes ".
        If Me.NombreLlamador.Contains(" - ") Then
            contexto = Me.NombreLlamador.Split("-"c)(0)
        End If
        consultaSQL = "SELECT * FROM rvr_cartera_restrcccion where Contexto=? and Objeto=? and Disco=?"

        Using cmd As OleDbCommand = CrearConsultaRestriccion(consultaSQL, contexto, formulario)
            Using dr As OleDbDataReader = cmd.ExecuteReader()
                ' Only the existence of a row matters here; the row's columns are not read.
                If dr.Read Then
                    resultadoSQL = False
                End If
            End Using
        End Using
        Return resultadoSQL
    End Function
    ''' <summary>
    ''' Returns every "Elemento" value stored for the context, object and disk. These values are
    ''' compared with Control.Name to decide which controls to disable, and no match gives an empty
    ''' list.
    ''' </summary>
    Private Function ObtenerRestriccionesCampos(formulario As String) As List(Of String)
        Dim resultadoSQL As New List(Of String)

        Dim consultaSQL As String = ""
        Dim contexto = Me.NombreLlamador
        If Me.NombreLlamador.Contains(" - ") Then
            contexto = Me.NombreLlamador.Split("-"c)(0)
        End If
        consultaSQL = "Select * From rvr_cartera_restrcccion where Contexto=? and Objeto=? and Disco=?"

        Using cmd As OleDbCommand = CrearConsultaRestriccion(consultaSQL, contexto, formulario)
            Using dr As OleDbDataReader = cmd.ExecuteReader()
                While dr.Read
                    ' The matching is case-sensitive, because List.Contains compares the names
                    ' exactly.
                    resultadoSQL.Add(dr.Item("Elemento"))
                End While
            End Using
        End Using
        Return resultadoSQL
    End Function
    ''' <summary>
    ''' OleDb ignores parameter names and binds by position, so these three values must be added in
    ''' the same order as the placeholders: Contexto, Objeto, Disco.
    ''' </summary>
    Private Function CrearConsultaRestriccion(consultaSQL As String, contexto As String, formulario As String) As OleDbCommand
        Dim cmd As New OleDbCommand(consultaSQL, Me.Conexion)
        cmd.Parameters.AddWithValue("?", contexto)
        cmd.Parameters.AddWithValue("?", formulario)
        ' The Disco column is compared with the disk and procedure joined with no separator.
        cmd.Parameters.AddWithValue("?", Me.NombreDisco & Me.Procedimiento)
        Return cmd
    End Function
    ''' <summary>
    ''' Only enables and disables controls and does not colour them. It loads the restriction list
    ''' for the form, or for "Ficha_Campos", then walks the whole control tree.
    ''' </summary>
    Public Sub AplicarRestricciones(ByRef form As Form)
        Dim formulario As String = form.Name

        If LCase(Me.NombreLlamador).Contains(LCase("campos")) Then
            formulario = "Ficha_Campos"
        End If
        ' Must run before the loop, because AplicarRestriccionesHijos reads this field during
        ' recursion.
        Me.listaContextoObjetosRestriccion = ObtenerRestriccionesCampos(formulario)
        For Each cntrl As Control In form.Controls
            ' An error in any statement of this iteration is skipped and execution continues with
            ' the next statement. The handler is reset at the end of each iteration.
            On Error Resume Next
            ' The children of these three named controls are not visited. The controls themselves
            ' still pass through the button and date checks below.
            If cntrl.Name <> "button2" And cntrl.Name <> "splitContainer1" And cntrl.Name <> "splitContainer2" Then

                ' Children are processed before their parent.
                If (cntrl.HasChildren) Then
                    Me.AplicarRestriccionesHijos(cntrl)
                End If
            End If
            ' Buttons are re-enabled first and then disabled only when listed, so removing a
            ' restriction row takes effect on the next call.
            If TypeOf cntrl Is Button Then
                cntrl.Enabled = True
                If listaContextoObjetosRestriccion.Contains(cntrl.Name) Then
                    cntrl.Enabled = False
                End If
            End If
            ' DateTimePickers are only ever disabled here; one that was disabled stays disabled
            ' after its restriction is removed.
            If TypeOf cntrl Is DateTimePicker Then
                If listaContextoObjetosRestriccion.Contains(cntrl.Name) Then
                    cntrl.Enabled = False
                End If
            End If
            On Error GoTo 0
        Next
    End Sub
    ''' <summary>
    ''' Uses the same per-control rules as AplicarRestricciones for nested controls and assumes the
    ''' restriction list is already loaded.
    ''' </summary>
    Public Sub AplicarRestriccionesHijos(ByRef form As Control)
        For Each cntrl As Control In form.Controls
            On Error Resume Next
            If cntrl.Name <> "button2" And cntrl.Name <> "splitContainer1" And cntrl.Name <> "splitContainer2" Then

                If (cntrl.HasChildren) Then
                    Me.AplicarRestriccionesHijos(cntrl)
                End If
            End If
            If TypeOf cntrl Is Button Then
                cntrl.Enabled = True
                If listaContextoObjetosRestriccion.Contains(cntrl.Name) Then
                    cntrl.Enabled = False
                End If
            End If
            If TypeOf cntrl Is DateTimePicker Then
                If listaContextoObjetosRestriccion.Contains(cntrl.Name) Then
                    cntrl.Enabled = False
                End If
            End If
            On Error GoTo 0
        Next
    End Sub
    ''' <summary>
    ''' Walks the top-level controls: it descends first, then picks a colour string by control type
    ''' and name and applies it as a back or fore colour. Along the way it applies button and date
    ''' restrictions, loads the header image and harvests texts.
    ''' </summary>
    Public Sub ColorearFormulario(ByRef form As Form)
        Dim formulario As String = form.Name

        If LCase(Me.NombreLlamador).Contains(LCase("campos")) Then
            formulario = "Ficha_Campos"
        End If
        ' Restrictions and colours must be loaded before the loop, because every branch below
        ' parses the colour fields.
        Me.listaContextoObjetosRestriccion = ObtenerRestriccionesCampos(formulario)
        ' Always loads colour row 1, because ObtenerIndicecol returns 1.
        Extraercoloresctx(Me.ObtenerIndicecol())

        Dim sColorArray(3) As String
        Dim sColorBorder(3) As String
        ' Parsed once and reused for every button border on this level.
        sColorBorder = Split(Me.Color_MarcoBoton, "|")

        For Each cntrl As Control In form.Controls

            On Error Resume Next
            ' The children of these three named controls keep their designer colours, because no
            ' recursion happens for them.
            If cntrl.Name <> "button2" And cntrl.Name <> "splitContainer1" And cntrl.Name <> "splitContainer2" Then

                If (cntrl.HasChildren) Then
                    ' Starts at depth 2, so panels nested directly in a top-level container take
                    ' the child colour. Deeper levels take the grandchild colour and then the
                    ' great-grandchild colour.
                    Me.ColoreaBucle(cntrl, 2)
                End If
            End If
            ' A control whose Tag contains "ignorecolor" is left uncoloured and unrestricted, and
            ' its text is not harvested. Its children are still visited by the recursion above.
            If Not cntrl.Tag.ToString.Contains("ignorecolor") Then
                ' At the top level only, a container named with "splitter" takes the child colour
                ' and one named with "panel" takes the bar colour; any other container takes the
                ' form colour.
                If TypeOf cntrl Is Panel Or TypeOf cntrl Is GroupBox Then
                    If InStr(LCase(cntrl.Name), ("splitter")) > 0 Then
                        sColorArray = Split(Me.ColorHijo, "|")
                    Else
                        If InStr(LCase(cntrl.Name), ("panel")) > 0 Then
                            sColorArray = Split(Me.Color_Barras, "|")
                        Else
                            sColorArray = Split(Me.ColorPadre, "|")
                        End If
                    End If
                Else

                    ' For input-style controls, the textbox colour is used as the BackColor
                    ' further below.
                    If (TypeOf cntrl Is TextBox Or TypeOf cntrl Is ListBox Or TypeOf cntrl Is ComboBox Or TypeOf cntrl Is ProgressBar Or TypeOf cntrl Is MaskedTextBox Or TypeOf cntrl Is NumericUpDown) Then
                        sColorArray = Split(Me.ColorTextbox, "|")
                    Else
                        ' For these controls the letter colour is used as the ForeColor, not as
                        ' the BackColor.
                        If TypeOf cntrl Is Label Or TypeOf cntrl Is CheckBox Or TypeOf cntrl Is RadioButton Or TypeOf cntrl Is TrackBar Then
                            sColorArray = Split(Me.Colorletra1, "|")

                        Else
                            If TypeOf cntrl Is Button Then
                                ' Buttons named exactly "Zoom1" to "Zoom4" get their own zoom
                                ' colour, and every other button gets the button background
                                ' colour.
                                If cntrl.Name = "Zoom1" Then sColorArray = Split(Me.ColorZoom1, "|") Else _
                                                    If cntrl.Name = "Zoom2" Then sColorArray = Split(Me.ColorZoom2, "|") Else _
                                                        If cntrl.Name = "Zoom3" Then sColorArray = Split(Me.ColorZoom3, "|") Else _
                                                            If cntrl.Name = "Zoom4" Then sColorArray = Split(Me.ColorZoom4, "|") _
                                                                                Else sColorArray = Split(Me.ColorFondoBoton, "|")
                                ' Re-enables the button and disables it only when listed, the same
                                ' rule used by AplicarRestricciones.
                                cntrl.Enabled = True
                                If listaContextoObjetosRestriccion.Contains(cntrl.Name) Then
                                    cntrl.Enabled = False
                                End If

                            End If
                        End If
                    End If
                End If
                ' Restriction for date pickers is applied regardless of which colour branch ran.
                If TypeOf cntrl Is DateTimePicker Then
                    If listaContextoObjetosRestriccion.Contains(cntrl.Name) Then
                        cntrl.Enabled = False
                    End If
                End If
                ' A label's ForeColor is set to the letter colour in both branches, and its
                ' BackColor is left unchanged.
                If TypeOf cntrl Is Label Then
                    If cntrl.BackColor = form.BackColor Then
                        cntrl.ForeColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
                    Else
                        cntrl.ForeColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
                    End If
                Else
                    ' A transparent background lets these controls show their container's colour,
                    ' with the letter colour as text.
                    If TypeOf cntrl Is CheckBox Or TypeOf cntrl Is RadioButton Or TypeOf cntrl Is TrackBar Then
                        cntrl.BackColor = Color.Transparent
                        cntrl.ForeColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
                    Else
                        ' Grids only get fixed selection colours; their background is not taken
                        ' from the scheme.
                        If TypeOf cntrl Is DataGridView Then
                            Dim dgv = CType(cntrl, DataGridView)
                            dgv.DefaultCellStyle.SelectionBackColor = Color.LightGray ' filas seleccionadas
                            dgv.DefaultCellStyle.SelectionForeColor = Color.Black 'filas seleccionadas
                        Else
                            ' A MonthCalendar parses two colours of its own: the textbox colour
                            ' for the body and the focus colour for the title bar.
                            If TypeOf cntrl Is MonthCalendar Then
                                Dim calend = CType(cntrl, MonthCalendar)
                                sColorArray = Split(Me.ColorTextbox, "|")
                                calend.BackColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
                                sColorArray = Split(Me.Color_Foco, "|")
                                calend.TitleBackColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))

                            Else
                                ' Picture boxes are made transparent instead of being painted with
                                ' a scheme colour.
                                If TypeOf cntrl Is PictureBox Then
                                    cntrl.BackColor = Color.Transparent
                                Else
                                    ' Any control type not chosen above keeps the array left by
                                    ' the previous iteration, because sColorArray is declared
                                    ' outside the loop. For example, a DateTimePicker that follows
                                    ' a TextBox gets the textbox colour.
                                    cntrl.BackColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
                                    If TypeOf cntrl Is Button Then
                                        Dim boton As Button = CType(cntrl, Button)
                                        boton.FlatAppearance.BorderColor = Color.FromArgb(CInt(sColorBorder(0)), CInt(sColorBorder(1)), CInt(sColorBorder(2)))
                                    Else
                                        If TypeOf cntrl Is PictureBox Then
                                            cntrl.BackColor = Color.Transparent
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                ' Only a picture box named exactly "PictureBox" gets the header image.
                If TypeOf cntrl Is PictureBox Then
                    If cntrl.Name = "PictureBox" Then
                        Dim imagen = CType(cntrl, PictureBox)
                        ' The image is cleared first, so the box stays empty when no row or no
                        ' file is found.
                        imagen.Image = Nothing
                        Dim conClass As ConexionNet = New ConexionNet(Me.Conexion)
                        Dim dr = conClass.ConsultaBD("Select Rutas_accesos.Objeto, Rutas_accesos.ImagenFondo From Rutas_accesos Where (((Rutas_accesos.Aplicacion=""Config Cartera"") AND ((Rutas_accesos.SubMenu)=""Cabeceras""))" & vbCrLf & _
                  "ORDER BY Rutas_accesos.indice;")
                        If dr.Read Then
                            ' Uses the first row ordered by indice and loads the file only if it
                            ' exists under Imagenes\Fondos beside the executable.
                            If IO.File.Exists(Application.StartupPath & "\Imagenes\Fondos\" & dr.Item("ImagenFondo")) Then
                                imagen.Load(Application.StartupPath & "\Imagenes\Fondos\" & dr.Item("ImagenFondo"))
                            End If
                        End If
                        dr.Close()
                    End If

                End If
                ' Harvesting runs after colouring and only for controls not tagged "ignorecolor".
                If Not coloracion Then
                    RecogerTextos(cntrl)
                End If
            End If
            On Error GoTo 0
        Next
    End Sub

    ''' <summary>
    ''' The recursive counterpart of ColorearFormulario for nested controls. The depth decides the
    ''' colour of a container that is not named "panel": 1 uses the parent colour, 2 the child
    ''' colour, 3 the grandchild colour, and 4 or more the great-grandchild colour.
    ''' </summary>
    Private Sub ColoreaBucle(ByRef form As Control, profundidad As Integer)
        Dim sColorArray(3) As String
        Dim sColorBorder(3) As String
        sColorBorder = Split(Me.Color_MarcoBoton, "|")
        Dim color_anterior As String
        Select Case profundidad
            Case 1
                color_anterior = Me.ColorPadre
            Case 2
                color_anterior = Me.ColorHijo
            Case 3
                color_anterior = Me.Colornieto
            Case 4
                color_anterior = Me.colorbisnieto
            ' Any depth beyond 4 reuses the great-grandchild colour, so very deep nesting does not
            ' cycle back to other colours.
            Case Else
                color_anterior = Me.colorbisnieto
        End Select

        For Each cntrl As Control In form.Controls
            On Error Resume Next
            If cntrl.Name <> "button2" And cntrl.Name <> "splitContainer1" And cntrl.Name <> "splitContainer2" Then

                If (cntrl.HasChildren) Then
                    ' Each nested level increments the depth. For example, a GroupBox three
                    ' containers below the form is coloured with depth 3, which is the grandchild
                    ' colour.
                    Me.ColoreaBucle(cntrl, profundidad + 1)
                End If
            End If
            If Not cntrl.Tag.ToString.Contains("ignorecolor") Then
                If TypeOf cntrl Is Panel Or TypeOf cntrl Is GroupBox Then
                    ' Unlike the top level, there is no "splitter" rule here; containers are
                    ' either bar-coloured by name or depth-coloured.
                    If InStr(LCase(cntrl.Name), ("panel")) > 0 Then
                        sColorArray = Split(Me.Color_Barras, "|")
                    Else
                        sColorArray = Split(color_anterior, "|")
                    End If
                Else

                    If (TypeOf cntrl Is TextBox Or TypeOf cntrl Is ListBox Or TypeOf cntrl Is ComboBox Or TypeOf cntrl Is ProgressBar Or TypeOf cntrl Is MaskedTextBox Or TypeOf cntrl Is NumericUpDown) Then
                        sColorArray = Split(Me.ColorTextbox, "|")
                    Else
                        If TypeOf cntrl Is Label Or TypeOf cntrl Is CheckBox Or TypeOf cntrl Is RadioButton Or TypeOf cntrl Is TrackBar Then
                            sColorArray = Split(Me.Colorletra1, "|")
                        Else
                            If TypeOf cntrl Is Button Then
                                If cntrl.Name = "Zoom1" Then sColorArray = Split(Me.ColorZoom1, "|") Else _
                                                    If cntrl.Name = "Zoom2" Then sColorArray = Split(Me.ColorZoom2, "|") Else _
                                                        If cntrl.Name = "Zoom3" Then sColorArray = Split(Me.ColorZoom3, "|") Else _
                                                            If cntrl.Name = "Zoom4" Then sColorArray = Split(Me.ColorZoom4, "|") _
                                                                                Else sColorArray = Split(Me.ColorFondoBoton, "|")
                                cntrl.Enabled = True
                                If listaContextoObjetosRestriccion.Contains(cntrl.Name) Then
                                    cntrl.Enabled = False
                                End If

                            End If
                        End If
                    End If
                End If
                If TypeOf cntrl Is DateTimePicker Then
                    If listaContextoObjetosRestriccion.Contains(cntrl.Name) Then
                        cntrl.Enabled = False
                    End If
                End If
                If TypeOf cntrl Is Label Then
                    If cntrl.BackColor = form.BackColor Then
                        cntrl.ForeColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
                    Else
                        cntrl.ForeColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
                    End If
                Else
                    If TypeOf cntrl Is CheckBox Or TypeOf cntrl Is RadioButton Or TypeOf cntrl Is TrackBar Then
                        cntrl.BackColor = Color.Transparent
                        cntrl.ForeColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
                    Else
                        If TypeOf cntrl Is DataGridView Then
                            Dim dgv = CType(cntrl, DataGridView)
                            dgv.DefaultCellStyle.SelectionBackColor = Color.LightGray ' filas seleccionadas
                            dgv.DefaultCellStyle.SelectionForeColor = Color.Black 'filas seleccionadas
                        Else
                            If TypeOf cntrl Is MonthCalendar Then
                                Dim calend = CType(cntrl, MonthCalendar)
                                sColorArray = Split(Me.ColorTextbox, "|")
                                calend.BackColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
                                sColorArray = Split(Me.Color_Foco, "|")
                                calend.TitleBackColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))

                            Else
                                If TypeOf cntrl Is PictureBox Then
                                    cntrl.BackColor = Color.Transparent
                                Else
                                    ' Buttons here get the border colour, just as at the top
                                    ' level.
                                    cntrl.BackColor = Color.FromArgb(CInt(sColorArray(0)), CInt(sColorArray(1)), CInt(sColorArray(2)))
                                    If TypeOf cntrl Is Button Then
                                        Dim boton As Button = CType(cntrl, Button)
                                        boton.FlatAppearance.BorderColor = Color.FromArgb(CInt(sColorBorder(0)), CInt(sColorBorder(1)), CInt(sColorBorder(2)))
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
                If TypeOf cntrl Is PictureBox Then
                    If cntrl.Name = "PictureBox" Then
                        Dim imagen = CType(cntrl, PictureBox)
                        imagen.Image = Nothing
                        Dim conClass As ConexionNet = New ConexionNet(Me.Conexion)
                        Dim dr = conClass.ConsultaBD("Select Rutas_accesos.Objeto, Rutas_accesos.ImagenFondo From Rutas_accesos Where (((Rutas_accesos.Aplicacion=""Config Cartera"") AND ((Rutas_accesos.SubMenu)=""Cabeceras""))" & vbCrLf & _
                  "ORDER BY Rutas_accesos.indice;")
                        If dr.Read Then
                            If IO.File.Exists(Application.StartupPath & "\Imagenes\Fondos\" & dr.Item("ImagenFondo")) Then
                                imagen.Load(Application.StartupPath & "\Imagenes\Fondos\" & dr.Item("ImagenFondo"))
                            End If
                        End If
                        dr.Close()
                    End If

                End If
                ' Texts from nested controls are harvested with the same filter as the top level.
                If Not coloracion Then
                    RecogerTextos(cntrl)
                End If
            End If
            On Error GoTo 0
        Next
    End Sub
    ''' <summary>
    ''' Reads an upper limit and writes the next colour index for this disk, wrapping back to 1 when
    ''' the limit is reached. Any error is swallowed, so nothing is written if either query fails.
    ''' </summary>
    Public Sub AumentarIndicecol()
        Dim vSql As String
        Dim dtrDM As OleDbCommand = New OleDbCommand
        Dim dtrDR As OleDbDataReader = Nothing
        Dim iR As Integer = 1
        Dim iT As Integer
        ' Always starts from 1, because ObtenerIndicecol returns a constant.
        iT = ObtenerIndicecol()
        Try
            vSql = StringTable.GetString(1353)
            dtrDM = New OleDbCommand(vSql, Me.Conexion)
            dtrDR = dtrDM.ExecuteReader()
            If dtrDR.Read Then
                Select Case iR
                    Case Else
                        ' Takes the first column of the first row as the limit, which stays at 1
                        ' when the query returns no row.
                        iR = dtrDR.GetValue(0)
                End Select
            End If
            ' For example, with a limit of 3, iT stays 1 and 2 is written; with a limit of 1 or
            ' less, iT becomes 0 and 1 is written.
            If Not (iT < iR) Then
                iT = 0
            End If
            ' The new index is appended to the resource text as a literal, and only the disk value
            ' is bound as a parameter.
            vSql = StringTable.GetString(1440) & CStr(iT + 1) & " Where Disco=?"
            ' The reader is closed before the same connection is reused for the update.
            If dtrDR IsNot Nothing Then dtrDR.Close()
            dtrDM = New OleDbCommand(vSql, Me.Conexion)
            dtrDM.Parameters.AddWithValue("?", Me.NombreDisco & Me.Procedimiento)
            dtrDM.ExecuteNonQuery()
        Catch ex As Exception
        End Try
        If dtrDM IsNot Nothing Then dtrDM.Dispose()
        If dtrDR IsNot Nothing Then dtrDR.Close()
    End Sub

    ''' <summary>
    ''' Feeds texts to GuardaValorColumnas. Grids contribute their non-empty column header texts,
    ''' other controls their own text, and the named layout containers are skipped.
    ''' </summary>
    Private Sub RecogerTextos(ByVal cntrl As Control)
        Dim lista As DataGridView
        ' These names are excluded from harvesting only; they are still coloured and restricted.
        If cntrl.Name = "PnDatosAdicionales" Or cntrl.Name = "SCDerecho" Or cntrl.Name = "Herramientas" Or cntrl.Name = "SCPrincipal" Or cntrl.Name = "PnControlUsuarios" _
            Or cntrl.Name = "PnDatosInforme" Or cntrl.Name = StringTable.GetString(1721) Or cntrl.Name = "Button2" Or cntrl.Name = "SCIzquierdo" Or cntrl.Name = "SCInferior" _
            Or cntrl.Name = StringTable.GetString(1837) Then

        Else
            If TypeOf cntrl Is DataGridView Then
                lista = CType(cntrl, DataGridView)
                For Each dgrv As DataGridViewColumn In lista.Columns
                    If dgrv.HeaderText.Length > 0 Then
                        GuardaValorColumnas(dgrv.HeaderText)
                    End If
                Next
            Else
                ' A control with an empty text adds nothing.
                If cntrl.Text.Length > 0 Then
                    GuardaValorColumnas(cntrl.Text)

                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Keeps a text only if it is longer than one character and contains "sql" in any letter case.
    ''' For example, "Consulta SQL" lowercases to "consulta sql" and is added, while "Nombre" is
    ''' not.
    ''' </summary>
    Private Sub GuardaValorColumnas(nombreforms As String)
        If nombreforms.Length > 1 Then
            Dim expReg As Regex = New Regex("(sql)+")
            ' The pattern matches any occurrence of "sql", so a single match is enough to keep the
            ' text.
            Dim matches As MatchCollection = expReg.Matches(LCase(nombreforms))
            If matches.Count > 0 Then
                Me.listaContextoCsq.Add(nombreforms)
            End If

        End If
    End Sub
    ''' <summary>
    ''' Writes each collected text to CXC_Csqs under a new sequential index, skipping texts already
    ''' stored. All errors are ignored and execution continues with the next statement.
    ''' </summary>
    Private Sub guardaContextosCsq()
        On Error Resume Next
        Dim indice As Long = 1
        Dim conClass As ConexionNet = New ConexionNet(Me.Conexion)
        Dim dr As OleDbDataReader = conClass.ConsultaBD("Select Max(Indice) From CXC_Csqs")
        If dr.Read Then
            ' The next index is the table's highest Indice plus 1, or 1 when the table is empty.
            indice += IIf(IsDBNull(dr.Item(0)) = True, 0, dr.Item(0))
        End If
        dr.Close()
        For Each Ctx As String In Me.listaContextoCsq
            If Ctx.Length > 1 Then
                ' Texts are cut to their first 255 characters before they are checked and
                ' inserted.
                If Ctx.Length > 255 Then
                    Ctx = Ctx.Substring(0, 255)
                End If
                If Ctx.Contains(ControlChars.Quote) Then
                    ' Double quotes are replaced before the text is embedded in the quoted SQL
                    ' literals below.
                    Ctx = Ctx.Replace(ControlChars.Quote, Chr(214))
                End If
                ' The existence check also catches a duplicate that appears twice in the list,
                ' because the first copy has already been inserted when the second one is checked.
                dr = conClass.ConsultaBD("select * from CXC_Csqs where Contexto=""" & Replace(Ctx, ControlChars.Quote, Chr(39), 1) & ControlChars.Quote)
                If Not dr.Read Then
                    dr.Close()
                    ' The index increases only after an actual insert, so skipped texts leave no
                    ' gaps.
                    conClass.GrabacionBD("insert into cxc_csqs values(" & indice & ",""" & Replace(Ctx, ControlChars.Quote, Chr(39), 1) & """)")
                    indice += 1
                Else
                    dr.Close()
                End If
            End If

        Next
        ' Leaves text harvesting switched on for later colouring calls.
        Me.coloracion = False
        On Error GoTo 0
    End Sub
    ''' <summary>
    ''' Returns False when Mensajes_Ayuda_Cabeceras already has a row for the caller name. Otherwise
    ''' it inserts a row into msjser with zeros and the caller name, and returns True.
    ''' </summary>
    Private Function Grabarcsqven() As Boolean
        Dim iRst As Boolean = True
        Dim conClass As ConexionNet = New ConexionNet(Me.Conexion)
        ' The caller name is embedded directly inside double quotes in the SQL text.
        Dim dr As OleDbDataReader = conClass.ConsultaBD("Select * from Mensajes_Ayuda_Cabeceras where Formulario=""" & Me.NombreLlamador & """")
        If dr.Read Then
            iRst = False
        Else
            conClass.GrabacionBD("Insert Into msjser Values(0,0,0,0,""" & Me.NombreLlamador & """)")
        End If
        dr.Close()
        Return iRst
    End Function
    ''' <summary>
    ''' Changes only labels that are direct children of the panel; labels inside nested containers
    ''' keep their colour.
    ''' </summary>
    Public Sub CambiarColorLetra(frame As Panel, col As Color)
        Dim resultControl As Control
        For Each resultControl In frame.Controls
            If TypeOf resultControl Is Label Then
                resultControl.ForeColor = col
            End If

        Next
    End Sub
End Class
