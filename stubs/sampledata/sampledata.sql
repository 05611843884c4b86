-- Stands in for the vendor's client database content: a small sample data set for src/schema.sql.
-- make-data.sh loads it with the schema into dorsario.db.
--
-- Vehicles (rescue card id = fza-hst-lfnr):
--   01-023-0045 Aurelia Stella, 1,4 l petrol, saloon         HSN/TSN 0005/ABC, plate BAB1234
--   01-023-0046 Aurelia Stella, electric, saloon
--   01-023-0050 Aurelia Vega, diesel, estate, AWD, auxiliary heater   HSN/TSN 0005/XYZ (with 0051, 0054)
--   01-023-0051 Aurelia Vega, diesel, estate, AWD, LPG system
--   01-023-0054 Aurelia Vega, diesel, estate, FWD
--   01-023-0053 Aurelia Vega, diesel, convertible
--   01-023-0052 Aurelia Vega, hybrid, estate (sub type 2)
--   01-015-0007 Borvik Fjord (no equipment codes)               HSN/TSN 0603/005
--   01-042-0012 Calderon Tramonto, 1,6 l petrol
--   01-042-0013 Calderon Tramonto, no engine code

INSERT INTO language (langIsoCode, ID, langOrder, defaultLangOrder) VALUES
	('de', 1, 1, 1),
	('en', 2, 2, 2);

INSERT INTO defaultLangOrder (cultureIsoCode, languageIsoCode, languageOrder) VALUES
	('de', 'de', 1),
	('de', 'en', 2),
	('', 'en', 1),
	('', 'de', 2);

-- Makers (class 41, codeWert = hstCode).
INSERT INTO benennung (benennungsKlasse, codeWert, langIsoCodeID, langIsoCode, text) VALUES
	(41, 23, 1, 'de', 'Aurelia'),
	(41, 23, 2, 'en', 'Aurelia'),
	(41, 15, 1, 'de', 'Borvik'),
	(41, 15, 2, 'en', 'Borvik'),
	(41, 42, 1, 'de', 'Calderon'),
	(41, 42, 2, 'en', 'Calderon');

-- Vehicle kind (class 31, codeWert = fzaCode).
INSERT INTO benennung (benennungsKlasse, codeWert, langIsoCodeID, langIsoCode, text) VALUES
	(31, 1, 1, 'de', 'Personenkraftwagen'),
	(31, 1, 2, 'en', 'Passenger car');

-- Main types.
INSERT INTO haupttyp (ID, fzaCode, hstCode, htCode) VALUES
	(1, 1, 23, 101),
	(2, 1, 23, 102),
	(3, 1, 15, 201),
	(4, 1, 42, 301);

-- Main type names (class 42, codeWert = haupttyp.ID).
INSERT INTO benennung (benennungsKlasse, codeWert, langIsoCodeID, langIsoCode, text) VALUES
	(42, 1, 1, 'de', 'Stella (Baureihe S1)'),
	(42, 1, 2, 'en', 'Stella (series S1)'),
	(42, 2, 1, 'de', 'Vega (Baureihe V2)'),
	(42, 2, 2, 'en', 'Vega (series V2)'),
	(42, 3, 1, 'de', 'Fjord (Baureihe F1)'),
	(42, 3, 2, 'en', 'Fjord (series F1)'),
	(42, 4, 1, 'de', 'Tramonto (Baureihe T3)'),
	(42, 4, 2, 'en', 'Tramonto (series T3)');

-- Equipment codes per maker: 1x engine, 2x body, 3x other 1, 4x other 2.
INSERT INTO av (ID, fzaCode, hstCode, avCode) VALUES
	(1, 1, 23, 11),
	(2, 1, 23, 12),
	(3, 1, 23, 13),
	(4, 1, 23, 14),
	(5, 1, 23, 21),
	(6, 1, 23, 22),
	(7, 1, 23, 23),
	(8, 1, 23, 31),
	(9, 1, 23, 32),
	(10, 1, 23, 41),
	(11, 1, 23, 42),
	(12, 1, 42, 11);

-- Equipment names (class 27, codeWert = av.ID; 0 and -1 are the texts for code 0).
INSERT INTO benennung (benennungsKlasse, codeWert, langIsoCodeID, langIsoCode, text) VALUES
	(27, 0, 1, 'de', 'keine Unterscheidung'),
	(27, 0, 2, 'en', 'no distinction'),
	(27, -1, 1, 'de', 'alle anderen'),
	(27, -1, 2, 'en', 'all others'),
	(27, 1, 1, 'de', '1,4 l Benzin 74 kW'),
	(27, 1, 2, 'en', '1.4 l petrol 74 kW'),
	(27, 2, 1, 'de', 'Elektroantrieb 100 kW'),
	(27, 2, 2, 'en', 'Electric drive 100 kW'),
	(27, 3, 1, 'de', '2,0 l Diesel 110 kW'),
	(27, 3, 2, 'en', '2.0 l diesel 110 kW'),
	(27, 4, 1, 'de', '2,0 l Hybrid 135 kW'),
	(27, 4, 2, 'en', '2.0 l hybrid 135 kW'),
	(27, 5, 1, 'de', 'Limousine'),
	(27, 5, 2, 'en', 'Saloon'),
	(27, 6, 1, 'de', 'Kombi'),
	(27, 6, 2, 'en', 'Estate'),
	(27, 7, 1, 'de', 'Cabriolet'),
	(27, 7, 2, 'en', 'Convertible'),
	(27, 8, 1, 'de', 'Allradantrieb'),
	(27, 8, 2, 'en', 'All-wheel drive'),
	(27, 9, 1, 'de', 'Frontantrieb'),
	(27, 9, 2, 'en', 'Front-wheel drive'),
	(27, 10, 1, 'de', 'Standheizung'),
	(27, 10, 2, 'en', 'Auxiliary heater'),
	(27, 11, 1, 'de', 'Autogasanlage (LPG)'),
	(27, 11, 2, 'en', 'LPG system'),
	(27, 12, 1, 'de', '1,6 l Benzin 90 kW'),
	(27, 12, 2, 'en', '1.6 l petrol 90 kW');

-- Vehicles. Stella: the engine decides (unique after the engine list). Vega with diesel: body,
-- other 1 and other 2 all offer two entries, so it stays ambiguous until the last list.
INSERT INTO zuordnung (fzaCode, hstCode, htCode, utCode, motorAvCode, karosserieAvCode, sonstigeAv1Code, sonstigeAv2Code, lfnr) VALUES
	(1, 23, 101, 1, 11, 21, 0, 0, 45),
	(1, 23, 101, 1, 12, 21, 0, 0, 46),
	(1, 23, 102, 1, 13, 22, 31, 41, 50),
	(1, 23, 102, 1, 13, 22, 31, 42, 51),
	(1, 23, 102, 1, 13, 22, 32, 0, 54),
	(1, 23, 102, 1, 13, 23, 0, 0, 53),
	(1, 23, 102, 2, 14, 22, 0, 0, 52),
	(1, 15, 201, 1, 0, 0, 0, 0, 7),
	(1, 42, 301, 1, 11, 0, 0, 0, 12),
	(1, 42, 301, 1, 0, 0, 0, 0, 13);

INSERT INTO utvHsnTsn (fzaCode, hstCode, htCode, utCode, utvCode, hsn, tsn) VALUES
	(1, 23, 101, 1, 1, '0005', 'ABC'),
	(1, 23, 102, 1, 1, '0005', 'XYZ'),
	(1, 15, 201, 1, 1, '0603', '005');

INSERT INTO utvAv (fzaCode, hstCode, htCode, utCode, utvCode, avVector) VALUES
	(1, 23, 101, 1, 1, '0001100021'),
	(1, 23, 102, 1, 1, '0001300022'),
	(1, 15, 201, 1, 1, '');

INSERT INTO licenseHsnTsn (license, hsn, tsn) VALUES
	('BAB1234', '0005', 'ABC'),
	('MXY987', '0005', 'XYZ');

INSERT INTO bildAnsicht (ansichtCode, ansichtReihenfolge) VALUES
	('front', 1),
	('side', 2),
	('rear', 3);

INSERT INTO notifications (key, languageCode, labelOrder, text) VALUES
	('warning', 'de', 0, 'Achtung: Fahrzeug mit alternativem Antrieb. Hinweise der Rettungskarte beachten.'),
	('warning', 'en', 0, 'Caution: vehicle with alternative drive. Follow the notes on the rescue card.'),
	('vehicleLabelDetails', 'de', 1, 'HSN'),
	('vehicleLabelDetails', 'de', 2, 'TSN'),
	('vehicleLabelDetails', 'de', 3, 'Kraftstoff'),
	('vehicleLabelDetails', 'de', 4, 'FIN'),
	('vehicleLabelDetails', 'en', 1, 'HSN'),
	('vehicleLabelDetails', 'en', 2, 'TSN'),
	('vehicleLabelDetails', 'en', 3, 'Fuel'),
	('vehicleLabelDetails', 'en', 4, 'VIN'),
	('additionalText', 'de', 0, 'Fahrzeugdaten aus der Kennzeichenabfrage.'),
	('additionalText', 'en', 0, 'Vehicle data from the licence plate lookup.'),
	('cleanUpTextError', 'de', 0, 'Nicht alle überflüssigen Dateien konnten gelöscht werden.'),
	('cleanUpTextError', 'en', 0, 'Not all unneeded files could be deleted.'),
	('cleanUpTextSuccess', 'de', 0, 'Die überflüssigen Dateien wurden gelöscht.'),
	('cleanUpTextSuccess', 'en', 0, 'The unneeded files have been deleted.'),
	('serviceError', 'de', 0, 'Der Client-Dienst konnte unter <URL> nicht gestartet werden. Soll der Dienst abgeschaltet werden?'),
	('serviceError', 'en', 0, 'The client service could not be started at <URL>. Switch the service off?'),
	('HSNExceeds', 'de', 0, 'Die HSN muss genau 4 Zeichen lang sein.'),
	('HSNExceeds', 'en', 0, 'The HSN must be exactly 4 characters long.'),
	('TSNExceeds', 'de', 0, 'Die TSN muss genau 3 Zeichen lang sein.'),
	('TSNExceeds', 'en', 0, 'The TSN must be exactly 3 characters long.'),
	('CountryCodeError', 'de', 0, 'Der Ländercode wird nicht unterstützt.'),
	('CountryCodeError', 'en', 0, 'The country code is not supported.'),
	('ClientServiceMessages', 'de', 0, 'Die Anfrage wurde vom Benutzer abgelehnt.'),
	('ClientServiceMessages', 'en', 0, 'The request was declined by the user.'),
	('ParameterExceedsError', 'de', 0, 'Bitte nur einen Fahrzeugschlüssel angeben.'),
	('ParameterExceedsError', 'en', 0, 'Please give only one vehicle key.'),
	('ClientServiceTitle', 'de', 0, 'Anfrage eines anderen Programms'),
	('ClientServiceTitle', 'en', 0, 'Request from another program'),
	('ClientServiceQuestion', 'de', 0, 'Ein anderes Programm fragt Fahrzeugdaten ab. Soll die Anfrage beantwortet werden?'),
	('ClientServiceQuestion', 'en', 0, 'Another program asks for vehicle data. Shall the request be answered?');

INSERT INTO property (key, value) VALUES
	('rdbdata.pdfpwd', 'sample'),
	('rdbdata.countries', 'D,A,CH'),
	('service.userinteraction.hsntsn', 'False'),
	('service.userinteraction.license', 'False'),
	('service.userinteraction.vin', 'False');
