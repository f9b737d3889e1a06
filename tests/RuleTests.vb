' The rules that many jobs rest on.
Public Class RuleTests

    <Fact>
    Public Sub TablePrefixAndLanguageNameTheTables()
        Dim oQueries As New Queries
        oQueries.TablePrefix = "UT"
        Assert.Equal("DELETE * FROM [UT_Unit_en] WHERE Unit_GId='G1'", oQueries.DB_Delete_Unit("G1"))
        oQueries.Language = "fr"
        Assert.Equal("DELETE * FROM [UT_Unit_fr] WHERE Unit_GId='G1'", oQueries.DB_Delete_Unit("G1"))
        oQueries.TablePrefix = ""
        oQueries.Language = ""
        Assert.Equal("DELETE * FROM [Unit] WHERE Unit_GId='G1'", oQueries.DB_Delete_Unit("G1"))
    End Sub

End Class
