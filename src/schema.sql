-- Schema of the client database dorsario.db: the tables and columns that the program's queries
-- read. Codes are integers; HSN, TSN, vectors, language codes and texts are text. The program
-- copies the file into memory and builds its indexes there (ClientDatabase.connectToDb).

-- Data languages. The first column is the language code (read by SELECT * in that order);
-- langIsoCodeID in benennung refers to ID. langOrder is rewritten in memory from the user's
-- data language priority, lowest first.
CREATE TABLE language (
	langIsoCode TEXT,
	ID INTEGER,
	langOrder INTEGER,
	defaultLangOrder INTEGER
);

-- Default data language order per culture; rows with an empty cultureIsoCode are the fallback.
CREATE TABLE defaultLangOrder (
	cultureIsoCode TEXT,
	languageIsoCode TEXT,
	languageOrder INTEGER
);

-- Names per class and code: 31 vehicle kind (codeWert = fzaCode), 41 maker (codeWert = hstCode),
-- 42 main type (codeWert = haupttyp.ID), 27 equipment (codeWert = av.ID, 0 for "no equipment
-- code", -1 for the label of code 0 in a list that offers other codes too).
CREATE TABLE benennung (
	benennungsKlasse INTEGER,
	codeWert INTEGER,
	langIsoCodeID INTEGER,
	langIsoCode TEXT,
	text TEXT
);

-- Main types of a maker.
CREATE TABLE haupttyp (
	ID INTEGER,
	fzaCode INTEGER,
	hstCode INTEGER,
	htCode INTEGER
);

-- Equipment codes of a maker.
CREATE TABLE av (
	ID INTEGER,
	fzaCode INTEGER,
	hstCode INTEGER,
	avCode INTEGER
);

-- One row per vehicle variant; fzaCode, hstCode and lfnr make the rescue card id NN-NNN-NNNN.
CREATE TABLE zuordnung (
	fzaCode INTEGER,
	hstCode INTEGER,
	htCode INTEGER,
	utCode INTEGER,
	motorAvCode INTEGER,
	karosserieAvCode INTEGER,
	sonstigeAv1Code INTEGER,
	sonstigeAv2Code INTEGER,
	lfnr INTEGER
);

-- Type key (HSN, 4 characters; TSN, 3 characters) per sub type version.
CREATE TABLE utvHsnTsn (
	fzaCode INTEGER,
	hstCode INTEGER,
	htCode INTEGER,
	utCode INTEGER,
	utvCode INTEGER,
	hsn TEXT,
	tsn TEXT
);

-- Equipment vector per sub type version: equipment codes of 5 digits each, e.g. '0001100021'.
CREATE TABLE utvAv (
	fzaCode INTEGER,
	hstCode INTEGER,
	htCode INTEGER,
	utCode INTEGER,
	utvCode INTEGER,
	avVector TEXT
);

-- Vehicle code and type key per VIN (ClientDatabase.GetDatCode).
CREATE TABLE utvProtoVIN (
	VINNumber TEXT,
	"dat€Code" TEXT,
	KBAHSN TEXT,
	KBATSN TEXT
);

-- Type key per licence plate (plate without spaces) for the local search.
CREATE TABLE licenseHsnTsn (
	license TEXT,
	hsn TEXT,
	tsn TEXT
);

-- Texts by key and language code; labelOrder orders the vehicleLabelDetails rows.
CREATE TABLE notifications (
	key TEXT,
	languageCode TEXT,
	labelOrder INTEGER,
	text TEXT
);

-- Settings of the data set by key.
CREATE TABLE property (
	key TEXT,
	value TEXT
);

-- Vehicle picture views in display order; ansichtCode is the last part of a picture's name.
CREATE TABLE bildAnsicht (
	ansichtCode TEXT,
	ansichtReihenfolge INTEGER
);
