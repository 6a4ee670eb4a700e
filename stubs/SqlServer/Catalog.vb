' Stands in for Microsoft SQL Server: each catalog is one SQLite file DIR/<catalog>.db; the catalog views
' (INFORMATION_SCHEMA, sys.objects, sys.tables, sys.columns, sys.types, sys.databases, sys.indexes, sysobjects,
' sys.dm_db_index_physical_stats) are temporary views over sqlite_master, pragma_table_info and dbstat, and
' over the file's table of the procedures and functions created in it (kept, not run). Of the constraints,
' TABLE_CONSTRAINTS lists primary keys and unique keys: foreign keys are not kept here.

Public Module Catalog

    Public Function FileOf(name As String) As String
        If name = "" OrElse name.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0 OrElse name.StartsWith(".") Then
            Throw New SqlError(911, $"Database '{name}' does not exist. Make sure that the name is entered correctly.")
        End If
        Return Path.Combine(Program.DataDir, name & ".db")
    End Function

    Public Function Databases() As List(Of String)
        ' Lists only the .db files of the data folder, so master, tempdb, model and msdb, which a
        ' SQL Server always has, are not among them.
        Return Directory.GetFiles(Program.DataDir, "*.db").Select(Function(f) Path.GetFileNameWithoutExtension(f)).OrderBy(Function(n) n).ToList()
    End Function

    Public Function Open(name As String) As SqliteConnection
        Dim c As New SqliteConnection("Data Source=" & FileOf(name) & ";Version=3")
        c.Open()
        Using cmd = c.CreateCommand()
            cmd.CommandText = $"PRAGMA busy_timeout=30000; CREATE TABLE IF NOT EXISTS {Routines} (name TEXT COLLATE NOCASE PRIMARY KEY, type TEXT);" & Views.Replace("@catalog", Translator.Literal(name))
            cmd.ExecuteNonQuery()
        End Using
        Return c
    End Function

    Private Const UserTables As String = "FROM main.sqlite_master m WHERE m.type IN ('table','view') AND m.name NOT LIKE 'sqlite%'"

    ''' <summary>
    ''' The procedures and functions of the catalog: name and sys.objects type (P, FN, IF, TF). Its name
    ''' begins with "sqlite", so the views, which leave out SQLite's own tables, leave it out too. In
    ''' sys.objects a routine's object_id is 1000000000 + its rowid, clear of the tables' (sqlite_master rowids).
    ''' </summary>
    Public Const Routines As String = "main.""sqlite routines"""

    ''' <summary>
    ''' These views leave create_date, modify_date, crdate and ROUTINE_DEFINITION always NULL, where
    ''' SQL Server fills them in. sys_indexes gives every table a clustered primary-key index with
    ''' index_id 1 even when the table has no key, where SQL Server lists a heap as index_id 0.
    ''' is_identity is 1 only for a column that is both primary key and typed INTEGER.
    ''' </summary>
    Private ReadOnly Views As String = $"
CREATE TEMP VIEW information_schema_tables AS SELECT @catalog AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name COLLATE NOCASE AS TABLE_NAME,
  CASE m.type WHEN 'view' THEN 'VIEW' ELSE 'BASE TABLE' END COLLATE NOCASE AS TABLE_TYPE {UserTables};
CREATE TEMP VIEW information_schema_columns AS SELECT @catalog AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name COLLATE NOCASE AS TABLE_NAME,
  p.name COLLATE NOCASE AS COLUMN_NAME, p.cid + 1 AS ORDINAL_POSITION, p.dflt_value AS COLUMN_DEFAULT,
  CASE WHEN p.""notnull"" OR p.pk THEN 'NO' ELSE 'YES' END AS IS_NULLABLE, T_TYPENAME(p.type) COLLATE NOCASE AS DATA_TYPE,
  T_TYPELEN(p.type) AS CHARACTER_MAXIMUM_LENGTH, T_TYPEPREC(p.type) AS NUMERIC_PRECISION, T_TYPESCALE(p.type) AS NUMERIC_SCALE
  FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type IN ('table','view') AND m.name NOT LIKE 'sqlite%';
CREATE TEMP VIEW information_schema_views AS SELECT @catalog AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name COLLATE NOCASE AS TABLE_NAME, m.sql AS VIEW_DEFINITION {UserTables} AND m.type = 'view';
CREATE TEMP VIEW information_schema_table_constraints AS SELECT @catalog AS CONSTRAINT_CATALOG, 'dbo' AS CONSTRAINT_SCHEMA,
  ('PK_' || m.name) COLLATE NOCASE AS CONSTRAINT_NAME, @catalog AS TABLE_CATALOG, 'dbo' AS TABLE_SCHEMA, m.name COLLATE NOCASE AS TABLE_NAME,
  'PRIMARY KEY' AS CONSTRAINT_TYPE {UserTables} AND m.type = 'table' AND EXISTS (SELECT 1 FROM pragma_table_info(m.name) p WHERE p.pk > 0)
  UNION ALL SELECT @catalog, 'dbo', il.name, @catalog, 'dbo', m.name, 'UNIQUE' FROM main.sqlite_master m JOIN pragma_index_list(m.name) il
  WHERE m.type = 'table' AND m.name NOT LIKE 'sqlite%' AND il.origin = 'u';
CREATE TEMP VIEW information_schema_routines AS SELECT @catalog AS SPECIFIC_CATALOG, 'dbo' AS SPECIFIC_SCHEMA, r.name AS SPECIFIC_NAME,
  @catalog AS ROUTINE_CATALOG, 'dbo' AS ROUTINE_SCHEMA, r.name AS ROUTINE_NAME, CASE r.type WHEN 'P' THEN 'PROCEDURE' ELSE 'FUNCTION' END AS ROUTINE_TYPE,
  NULL AS ROUTINE_DEFINITION FROM {Routines} r;
CREATE TEMP VIEW sys_objects AS SELECT m.rowid AS object_id, m.name COLLATE NOCASE AS name, 1 AS schema_id, 0 AS parent_object_id,
  CASE m.type WHEN 'view' THEN 'V' ELSE 'U' END COLLATE NOCASE AS type, CASE m.type WHEN 'view' THEN 'VIEW' ELSE 'USER_TABLE' END AS type_desc,
  NULL AS create_date, NULL AS modify_date, 0 AS is_ms_shipped {UserTables}
  UNION ALL SELECT 1000000000 + r.rowid, r.name, 1, 0, r.type, CASE r.type WHEN 'P' THEN 'SQL_STORED_PROCEDURE' WHEN 'FN' THEN 'SQL_SCALAR_FUNCTION'
  WHEN 'IF' THEN 'SQL_INLINE_TABLE_VALUED_FUNCTION' ELSE 'SQL_TABLE_VALUED_FUNCTION' END, NULL, NULL, 0 FROM {Routines} r;
CREATE TEMP VIEW sys_tables AS SELECT * FROM sys_objects WHERE type = 'U';
CREATE TEMP VIEW sys_views AS SELECT * FROM sys_objects WHERE type = 'V';
CREATE TEMP VIEW sysobjects_v AS SELECT object_id AS id, name, type AS xtype, type, 1 AS uid, 0 AS parent_obj, NULL AS crdate FROM sys_objects;
CREATE TEMP VIEW sys_columns AS SELECT m.rowid AS object_id, p.name COLLATE NOCASE AS name, p.cid + 1 AS column_id,
  T_TYPEID(p.type) AS system_type_id, T_TYPEID(p.type) AS user_type_id, T_TYPEMAXLEN(p.type) AS max_length,
  ifnull(T_TYPEPREC(p.type), 0) AS precision, ifnull(T_TYPESCALE(p.type), 0) AS scale, CASE WHEN p.""notnull"" OR p.pk THEN 0 ELSE 1 END AS is_nullable,
  CASE WHEN p.pk AND lower(p.type) = 'integer' THEN 1 ELSE 0 END AS is_identity
  FROM main.sqlite_master m JOIN pragma_table_info(m.name) p WHERE m.type IN ('table','view') AND m.name NOT LIKE 'sqlite%';
CREATE TEMP VIEW sys_indexes AS SELECT t.rowid AS object_id, 1 AS index_id, 'PK_' || t.name AS name, 1 AS type, 'CLUSTERED' AS type_desc, 1 AS is_unique, 1 AS is_primary_key
  FROM main.sqlite_master t WHERE t.type = 'table' AND t.name NOT LIKE 'sqlite%'
  UNION ALL SELECT t.rowid, 1 + ROW_NUMBER() OVER (PARTITION BY t.rowid ORDER BY i.rowid),
  CASE WHEN substr(i.name, 1, length(t.name) + 1) = t.name || '.' THEN substr(i.name, length(t.name) + 2) ELSE i.name END, 2, 'NONCLUSTERED', il.""unique"", 0
  FROM main.sqlite_master i JOIN main.sqlite_master t ON t.type = 'table' AND t.name = i.tbl_name JOIN pragma_index_list(t.name) il ON il.name = i.name WHERE i.type = 'index';
CREATE TEMP VIEW sys_dm_db_index_physical_stats AS SELECT ix.object_id, ix.index_id, 1 AS partition_number, ix.type_desc AS index_type_desc,
  'IN_ROW_DATA' AS alloc_unit_type_desc, s.frag AS avg_fragmentation_in_percent, s.used AS avg_page_space_used_in_percent, s.pages AS page_count
  FROM sys_indexes ix JOIN main.sqlite_master t ON t.rowid = ix.object_id
  JOIN (SELECT name, COUNT(*) AS pages, 100.0 * SUM(CASE WHEN prev IS NOT NULL AND pageno <> prev + 1 THEN 1 ELSE 0 END) / COUNT(*) AS frag,
        100.0 * SUM(pgsize - unused) / SUM(pgsize) AS used
        FROM (SELECT name, pageno, pgsize, unused, LAG(pageno) OVER (PARTITION BY name ORDER BY path) AS prev FROM dbstat WHERE pagetype = 'leaf') GROUP BY name) s
  ON s.name = CASE WHEN ix.index_id = 1 THEN t.name ELSE ix.name END OR (ix.index_id > 1 AND s.name = t.name || '.' || ix.name);
CREATE TEMP VIEW sys_schemas AS SELECT 'dbo' AS name, 1 AS schema_id, 1 AS principal_id;
CREATE TEMP VIEW sys_types AS SELECT column1 COLLATE NOCASE AS name, column2 AS system_type_id, column2 AS user_type_id, 4 AS schema_id,
  column3 AS max_length, column4 AS precision, column5 AS scale, 1 AS is_nullable, 0 AS is_user_defined, 0 AS is_assembly_type, 0 AS is_table_type
  FROM (VALUES ('image',34,16,0,0),('text',35,16,0,0),('uniqueidentifier',36,16,0,0),('date',40,3,10,0),('time',41,5,16,7),
  ('datetime2',42,8,27,7),('datetimeoffset',43,10,34,7),('tinyint',48,1,3,0),('smallint',52,2,5,0),('int',56,4,10,0),
  ('smalldatetime',58,4,16,0),('real',59,4,24,0),('money',60,8,19,4),('datetime',61,8,23,3),('float',62,8,53,0),
  ('ntext',99,16,0,0),('bit',104,1,1,0),('decimal',106,17,38,38),('numeric',108,17,38,38),('smallmoney',122,4,10,4),
  ('bigint',127,8,19,0),('varbinary',165,8000,0,0),('varchar',167,8000,0,0),('binary',173,8000,0,0),('char',175,8000,0,0),
  ('timestamp',189,8,0,0),('nvarchar',231,8000,0,0),('sysname',231,256,0,0),('nchar',239,8000,0,0),('xml',241,-1,0,0));
CREATE TEMP TABLE sys_databases (name TEXT COLLATE NOCASE, database_id INTEGER, state INTEGER DEFAULT 0, state_desc TEXT DEFAULT 'ONLINE', compatibility_level INTEGER DEFAULT 150, collation_name TEXT DEFAULT 'SQL_Latin1_General_CP1_CI_AS');
"

End Module
