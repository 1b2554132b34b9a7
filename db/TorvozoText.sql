-- TorvozoText: the text catalogues of the C# assemblies (formerly "<Assembly>.mdb" files), read by
-- Torvozo.Internationalization. Numbered texts: Domain + Number; keyed texts: Domain = key, Number 0.
-- Culture 'Undefined' holds the text for every culture. A missing text shows its key.
CREATE TABLE LocalizedText (
  FileName varchar(100) NOT NULL,
  Domain varchar(100) NOT NULL,
  Number integer NOT NULL DEFAULT 0,
  Culture varchar(20) NOT NULL DEFAULT 'Undefined',
  Text varchar(2000),
  PRIMARY KEY (FileName, Domain, Number, Culture)
);
