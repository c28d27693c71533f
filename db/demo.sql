-- Rows for a person to try the program: the branch and user that Form1 offers (3 and 1), the
-- fixed ids that its buttons load, and the lookup rows that the screens list.

-- == base ==
INSERT INTO empresa (id, nombre, cuit, condicion_iva) VALUES (1, 'Empresa Demo', '30-71234567-8', 'RESPONSABLE INSCRIPTO');
INSERT INTO sucursal (id, nombre, nro, empresa_id, entidad_id, localidad_id) VALUES (3, 'Casa Central', 1, 1, 0, 1);
INSERT INTO usuario (id, nombre, apellido) VALUES (1, 'Ana', 'Gómez'), (4083, 'Luis', 'Pérez');
-- users: login/clave for FrmAutorizar (supervisor authorisation), role 1, branch 3
UPDATE usuario SET login = 'ana', clave = 'demo', rol_id = 1, sucursal_id = 3 WHERE id = 1;
UPDATE usuario SET login = 'luis', clave = 'demo', rol_id = 1, sucursal_id = 3 WHERE id = 4083;
INSERT INTO usuario_sucursal (id, usuario_id, sucursal_id) VALUES (1, 1, 3), (2, 4083, 3);
INSERT INTO provincia (id, nombre, pais_id, codigo_afip) VALUES (1, 'Buenos Aires', 1, 902), (2, 'Ciudad de Buenos Aires', 1, 901);
INSERT INTO localidad (id, nombre, provincia_id, codigo_postal) VALUES (1, 'Mar del Plata', 1, '7600'), (2, 'CABA', 2, '1000');

-- currencies: 1 pesos (the local one), 2 dollar with its quotes (pesos per dollar)
INSERT INTO moneda (id, nombre, simbolo, cotizacion, moneda_base_id, orden) VALUES
 (1, 'PESOS', '$', 1, 0, 1),
 (2, 'DOLAR', 'U$S', 1050, 0, 2);
INSERT INTO moneda_cotizacion (id, moneda_id, fecha, cotizacion) VALUES
 (1, 2, '2026-01-01', 1000), (2, 2, '2026-06-01', 1030), (3, 2, '2026-12-01', 1050);

-- chart of accounts (id = account number; imputable 'S' = entries may be posted on it)
INSERT INTO cuenta (id, cod, descripcion, madre_id, imputable, moneda_id) VALUES
 (10000000, '1', 'ACTIVO', 0, 'N', 1),
 (11100000, '1.1.1', 'CAJA Y BANCOS', 10000000, 'N', 1),
 (11100001, '1.1.1.01', 'Caja pesos', 11100000, 'S', 1),
 (11100002, '1.1.1.02', 'Caja dólares', 11100000, 'S', 2),
 (11100003, '1.1.1.03', 'Banco Nación cuenta corriente', 11100000, 'S', 1),
 (11100004, '1.1.1.04', 'Valores a depositar (cheques de terceros)', 11100000, 'S', 1),
 (11400000, '1.1.4', 'ANTICIPOS A PROVEEDORES', 10000000, 'N', 1),
 (11400001, '1.1.4.01', 'Anticipos a proveedores', 11400000, 'S', 1),
 (11500000, '1.1.5', 'CREDITOS FISCALES', 10000000, 'N', 1),
 (11500001, '1.1.5.01', 'IVA crédito fiscal', 11500000, 'S', 1),
 (11500002, '1.1.5.02', 'Percepciones de IVA sufridas', 11500000, 'S', 1),
 (11500003, '1.1.5.03', 'Percepciones de IIBB sufridas', 11500000, 'S', 1),
 (20000000, '2', 'PASIVO', 0, 'N', 1),
 (21100000, '2.1.1', 'PROVEEDORES', 20000000, 'N', 1),
 (21100001, '2.1.1.01', 'Proveedores en pesos', 21100000, 'S', 1),
 (21100002, '2.1.1.02', 'Proveedores en dólares', 21100000, 'S', 2),
 (21100101, '2.1.1.101', 'Proveedor Ferretería Industrial SA', 21100000, 'S', 1),
 (21100103, '2.1.1.103', 'Proveedor Transportes del Sur SRL', 21100000, 'S', 1),
 (21100121, '2.1.1.121', 'Proveedor Distribuidora Norte SA', 21100000, 'S', 1),
 (21100125, '2.1.1.125', 'Proveedor Neumáticos Michelin Argentina', 21100000, 'S', 1),
 (21100991, '2.1.1.991', 'Proveedor Juan Martínez', 21100000, 'S', 1),
 (21103846, '2.1.1.3846', 'Proveedor Servicios Eléctricos Costa SRL', 21100000, 'S', 1),
 (21300000, '2.1.3', 'DEUDAS FISCALES', 20000000, 'N', 1),
 (21300001, '2.1.3.01', 'IVA débito fiscal', 21300000, 'S', 1),
 (21400000, '2.1.4', 'RETENCIONES A DEPOSITAR', 20000000, 'N', 1),
 (21400001, '2.1.4.01', 'Retenciones de Ganancias a depositar', 21400000, 'S', 1),
 (21400002, '2.1.4.02', 'Retenciones de IIBB a depositar', 21400000, 'S', 1),
 (21500000, '2.1.5', 'TARJETAS DE CREDITO', 20000000, 'N', 1),
 (21500001, '2.1.5.01', 'Tarjeta de crédito a pagar', 21500000, 'S', 1),
 (40000000, '4', 'INGRESOS', 0, 'N', 1),
 (41000001, '4.1.0.01', 'Descuentos y bonificaciones obtenidos', 40000000, 'S', 1),
 (60000000, '6', 'EGRESOS', 0, 'N', 1),
 (62100000, '6.2.1', 'COMPRAS', 60000000, 'N', 1),
 (62100001, '6.2.1.01', 'Compras de materiales', 62100000, 'S', 1),
 (62100002, '6.2.1.02', 'Compras de mano de obra (servicios)', 62100000, 'S', 1),
 (62200000, '6.2.2', 'COMPRAS BIENES DE CAMBIO', 60000000, 'N', 1),
 (62200001, '6.2.2.01', 'Compras de bienes de cambio (mercaderías)', 62200000, 'S', 1),
 (63000000, '6.3', 'GASTOS GENERALES', 60000000, 'N', 1),
 (63000001, '6.3.0.01', 'Fletes', 63000000, 'S', 1),
 (63000002, '6.3.0.02', 'Energía eléctrica', 63000000, 'S', 1),
 (63000003, '6.3.0.03', 'Mantenimiento', 63000000, 'S', 1),
 (63000004, '6.3.0.04', 'Gastos bancarios', 63000000, 'S', 1),
 (63000005, '6.3.0.05', 'Impuestos internos', 63000000, 'S', 1),
 (63000006, '6.3.0.06', 'Intereses y recargos de proveedores', 63000000, 'S', 1),
 (66000000, '6.6', 'MOVIMIENTO PROVEEDORES', 60000000, 'N', 1),
 (66000001, '6.6.0.01', 'Movimiento proveedores en pesos', 66000000, 'S', 1),
 (66000002, '6.6.0.02', 'Movimiento proveedores en dólares', 66000000, 'S', 2);

-- settings the jobs read (values are account ids / impuesto ids / counts)
INSERT INTO parametro (id, nombre, valor, descripcion, acceso, grupo) VALUES
 (1, 'CUENTA MADRE PROVEEDOR', '21100000', 'Cuenta madre de deuda con proveedores (Pasivo).', 5, 'CONTABLE'),
 (2, 'MADRE CTACTE PROVEEDORES', '21100000', 'Cuenta Madre de las cuentas corrientes de los proveedores', 0, ''),
 (3, 'CUENTA MADRE MOVIMIENTO PROVEEDOR', '66000000', 'Cuenta madre de movimiento para asentar los pagos a proveedores.', 0, ''),
 (4, 'CUENTA COMPRAS BIENES DE CAMBIO', '62200001', 'Cuenta para compra de bienes de cambio', 0, ''),
 (5, 'CUENTA COMPRAS MATERIALES', '62100001', 'Cuenta para compra de materiales', 0, ''),
 (6, 'CUENTA COMPRAS MANO DE OBRA', '62100002', 'Cuenta para compra de mano de obra (servicios)', 0, ''),
 (7, 'IVA COMPRA POR DEFECTO', '21', 'Porcentaje de iva a tomar por defecto en facturas de COMPRA cuando no está definido en sus componentes de costos.', 0, ''),
 (8, 'IMPUESTO RECARGO FACTURA', '8', 'Impuesto cuya cuenta es de recargos de facturas de compra.', 0, ''),
 (9, 'MESES LIMITE PARA COMPROBANTE', '3', 'Meses hacia atrás desde los que se admite la fecha de un comprobante de compra.', 0, ''),
 (10, 'LISTA PRECIO DEFECTO', '1', 'Id de la lista de precios que se usa por defecto.', 1, 'SISTEMA'),
 (11, 'DIAS VENCIMIENTO ORDEN COMPRA', '30', 'Días desde su fecha en que una orden de compra no recibida vence.', 0, ''),
 (12, 'TIPOS FACTURA COMPRA PRUEBA', 'X, PRESUPUESTO', 'Tipos de comprobante de compra que no son fiscales, separados por coma.', 1, 'CONTABLE');

-- taxes: IVA CREDITO (purchases) and DEBITO (sales prices), perceptions/other taxes on purchases
INSERT INTO impuesto (id, nombre, descripcion, orden, grupo, tipo, valor, cuenta_id, adicionales) VALUES
 (1, 'IVA', 'IVA 21%', 1, 'IVA', 'CREDITO', 21, 11500001, 'tipo_iva=G'),
 (2, 'IVA', 'IVA 10,5%', 2, 'IVA', 'CREDITO', 10.5, 11500001, 'tipo_iva=G'),
 (3, 'IVA', 'IVA 27%', 3, 'IVA', 'CREDITO', 27, 11500001, 'tipo_iva=G'),
 (4, 'IVA', 'IVA 0% (exento)', 4, 'IVA', 'CREDITO', 0, 11500001, 'tipo_iva=E'),
 (5, 'PERCEPCION IVA', 'Percepción de IVA', 5, 'PERCEPCION', 'CREDITO', 3, 11500002, ''),
 (6, 'PERCEPCION IIBB', 'Percepción de Ingresos Brutos Buenos Aires', 6, 'IIBB', 'CREDITO', 2.5, 11500003, ''),
 (7, 'IMPUESTOS INTERNOS', 'Impuestos internos', 7, 'INTERNOS', 'CREDITO', 0, 63000005, ''),
 (8, 'RECARGO', 'Recargos e intereses de la factura', 8, 'RECARGO', 'CREDITO', 0, 63000006, ''),
 (11, 'IVA', 'IVA 21% ventas', 11, 'IVA', 'DEBITO', 21, 21300001, 'tipo_iva=G'),
 (12, 'IVA', 'IVA 10,5% ventas', 12, 'IVA', 'DEBITO', 10.5, 21300001, 'tipo_iva=G'),
 (13, 'IVA', 'IVA 27% ventas', 13, 'IVA', 'DEBITO', 27, 21300001, 'tipo_iva=G'),
 (14, 'IVA', 'IVA 0% ventas', 14, 'IVA', 'DEBITO', 0, 21300001, 'tipo_iva=E');
INSERT INTO percepcion (id, nombre, rubro, provincia_id) VALUES (1, 'Percepción IIBB Buenos Aires', 'GENERAL', 1);

-- payment forms (aplicable: who may use it)
INSERT INTO forma_pago (id, nombre, tipo, moneda_id, cuenta_id, aplicable, es_cta_cte, operacion_conciliada, activo, otras_monedas) VALUES
 (1, 'EFECTIVO', 'EFECTIVO', 1, 11100001, 'CLIENTE,PROVEEDOR', 0, 'NO', 1, ''),
 (2, 'EFECTIVO DOLARES', 'EFECTIVO', 2, 11100002, 'CLIENTE,PROVEEDOR', 0, 'NO', 1, ''),
 (3, 'CHEQUE PROPIO', 'CHEQUE PROPIO', 1, 11100003, 'PROVEEDOR', 0, 'SI', 1, ''),
 (4, 'CHEQUE TERCERO', 'CHEQUE TERCERO', 1, 11100004, 'CLIENTE,PROVEEDOR', 0, 'NO', 1, ''),
 (5, 'TRANSFERENCIA', 'TRANSFERENCIA', 1, 11100003, 'CLIENTE,PROVEEDOR', 0, 'SI', 1, ''),
 (6, 'TARJETA', 'TARJETA', 1, 21500001, 'PROVEEDOR', 0, 'NO', 1, ''),
 (7, 'CUENTA CORRIENTE', 'CTA CTE', 1, 21100001, 'CLIENTE,PROVEEDOR', 1, 'NO', 1, ''),
 (8, 'ANTICIPO', 'ANTICIPO', 1, 11400001, 'PROVEEDOR', 0, 'NO', 1, ''),
 (9, 'CREDITO A FAVOR', 'CREDITO A FAVOR', 1, 21100001, 'PROVEEDOR', 0, 'NO', 1, ''),
 (10, 'NOTA DE CREDITO PROVISORIA', 'N\\C Provisorio', 1, 21100001, 'PROVEEDOR', 0, 'NO', 1, ''),
 (11, 'RETENCION GANANCIAS', 'RETENCION', 1, 21400001, 'PROVEEDOR', 0, 'NO', 1, ''),
 (12, 'RETENCION IIBB', 'RETENCION', 1, 21400002, 'PROVEEDOR', 0, 'NO', 1, '');
-- every payment form is enabled at branch 3
INSERT INTO forma_pago_sucursal (id, forma_pago_id, sucursal_id) SELECT id, id, 3 FROM forma_pago;
INSERT INTO retencion (id, nombre, provincia_id, cuenta_id, forma_pago_id, adicionales) VALUES
 (1, 'Retención de Ganancias', 0, 21400001, 11, 'imprimir_comprobante=True'),
 (2, 'Retención IIBB Buenos Aires', 1, 21400002, 12, 'imprimir_comprobante=True');
-- the company's bank account (cheques propios, transfers)
INSERT INTO banco (id, nombre) VALUES (1, 'Banco de la Nación Argentina');
INSERT INTO banco_sucursal (id, banco_id, nombre, entidad_id) VALUES (1, 1, 'Sucursal Mar del Plata', 0);
INSERT INTO banco_sucursal_cuenta (id, banco_sucursal_id, cuenta_id, nro_cuenta, cbu, moneda_id, empresa_id, baja) VALUES
 (1, 1, 11100003, '1234-5678/9', '0110123430012345678901', 1, 1, NULL);

-- AFIP purchase voucher types (adicionales: TIPO = letter, TIPO_FACTURA = factura.tipo_factura)
INSERT INTO afip_tablas (id, nombre, codigo, descripcion, adicionales) VALUES
 (1, 'COMPROBANTES_COMPRAS', '001', 'FACTURAS A', 'TIPO=A|TIPO_FACTURA=COMPRA'),
 (2, 'COMPROBANTES_COMPRAS', '002', 'NOTAS DE DEBITO A', 'TIPO=A|TIPO_FACTURA=ND COMPRA'),
 (3, 'COMPROBANTES_COMPRAS', '003', 'NOTAS DE CREDITO A', 'TIPO=A|TIPO_FACTURA=NC COMPRA'),
 (4, 'COMPROBANTES_COMPRAS', '006', 'FACTURAS B', 'TIPO=B|TIPO_FACTURA=COMPRA'),
 (5, 'COMPROBANTES_COMPRAS', '007', 'NOTAS DE DEBITO B', 'TIPO=B|TIPO_FACTURA=ND COMPRA'),
 (6, 'COMPROBANTES_COMPRAS', '008', 'NOTAS DE CREDITO B', 'TIPO=B|TIPO_FACTURA=NC COMPRA'),
 (7, 'COMPROBANTES_COMPRAS', '011', 'FACTURAS C', 'TIPO=C|TIPO_FACTURA=COMPRA'),
 (8, 'COMPROBANTES_COMPRAS', '012', 'NOTAS DE DEBITO C', 'TIPO=C|TIPO_FACTURA=ND COMPRA'),
 (9, 'COMPROBANTES_COMPRAS', '013', 'NOTAS DE CREDITO C', 'TIPO=C|TIPO_FACTURA=NC COMPRA'),
 (10, 'COMPROBANTES_COMPRAS', '051', 'FACTURAS M', 'TIPO=M|TIPO_FACTURA=COMPRA'),
 (11, 'COMPROBANTES_COMPRAS', '052', 'NOTAS DE DEBITO M', 'TIPO=M|TIPO_FACTURA=ND COMPRA'),
 (12, 'COMPROBANTES_COMPRAS', '053', 'NOTAS DE CREDITO M', 'TIPO=M|TIPO_FACTURA=NC COMPRA'),
 (13, 'COMPROBANTES_COMPRAS', '019', 'FACTURAS DE EXPORTACION E', 'TIPO=E|TIPO_FACTURA=COMPRA');

-- credit/debit note types
INSERT INTO cred_deb_tipo (id, descripcion, aplicable, tipo_nota, tipo, cuenta_id, tiene_gastos) VALUES
 (1, 'DESCUENTO OBTENIDO', 'PROVEEDOR', 'CREDITO', '', 41000001, 0),
 (2, 'BONIFICACION POR VOLUMEN', 'PROVEEDOR', 'CREDITO', '', 41000001, 0),
 (3, 'INTERESES POR MORA', 'PROVEEDOR', 'DEBITO', '', 63000006, 0),
 (4, 'GASTOS DE FLETE', 'PROVEEDOR', 'DEBITO', '', 63000001, 1),
 (5, 'DEBITO BANCARIO', 'AMBOS', 'DEBITO', '', 63000004, 1);

-- suppliers: entidad id = 1000 + proveedor id (3846 -> 4846); each has its own account 211xxxxx
INSERT INTO entidad (id, apellido, nombre, tipo_documento, nro_documento, cuit, cuil, iva, sexo, direccion, localidad_id, telefono, celular, email, observacion, tipo, baja) VALUES
 (1001, 'Ferretería Industrial SA', '', 'CUIT', '30711111118', '30-71111111-8', '', 'RESPONSABLE INSCRIPTO', '', 'Av. Independencia 1200', 1, '0223-4710000', '', 'ventas@ferreteria.example', '', 'PROVEEDOR', NULL),
 (1003, 'Transportes del Sur SRL', '', 'CUIT', '30722222229', '30-72222222-9', '', 'RESPONSABLE INSCRIPTO', '', 'Ruta 2 km 390', 1, '0223-4720000', '', 'admin@transsur.example', '', 'PROVEEDOR', NULL),
 (1021, 'Distribuidora Norte SA', '', 'CUIT', '30733333330', '30-73333333-0', '', 'RESPONSABLE INSCRIPTO', '', 'Av. Constitución 5000', 1, '0223-4730000', '', 'cobranzas@dnorte.example', '', 'PROVEEDOR', NULL),
 (1025, 'Neumáticos Michelin Argentina', '', 'CUIT', '30744444441', '30-74444444-1', '', 'RESPONSABLE INSCRIPTO', '', 'Av. del Libertador 101', 2, '011-47400000', '', 'facturas@michelin.example', '', 'PROVEEDOR', NULL),
 (1991, 'Martínez', 'Juan', 'CUIT', '20255555552', '20-25555555-2', '', 'MONOTRIBUTO', 'M', 'Calle 12 345', 1, '', '223-5550000', 'jmartinez@example.com', '', 'PROVEEDOR', NULL),
 (4846, 'Servicios Eléctricos Costa SRL', '', 'CUIT', '30766666663', '30-76666666-3', '', 'RESPONSABLE INSCRIPTO', '', 'Av. Colón 3000', 1, '0223-4760000', '', 'info@secosta.example', '', 'PROVEEDOR', NULL);
INSERT INTO proveedor (id, entidad_id, razon_social, condicioniva, legajo, proveedor_categoria_id, observaciones, baja) VALUES
 (1, 1001, 'Ferretería Industrial SA', 'RESPONSABLE INSCRIPTO', 'P0001', 1, 'Cuenta 21100101', NULL),
 (3, 1003, 'Transportes del Sur SRL', 'RESPONSABLE INSCRIPTO', 'P0003', 2, 'Cuenta 21100103', NULL),
 (21, 1021, 'Distribuidora Norte SA', 'RESPONSABLE INSCRIPTO', 'P0021', 1, 'Cuenta 21100121', NULL),
 (25, 1025, 'Neumáticos Michelin Argentina', 'RESPONSABLE INSCRIPTO', 'P0025', 1, 'Cuenta 21100125', NULL),
 (991, 1991, 'Juan Martínez', 'MONOTRIBUTO', 'P0991', 2, 'Cuenta 21100991', NULL),
 (3846, 4846, 'Servicios Eléctricos Costa SRL', 'RESPONSABLE INSCRIPTO', 'P3846', 2, 'Cuenta 21103846', NULL);
INSERT INTO proveedor_categoria (id, categoria, padre_id) VALUES (1, 'MERCADERIAS', 0), (2, 'SERVICIOS', 0);
INSERT INTO entidad_cuenta (id, entidad_id, banco, cbu, alias_cbu, nro_cuenta) VALUES
 (1, 1001, 'Banco Galicia', '0070123430000001234567', 'FERRE.INDUS', '1234-5'),
 (2, 1021, 'Banco Nación', '0110123430000009876543', 'DIST.NORTE', '9876-5');

-- products with their price components (price list 1, company 1)
INSERT INTO lista_precio (id, descripcion, lista_precio_depende_id, fecha_baja, orden) VALUES (1, 'LISTA GENERAL', 0, NULL, 1);
INSERT INTO rubro (id, descripcion, rubro_padre_id, cuenta_id) VALUES (1, 'FERRETERIA', 0, 62200001), (2, 'NEUMATICOS', 0, 62200001);
INSERT INTO marca (id, descripcion, pertenece) VALUES (1, 'GENERICA', 'PRODUCTO'), (2, 'MICHELIN', 'PRODUCTO');
INSERT INTO tipo_producto_calculo (id, descripcion, tipo, formacalculo, orden) VALUES
 (1, 'Costo bruto', 'COSTO BRUTO', 'Importe', 1),
 (2, 'Bonificación', 'BONIF', 'Porcentaje', 2),
 (3, 'IVA', 'IVA', 'Porcentaje', 3),
 (4, 'Flete', 'FLETE', 'Porcentaje', 4),
 (5, 'Utilidad', 'UTILIDAD', 'Porcentaje', 5),
 (6, 'Precio venta', 'PRECIO VENTA', 'Importe', 6),
 (7, 'Código proveedor', 'CODIGO', 'Texto', 7);
INSERT INTO producto (id, descripcion, cod_bar, cod_bar_proveedor, rubro_id, marca_id, padre_producto_id, es_producto_stk) VALUES
 (1, 'TORNILLO HEXAGONAL 1/4 X 2', '7790000000011', 'FI-TH14', 1, 1, 0, 0),
 (2, 'MARTILLO CARPINTERO 500G', '7790000000028', 'FI-MC500', 1, 1, 0, 0),
 (3, 'CUBIERTA 195/65 R15', '7790000000035', 'MI-19565', 2, 2, 0, 0),
 (4, 'CABLE UNIPOLAR 2,5MM (METRO)', '7790000000042', 'DN-CU25', 1, 1, 0, 0);
INSERT INTO producto_calculo (id, producto_id, tipo_producto_calculo_id, lista_precio_id, empresa_id, moneda_id, proveedor_id, usuario_id, importe, texto, define_precio, adicionales, fechahora) VALUES
 (1, 1, 1, 1, 1, 1, 1, 1, 150, '', 0, '', '2026-12-01 10:00:00'),
 (2, 1, 3, 1, 1, 1, 1, 1, 21, '', 0, '', '2026-12-01 10:00:00'),
 (3, 1, 5, 1, 1, 1, 1, 1, 40, '', 1, '', '2026-12-01 10:00:00'),
 (4, 1, 7, 1, 1, 1, 1, 1, 0, 'FI-TH14', 0, '', '2026-12-01 10:00:00'),
 (5, 2, 1, 1, 1, 1, 1, 1, 8500, '', 0, '', '2026-12-01 10:00:00'),
 (6, 2, 3, 1, 1, 1, 1, 1, 21, '', 0, '', '2026-12-01 10:00:00'),
 (7, 2, 5, 1, 1, 1, 1, 1, 35, '', 1, '', '2026-12-01 10:00:00'),
 (8, 3, 1, 1, 1, 1, 25, 1, 95000, '', 0, '', '2026-12-01 10:00:00'),
 (9, 3, 2, 1, 1, 1, 25, 1, 5, '', 0, '', '2026-12-01 10:00:00'),
 (10, 3, 3, 1, 1, 1, 25, 1, 21, '', 0, '', '2026-12-01 10:00:00'),
 (11, 3, 5, 1, 1, 1, 25, 1, 30, '', 1, '', '2026-12-01 10:00:00'),
 (12, 4, 1, 1, 1, 1, 21, 1, 420, '', 0, '', '2026-12-01 10:00:00'),
 (13, 4, 3, 1, 1, 1, 21, 1, 10.5, '', 0, '', '2026-12-01 10:00:00'),
 (14, 4, 4, 1, 1, 1, 21, 1, 3, '', 0, '', '2026-12-01 10:00:00'),
 (15, 4, 5, 1, 1, 1, 21, 1, 50, '', 1, '', '2026-12-01 10:00:00');

-- cost centres (each one is an entity too) and expense types
INSERT INTO entidad (id, apellido, nombre, tipo, localidad_id) VALUES (1101, 'ADMINISTRACION', '', 'CENTRO COSTO', 1), (1102, 'PRODUCCION', '', 'CENTRO COSTO', 1);
INSERT INTO centro_costo (id, nombre, entidad_id) VALUES (1, 'ADMINISTRACION', 1101), (2, 'PRODUCCION', 1102);
INSERT INTO gasto_tipo (id, descripcion, centro_costo_id, cuenta_id, pertenece, baja) VALUES
 (1, 'FLETES', 0, 63000001, 'GASTOS GENERALES', 0),
 (2, 'ENERGIA ELECTRICA', 1, 63000002, 'GASTOS GENERALES', 0),
 (3, 'MANTENIMIENTO', 2, 63000003, 'GASTOS GENERALES', 0),
 (4, 'GASTOS BANCARIOS', 1, 63000004, 'GASTOS GENERALES', 0);

-- rights: the authorisations the screens ask for (usuario_id 0 = the description row), granted to
-- user 1 and 4083. The EXCLUIR ... rights (which skip a control) go to the supervisor 4083 only.
INSERT INTO usuario_autorizado (id, nombre, descripcion, usuario_id) VALUES
 (1, 'ACTUALIZAR COSTOS DESDE FACTURA COMPRA', 'Actualizar los costos de los productos desde la factura de compra.', 0),
 (2, 'ANULAR FACTURA PAGO IMPUESTO', 'Anular una factura de pago de impuesto.', 0),
 (3, 'ANULAR_REMITO_DE_PROVEEDORES', 'Anular un remito de proveedor.', 0),
 (4, 'AUTORIZAR ORDEN COMPRA', 'Autorizar la orden de compra.', 0),
 (5, 'ELIMINAR ORDEN COMPRA', 'Eliminar una orden de compra.', 0),
 (6, 'GENERAR FACTURA-REMITO PROVEEDOR DESDE OTRA SUCURSAL', 'Autorizar la generación de factura-remito proveedor desde otra sucursal.', 0),
 (7, 'HABILITAR ORDEN COMPRA VENCIDA', 'Habilitar una orden de compra vencida.', 0),
 (8, 'MODIFICAR FECHA RECEPCION ORDEN COMPRA', 'Modificar la fecha de recepción de una orden de compra.', 0),
 (9, 'MODIFICAR ORDEN DE COMPRA', 'Permite modificar una Orden de Compra.', 0),
 (10, 'MODIFICAR REMITO PROVEEDOR', 'Modificar un remito de proveedor.', 0),
 (11, 'REGISTRAR FACTURA COMPRA', 'Registrar facturas de compra.', 0),
 (12, 'REIMPRIMIR REMITO PROVEEDOR EGRESO', 'Reimprimir un remito de egreso a proveedor.', 0),
 (13, 'REMITOS CONCILIAR STOCK', 'Conciliar el stock de los remitos.', 0),
 (14, 'VER ORDEN COMPRA SUCURSALES', 'Habilita un filtro de selección de otras sucursales para autorizar órdenes de compra.', 0),
 (15, 'EXCLUIR CONTROL FACTURA PENDIENTE', 'Excluir el control de facturas pendientes.', 0),
 (16, 'EXCLUIR CONTROL REMITO PENDIENTE', 'Excluir el control de remitos pendientes.', 0),
 (17, 'EXCLUIR IVA COMPRA', 'Excluir el IVA de la compra.', 0);
INSERT INTO usuario_autorizado (id, nombre, descripcion, usuario_id)
 SELECT 100 + id, nombre, descripcion, 1 FROM usuario_autorizado WHERE usuario_id = 0 AND nombre NOT LIKE 'EXCLUIR%';
INSERT INTO usuario_autorizado (id, nombre, descripcion, usuario_id)
 SELECT 200 + id, nombre, descripcion, 4083 FROM usuario_autorizado WHERE usuario_id = 0;
-- == end base ==

-- == facturas ==
-- the account that AsentarDeudaReal looks up by its name (debts in other currencies)
INSERT INTO cuenta (id, cod, descripcion, madre_id, imputable, moneda_id) VALUES (14001, '1.1.6.01', 'MONEDA EXTRANJERA', 10000000, 'S', 1);
-- invoice 0001-00010001 of supplier 1 (entity 1001), registered with its journal entries: the
-- earliest COMPRA invoice, so Form1 FacturaCompra shows it (10 x 121 with IVA 21, IVA perception 25)
INSERT INTO proceso (id, tipo, comprobante, fechahora, fecha_operacion, observacion, caja_operacion_id, sucursal_id, usuario_id, proceso_id) VALUES
 (10001, 'FACTURA COMPRA', '0001-00010001', '2026-08-03 00:00:00', '2026-08-03 00:00:00', '', 0, 3, 1, 0);
INSERT INTO factura (id, nro_factura, fecha, vencimiento, tipo, tipo_factura, conciliado, entidad_id, proceso_id, sucursal_id, usuario_id, pto_vta_id, factura_id, observacion, anulado, entrega_local, excluir_control_remito, adicionales) VALUES
 (10001, '0001-00010001', '2026-08-03', '2026-09-02', 'A', 'COMPRA', 1, 1001, 10001, 3, 1, 0, 0, 'Tornillos', 0, 0, 0, 'real=True');
INSERT INTO factura_linea (id, factura_id, cantidad, cod_bar, descripcion, nro_remito, precio, bonificacion, iva, suntuario, vencimiento, producto_id, producto_stk_id, servicio_id, gasto_tipo_id, orden_id, trabajo_precio_id, moneda_id, entidad_id, sucursal_id, adicionales) VALUES
 (10001, 10001, 10, '7790000000011', 'TORNILLO HEXAGONAL 1/4 X 2', '', 121, 0, 21, 0, '1900-01-01', 1, 0, 0, 0, 0, 0, 1, 0, 3, '');
INSERT INTO factura_impuesto (id, factura_id, impuesto_id, importe) VALUES (10001, 10001, 5, 25);
INSERT INTO libro_diario (id, fechahora, vencimiento, cuenta_id, debe, haber, conciliado, reg_real, proceso_id, entidad_id, moneda_id, sucursal_id, comprobante, cuota, cuotas, corte, adicional) VALUES
 (10001, '2026-08-03 10:00:00', '2026-08-03', 62200001, 1000, 0, 1, 1, 10001, 1001, 1, 3, '0001-00010001', 0, 0, 0, ''),
 (10002, '2026-08-03 10:00:00', '2026-08-03', 11500001, 210, 0, 1, 1, 10001, 1001, 1, 3, '0001-00010001', 0, 0, 0, ''),
 (10003, '2026-08-03 10:00:00', '2026-08-03', 11500002, 25, 0, 1, 1, 10001, 0, 1, 3, '0001-00010001', 0, 0, 0, ''),
 (10004, '2026-08-03 10:00:00', '2026-09-02', 21100001, 0, 1235, 1, 1, 10001, 1001, 1, 3, '0001-00010001', 0, 0, 0, '');
-- remito 372 (Form1 FacturaCompraCantidad): tyres received from supplier 25 (entity 1025) at
-- branch 3, not invoiced yet; product 10001 is a second Michelin tyre with its cost components
INSERT INTO producto (id, descripcion, cod_bar, cod_bar_proveedor, rubro_id, marca_id, padre_producto_id, es_producto_stk) VALUES
 (10001, 'CUBIERTA 205/55 R16', '7790000100014', 'MI-20555', 2, 2, 0, 0);
INSERT INTO producto_calculo (id, producto_id, tipo_producto_calculo_id, lista_precio_id, empresa_id, moneda_id, proveedor_id, usuario_id, importe, texto, define_precio, adicionales, fechahora) VALUES
 (10001, 10001, 1, 1, 1, 1, 25, 1, 120000, '', 0, '', '2026-12-01 10:00:00'),
 (10002, 10001, 3, 1, 1, 1, 25, 1, 21, '', 0, '', '2026-12-01 10:00:00'),
 (10003, 10001, 5, 1, 1, 1, 25, 1, 30, '', 1, '', '2026-12-01 10:00:00');
INSERT INTO remito (id, num_remito, fechahora, tipo, pertenece, sucursal_origen_id, sucursal_destino_id, entidad_origen_id, entidad_destino_id, cliente_sucursal_id, pto_vta_id, usuario_id, comunicacion_linea_id, entregado, anulado, excluir_control_factura, observaciones, adicionales) VALUES
 (372, '0001-00000372', '2026-12-10 10:00:00', 'R', 'PROVEEDOR', 0, 3, 1025, 0, 0, 0, 4083, 0, '2026-12-10 10:00:00', 0, 0, 'Cubiertas Michelin', '');
INSERT INTO remito_linea (id, remito_id, producto_id, producto_stk_id, servicio_id, gasto_tipo_id, trabajo_precio_id, factura_linea_id, deposito_origen_id, deposito_destino_id, cod_bar, descripcion, cantidad, cantidad_recibida, costo, precio, adicionales) VALUES
 (10001, 372, 3, 0, 0, 0, 0, 0, 0, 0, '7790000000035', 'CUBIERTA 195/65 R15', 8, 0, 95000, 0, ''),
 (10002, 372, 10001, 0, 0, 0, 0, 0, 0, 0, '7790000100014', 'CUBIERTA 205/55 R16', 4, 0, 120000, 0, '');
-- Invoice 0007-00020901 of supplier 3 (entity 1003) whose goods come in two remitos: the line of
-- product 1 (50, remito 0003-00000501) is partly received (20, remito 20901), the one of product 2
-- (2, remito 0003-00000502) not yet; for FrmFacturasCompra's "Generar Remito Ingr.". Ids 20901+.
INSERT INTO proceso (id, tipo, comprobante, fechahora, fecha_operacion, observacion, caja_operacion_id, sucursal_id, usuario_id, proceso_id) VALUES
 (20901, 'FACTURA COMPRA', '0007-00020901', '2026-12-08 00:00:00', '2026-12-08 00:00:00', '', 0, 3, 1, 0);
INSERT INTO factura (id, nro_factura, fecha, vencimiento, tipo, tipo_factura, conciliado, entidad_id, proceso_id, sucursal_id, usuario_id, pto_vta_id, factura_id, observacion, anulado, entrega_local, excluir_control_remito, adicionales) VALUES
 (20901, '0007-00020901', '2026-12-08', '2027-01-07', 'A', 'COMPRA', 1, 1003, 20901, 3, 1, 0, 0, 'Entrega en dos remitos', 0, 0, 0, 'real=True');
INSERT INTO factura_linea (id, factura_id, cantidad, cod_bar, descripcion, nro_remito, precio, bonificacion, iva, suntuario, vencimiento, producto_id, producto_stk_id, servicio_id, gasto_tipo_id, orden_id, trabajo_precio_id, moneda_id, entidad_id, sucursal_id, adicionales) VALUES
 (20901, 20901, 50, '7790000000011', 'TORNILLO HEXAGONAL 1/4 X 2', '0003-00000501', 181.5, 0, 21, 0, '1900-01-01', 1, 0, 0, 0, 0, 0, 1, 0, 3, ''),
 (20902, 20901, 2, '7790000000028', 'MARTILLO CARPINTERO 500G', '0003-00000502', 10285, 0, 21, 0, '1900-01-01', 2, 0, 0, 0, 0, 0, 1, 0, 3, '');
INSERT INTO libro_diario (id, fechahora, vencimiento, cuenta_id, debe, haber, conciliado, reg_real, proceso_id, entidad_id, moneda_id, sucursal_id, comprobante, cuota, cuotas, corte, adicional) VALUES
 (20901, '2026-12-08 10:00:00', '2026-12-08', 62200001, 24500, 0, 1, 1, 20901, 1003, 1, 3, '0007-00020901', 0, 0, 0, ''),
 (20902, '2026-12-08 10:00:00', '2026-12-08', 11500001, 5145, 0, 1, 1, 20901, 1003, 1, 3, '0007-00020901', 0, 0, 0, ''),
 (20903, '2026-12-08 10:00:00', '2027-01-07', 21100001, 0, 29645, 1, 1, 20901, 1003, 1, 3, '0007-00020901', 0, 0, 0, '');
INSERT INTO remito (id, num_remito, fechahora, tipo, pertenece, sucursal_origen_id, sucursal_destino_id, entidad_origen_id, entidad_destino_id, cliente_sucursal_id, pto_vta_id, usuario_id, comunicacion_linea_id, entregado, anulado, excluir_control_factura, observaciones, adicionales) VALUES
 (20901, '0003-00000501', '2026-12-09 10:00:00', '', 'PROVEEDOR', 0, 3, 1003, 0, 0, 0, 1, 0, '2026-12-09 10:00:00', 0, 0, 'Primera entrega', '');
INSERT INTO remito_linea (id, remito_id, producto_id, producto_stk_id, servicio_id, gasto_tipo_id, trabajo_precio_id, factura_linea_id, deposito_origen_id, deposito_destino_id, cod_bar, descripcion, cantidad, cantidad_recibida, costo, precio, adicionales) VALUES
 (20901, 20901, 1, 0, 0, 0, 0, 20901, 0, 30001, '7790000000011', 'TORNILLO HEXAGONAL 1/4 X 2', 20, 20, 150, 0, '');
INSERT INTO factura_linea_remito_linea (id, factura_linea_id, remito_linea_id, cantidad) VALUES (20901, 20901, 20901, 20);
-- User 20901 (login marta, clave demo) holds no rights: with her as the session's user, FrmAutorizar
-- asks a supervisor (luis/demo) for them, e.g. the cost update of FrmFacturaCompraCantidad.
INSERT INTO usuario (id, nombre, apellido, login, clave, rol_id, sucursal_id) VALUES (20901, 'Marta', 'Díaz', 'marta', 'demo', 1, 3);
INSERT INTO usuario_sucursal (id, usuario_id, sucursal_id) VALUES (20901, 20901, 3);
-- == end facturas ==

-- == extras ==
-- The currencies an invoice's extra (FrmFacturaExtra) may be in: the dollar. Its debt posts against
-- MONEDA EXTRANJERA and the dollar supplier account 21100002.
INSERT INTO material (id, descripcion, moneda_id) VALUES (1, 'DOLAR', 2);
-- == end extras ==

-- == ordenes de compra ==
-- Services for the order's concept tab; reorder points of products 1 and 2 (no stock, so both are
-- below it) for FrmPuntoPedido; two orders of supplier 1: 20001 requested 40 days ago (expired,
-- to enable again) and 20002 approved, ready to invoice. Ids 20001+.
INSERT INTO servicio (id, descripcion, tipo, aplicable, cuenta_id) VALUES
 (20001, 'MANO DE OBRA INSTALACION', 'SERVICIO', 'PROVEEDOR', 62100002),
 (20002, 'SERVICIO DE TRANSPORTE', 'SERVICIO', 'PROVEEDOR', 63000001);
INSERT INTO producto_punto_pedido (id, producto_id, empresa_id, punto_pedido) VALUES
 (20001, 1, 1, 100), (20002, 2, 1, 10);
INSERT INTO ordencompra (id, proveedor_id, sucursal_id, usuario_id, fecha, fecha_entrega, estado, tipo, tipo_orden, factura_id, gasto_id, usuario_auth_id, usuario_compra_id, usuario_recibe_id, observaciones, adicionales) VALUES
 (20001, 1, 3, 1, CURDATE() - INTERVAL 40 DAY, CURDATE() - INTERVAL 10 DAY, 'INICIADO', 'BIENES DE CAMBIO', 'COMPRA', 0, 0, 0, 0, 0, 'Pedido vencido', ''),
 (20002, 1, 3, 1, CURDATE() - INTERVAL 5 DAY, CURDATE() + INTERVAL 25 DAY, 'APROBADO', 'BIENES DE CAMBIO', 'COMPRA', 0, 0, 1, 0, 0, 'Pedido aprobado', '');
UPDATE ordencompra SET fechahora_auth = fecha + INTERVAL 1 DAY WHERE id = 20002;
INSERT INTO ordencompra_linea (id, ordencompra_id, producto_id, servicio_id, gasto_tipo_id, impuesto_id, sucursal_id, entidad_id, descripcion, cantidad, importe, iva, bonif1, bonif2, bonif3, bonif4) VALUES
 (20001, 20001, 1, 0, 0, 0, 0, 0, 'TORNILLO HEXAGONAL 1/4 X 2', 200, 150, 21, 0, 0, 0, 0),
 (20002, 20002, 2, 0, 0, 0, 0, 0, 'MARTILLO CARPINTERO 500G', 4, 8500, 21, 10, 0, 0, 0),
 (20003, 20002, 1, 0, 0, 0, 0, 0, 'TORNILLO HEXAGONAL 1/4 X 2', 100, 150, 21, 0, 0, 0, 0);
-- Concepts of the registration screens' Concepto tab (it lists the services whose tipo holds
-- FACTURA, CREDITO or DEBITO by the voucher) and approved order 20901 of supplier 1 with only an
-- expense line (no products), which Autorizar OC's "Cargar gasto de caja" invoices. Ids 20901+.
INSERT INTO servicio (id, descripcion, tipo, aplicable, cuenta_id) VALUES
 (20901, 'REPARACION DE EQUIPOS', 'FACTURA', 'PROVEEDOR', 63000003),
 (20902, 'REINTEGRO POR SERVICIO NO PRESTADO', 'CREDITO', 'PROVEEDOR', 63000003),
 (20903, 'RECARGO POR MORA', 'DEBITO', 'PROVEEDOR', 63000006);
INSERT INTO ordencompra (id, proveedor_id, sucursal_id, usuario_id, fecha, fecha_entrega, estado, tipo, tipo_orden, factura_id, gasto_id, usuario_auth_id, usuario_compra_id, usuario_recibe_id, observaciones, adicionales) VALUES
 (20901, 1, 3, 1, CURDATE() - INTERVAL 2 DAY, CURDATE() + INTERVAL 28 DAY, 'APROBADO', 'BIENES DE USO', 'COMPRA', 0, 0, 1, 0, 0, 'Mantenimiento del autoelevador', '');
UPDATE ordencompra SET fechahora_auth = fecha + INTERVAL 1 DAY WHERE id = 20901;
INSERT INTO ordencompra_linea (id, ordencompra_id, producto_id, servicio_id, gasto_tipo_id, impuesto_id, sucursal_id, entidad_id, descripcion, cantidad, importe, iva, bonif1, bonif2, bonif3, bonif4) VALUES
 (20901, 20901, 0, 0, 3, 0, 0, 0, 'MANTENIMIENTO AUTOELEVADOR', 1, 50000, 21, 0, 0, 0, 0);
-- == end ordenes de compra ==

-- == remitos ==
-- FrmRemitosProveedor (host menu) for supplier 1 (entity 1001) at branch 3, ids 30001+:
-- remitos 30001 (two lines of product 1, one of product 2: grouped per product) and 30002 received
-- this month and not invoiced; 30003 received in June (before the screen's 4-month search);
-- 30004 annulled; 30005 goods sent back to supplier 1 (egreso); 30006 from supplier 21 (not listed
-- for supplier 1). Deposit 30001 of branch 3 receives them.
INSERT INTO sector (id, descripcion, tipo, sucursal_id) VALUES (30001, 'DEPOSITO', 'DEPOSITO', 3);
INSERT INTO deposito (id, nombre, nro_deposito, sector_id, entidad_id, baja) VALUES (30001, 'Depósito Central', 1, 30001, 0, NULL);
INSERT INTO remito (id, num_remito, fechahora, tipo, pertenece, sucursal_origen_id, sucursal_destino_id, entidad_origen_id, entidad_destino_id, cliente_sucursal_id, pto_vta_id, usuario_id, comunicacion_linea_id, entregado, anulado, excluir_control_factura, observaciones, adicionales) VALUES
 (30001, '0003-00030001', '2026-12-01 09:00:00', '', 'PROVEEDOR', 0, 3, 1001, 0, 0, 0, 1, 0, '2026-12-01 09:00:00', 0, 0, 'Tornillos y martillos', ''),
 (30002, '0003-00030002', '2026-12-05 11:00:00', '', 'PROVEEDOR', 0, 3, 1001, 0, 0, 0, 1, 0, '2026-12-05 11:00:00', 0, 0, 'Martillos', ''),
 (30003, '0003-00030003', '2026-06-10 10:00:00', '', 'PROVEEDOR', 0, 3, 1001, 0, 0, 0, 1, 0, '2026-06-10 10:00:00', 0, 0, 'Remito de junio', ''),
 (30004, '0003-00030004', '2026-11-20 10:00:00', '', 'PROVEEDOR', 0, 3, 1001, 0, 0, 0, 1, 0, '2026-11-20 10:00:00', 1, 0, 'Remito anulado', ''),
 (30005, '0003-00030005', '2026-12-07 15:00:00', '', 'PROVEEDOR', 3, 0, 0, 1001, 0, 0, 1, 0, NULL, 0, 0, 'Devolución de martillos', ''),
 (30006, '0005-00030006', '2026-12-03 10:00:00', '', 'PROVEEDOR', 0, 3, 1021, 0, 0, 0, 1, 0, '2026-12-03 10:00:00', 0, 0, 'Cable', '');
INSERT INTO remito_linea (id, remito_id, producto_id, producto_stk_id, servicio_id, gasto_tipo_id, trabajo_precio_id, factura_linea_id, deposito_origen_id, deposito_destino_id, cod_bar, descripcion, cantidad, cantidad_recibida, costo, precio, adicionales) VALUES
 (30001, 30001, 1, 0, 0, 0, 0, 0, 0, 30001, '7790000000011', 'TORNILLO HEXAGONAL 1/4 X 2', 100, 100, 150, 0, ''),
 (30002, 30001, 2, 0, 0, 0, 0, 0, 0, 30001, '7790000000028', 'MARTILLO CARPINTERO 500G', 5, 5, 8500, 0, ''),
 (30003, 30001, 1, 0, 0, 0, 0, 0, 0, 30001, '7790000000011', 'TORNILLO HEXAGONAL 1/4 X 2', 20, 20, 150, 0, ''),
 (30004, 30002, 2, 0, 0, 0, 0, 0, 0, 30001, '7790000000028', 'MARTILLO CARPINTERO 500G', 3, 3, 8500, 0, ''),
 (30005, 30003, 1, 0, 0, 0, 0, 0, 0, 30001, '7790000000011', 'TORNILLO HEXAGONAL 1/4 X 2', 10, 10, 150, 0, ''),
 (30006, 30004, 2, 0, 0, 0, 0, 0, 0, 30001, '7790000000028', 'MARTILLO CARPINTERO 500G', 1, 1, 8500, 0, ''),
 (30007, 30005, 2, 0, 0, 0, 0, 0, 30001, 0, '7790000000028', 'MARTILLO CARPINTERO 500G', 1, 0, 8500, 0, ''),
 (30008, 30006, 4, 0, 0, 0, 0, 0, 0, 30001, '7790000000042', 'CABLE UNIPOLAR 2,5MM (METRO)', 50, 50, 420, 0, '');
-- == end remitos ==

-- == pagos ==
-- Supplier 991 owes two invoices (1000 and 800) and has a credit note of 150 and an advance of 200;
-- supplier 21 owes two invoices (500, and 700 on a non-fiscal X invoice, not conciliado); supplier 1 owes one of 1200. Each voucher is a
-- process with its balanced journal entry (purchases 62200001 against the supplier's own account
-- 211xxxxx under the parent 21100000) and the line of its amount, without VAT as the entry posts it
-- all to purchases (the credit note's negative, as credit notes are stored).
INSERT INTO proceso (id, tipo, comprobante, fechahora, fecha_operacion, observacion, sucursal_id, usuario_id) VALUES
 (40001, 'FACTURA COMPRA', 'FC A 0001-00004001', '2026-11-10 10:00:00', '2026-11-10 10:00:00', '', 3, 1),
 (40002, 'FACTURA COMPRA', 'FC A 0001-00004002', '2026-11-20 10:00:00', '2026-11-20 10:00:00', '', 3, 1),
 (40003, 'NOTA CREDITO COMPRA', 'NC A 0001-00000401', '2026-11-25 10:00:00', '2026-11-25 10:00:00', '', 3, 1),
 (40004, 'FACTURA COMPRA', 'FC B 0002-00000701', '2026-11-05 10:00:00', '2026-11-05 10:00:00', '', 3, 1),
 (40005, 'FACTURA COMPRA', 'FC X 0002-00000702', '2026-11-18 10:00:00', '2026-11-18 10:00:00', '', 3, 1),
 (40006, 'FACTURA COMPRA', 'FC A 0003-00001201', '2026-11-12 10:00:00', '2026-11-12 10:00:00', '', 3, 1),
 (40007, 'ANTICIPO A PROVEEDORES', 'ANT 991', '2026-11-02 10:00:00', '2026-11-02 10:00:00', '', 3, 1);
INSERT INTO factura (id, nro_factura, fecha, vencimiento, tipo, tipo_factura, conciliado, entidad_id, proceso_id, sucursal_id, usuario_id, anulado) VALUES
 (40001, '0001-00004001', '2026-11-10', '2026-11-30', 'A', 'COMPRA', 1, 1991, 40001, 3, 1, 0),
 (40002, '0001-00004002', '2026-11-20', '2026-12-10', 'A', 'COMPRA', 1, 1991, 40002, 3, 1, 0),
 (40003, '0001-00000401', '2026-11-25', '2026-11-25', 'A', 'NC COMPRA', 1, 1991, 40003, 3, 1, 0),
 (40004, '0002-00000701', '2026-11-05', '2026-11-25', 'B', 'COMPRA', 1, 1021, 40004, 3, 1, 0),
 (40005, '0002-00000702', '2026-11-18', '2026-12-08', 'X', 'COMPRA', 0, 1021, 40005, 3, 1, 0),
 (40006, '0003-00001201', '2026-11-12', '2026-12-02', 'A', 'COMPRA', 1, 1001, 40006, 3, 1, 0);
INSERT INTO factura_linea (id, factura_id, cantidad, cod_bar, descripcion, nro_remito, precio, bonificacion, iva, suntuario, vencimiento, producto_id, producto_stk_id, servicio_id, gasto_tipo_id, orden_id, trabajo_precio_id, moneda_id, entidad_id, sucursal_id, adicionales) VALUES
 (40001, 40001, 1, '', 'MERCADERIAS VARIAS', '', 1000, 0, 0, 0, '2026-11-30', 0, 0, 0, 0, 0, 0, 1, 0, 3, ''),
 (40002, 40002, 1, '', 'MERCADERIAS VARIAS', '', 800, 0, 0, 0, '2026-12-10', 0, 0, 0, 0, 0, 0, 1, 0, 3, ''),
 (40003, 40003, 1, '', 'DEVOLUCION DE MERCADERIAS', '', -150, 0, 0, 0, '2026-11-25', 0, 0, 0, 0, 0, 0, 1, 0, 3, ''),
 (40004, 40004, 1, '', 'MERCADERIAS VARIAS', '', 500, 0, 0, 0, '2026-11-25', 0, 0, 0, 0, 0, 0, 1, 0, 3, ''),
 (40005, 40005, 1, '', 'MERCADERIAS VARIAS', '', 700, 0, 0, 0, '2026-12-08', 0, 0, 0, 0, 0, 0, 1, 0, 3, ''),
 (40006, 40006, 1, '', 'MERCADERIAS VARIAS', '', 1200, 0, 0, 0, '2026-12-02', 0, 0, 0, 0, 0, 0, 1, 0, 3, '');
INSERT INTO libro_diario (id, fechahora, vencimiento, cuenta_id, debe, haber, conciliado, reg_real, proceso_id, entidad_id, moneda_id, sucursal_id, comprobante, cuota, cuotas, corte, adicional) VALUES
 (40001, '2026-11-10 10:00:00', '2026-11-30', 62200001, 1000, 0, 1, 1, 40001, 1991, 1, 3, 'FC A 0001-00004001', 0, 0, 0, ''),
 (40002, '2026-11-10 10:00:00', '2026-11-30', 21100991, 0, 1000, 1, 1, 40001, 1991, 1, 3, 'FC A 0001-00004001', 0, 0, 0, ''),
 (40003, '2026-11-20 10:00:00', '2026-12-10', 62200001, 800, 0, 1, 1, 40002, 1991, 1, 3, 'FC A 0001-00004002', 0, 0, 0, ''),
 (40004, '2026-11-20 10:00:00', '2026-12-10', 21100991, 0, 800, 1, 1, 40002, 1991, 1, 3, 'FC A 0001-00004002', 0, 0, 0, ''),
 (40005, '2026-11-25 10:00:00', '2026-11-25', 21100991, 150, 0, 1, 1, 40003, 1991, 1, 3, 'NC A 0001-00000401', 0, 0, 0, ''),
 (40006, '2026-11-25 10:00:00', '2026-11-25', 62200001, 0, 150, 1, 1, 40003, 1991, 1, 3, 'NC A 0001-00000401', 0, 0, 0, ''),
 (40007, '2026-11-05 10:00:00', '2026-11-25', 62200001, 500, 0, 1, 1, 40004, 1021, 1, 3, 'FC B 0002-00000701', 0, 0, 0, ''),
 (40008, '2026-11-05 10:00:00', '2026-11-25', 21100121, 0, 500, 1, 1, 40004, 1021, 1, 3, 'FC B 0002-00000701', 0, 0, 0, ''),
 (40009, '2026-11-18 10:00:00', '2026-12-08', 62200001, 700, 0, 0, 1, 40005, 1021, 1, 3, 'FC X 0002-00000702', 0, 0, 0, ''),
 (40010, '2026-11-18 10:00:00', '2026-12-08', 21100121, 0, 700, 0, 1, 40005, 1021, 1, 3, 'FC X 0002-00000702', 0, 0, 0, ''),
 (40011, '2026-11-12 10:00:00', '2026-12-02', 62200001, 1200, 0, 1, 1, 40006, 1001, 1, 3, 'FC A 0003-00001201', 0, 0, 0, ''),
 (40012, '2026-11-12 10:00:00', '2026-12-02', 21100101, 0, 1200, 1, 1, 40006, 1001, 1, 3, 'FC A 0003-00001201', 0, 0, 0, ''),
 (40013, '2026-11-02 10:00:00', '2026-11-02', 11400001, 200, 0, 1, 1, 40007, 1991, 1, 3, 'ANT 991', 0, 0, 0, ''),
 (40014, '2026-11-02 10:00:00', '2026-11-02', 11100001, 0, 200, 1, 1, 40007, 1991, 1, 3, 'ANT 991', 0, 0, 0, '');
-- The payment forms enabled at branch 3 for paying suppliers (DlgPagoProveedor lists these).
INSERT INTO forma_pago_sucursal (id, forma_pago_id, sucursal_id) VALUES
 (40001, 1, 3), (40002, 2, 3), (40003, 3, 3), (40004, 4, 3), (40005, 5, 3), (40006, 6, 3), (40007, 8, 3), (40008, 9, 3);
-- The bank account of supplier 991 that transfers are made to.
INSERT INTO entidad_cuenta (id, entidad_id, banco, cbu, alias_cbu, nro_cuenta) VALUES (40001, 1991, 'Banco Provincia', '0140123401000004567890', 'JUAN.MARTINEZ', '4567-8');
-- DlgPagoProveedor offers as origin of a transfer the bank accounts whose baja is the 1900-01-01
-- mark (not taken down); the base account 1 is given that mark.
UPDATE banco_sucursal_cuenta SET baja = '1900-01-01' WHERE id = 1 AND baja IS NULL;
-- A confirmed payment order of supplier 1 (listed by Form1's Ordenes de pago), as Pago Simple saves
-- one: it pays 800 of invoice 40006 by transfer; its process 40008 holds the payment (bank) against
-- the debt its line cancels (supplier account), and pago_prov_proceso links the payment to the invoice.
INSERT INTO proceso (id, tipo, comprobante, fechahora, fecha_operacion, observacion, sucursal_id, usuario_id) VALUES
 (40008, 'PAGO PROVEEDOR', '1', '2026-12-05 10:00:00', '2026-12-05 10:00:00', '', 3, 1);
INSERT INTO orden_pago (id, nro_orden, pto_vta_id, proveedor_id, empresa_id, fechahora, confirmado, proceso_id, anulado, observaciones, comunicacion_linea_id) VALUES
 (40001, 1, 0, 1, 1, '2026-12-05 10:00:00', '2026-12-05 10:00:00', 40008, 0, '', 0);
INSERT INTO orden_pago_linea (id, orden_pago_id, descripcion, importe, factura_id, libro_diario_id, adicional) VALUES
 (40001, 40001, 'FC A 0003-00001201', 800, 40006, 40012, 'cuenta_id=21100101;comprobante=FC A 0003-00001201;cuota=0;cuotas=0;proceso_id=40006;pago_prov_id=0;vencimiento=2026-12-02 00:00:00;moneda_id=1;conciliado=1;sucursal_id=3');
INSERT INTO pago_prov (id, orden_pago_id, forma_pago_id, proceso_id, fecha, importe, conciliado, deposito, libro_diario_id) VALUES
 (40001, 40001, 5, 40008, '2026-12-05', 800, 0, 0, 0);
INSERT INTO pago_prov_cuenta (id, pago_prov_id, banco_sucursal_cuenta_id, entidad_cuenta_id, pago_cuenta_id, usuario_id, fechahora, nro_referencia) VALUES
 (40001, 40001, 1, 1, 0, 1, '2026-12-05 10:00:00', 'TRF-0100');
INSERT INTO pago_prov_proceso (id, pago_prov_id, orden_pago_id, retencion_id, proceso_id, libro_diario_id, cuenta_id, apagar, apagar_moneda_id, importe, conciliado, reg_real, cuota, corte) VALUES
 (40001, 40001, 0, 0, 40006, 0, 21100101, 800, 1, 800, 1, 1, 0, 0);
INSERT INTO libro_diario (id, fechahora, vencimiento, cuenta_id, debe, haber, conciliado, reg_real, proceso_id, entidad_id, moneda_id, sucursal_id, comprobante, cuota, cuotas, corte, adicional) VALUES
 (40015, '2026-12-05 10:00:00', '2026-12-05', 11100003, 0, 800, 1, 1, 40008, 1001, 1, 3, '1', 1, 1, 0, 'pago_prov_id=40001'),
 (40016, '2026-12-05 10:00:00', '2026-12-02', 21100101, 800, 0, 1, 1, 40008, 1001, 1, 3, 'FC A 0003-00001201', 0, 0, 0, '');
-- The company's credit card (FrmPagoTarjetaProv), paid from bank account 1.
INSERT INTO tarjeta_plastico (id, descripcion, nro, banco_sucursal_cuenta_id, dia_cierre, dia_vencimiento, activo) VALUES (40001, 'VISA EMPRESA', '4509', 1, 25, 10, 1);
-- The demo bank as a supplier (FrmGestionBanco, bank account 1), ids 15001+: its branch is entity
-- 15001, supplier 15001, whose account is the bank account's 11100003; a debit note of this month
-- (bank charges 350) is debited from that account.
INSERT INTO entidad (id, apellido, nombre, tipo_documento, nro_documento, cuit, iva, direccion, localidad_id, tipo) VALUES
 (15001, 'Banco de la Nación Argentina', '', 'CUIT', '30500010912', '30-50001091-2', 'RESPONSABLE INSCRIPTO', 'Av. Luro 2700', 1, 'PROVEEDOR');
INSERT INTO proveedor (id, entidad_id, razon_social, condicioniva, legajo, proveedor_categoria_id, observaciones, baja) VALUES
 (15001, 15001, 'Banco de la Nación Argentina', 'RESPONSABLE INSCRIPTO', 'P15001', 2, 'Cuenta 11100003', NULL);
UPDATE banco_sucursal SET entidad_id = 15001 WHERE id = 1;
INSERT INTO proceso (id, tipo, comprobante, fechahora, fecha_operacion, observacion, sucursal_id, usuario_id) VALUES
 (15001, 'NOTA DEBITO COMPRA', 'ND A 0001-00001501', CURDATE(), CURDATE(), '', 3, 1);
INSERT INTO factura (id, nro_factura, fecha, vencimiento, tipo, tipo_factura, conciliado, entidad_id, proceso_id, sucursal_id, usuario_id, anulado) VALUES
 (15001, '0001-00001501', CURDATE(), CURDATE(), 'A', 'ND COMPRA', 1, 15001, 15001, 3, 1, 0);
INSERT INTO factura_linea (id, factura_id, cantidad, cod_bar, descripcion, nro_remito, precio, bonificacion, iva, suntuario, vencimiento, producto_id, producto_stk_id, servicio_id, gasto_tipo_id, orden_id, trabajo_precio_id, moneda_id, entidad_id, sucursal_id, adicionales) VALUES
 (15001, 15001, 1, '', 'GASTOS BANCARIOS', '', 350, 0, 0, 0, CURDATE(), 0, 0, 0, 4, 0, 0, 1, 0, 3, '');
INSERT INTO libro_diario (id, fechahora, vencimiento, cuenta_id, debe, haber, conciliado, reg_real, proceso_id, entidad_id, moneda_id, sucursal_id, comprobante, cuota, cuotas, corte, adicional) VALUES
 (15001, CURDATE(), CURDATE(), 63000004, 350, 0, 1, 1, 15001, 15001, 1, 3, 'ND A 0001-00001501', 0, 0, 0, ''),
 (15002, CURDATE(), CURDATE(), 11100003, 0, 350, 1, 1, 15001, 15001, 1, 3, 'ND A 0001-00001501', 0, 0, 0, '');
-- Two third-party cheques given to supplier 1 (entity 1001) from branch 3; 15002 came back
-- rejected (the rejected ones are what FrmFacturasCompra returns): the supplier's debit note
-- 0001-00000630 charges it, and the cheque's movement is tied to that note's line.
INSERT INTO proceso (id, tipo, comprobante, fechahora, fecha_operacion, observacion, sucursal_id, usuario_id) VALUES
 (15002, 'NOTA DEBITO COMPRA', 'ND A 0001-00000630', '2026-11-22 10:00:00', '2026-11-22', '', 3, 1);
INSERT INTO factura (id, nro_factura, fecha, vencimiento, tipo, tipo_factura, conciliado, entidad_id, proceso_id, sucursal_id, usuario_id, anulado) VALUES
 (15002, '0001-00000630', '2026-11-22', '2026-11-22', 'A', 'ND COMPRA', 1, 1001, 15002, 3, 1, 0);
INSERT INTO factura_linea (id, factura_id, cantidad, cod_bar, descripcion, nro_remito, precio, bonificacion, iva, suntuario, vencimiento, producto_id, producto_stk_id, servicio_id, gasto_tipo_id, orden_id, trabajo_precio_id, moneda_id, entidad_id, sucursal_id, adicionales) VALUES
 (15002, 15002, 1, '', 'CHEQUE RECHAZADO 71500002', '', 630, 0, 0, 0, '2026-11-22', 0, 0, 0, 0, 0, 0, 1, 0, 3, '');
INSERT INTO libro_diario (id, fechahora, vencimiento, cuenta_id, debe, haber, conciliado, reg_real, proceso_id, entidad_id, moneda_id, sucursal_id, comprobante, cuota, cuotas, corte, adicional) VALUES
 (15003, '2026-11-22 10:00:00', '2026-11-22', 11100004, 630, 0, 1, 1, 15002, 1001, 1, 3, 'ND A 0001-00000630', 0, 0, 0, ''),
 (15004, '2026-11-22 10:00:00', '2026-11-22', 21100001, 0, 630, 1, 1, 15002, 1001, 1, 3, 'ND A 0001-00000630', 0, 0, 0, '');
INSERT INTO movimiento_estado (id, nombre, efecto) VALUES (15001, 'EGRESO', 'EGRESO');
INSERT INTO cheque (id, nro_cheque, banco, banco_sucursal_cuenta_id, importe, fecha_emision, vencimiento, pertenece, e_cheq, rechazado, conciliado, entidad_id) VALUES
 (15001, '71500001', 'Banco Galicia', 0, 420, '2026-11-01', '2026-11-15', 'TERCERO', 0, '1900-01-01', 1, 0),
 (15002, '71500002', 'Banco Provincia', 0, 630, '2026-11-03', '2026-11-20', 'TERCERO', 0, '2026-11-22', 1, 0);
INSERT INTO cheque_movimiento (id, cheque_id, movimiento_estado_id, fechahora, sucursal_id, entidad_id, pago_prov_id, pago_id, libro_diario_id, factura_linea_id, caja_operacion_id) VALUES
 (15001, 15001, 15001, '2026-11-10 10:00:00', 3, 1001, 0, 0, 0, 0, 0),
 (15002, 15002, 15001, '2026-11-10 10:00:00', 3, 1001, 0, 0, 0, 15002, 0);
-- == end pagos ==

-- == precios ==
-- A second price list, a wholesale-price component type; products of supplier 21 (and one of 991)
-- with their components in both lists (types of the base section), and a cost group; ids 50001+.
INSERT INTO lista_precio (id, descripcion, lista_precio_depende_id, fecha_baja, orden) VALUES (50002, 'LISTA MAYORISTA', 0, NULL, 2);
INSERT INTO rubro (id, descripcion, rubro_padre_id, cuenta_id) VALUES (50001, 'ALIMENTOS', 0, 62200001);
INSERT INTO tipo_producto_calculo (id, descripcion, tipo, formacalculo, orden) VALUES (50008, 'Precio mayorista', 'MAYORISTA', 'Importe', 8);
INSERT INTO producto (id, descripcion, cod_bar, cod_bar_proveedor, rubro_id, marca_id, padre_producto_id, es_producto_stk) VALUES
 (50001, 'ACEITE DE OLIVA 500 ML', '7790050001', 'AC-500', 50001, 1, 0, 0),
 (50002, 'VINAGRE DE VINO 1 L', '7790050002', 'VI-1000', 50001, 1, 0, 0),
 (50003, 'SAL FINA 1 KG', '7790050003', 'SA-1000', 50001, 1, 0, 0),
 (50004, 'ACEITE DE GIRASOL 900 ML', '7790050004', 'AG-900', 50001, 1, 0, 0);
INSERT INTO producto_calculo (id, producto_id, tipo_producto_calculo_id, lista_precio_id, empresa_id, moneda_id, proveedor_id, usuario_id, importe, texto, define_precio, adicionales, fechahora) VALUES
 (50001, 50001, 1, 1, 1, 1, 21, 1, 1000, '', 0, '', '2026-11-02 10:00:00'),
 (50002, 50001, 3, 1, 1, 1, 0, 1, 21, '', 0, '', '2026-11-02 10:00:00'),
 (50003, 50001, 5, 1, 1, 1, 0, 1, 30, '', 1, '', '2026-11-02 10:00:00'),
 (50004, 50001, 7, 1, 1, 1, 21, 1, 0, 'AC-500', 0, '', '2026-11-02 10:00:00'),
 (50005, 50002, 1, 1, 1, 1, 21, 1, 500, '', 0, '', '2026-11-02 10:00:00'),
 (50006, 50002, 3, 1, 1, 1, 0, 1, 21, '', 0, '', '2026-11-02 10:00:00'),
 (50007, 50002, 6, 1, 1, 1, 0, 1, 800, '', 1, '', '2026-11-02 10:00:00'),
 (50008, 50003, 1, 1, 1, 1, 991, 1, 200, '', 0, '', '2026-11-02 10:00:00'),
 (50009, 50003, 3, 1, 1, 1, 0, 1, 21, '', 0, '', '2026-11-02 10:00:00'),
 (50010, 50003, 5, 1, 1, 1, 0, 1, 50, '', 1, '', '2026-11-02 10:00:00'),
 (50011, 50004, 1, 1, 1, 1, 21, 1, 1000, '', 0, '', '2026-11-02 10:00:00'),
 (50012, 50004, 3, 1, 1, 1, 0, 1, 21, '', 0, '', '2026-11-02 10:00:00'),
 (50013, 50004, 5, 1, 1, 1, 0, 1, 25, '', 1, '', '2026-11-02 10:00:00'),
 (50014, 50001, 1, 50002, 1, 1, 21, 1, 1000, '', 0, '', '2026-11-02 10:00:00'),
 (50015, 50001, 3, 50002, 1, 1, 0, 1, 21, '', 0, '', '2026-11-02 10:00:00'),
 (50016, 50001, 5, 50002, 1, 1, 0, 1, 15, '', 1, '', '2026-11-02 10:00:00'),
 (50017, 50003, 1, 50002, 1, 1, 991, 1, 200, '', 0, '', '2026-11-02 10:00:00'),
 (50018, 50003, 3, 50002, 1, 1, 0, 1, 21, '', 0, '', '2026-11-02 10:00:00'),
 (50019, 50003, 5, 50002, 1, 1, 0, 1, 40, '', 1, '', '2026-11-02 10:00:00'),
 (50020, 50001, 50008, 1, 1, 1, 0, 1, 1390, '', 0, '', '2026-11-02 10:00:00'),
 (50021, 50004, 50008, 1, 1, 1, 0, 1, 1340, '', 0, '', '2026-11-02 10:00:00');
INSERT INTO producto_grupo (id, nombre, componentes_actualizables) VALUES (50001, 'ACEITES', 'COSTO BRUTO');
INSERT INTO producto_grupo_linea (id, producto_grupo_id, producto_id, activo) VALUES (50001, 50001, 50001, 1), (50002, 50001, 50004, 1);
-- A purchase invoice of supplier 21 (already paid) with two of these products, for FrmProductosComprados.
INSERT INTO factura (id, nro_factura, fecha, vencimiento, tipo, tipo_factura, conciliado, entidad_id, proceso_id, sucursal_id, usuario_id, pto_vta_id, factura_id, observacion, anulado, entrega_local, excluir_control_remito, adicionales) VALUES
 (50001, '0003-00050001', '2026-12-05', '2026-12-20', 'A', 'COMPRA', 1, 1021, 0, 3, 1, 0, 0, '', 0, 0, 1, '');
INSERT INTO factura_linea (id, factura_id, cantidad, cod_bar, descripcion, nro_remito, precio, bonificacion, iva, suntuario, vencimiento, producto_id, producto_stk_id, servicio_id, gasto_tipo_id, orden_id, trabajo_precio_id, moneda_id, entidad_id, sucursal_id, adicionales) VALUES
 (50001, 50001, 24, '7790050001', 'ACEITE DE OLIVA 500 ML', '', 1210, 0, 21, 0, '2026-12-20', 50001, 0, 0, 0, 0, 0, 1, 0, 3, ''),
 (50002, 50001, 12, '7790050002', 'VINAGRE DE VINO 1 L', '', 605, 0, 21, 0, '2026-12-20', 50002, 0, 0, 0, 0, 0, 1, 0, 3, '');
-- == end precios ==

-- == centros de costo y afip ==
-- Vouchers of September 2026 for the AFIP purchase/sales files (FrmRegInfCompVentas, period
-- 09-2026): purchases 60001 (A, supplier 1: 21% and 10.5% lines, IIBB perception), 60002 (A,
-- supplier 3846: a 21% expense line of cost centre ADMINISTRACION, IVA perception), 60003 (C,
-- supplier 991), 60005 (B, supplier 21, on the month's last day) and 60004 of 31 August
-- (outside the period); one sale 60011 (A) at point of sale
-- 60001 to the client entidad 60001. Line prices include VAT. Supplier 3846's expense line is
-- what FrmImportarComprobantesAfip suggests for its next invoices (tests/data/afip/).
INSERT INTO entidad (id, apellido, nombre, tipo_documento, nro_documento, cuit, cuil, iva, sexo, direccion, localidad_id, telefono, celular, email, observacion, tipo, baja) VALUES
 (60001, 'Hotel Costa Azul SA', '', 'CUIT', '30701234565', '30-70123456-5', '', 'RESPONSABLE INSCRIPTO', '', 'Bv. Marítimo 2000', 1, '', '', '', '', 'CLIENTE', NULL);
INSERT INTO pto_vta (id, nro, sucursal_id, descripcion, tipo, conciliado, adicionales) VALUES
 (60001, 5, 3, '0005 Casa Central FE', 'FE WEBSERVICE', 1, '');
INSERT INTO factura (id, nro_factura, fecha, vencimiento, tipo, tipo_factura, conciliado, entidad_id, proceso_id, sucursal_id, usuario_id, pto_vta_id, factura_id, observacion, anulado, entrega_local, excluir_control_remito, adicionales) VALUES
 (60001, '0003-00001234', '2026-09-05', '2026-10-05', 'A', 'COMPRA', 1, 1001, 0, 3, 1, 0, 0, '', 0, 0, 1, ''),
 (60002, '0002-00000077', '2026-09-12', '2026-10-12', 'A', 'COMPRA', 1, 4846, 0, 3, 1, 0, 0, '', 0, 0, 1, ''),
 (60003, '0001-00000045', '2026-09-20', '2026-09-20', 'C', 'COMPRA', 1, 1991, 0, 3, 1, 0, 0, '', 0, 0, 1, ''),
 (60004, '0003-00001190', '2026-08-31', '2026-09-30', 'A', 'COMPRA', 1, 1001, 0, 3, 1, 0, 0, '', 0, 0, 1, ''),
 (60005, '0002-00000690', '2026-09-30', '2026-10-30', 'B', 'COMPRA', 1, 1021, 0, 3, 1, 0, 0, '', 0, 0, 1, ''),
 (60011, '0005-00000101', '2026-09-15', '2026-09-15', 'A', 'FACTURA', 1, 60001, 0, 3, 1, 60001, 0, '', 0, 0, 1, '');
INSERT INTO factura_linea (id, factura_id, cantidad, cod_bar, descripcion, nro_remito, precio, bonificacion, iva, suntuario, vencimiento, producto_id, producto_stk_id, servicio_id, gasto_tipo_id, orden_id, trabajo_precio_id, moneda_id, entidad_id, sucursal_id, adicionales) VALUES
 (60001, 60001, 100, '', 'TORNILLO HEXAGONAL 1/4 X 2', '', 121, 0, 21, 0, '2026-10-05', 1, 0, 0, 0, 0, 0, 1, 0, 3, ''),
 (60002, 60001, 10, '', 'CABLE UNIPOLAR 2,5MM', '', 110.5, 0, 10.5, 0, '2026-10-05', 4, 0, 0, 0, 0, 0, 1, 0, 3, ''),
 (60003, 60002, 1, '', 'ENERGIA ELECTRICA', '', 24200, 0, 21, 0, '2026-10-12', 0, 0, 0, 2, 0, 0, 1, 1101, 3, ''),
 (60004, 60003, 1, '', 'MANTENIMIENTO', '', 5000, 0, 0, 0, '2026-09-20', 0, 0, 0, 3, 0, 0, 1, 1102, 3, ''),
 (60005, 60004, 1, '', 'MARTILLO CARPINTERO 500G', '', 6050, 0, 21, 0, '2026-09-30', 2, 0, 0, 0, 0, 0, 1, 0, 3, ''),
 (60006, 60005, 2, '', 'CABLE UNIPOLAR 2,5MM', '', 605, 0, 21, 0, '2026-10-30', 4, 0, 0, 0, 0, 0, 1, 0, 3, ''),
 (60011, 60011, 1, '', 'SERVICIO DE MANTENIMIENTO ELECTRICO', '', 60500, 0, 21, 0, '2026-09-15', 0, 0, 0, 0, 0, 0, 1, 0, 3, '');
INSERT INTO factura_impuesto (id, factura_id, impuesto_id, importe) VALUES
 (60001, 60001, 6, 250), (60002, 60002, 5, 600);
-- Vehicle brands and models for FrmRelacionCentroCostoGasto (it lists the models of VEHICULO
-- brands and relates products to them); tyre 3 already fits the first model. Ids 20901+.
INSERT INTO marca (id, descripcion, pertenece) VALUES (20901, 'FORD', 'VEHICULO'), (20902, 'FIAT', 'VEHICULO');
INSERT INTO modelo (id, nombre, descripcion, marca_id) VALUES
 (20901, 'RANGER 2.2', 'Pick-up diésel 2.2', 20901), (20902, 'RANGER 3.2', 'Pick-up diésel 3.2', 20901), (20903, 'TORO 2.0', 'Pick-up diésel 2.0', 20902);
INSERT INTO producto_modelo (id, producto_id, modelo_id) VALUES (20901, 3, 20901);
-- == end centros de costo y afip ==
