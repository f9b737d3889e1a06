' Creates Queries as a caller does, with TablePrefix "UT" and Language "en".
Friend Module TestQueries

    Friend Function NewQueries() As Queries
        Dim oQueries As New Queries
        oQueries.TablePrefix = "UT"
        oQueries.Language = "en"
        Return oQueries
    End Function

End Module
