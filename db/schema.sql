-- The tables and columns that modCompras reads and writes (MariaDB), plainest form.

CREATE TABLE IF NOT EXISTS `empresa` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `cuit` TEXT NULL,
  `condicion_iva` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `sucursal` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `nro` INT NULL,
  `empresa_id` INT NULL,
  `entidad_id` INT NULL,
  `localidad_id` INT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

CREATE TABLE IF NOT EXISTS `usuario` (
  `id` INT NOT NULL AUTO_INCREMENT PRIMARY KEY,
  `nombre` TEXT NULL,
  `apellido` TEXT NULL
) ENGINE=InnoDB DEFAULT CHARSET=utf8mb4;

-- extra
