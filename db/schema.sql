-- The tables and columns that modCompras reads and writes (MariaDB), plainest form.

CREATE TABLE IF NOT EXISTS `afip_tablas` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `codigo` TEXT NULL,
  `descripcion` TEXT NULL,
  `adicionales` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `banco` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `banco_conciliacion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `libro_diario_id` INT NULL,
  `banco_sucursal_cuenta_id` INT NULL,
  `fecha` DATETIME NULL,
  `usuario_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `banco_sucursal` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `banco_id` INT NULL,
  `nombre` TEXT NULL,
  `entidad_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `banco_sucursal_cuenta` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `banco_sucursal_id` INT NULL,
  `cuenta_id` INT NULL,
  `nro_cuenta` TEXT NULL,
  `cbu` TEXT NULL,
  `moneda_id` INT NULL,
  `empresa_id` INT NULL,
  `baja` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `billete` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `moneda_id` INT NULL,
  `nro_serie` TEXT NULL,
  `denominacion` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `billete_movimiento` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `billete_id` INT NULL,
  `proceso_id` INT NULL,
  `sucursal_id` INT NULL,
  `tipo` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `caja` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `sucursal_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `caja_operacion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `caja_id` INT NULL,
  `sucursal_id` INT NULL,
  `usuario_id` INT NULL,
  `apertura` DATETIME NULL,
  `cierre` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `caracteristica` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `tipo` TEXT NULL,
  `descripcion` TEXT NULL,
  `fecha_baja` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `centro_costo` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `entidad_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `cheque` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nro_cheque` TEXT NULL,
  `banco` TEXT NULL,
  `banco_sucursal_cuenta_id` INT NULL,
  `importe` DECIMAL(20,6) NULL,
  `fecha_emision` DATETIME NULL,
  `vencimiento` DATETIME NULL,
  `pertenece` TEXT NULL,
  `e_cheq` TINYINT(1) NULL,
  `rechazado` DATETIME NULL,
  `conciliado` TINYINT(1) NULL,
  `entidad_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `cheque_movimiento` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `cheque_id` INT NULL,
  `movimiento_estado_id` INT NULL,
  `fechahora` DATETIME NULL,
  `sucursal_id` INT NULL,
  `entidad_id` INT NULL,
  `pago_prov_id` INT NULL,
  `pago_id` INT NULL,
  `libro_diario_id` INT NULL,
  `factura_linea_id` INT NULL,
  `caja_operacion_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `cliente_sucursal` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `entidad_id` INT NULL,
  `nombre` TEXT NULL,
  `direccion` TEXT NULL,
  `localidad_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `comunicacion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `entidad_id` INT NULL,
  `asunto` TEXT NULL,
  `fechahora` DATETIME NULL,
  `usuario_id` INT NULL,
  `estado` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `comunicacion_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `comunicacion_id` INT NULL,
  `entidad_id` INT NULL,
  `usuario_id` INT NULL,
  `motivo_id` INT NULL,
  `factura_id` INT NULL,
  `valoracion` INT NULL,
  `observaciones` TEXT NULL,
  `fechahora` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `costo_material` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_stk_id` INT NULL,
  `material_id` INT NULL,
  `cantidad` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `cred_deb` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `factura_linea_id` INT NULL,
  `cred_deb_linea_id` INT NULL,
  `observaciones` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `cred_deb_tipo` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `aplicable` TEXT NULL,
  `tipo_nota` TEXT NULL,
  `tipo` TEXT NULL,
  `cuenta_id` INT NULL,
  `tiene_gastos` TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `cuenta` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `cod` TEXT NULL,
  `descripcion` TEXT NULL,
  `madre_id` INT NULL,
  `imputable` TEXT NULL,
  `moneda_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `deposito` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `nro_deposito` INT NULL,
  `sector_id` INT NULL,
  `entidad_id` INT NULL,
  `baja` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `deposito_entidad` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `entidad_id` INT NULL,
  `deposito_id` INT NULL,
  `baja` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `devengamiento` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `fecha` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `devengamiento_proceso` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `devengamiento_id` INT NULL,
  `proceso_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `empresa` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `cuit` TEXT NULL,
  `condicion_iva` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `entidad` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `apellido` TEXT NULL,
  `nombre` TEXT NULL,
  `tipo_documento` TEXT NULL,
  `nro_documento` TEXT NULL,
  `cuit` TEXT NULL,
  `cuil` TEXT NULL,
  `iva` TEXT NULL,
  `sexo` TEXT NULL,
  `direccion` TEXT NULL,
  `localidad_id` INT NULL,
  `telefono` TEXT NULL,
  `celular` TEXT NULL,
  `email` TEXT NULL,
  `observacion` TEXT NULL,
  `tipo` TEXT NULL,
  `baja` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `entidad_caracteristica` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `entidad_id` INT NULL,
  `caracteristica_id` INT NULL,
  `valor` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `entidad_cuenta` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `entidad_id` INT NULL,
  `banco` TEXT NULL,
  `cbu` TEXT NULL,
  `alias_cbu` TEXT NULL,
  `nro_cuenta` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `factura` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nro_factura` TEXT NULL,
  `fecha` DATETIME NULL,
  `vencimiento` DATETIME NULL,
  `tipo` TEXT NULL,
  `tipo_factura` TEXT NULL,
  `conciliado` TINYINT(1) NULL,
  `entidad_id` INT NULL,
  `proceso_id` INT NULL,
  `sucursal_id` INT NULL,
  `usuario_id` INT NULL,
  `pto_vta_id` INT NULL,
  `factura_id` INT NULL,
  `observacion` TEXT NULL,
  `anulado` TINYINT(1) NULL,
  `entrega_local` TINYINT(1) NULL,
  `excluir_control_remito` TINYINT(1) NULL,
  `adicionales` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `factura_extra` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `factura_id` INT NULL,
  `moneda_id` INT NULL,
  `importe` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `factura_impuesto` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `factura_id` INT NULL,
  `impuesto_id` INT NULL,
  `importe` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `factura_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `factura_id` INT NULL,
  `cantidad` DECIMAL(20,6) NULL,
  `cod_bar` TEXT NULL,
  `descripcion` TEXT NULL,
  `nro_remito` TEXT NULL,
  `precio` DECIMAL(20,6) NULL,
  `bonificacion` DECIMAL(20,6) NULL,
  `iva` DECIMAL(20,6) NULL,
  `suntuario` DECIMAL(20,6) NULL,
  `vencimiento` DATETIME NULL,
  `producto_id` INT NULL,
  `producto_stk_id` INT NULL,
  `servicio_id` INT NULL,
  `gasto_tipo_id` INT NULL,
  `orden_id` INT NULL,
  `trabajo_precio_id` INT NULL,
  `moneda_id` INT NULL,
  `entidad_id` INT NULL,
  `sucursal_id` INT NULL,
  `adicionales` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `factura_linea_orden` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `factura_linea_id` INT NULL,
  `orden_material_id` INT NULL,
  `orden_trabajo_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `factura_linea_precio` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `factura_linea_id` INT NULL,
  `moneda_id` INT NULL,
  `importe` DECIMAL(20,6) NULL,
  `conciliado` TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `factura_linea_remito_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `factura_linea_id` INT NULL,
  `remito_linea_id` INT NULL,
  `cantidad` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `fiscal` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pto_vta_id` INT NULL,
  `marca` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `fiscal_lote` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `fiscal_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `forma_pago` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `tipo` TEXT NULL,
  `moneda_id` INT NULL,
  `cuenta_id` INT NULL,
  `aplicable` TEXT NULL,
  `es_cta_cte` TINYINT(1) NULL,
  `operacion_conciliada` TEXT NULL,
  `activo` TINYINT(1) NULL,
  `otras_monedas` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `forma_pago_sucursal` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `forma_pago_id` INT NULL,
  `sucursal_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `formulario_configuracion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre_form` TEXT NULL,
  `adicionales` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `gasto` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `tipo` TEXT NULL,
  `comprobante` TEXT NULL,
  `fecha` DATETIME NULL,
  `vencimiento` DATETIME NULL,
  `descripcion` TEXT NULL,
  `entidad_id` INT NULL,
  `sucursal_id` INT NULL,
  `proceso_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `gasto_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `gasto_id` INT NULL,
  `gasto_tipo_id` INT NULL,
  `descripcion` TEXT NULL,
  `importe` DECIMAL(20,6) NULL,
  `iva` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `gasto_tipo` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `centro_costo_id` INT NULL,
  `cuenta_id` INT NULL,
  `pertenece` TEXT NULL,
  `baja` TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `impuesto` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `descripcion` TEXT NULL,
  `orden` INT NULL,
  `grupo` TEXT NULL,
  `tipo` TEXT NULL,
  `valor` DECIMAL(20,6) NULL,
  `cuenta_id` INT NULL,
  `adicionales` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `libro_diario` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `fechahora` DATETIME NULL,
  `vencimiento` DATETIME NULL,
  `cuenta_id` INT NULL,
  `debe` DECIMAL(20,6) NULL,
  `haber` DECIMAL(20,6) NULL,
  `conciliado` TINYINT(1) NULL,
  `reg_real` TINYINT(1) NULL,
  `proceso_id` INT NULL,
  `entidad_id` INT NULL,
  `moneda_id` INT NULL,
  `sucursal_id` INT NULL,
  `comprobante` TEXT NULL,
  `cuota` INT NULL,
  `cuotas` INT NULL,
  `corte` INT NULL,
  `adicional` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `libro_iva` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `empresa_id` INT NULL,
  `periodo` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `libro_iva_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `libro_iva_id` INT NULL,
  `libro_diario_id` INT NULL,
  `usuario_id` INT NULL,
  `fechahora` DATETIME NULL,
  `excluir` TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `lista_precio` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `lista_precio_depende_id` INT NULL,
  `fecha_baja` DATETIME NULL,
  `orden` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `localidad` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `provincia_id` INT NULL,
  `codigo_postal` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `log` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `accion` TEXT NULL,
  `tabla` TEXT NULL,
  `registro_id` INT NULL,
  `descripcion` TEXT NULL,
  `fechahora` DATETIME NULL,
  `usuario_id` INT NULL,
  `sucursal_id` INT NULL,
  `adicionales` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `log_acceso` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `tipo` TEXT NULL,
  `formulario` TEXT NULL,
  `parametro` TEXT NULL,
  `usuario_id` INT NULL,
  `sucursal_id` INT NULL,
  `fechahora` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `lote` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nro_lote` INT NULL,
  `posnet_id` INT NULL,
  `fecha` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `marca` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `pertenece` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `material` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `moneda_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `mesa_entrada` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nro_guia` TEXT NULL,
  `fecha` DATETIME NULL,
  `sucursal_id` INT NULL,
  `usuario_id` INT NULL,
  `comunicacion_linea_id` INT NULL,
  `observaciones` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `mesa_entrada_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `mesa_entrada_id` INT NULL,
  `proveedor_id` INT NULL,
  `producto_id` INT NULL,
  `nro_comprobante` TEXT NULL,
  `mercaderia` TEXT NULL,
  `cantidad_registrada` DECIMAL(20,6) NULL,
  `cantidad_real` DECIMAL(20,6) NULL,
  `observaciones` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `mesa_entrada_moneda` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `mesa_entrada_linea_id` INT NULL,
  `moneda_id` INT NULL,
  `importe` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `mesa_entrada_seguimiento` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `mesa_entrada_linea_id` INT NULL,
  `comunicacion_linea_id` INT NULL,
  `factura_id` INT NULL,
  `usuario_id` INT NULL,
  `estado` TEXT NULL,
  `fechahora` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `modelo` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `descripcion` TEXT NULL,
  `marca_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `moneda` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `simbolo` TEXT NULL,
  `cotizacion` DECIMAL(20,6) NULL,
  `moneda_base_id` INT NULL,
  `orden` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `motivo` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `padre_id` INT NULL,
  `tipo` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `movimiento` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `fechahora` DATETIME NULL,
  `estado` TEXT NULL,
  `movimiento_estado_id` INT NULL,
  `producto_stk_id` INT NULL,
  `deposito_id` INT NULL,
  `usuario_id` INT NULL,
  `sucursal_id` INT NULL,
  `factura_id` INT NULL,
  `remito_id` INT NULL,
  `observaciones` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `movimiento_comprobante` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `fechahora` DATETIME NULL,
  `pago_tarjeta_id` INT NULL,
  `pago_vale_id` INT NULL,
  `pago_cuenta_id` INT NULL,
  `sucursal_id` INT NULL,
  `usuario_id` INT NULL,
  `movimiento_estado_id` INT NULL,
  `proceso_id` INT NULL,
  `caja_operacion_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `movimiento_estado` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `efecto` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `orden` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nro_orden` TEXT NULL,
  `fecha` DATETIME NULL,
  `entidad_id` INT NULL,
  `sucursal_id` INT NULL,
  `estado` TEXT NULL,
  `observaciones` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `orden_material` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `orden_id` INT NULL,
  `material_id` INT NULL,
  `cantidad` DECIMAL(20,6) NULL,
  `costo` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `orden_pago` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nro_orden` INT NULL,
  `pto_vta_id` INT NULL,
  `proveedor_id` INT NULL,
  `empresa_id` INT NULL,
  `fechahora` DATETIME NULL,
  `confirmado` DATETIME NULL,
  `proceso_id` INT NULL,
  `anulado` INT NULL,
  `observaciones` TEXT NULL,
  `comunicacion_linea_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `orden_pago_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `orden_pago_id` INT NULL,
  `descripcion` TEXT NULL,
  `importe` DECIMAL(20,6) NULL,
  `factura_id` INT NULL,
  `libro_diario_id` INT NULL,
  `adicional` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `orden_pago_retencion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `orden_pago_id` INT NULL,
  `retencion_id` INT NULL,
  `proceso_id` INT NULL,
  `fecha` DATETIME NULL,
  `importe_retenido` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `orden_trabajo` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `orden_id` INT NULL,
  `trabajo_precio_id` INT NULL,
  `cantidad` DECIMAL(20,6) NULL,
  `costo` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ordencompra` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `proveedor_id` INT NULL,
  `sucursal_id` INT NULL,
  `usuario_id` INT NULL,
  `fecha` DATETIME NULL,
  `fecha_entrega` DATETIME NULL,
  `estado` TEXT NULL,
  `tipo` TEXT NULL,
  `tipo_orden` TEXT NULL,
  `factura_id` INT NULL,
  `gasto_id` INT NULL,
  `usuario_auth_id` INT NULL,
  `fechahora_auth` DATETIME NULL,
  `usuario_compra_id` INT NULL,
  `fechahora_compra` DATETIME NULL,
  `usuario_recibe_id` INT NULL,
  `fechahora_recepcion` DATETIME NULL,
  `observaciones` TEXT NULL,
  `adicionales` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ordencompra_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `ordencompra_id` INT NULL,
  `producto_id` INT NULL,
  `servicio_id` INT NULL,
  `gasto_tipo_id` INT NULL,
  `impuesto_id` INT NULL,
  `sucursal_id` INT NULL,
  `entidad_id` INT NULL,
  `descripcion` TEXT NULL,
  `cantidad` DECIMAL(20,6) NULL,
  `importe` DECIMAL(20,6) NULL,
  `iva` DECIMAL(20,6) NULL,
  `vencimiento` DATETIME NULL,
  `bonif1` DECIMAL(20,6) NULL,
  `bonif2` DECIMAL(20,6) NULL,
  `bonif3` DECIMAL(20,6) NULL,
  `bonif4` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `ordencompra_linea_comprobante_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `ordencompra_linea_id` INT NULL,
  `factura_linea_id` INT NULL,
  `remito_linea_id` INT NULL,
  `cantidad` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `factura_id` INT NULL,
  `proceso_id` INT NULL,
  `forma_pago_id` INT NULL,
  `importe` DECIMAL(20,6) NULL,
  `vuelto` TINYINT(1) NULL,
  `vencimiento` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_cta_cte` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pago_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_cuenta` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pago_id` INT NULL,
  `banco_sucursal_cuenta_id` INT NULL,
  `orden_pago_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_detalle` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `factura_id` INT NULL,
  `forma_pago_id` INT NULL,
  `cuota` INT NULL,
  `importe` DECIMAL(20,6) NULL,
  `vencimiento` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_digital` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pago_id` INT NULL,
  `nro_operacion` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_prov` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `orden_pago_id` INT NULL,
  `forma_pago_id` INT NULL,
  `proceso_id` INT NULL,
  `fecha` DATETIME NULL,
  `importe` DECIMAL(20,6) NULL,
  `conciliado` TINYINT(1) NULL,
  `deposito` TINYINT(1) NULL,
  `libro_diario_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_prov_cuenta` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pago_prov_id` INT NULL,
  `banco_sucursal_cuenta_id` INT NULL,
  `entidad_cuenta_id` INT NULL,
  `pago_cuenta_id` INT NULL,
  `usuario_id` INT NULL,
  `fechahora` DATETIME NULL,
  `nro_referencia` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_prov_proceso` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pago_prov_id` INT NULL,
  `orden_pago_id` INT NULL,
  `retencion_id` INT NULL,
  `proceso_id` INT NULL,
  `libro_diario_id` INT NULL,
  `cuenta_id` INT NULL,
  `apagar` DECIMAL(20,6) NULL,
  `apagar_moneda_id` INT NULL,
  `importe` DECIMAL(20,6) NULL,
  `conciliado` TINYINT(1) NULL,
  `reg_real` TINYINT(1) NULL,
  `cuota` INT NULL,
  `corte` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_prov_tarjeta` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pago_prov_id` INT NULL,
  `tarjeta_plastico_id` INT NULL,
  `nro_cupon` TEXT NULL,
  `vencimiento` DATETIME NULL,
  `cuotas` INT NULL,
  `descuento_tipo` TEXT NULL,
  `descuento` DECIMAL(20,6) NULL,
  `tope` DECIMAL(20,6) NULL,
  `servicio_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_retencion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pago_id` INT NULL,
  `retencion_id` INT NULL,
  `nro_comprobante` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_tarjeta` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pago_id` INT NULL,
  `pago_tarjeta_id` INT NULL,
  `fecha` DATETIME NULL,
  `vencimiento` DATETIME NULL,
  `dias_cobro` INT NULL,
  `lote_id` INT NULL,
  `lote` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_vale` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pago_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pago_vale_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pago_vale_id` INT NULL,
  `sucursal_id` INT NULL,
  `importe` DECIMAL(20,6) NULL,
  `descripcion` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `parametro` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `valor` TEXT NULL,
  `descripcion` TEXT NULL,
  `acceso` INT NULL,
  `grupo` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `percepcion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `rubro` TEXT NULL,
  `provincia_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `proceso` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `tipo` TEXT NULL,
  `comprobante` TEXT NULL,
  `fechahora` DATETIME NULL,
  `fecha_operacion` DATETIME NULL,
  `observacion` TEXT NULL,
  `caja_operacion_id` INT NULL,
  `sucursal_id` INT NULL,
  `usuario_id` INT NULL,
  `proceso_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `producto` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `cod_bar` TEXT NULL,
  `cod_bar_proveedor` TEXT NULL,
  `rubro_id` INT NULL,
  `marca_id` INT NULL,
  `padre_producto_id` INT NULL,
  `es_producto_stk` TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `producto_calculo` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_id` INT NULL,
  `tipo_producto_calculo_id` INT NULL,
  `lista_precio_id` INT NULL,
  `empresa_id` INT NULL,
  `moneda_id` INT NULL,
  `proveedor_id` INT NULL,
  `usuario_id` INT NULL,
  `importe` DECIMAL(20,6) NULL,
  `texto` TEXT NULL,
  `define_precio` TINYINT(1) NULL,
  `adicionales` TEXT NULL,
  `fechahora` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `producto_calculo_historico` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_id` INT NULL,
  `tipo_producto_calculo_id` INT NULL,
  `lista_precio_id` INT NULL,
  `empresa_id` INT NULL,
  `moneda_id` INT NULL,
  `proveedor_id` INT NULL,
  `usuario_id` INT NULL,
  `importe` DECIMAL(20,6) NULL,
  `texto` TEXT NULL,
  `define_precio` TINYINT(1) NULL,
  `adicionales` TEXT NULL,
  `fechahora` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `producto_calculo_programacion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_id` INT NULL,
  `tipo_producto_calculo_id` INT NULL,
  `lista_precio_id` INT NULL,
  `empresa_id` INT NULL,
  `moneda_id` INT NULL,
  `proveedor_id` INT NULL,
  `importe` DECIMAL(20,6) NULL,
  `texto` TEXT NULL,
  `define_precio` TINYINT(1) NULL,
  `adicionales` TEXT NULL,
  `fechahora` DATETIME NULL,
  `fechahora_actualizar` DATETIME NULL,
  `actualizado` TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `producto_cantidad` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_id` INT NULL,
  `deposito_id` INT NULL,
  `sucursal_id` INT NULL,
  `cantidad` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `producto_foto` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_id` INT NULL,
  `archivo` TEXT NULL,
  `foto` LONGBLOB NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `producto_grupo` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `componentes_actualizables` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `producto_grupo_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_grupo_id` INT NULL,
  `producto_id` INT NULL,
  `activo` TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `producto_modelo` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_id` INT NULL,
  `modelo_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `producto_stk` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_id` INT NULL,
  `descripcion` TEXT NULL,
  `cod_bar` TEXT NULL,
  `cod_bar_proveedor` TEXT NULL,
  `cantidad` DECIMAL(20,6) NULL,
  `iva` DECIMAL(20,6) NULL,
  `suntuario` DECIMAL(20,6) NULL,
  `costo` DECIMAL(20,6) NULL,
  `precio` DECIMAL(20,6) NULL,
  `utilidad` DECIMAL(20,6) NULL,
  `deposito_id` INT NULL,
  `sucursal_id` INT NULL,
  `factura_id` INT NULL,
  `vendido` TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `promocion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `aplicable` TEXT NULL,
  `empresa_id` INT NULL,
  `fecha_baja` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `promocion_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `promocion_id` INT NULL,
  `producto_id` INT NULL,
  `descripcion` TEXT NULL,
  `tipo` TEXT NULL,
  `descuento` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `propiedad_producto` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_id` INT NULL,
  `propiedad_id` INT NULL,
  `propiedad_valor_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `propiedad_valor` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `propiedad_id` INT NULL,
  `valor` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `proveedor` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `entidad_id` INT NULL,
  `razon_social` TEXT NULL,
  `condicioniva` TEXT NULL,
  `legajo` TEXT NULL,
  `proveedor_categoria_id` INT NULL,
  `observaciones` TEXT NULL,
  `baja` DATETIME NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `proveedor_categoria` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `categoria` TEXT NULL,
  `padre_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `provincia` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `pais_id` INT NULL,
  `codigo_afip` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `pto_vta` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nro` INT NULL,
  `sucursal_id` INT NULL,
  `descripcion` TEXT NULL,
  `tipo` TEXT NULL,
  `conciliado` TINYINT(1) NULL,
  `adicionales` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `remito` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `num_remito` TEXT NULL,
  `fechahora` DATETIME NULL,
  `tipo` TEXT NULL,
  `pertenece` TEXT NULL,
  `sucursal_origen_id` INT NULL,
  `sucursal_destino_id` INT NULL,
  `entidad_origen_id` INT NULL,
  `entidad_destino_id` INT NULL,
  `cliente_sucursal_id` INT NULL,
  `pto_vta_id` INT NULL,
  `usuario_id` INT NULL,
  `comunicacion_linea_id` INT NULL,
  `entregado` DATETIME NULL,
  `anulado` TINYINT(1) NULL,
  `excluir_control_factura` TINYINT(1) NULL,
  `observaciones` TEXT NULL,
  `adicionales` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `remito_linea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `remito_id` INT NULL,
  `producto_id` INT NULL,
  `producto_stk_id` INT NULL,
  `servicio_id` INT NULL,
  `gasto_tipo_id` INT NULL,
  `trabajo_precio_id` INT NULL,
  `factura_linea_id` INT NULL,
  `deposito_origen_id` INT NULL,
  `deposito_destino_id` INT NULL,
  `cod_bar` TEXT NULL,
  `descripcion` TEXT NULL,
  `cantidad` DECIMAL(20,6) NULL,
  `cantidad_recibida` DECIMAL(20,6) NULL,
  `costo` DECIMAL(20,6) NULL,
  `precio` DECIMAL(20,6) NULL,
  `adicionales` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `retencion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `provincia_id` INT NULL,
  `cuenta_id` INT NULL,
  `forma_pago_id` INT NULL,
  `adicionales` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `rol_restriccion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `rol_id` INT NULL,
  `formulario` TEXT NULL,
  `seccion` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `rubro` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `rubro_padre_id` INT NULL,
  `cuenta_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `sector` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `tipo` TEXT NULL,
  `sucursal_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `servicio` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `tipo` TEXT NULL,
  `aplicable` TEXT NULL,
  `cuenta_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `sucursal` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `nro` INT NULL,
  `empresa_id` INT NULL,
  `entidad_id` INT NULL,
  `localidad_id` INT NULL,
  `baja` DATETIME NULL,
  `pic_icon` LONGBLOB NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `tarea` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `prioridad` INT NULL,
  `fecha_hora` DATETIME NULL,
  `fecha_hora_tarea` DATETIME NULL,
  `fecha_hora_fin` DATETIME NULL,
  `entidad_id` INT NULL,
  `telefono_contacto` TEXT NULL,
  `observaciones` TEXT NULL,
  `estado` TEXT NULL,
  `comunicacion_linea_id` INT NULL,
  `usuario_id_registro` INT NULL,
  `usuario_id_responsable` INT NULL,
  `tarea_categoria_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `tarea_categoria` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `grupo` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `tarjeta_cupon_gastos` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `pago_tarjeta_id` INT NULL,
  `tarjeta_percepcion_id` INT NULL,
  `importe` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `tarjeta_percepcion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `alicuota` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `tarjeta_plastico` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `nro` TEXT NULL,
  `banco_sucursal_cuenta_id` INT NULL,
  `dia_cierre` INT NULL,
  `dia_vencimiento` INT NULL,
  `activo` TINYINT(1) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `tipo_producto_calculo` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `descripcion` TEXT NULL,
  `tipo` TEXT NULL,
  `formacalculo` TEXT NULL,
  `orden` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `trabajo_precio` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nro_trabajo` TEXT NULL,
  `observacion` TEXT NULL,
  `costo` DECIMAL(20,6) NULL,
  `utilidad` DECIMAL(20,6) NULL,
  `moneda_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `usuario_autorizado` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `descripcion` TEXT NULL,
  `usuario_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `usuario_sucursal` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `usuario_id` INT NULL,
  `sucursal_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- moneda.CotizarAFecha: the quotes of each currency over time (pesos per unit from fecha on).
CREATE TABLE IF NOT EXISTS `moneda_cotizacion` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `moneda_id` INT NULL,
  `fecha` DATETIME NULL,
  `cotizacion` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- usuario: a user is an entity (usuario inherits entidad):
-- the columns of entidad plus its own; clave is the password FrmAutorizar checks with the login.
CREATE TABLE IF NOT EXISTS `usuario` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `apellido` TEXT NULL,
  `nombre` TEXT NULL,
  `tipo_documento` TEXT NULL,
  `nro_documento` TEXT NULL,
  `cuit` TEXT NULL,
  `cuil` TEXT NULL,
  `sexo` TEXT NULL,
  `direccion` TEXT NULL,
  `localidad_id` INT NULL,
  `telefono` TEXT NULL,
  `celular` TEXT NULL,
  `email` TEXT NULL,
  `observacion` TEXT NULL,
  `tipo` TEXT NULL,
  `baja` DATETIME NULL,
  `login` TEXT NULL,
  `rol_id` INT NULL,
  `sucursal_id` INT NULL,
  `clave` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- modStock.ClsPuntoPedido: the reorder point of a product in a company (the stock module's data;
-- no entity of modEntities models it).
CREATE TABLE IF NOT EXISTS `producto_punto_pedido` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_id` INT NULL,
  `empresa_id` INT NULL,
  `punto_pedido` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- modStock.ClsProducto.actualizarCostosProductosFabricados: the components of a manufactured
-- product (producto_id) and the quantity of each (componente_id) it takes.
CREATE TABLE IF NOT EXISTS `producto_componente` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `producto_id` INT NULL,
  `componente_id` INT NULL,
  `cantidad` DECIMAL(20,6) NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;
