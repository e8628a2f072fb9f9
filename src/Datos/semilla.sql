-- A little seed data for the example and the tests.
INSERT INTO Parametros VALUES ('Cliente', 'Norte', 'Central', NULL);
INSERT INTO configura (DIVISA, Nombre, Servidor) VALUES ('EUR', 'Datos', 'Agenda');
INSERT INTO articulo VALUES (1, 'A1', 'Tornillo', 21), (2, 'A2', 'Tuerca', 10);
INSERT INTO almacen VALUES (1), (3);
INSERT INTO orden VALUES (1, 'Ferreteria');
INSERT INTO compras VALUES
 (1, 1, 1, 1, 'RECIBIDOS', 0.1, '2026-03-10 00:00:00', ''),
 (2, 2, 1, 1, 'RECIBIDOS', 1.25, '2026-04-02 00:00:00', ''),
 (3, 1, 1, 1, 'RECIBIDOS', 9, '2025-12-31 00:00:00', ''),
 (4, 2, 1, 1, 'TRASPASOS ENTRE ALMACENES', 4, '2026-05-05 00:00:00', '3');
INSERT INTO clientes (idCliente, nombre, tienda, razon) VALUES (1, 'Ana', 'Norte', 'Ana S.L.'), (2, 'Luis', 'Norte', 'Luis S.A.');
INSERT INTO ventas (idVenta, idCliente, seccion, importe, fecha, tienda) VALUES
 (1, 1, 'Taller', 30, '2025-06-01 00:00:00', 'Norte'),
 (2, 2, 'Taller', 20, '2026-02-01 00:00:00', 'Norte'),
 (3, 2, 'Tienda', 15, '2026-02-03 00:00:00', 'Norte');
INSERT INTO ELLETEC_EMPRESA VALUES (1, 'Talleres Sur', 1);
INSERT INTO ELLETEC_CLIENTE VALUES ('C1', 'Pepe', 1, 'Taller'), ('C2', 'Eva', 1, 'Particular');
INSERT INTO ELLETEC_CUENTA VALUES (10, 'OL-10', 'C1', 1), (11, 'OL-11', 'C2', 1), (12, 'OL-12', 'C1', 1);
INSERT INTO ELLETEC_LINEAS VALUES
 (1, 10, 8, '2026-03-01 00:00:00', 1),
 (2, 10, 7, '2026-03-02 00:00:00', 1),
 (3, 11, 50, '2026-03-01 00:00:00', 1),
 (4, 12, 5, '2026-03-01 00:00:00', 1),
 (5, 10, 100, '2025-01-01 00:00:00', 1);
INSERT INTO ELLETEC_LINEAS_MATERIALES VALUES (1, 10), (2, 10), (3, 11), (4, 12), (5, 10);
