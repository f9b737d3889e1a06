' Stand-in for the outside assembly DataAccessManager, which no package registry serves:
' only the member of its enum DatabaseServerType that Queries.InformationAndAssistant.vb and
' Queries.NotesIconsSpreadsheet.vb call. MySql is 3.
Namespace Global.DataAccessManager
    Public Enum DatabaseServerType
        MySql = 3
    End Enum
End Namespace
