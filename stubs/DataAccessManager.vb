' Stand-in for the outside assembly DataAccessManager, which no package registry serves:
' only the member of its enum DatabaseServerType that Queries.InformationAndAssistant.vb calls. MySql is 3, the
' value that Queries.NotesIconsSpreadsheet.vb tests for MySql.
Namespace Global.DataAccessManager
    Public Enum DatabaseServerType
        MySql = 3
    End Enum
End Namespace
