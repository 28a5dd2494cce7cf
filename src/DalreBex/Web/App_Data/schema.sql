-- The archive site's database (SQLite).
CREATE TABLE Archives (
    ArchivesID TEXT PRIMARY KEY,
    ArchivesType TEXT,
    TypeName TEXT,
    UserName TEXT,
    DeptName TEXT,
    SecretName TEXT,
    ExigenceName TEXT,
    ArchivesTitle TEXT,
    ArchivesWH TEXT,
    ArchivesBH TEXT,
    SubDate TEXT,
    FileName TEXT,
    ArchivesZsdw TEXT,
    Field0 TEXT, Field1 TEXT, Field2 TEXT, Field3 TEXT, Field4 TEXT,
    Field5 TEXT, Field6 TEXT, Field7 TEXT, Field8 TEXT, Field9 TEXT
);

-- The fields that a field set shows, in SortOrder.
CREATE TABLE ShowField (
    FieldSet TEXT,
    FieldName TEXT,
    FieldCode TEXT,
    SortOrder INTEGER
);

-- Who may give advice on an archive under a field set.
CREATE TABLE AdviceRights (
    FieldSet TEXT,
    ArchivesID TEXT,
    UserCode TEXT
);

-- The attachments of a module's message (for archives: ModuleID 'ArchivesSlave', the archive's id).
CREATE TABLE Attachment (
    ModuleID TEXT,
    ModuleMessageID TEXT,
    FileName TEXT,
    FilePath TEXT
);
