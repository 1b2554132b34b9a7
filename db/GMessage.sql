-- The message catalogues (once Access files Message\GM*.mdb), read by GBasic.GMMessage: one row
-- per text; Catalogue is the file's base name (GMGData, GMGUIData, ...), Language as GB.Language
-- names it (English, French, German, ...). A text that is missing shows its key.
CREATE TABLE Message (
  Catalogue varchar(64) NOT NULL,
  Domain integer NOT NULL,
  Code integer NOT NULL,
  Language varchar(32) NOT NULL,
  Text varchar(1000) NOT NULL,
  PRIMARY KEY (Catalogue, Domain, Code, Language)
);
