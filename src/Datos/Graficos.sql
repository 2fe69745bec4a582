-- The shop's database (Datos\Graficos.mdb) as SQLite, for the OLE DB stand-in in stubs/: every table
-- and column that the program's SQL names. The archived files, Datos\ProduccionSumas.mdb and
-- Informes\configuraciones\Ventas_Pant.ini, have the same schema. Dates are ISO text (DATETIME);
-- amounts are DOUBLE, as Access's Double (Mono.Data.Sqlite reads REAL as Single).

-- The configuration row: the two company names and the date of the last chart update.
CREATE TABLE Configuracion (Empresa1 TEXT, Empresa2 TEXT, FechaActualizacionGraficos TEXT);

CREATE TABLE Clientes (Codigo TEXT, Nombre TEXT);
CREATE TABLE Categorias (Codigo INTEGER, Nombre TEXT);
CREATE TABLE Operarios (cod INTEGER, cat INTEGER);

-- Visits: each is an employee's (Operario) production and sales for a customer in a month.
CREATE TABLE T_psc (Cod INTEGER, Nro INTEGER, Cod_cliente TEXT, NomComercial TEXT, Operario INTEGER,
    Mes INTEGER, Produccion DOUBLE, IVENTAS DOUBLE);
CREATE TABLE C_GastosProp (Cod INTEGER, Visita INTEGER, Valor DOUBLE);
CREATE TABLE DatosOperaciones (Visita INTEGER, CPg_MTot INTEGER, Valor DOUBLE);

-- The chart of all employees for a month.
CREATE TABLE TmpGraficosVentasEmpleados (NombreEmpleado TEXT, NombreCliente TEXT, Produccion DOUBLE,
    NombreComercial TEXT, FechaDesde DATETIME, FechaHasta DATETIME, Titulo TEXT);

-- One employee's records.
CREATE TABLE Empleado (codigo INTEGER, fecha DATETIME, visible DATETIME, total DOUBLE, VerGrafico BOOLEAN);
CREATE TABLE Liquidacion (cliente INTEGER, fecha DATETIME, total DOUBLE, importe DOUBLE);
CREATE TABLE MovimientoEmpleado (empleado INTEGER, fecha DATETIME, total DOUBLE, conceptomovimiento INTEGER);

-- The chart of one employee: fecha is "month•year" text or a year.
CREATE TABLE Graficos_Ventas (codigousuario INTEGER, fechasel DATETIME, fecha TEXT, fechastr TEXT,
    valor DOUBLE, titulo TEXT);
