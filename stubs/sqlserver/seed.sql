-- Seed of the SQL Server stand-in: the settings table, the exchange queue of the local invoices
-- (rows of user 7 with XML are uploaded; user 8's and the empty one stay) and the table that
-- dbo.qerPrejetiRacuniXmlIzmenjava stores received invoices in. TEXT and BLOB columns are served as
-- nvarchar(max) and varbinary(max).
CREATE TABLE tfsNastavitev (StrankaID NVARCHAR(50));
INSERT INTO tfsNastavitev (StrankaID) VALUES ('S100');

CREATE TABLE terPrejetiRacuniIzmenjava (Zaporedje BIGINT PRIMARY KEY, UporabnikIDJoObdeluje INT,
                                        VsebinaXML TEXT, Posnetek BLOB);
INSERT INTO terPrejetiRacuniIzmenjava VALUES (11, 7, '<Invoice><ID>L-11</ID><Partner>Čebelarstvo Žnidar</Partner></Invoice>', X'255044462D312E340A25204C2D31310A');
INSERT INTO terPrejetiRacuniIzmenjava VALUES (12, 7, '<Invoice><ID>L-12</ID></Invoice>', NULL);
INSERT INTO terPrejetiRacuniIzmenjava VALUES (13, 8, '<Invoice><ID>L-13</ID></Invoice>', NULL);
INSERT INTO terPrejetiRacuniIzmenjava VALUES (14, 7, '', NULL);

CREATE TABLE terPrejetiRacuniXml (Id INTEGER PRIMARY KEY, strXML TEXT, Posnetek BLOB, Prejeto NVARCHAR(30));
