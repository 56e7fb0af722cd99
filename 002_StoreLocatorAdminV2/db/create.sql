-- Databases and user for the store locator (run as root).
CREATE DATABASE IF NOT EXISTS storelocator CHARACTER SET utf8mb4;
CREATE DATABASE IF NOT EXISTS storelocator_live CHARACTER SET utf8mb4;
CREATE USER IF NOT EXISTS 'storelocator'@'localhost' IDENTIFIED BY 'storelocator';
CREATE USER IF NOT EXISTS 'storelocator'@'127.0.0.1' IDENTIFIED BY 'storelocator';
GRANT ALL PRIVILEGES ON storelocator.* TO 'storelocator'@'localhost', 'storelocator'@'127.0.0.1';
GRANT ALL PRIVILEGES ON storelocator_live.* TO 'storelocator'@'localhost', 'storelocator'@'127.0.0.1';
FLUSH PRIVILEGES;
