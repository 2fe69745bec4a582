-- The shop's database (Datos\Graficos.mdb) as SQLite, for the OLE DB stand-in in stubs/: every table
-- and column that the program's SQL names. The archived files, Datos\ProduccionSumas.mdb and
-- Informes\configuraciones\Ventas_Pant.ini, have the same schema. Dates are ISO text (DATETIME).

-- The configuration row: the two company names and the date of the last chart update.
CREATE TABLE Configuracion (Empresa1 TEXT, Empresa2 TEXT, FechaActualizacionGraficos TEXT);

CREATE TABLE Clientes (Codigo TEXT, Nombre TEXT);
CREATE TABLE Categorias (Codigo INTEGER, Nombre TEXT);
CREATE TABLE Operarios (cod INTEGER, cat INTEGER);

-- Visits: each is an employee's (Operario) production and sales for a customer in a month.
CREATE TABLE T_psc (Cod INTEGER, Nro INTEGER, Cod_cliente TEXT, NomComercial TEXT, Operario INTEGER,
    Mes INTEGER, Produccion REAL, IVENTAS REAL);
CREATE TABLE C_GastosProp (Cod INTEGER, Visita INTEGER, Valor REAL);
CREATE TABLE DatosOperaciones (Visita INTEGER, CPg_MTot INTEGER, Valor REAL);

-- The chart of all employees for a month.
CREATE TABLE TmpGraficosVentasEmpleados (NombreEmpleado TEXT, NombreCliente TEXT, Produccion REAL,
    NombreComercial TEXT, FechaDesde DATETIME, FechaHasta DATETIME, Titulo TEXT);

-- One employee's records.
CREATE TABLE Empleado (codigo INTEGER, fecha DATETIME, visible DATETIME, total REAL, VerGrafico BOOLEAN);
CREATE TABLE Liquidacion (cliente INTEGER, fecha DATETIME, total REAL, importe REAL);
CREATE TABLE MovimientoEmpleado (empleado INTEGER, fecha DATETIME, total REAL, conceptomovimiento INTEGER);

-- The chart of one employee: fecha is "month•year" text or a year.
CREATE TABLE Graficos_Ventas (codigousuario INTEGER, fechasel DATETIME, fecha TEXT, fechastr TEXT,
    valor REAL, titulo TEXT);
