-- The help database, Contenido\ArbolAyuda.accdb under the program's folder (a SQLite file).
-- Only the tables and columns that the program reads or writes.

-- The help topics: a row with IdArbolPadre 0 is a root.
CREATE TABLE ArbolAyudaNet (IdArbolAyuda INTEGER PRIMARY KEY, IdArbolPadre INTEGER NOT NULL, Descripcion TEXT NOT NULL, Posicion INTEGER NOT NULL DEFAULT 1, IdRespuestaUsuario INTEGER NOT NULL DEFAULT 0, IdTexto INTEGER, IdAudio INTEGER, idTipoBase INTEGER NOT NULL DEFAULT 0, idRecurso INTEGER NOT NULL DEFAULT 0);
-- The help texts (TextoWebLenguaje) and the replies (TextoWebTraducido): a topic's id points to a
-- row whose IdTextoRef names the rows that are joined, in IdTexto order.
CREATE TABLE TextoWebLenguaje (IdTexto INTEGER NOT NULL, IdTextoRef INTEGER, Texto TEXT);
CREATE TABLE TextoWebTraducido (IdTexto INTEGER NOT NULL, IdTextoRef INTEGER, Texto TEXT);
-- The last search's topics and their ancestors, in the order of the search's INSERT.
CREATE TABLE ArbolAyudaBusqueda (IdArbolPadre INTEGER, IdArbolAyuda INTEGER, Descripcion TEXT, Posicion INTEGER, IdTexto INTEGER, IdAudio INTEGER, IdRespuestaUsuario INTEGER);
-- The controls (Elemento) disabled on a form (Objeto) for a caller (Contexto) and a station (Disco).
CREATE TABLE rvr_cartera_restrcccion (Contexto TEXT, Objeto TEXT, Disco TEXT, Elemento TEXT);
-- IdiomasNet's translations of the forms' texts.
CREATE TABLE Traducciones (Texto TEXT PRIMARY KEY, Traduccion TEXT NOT NULL);
-- NarradorTexto's spoken help texts.
CREATE TABLE Acceso (id_nodo INTEGER PRIMARY KEY, texto_ayuda TEXT, leido INTEGER NOT NULL DEFAULT 0);
