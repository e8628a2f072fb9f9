-- The plainest schema of the data and the reports databases: the tables and columns that the
-- jobs' plain SQL names. Both databases are made from this file.
CREATE TABLE Parametros (NombreCliente TEXT, NombreTienda TEXT, NombreAlmacen TEXT, tipoFactura INTEGER);
CREATE TABLE configura (DIVISA TEXT, Nombre TEXT, Servidor TEXT, nombre1 TEXT, Desde DATETIME, Hasta DATETIME);
CREATE TABLE Configuracion_Tpv (FechaFichero TEXT);
CREATE TABLE Tarjetas_Descuentos (FechaFin TEXT);
CREATE TABLE articulo (id INTEGER PRIMARY KEY, codigo TEXT, nombre TEXT, iva DOUBLE);
CREATE TABLE almacen (id INTEGER PRIMARY KEY);
CREATE TABLE orden (id INTEGER PRIMARY KEY, nombre TEXT);
CREATE TABLE compras (id INTEGER PRIMARY KEY, idart INTEGER, proveedor INTEGER, almacen INTEGER, tipo_mov TEXT, precio DOUBLE, fecha DATETIME, descripcion TEXT);
CREATE TABLE informes (codigo TEXT, nombre TEXT, iva DOUBLE, entrada DOUBLE, fecha DATETIME, nombre2 TEXT, descripcion TEXT, literal1 TEXT, idioma TEXT);
CREATE TABLE clientes (idCliente INTEGER PRIMARY KEY, nombre TEXT, tienda TEXT, razon TEXT, nif TEXT, idTipoCliente INTEGER, tiendaBono TEXT);
CREATE TABLE ventas (idVenta INTEGER PRIMARY KEY, idCliente INTEGER, seccion TEXT, importe DOUBLE, fecha DATETIME, tienda TEXT, concepto TEXT, cant DOUBLE, ticket INTEGER, formaPago TEXT);
CREATE TABLE ventasBonos (idCliente INTEGER, importe DOUBLE, fecha DATETIME, tienda TEXT, formaPago TEXT);
CREATE TABLE TablaTemporal (idEmpresa TEXT, nomEmpresa TEXT, Orden TEXT, Cliente TEXT, Desde TEXT, Hasta TEXT, Total_S_User DOUBLE, Total_C_User DOUBLE, Empresa TEXT, tienda TEXT, importe DOUBLE);
CREATE TABLE TablaFiltrosTemporal (Filtro TEXT, Valor_Filtro TEXT, Valor_Filtro2 TEXT);
CREATE TABLE ELLETEC_EMPRESA (ID_Empresa INTEGER, EMPRESA_Razon_Social TEXT, Almacen_Defecto_Empresa INTEGER);
CREATE TABLE ELLETEC_CLIENTE (Cliente_Cliente TEXT, Nombre_Cliente TEXT, Empresa_Trabajo_Cliente INTEGER, Agrupacion_Cliente TEXT);
CREATE TABLE ELLETEC_CUENTA (ORDEN_CUENTA INTEGER, Orden_Larga_Cuenta TEXT, CLIENTE_CUENTA TEXT, EMPRESA_Alamcen_ELLETEC INTEGER);
CREATE TABLE ELLETEC_LINEAS (ID_Linea INTEGER, ID_CUENTA INTEGER, Precio_Total DOUBLE, Fecha DATETIME, Confirmado INTEGER);
CREATE TABLE ELLETEC_LINEAS_MATERIALES (ID_Linea INTEGER, ID_CUENTA INTEGER);
CREATE TABLE ELLETEC_LINEAS_PRESUPUESTO (ID_CUENTA INTEGER, Precio_Linea DOUBLE, Borrada INTEGER);
CREATE TABLE gastos (Concepto TEXT, Formadepago TEXT, NumDocumento TEXT, Total DOUBLE, Fecha DATETIME, CajadeVenta TEXT, Tienda TEXT);
CREATE TABLE SubInformes (id INTEGER);
CREATE TABLE TC_Ventas_Tickets (idTpv TEXT, fecha TEXT, periodo DOUBLE, tickets INTEGER, concatenaIdTPVTicketPago TEXT);
