-- Stand-in of the site's database: module settings and documents, with a demo module 1.
CREATE TABLE ModuleSettings (ModuleID INTEGER NOT NULL, SettingName TEXT NOT NULL, SettingValue TEXT NOT NULL, PRIMARY KEY (ModuleID, SettingName));
CREATE TABLE Documents (DocumentID INTEGER PRIMARY KEY, Title TEXT, Remarks TEXT, Locale TEXT, OwnerID INTEGER, Deleted BOOLEAN, IsApproved BOOLEAN, IsCollection BOOLEAN);
INSERT INTO Documents (Title, Remarks, Locale, OwnerID, Deleted, IsApproved, IsCollection) VALUES
  ('Price list', 'This year', 'en-US', 2, 0, 1, 0),
  ('Annual report', 'In figures', 'en-US', 2, 0, 1, 0),
  ('Minutes', 'Last meeting', 'en-US', 2, 0, 1, 0),
  ('Old price list', 'Deleted', 'en-US', 2, 1, 1, 0),
  ('Draft', 'Not approved', 'en-US', 2, 0, 0, 0),
  ('Archive', 'A collection', 'en-US', 2, 0, 1, 1),
  ('Preisliste', 'Dieses Jahr', 'de-DE', 2, 0, 1, 0),
  ('Portal policy', 'Of the administrator', 'en-US', 1, 0, 1, 0);
INSERT INTO ModuleSettings VALUES (1, 'BaseSQL', 'SELECT * FROM Documents WHERE Locale = @Locale AND OwnerID = @UserId'), (1, 'PageSize', '2');
