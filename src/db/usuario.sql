-- The MySQL user that "Subir Facturas.ini" names for both connections on this machine.
CREATE USER IF NOT EXISTS 'subir_facturas'@'localhost' IDENTIFIED BY 'subir_facturas';
GRANT ALL PRIVILEGES ON datos1.* TO 'subir_facturas'@'localhost';
GRANT ALL PRIVILEGES ON base_web.* TO 'subir_facturas'@'localhost';
