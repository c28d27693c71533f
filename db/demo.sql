-- Rows for a person to try the program: the branch and user that Form1 offers (3 and 1), the
-- fixed ids that its buttons load, and the lookup rows that the screens list.

-- == base ==
INSERT INTO empresa (id, nombre, cuit, condicion_iva) VALUES (1, 'Empresa Demo', '30-71234567-8', 'RESPONSABLE INSCRIPTO');
INSERT INTO sucursal (id, nombre, nro, empresa_id, entidad_id, localidad_id) VALUES (3, 'Casa Central', 1, 1, 0, 1);
INSERT INTO usuario (id, nombre, apellido) VALUES (1, 'Ana', 'Gómez'), (4083, 'Luis', 'Pérez');
-- == end base ==

-- == facturas ==
-- == end facturas ==

-- == notas y gestion de facturas ==
-- == end notas y gestion de facturas ==

-- == ordenes de compra ==
-- == end ordenes de compra ==

-- == remitos ==
-- == end remitos ==

-- == pagos ==
-- == end pagos ==

-- == precios ==
-- == end precios ==

-- == centros de costo y afip ==
-- == end centros de costo y afip ==

-- == inicio ==
-- == end inicio ==
