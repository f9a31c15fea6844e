-- The station database, Datos\Estacion.accdb under the program's folder (a SQLite file): its first
-- row gives the station's disk and machine codes.
CREATE TABLE EstacionTrabajo (CodigoProceso TEXT, IdActivoNumero TEXT);
