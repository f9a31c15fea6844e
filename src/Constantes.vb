''' <summary>
''' Names and values that the forms share: connection parts, paths, database, table and column
''' names. Being a Module, its members are reached with or without the name Constantes.
''' </summary>
Public Module Constantes
    Public Const ProveedorAccess As String = "Provider=Microsoft.ACE.OLEDB.12.0;Data Source="
    ' The station database: Application.StartupPath & RutaBaseDatosDefecto & BDDatos.
    Public Const RutaBaseDatosDefecto As String = "\Datos\"
    Public Const BDDatos As String = "Estacion.accdb"
    ' The program that creates the station database when it cannot be read.
    Public Const RutaCreacionBDDefecto As String = "\CrearBaseDatos.exe"
    Public Const CodigoProceso As String = "CodigoProceso"
    Public Const IdActivoNumero As String = "IdActivoNumero"
    Public Const Punto As String = "."
    Public Const Guion As String = " - "
    Public Const Igual As String = "="
    Public Const WhereTildado As String = " WHERE "
    Public Const Respuesta As String = "Respuesta"
    Public Const Traducido_ As String = "Traducido"

    ''' <summary>
    ''' Database names, in upper case as CargarTablas compares them with the upper-cased name.
    ''' </summary>
    Public Class Bases
        Public Const DTP As String = "DTP"
        Public Const MASTER As String = "MASTER"
        Public Const SADT As String = "SADT"
        Public Const PROCMASTER As String = "PROCMASTER"
        Public Const PROCDTP As String = "PROCDTP"
        Public Const PROCSADT As String = "PROCSADT"
        Public Const Plantilla As String = "PLANTILLA"
        Public Const PROCPLANTILLA As String = "PROCPLANTILLA"
        Public Const MasterMaster03 As String = "MASTERMASTER03"
        Public Const MasterMaster04 As String = "MASTERMASTER04"
        Public Const MasterMaster05 As String = "MASTERMASTER05"
        Public Const MasterMaster06 As String = "MASTERMASTER06"
        Public Const MasterMaster07 As String = "MASTERMASTER07"
        Public Const MasterMaster08 As String = "MASTERMASTER08"
        Public Const MasterMaster09 As String = "MASTERMASTER09"
        Public Const MasterMaster10 As String = "MASTERMASTER10"
        Public Const DtpDtp02 As String = "DTPDTP02"
        Public Const DtpDtp03 As String = "DTPDTP03"
        Public Const DtpDtp04 As String = "DTPDTP04"
        Public Const DtpDtp05 As String = "DTPDTP05"
        Public Const DtpDtp06 As String = "DTPDTP06"
        Public Const DtpDtp07 As String = "DTPDTP07"
        Public Const DtpDtp08 As String = "DTPDTP08"
        Public Const SadtSadt02 As String = "SADTSADT02"
        Public Const SadtSadt03 As String = "SADTSADT03"
        Public Const SadtSadt04 As String = "SADTSADT04"
        Public Const SadtSadt05 As String = "SADTSADT05"
        Public Const SadtSadt06 As String = "SADTSADT06"
        Public Const SadtSadt07 As String = "SADTSADT07"
        Public Const SadtSadt08 As String = "SADTSADT08"
        Public Const SadtSadt09 As String = "SADTSADT09"
    End Class

    ''' <summary>
    ''' The idRecurso of the help rows.
    ''' </summary>
    Public Enum Colores
        Master_
        DTP_
        SADT_
    End Enum

    ''' <summary>
    ''' The idTipoBase of the help rows. 0 is left for the rows that every other database shows.
    ''' </summary>
    Public Enum TipoBase
        Master_Master = 1
        DTP_DTP
        SADT_SADT
    End Enum

    ''' <summary>
    ''' Table and column names; ToString gives the name.
    ''' </summary>
    Public Enum Tablas
        ArbolAyudaNet
        ArbolAyudaNetBD
        ArbolAyudaNetProceso
        ArbolAyudaNetPlantilla
        ArbolAyudaNetProcesoPlantilla
        ArbolAyudaBusqueda
        TextoWebLenguaje
        TextoWebTraducido
        TextoWebLenguajeBD
        TextoWebLenguajeProceso
        TextoWebLenguajePlantilla
        TextoWebLenguajeProcesoPlantilla
        AudioLenguaje
        audioLenguajeBD
        audioLenguajeProceso
        audioLenguajePlantilla
        audioLenguajeProcesoPlantilla
        IdArbolAyuda
        IdArbolPadre
        Descripcion
        IdRespuestaUsuario
        IdTexto
        IdTextoRef
        IdAudio
        Texto
    End Enum

    Public Enum General
        Posicion
    End Enum
End Module

''' <summary>
''' Statements that the forms complete with a table or column name.
''' </summary>
Public Class Consultas
    Public Const NombreTablaEstacionTrabajo As String = "SELECT * FROM EstacionTrabajo"
    Public Const Seleccionar As String = "SELECT * FROM "
    Public Const WhereOrder As String = " ORDER BY "
End Class

''' <summary>
''' Kinds of database connection; a connection string naming Servidor is a server's.
''' </summary>
Public Enum BaseDatos
    Servidor
End Enum
