-- Seed data for the stand-in server (MariaDB database zenbeno_db) used by this project's runs
-- and tests. Tables come from the schema file; this file only empties and fills them.
-- The rubric labels and the phone numbers match the listings served by the web directory
-- stand-in (stubs/webstub/listings.txt). Phones are stored as 10 digits without spaces,
-- the form the program looks them up with (telsmails.tel, plus ident for residential listings).
SET NAMES utf8mb4;

DELETE FROM messages;
DELETE FROM cat;
DELETE FROM telsmails;

INSERT INTO messages (logiciel, message) VALUES
  ('V9', 'Version 9.1.0 disponible'),
  ('ZENBENO', 'Service opérationnel : maintenance prévue dimanche de 2 h à 4 h, les captures seront suspendues.');

-- Rubrics of the listings' activities, then labels the program filters out
-- (matching 'C[0-9]', empty, containing '?').
INSERT INTO cat (libelle) VALUES
  ('Plombiers'),
  ('Chauffagistes'),
  ('Électriciens'),
  ('Serruriers'),
  ('Boulangeries-pâtisseries'),
  ('Traiteurs'),
  ('Restaurants'),
  ('Pizzerias'),
  ('Librairies'),
  ('C12 divers'),
  ('C3 autres activités'),
  (''),
  ('Rubrique à vérifier ?');

-- Professional listings (looked up by tel) and residential ones (tel and ident).
INSERT INTO telsmails (tel, email, ident) VALUES
  ('0556441201', 'plomberie.bordelaise@example.fr', '33100101'),
  ('0556632222', 'dumas.chauffage@example.fr', '33100122'),
  ('0478370303', 'bouchon.chez.meme@example.fr', '69100203'),
  ('0556812210', 'jean.dupont@example.fr', '60000001'),
  ('0478603344', 'berenice.muller@example.fr', '60000006');
