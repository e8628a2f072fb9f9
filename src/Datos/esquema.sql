-- The plainest schema of the data and the reports databases: the tables and columns that the
-- jobs' plain SQL names. Both databases are made from this file.
CREATE TABLE Parametros (NombreCliente TEXT, NombreTienda TEXT, NombreAlmacen TEXT, tipoFactura INTEGER);
CREATE TABLE configura (DIVISA TEXT, Nombre TEXT, Servidor TEXT, nombre1 TEXT, Desde DATETIME, Hasta DATETIME);
CREATE TABLE Configuracion_Tpv (FechaFichero TEXT);
CREATE TABLE Tarjetas_Descuentos (FechaFin TEXT);
CREATE TABLE articulo (id INTEGER PRIMARY KEY, codigo TEXT, nombre TEXT, iva REAL);
CREATE TABLE almacen (id INTEGER PRIMARY KEY);
CREATE TABLE orden (id INTEGER PRIMARY KEY, nombre TEXT);
CREATE TABLE compras (id INTEGER PRIMARY KEY, idart INTEGER, proveedor INTEGER, almacen INTEGER, tipo_mov TEXT, precio REAL, fecha DATETIME, descripcion TEXT);
CREATE TABLE informes (codigo TEXT, nombre TEXT, iva REAL, entrada REAL, fecha DATETIME, nombre2 TEXT, descripcion TEXT, literal1 TEXT, idioma TEXT);
CREATE TABLE clientes (idCliente INTEGER PRIMARY KEY, nombre TEXT, tienda TEXT);
CREATE TABLE ventas (idVenta INTEGER PRIMARY KEY, idCliente INTEGER, seccion TEXT, importe REAL, fecha DATETIME, tienda TEXT);
CREATE TABLE gastos (Concepto TEXT, Formadepago TEXT, NumDocumento TEXT, Total REAL, Fecha DATETIME, CajadeVenta TEXT, Tienda TEXT);
CREATE TABLE SubInformes (id INTEGER);
