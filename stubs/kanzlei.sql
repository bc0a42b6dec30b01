-- Stand-in for the law-office suite's database: the three tables that the programs read, with
-- the columns they read and a few rows. stubs/sqlserver.py serves it as a catalog.
CREATE TABLE akten (id INTEGER PRIMARY KEY, aktenzeichen TEXT NOT NULL, Kurzrubrum TEXT);
CREATE TABLE adressen (id INTEGER PRIMARY KEY, Vollername TEXT);
CREATE TABLE aktenbeteiligte (id INTEGER PRIMARY KEY, akte INTEGER REFERENCES akten (id),
                              adresse INTEGER REFERENCES adressen (id), betreff TEXT);

INSERT INTO akten VALUES (1, '4711', 'Müller ./. Schmidt'), (2, '0815', 'Bauer ./. Stadtwerke'),
                         (3, '4712', NULL);
INSERT INTO adressen VALUES (12, 'Dr. Anna Müller'), (13, 'Karl Schmidt'), (14, 'Eva Bauer');
INSERT INTO aktenbeteiligte VALUES (3, 1, 12, 'Kaufvertrag vom 01.03.2026'),
                                   (4, 1, 13, 'Mängelrüge'), (5, 2, 14, 'Stromrechnung 2025');
