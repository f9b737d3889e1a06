' Stand-in for the outside assembly DataAccessManager, which no package registry serves:
' only the member of its enum DatabaseServerType that Queries.10.vb calls. MySql is 3, the
' value that Queries.11.vb tests for MySql.
Namespace Global.DataAccessManager
    Public Enum DatabaseServerType
        MySql = 3
    End Enum
End Namespace
