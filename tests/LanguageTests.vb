' Job 16: languages and their tables.
Public Class LanguageTests

    <Fact>
    Public Sub MakesATableForANewLanguage()
        Assert.Equal("SELECT * INTO UT_Indicator_fr FROM UT_Indicator_en", NewQueries().make_newlanguage_table("Indicator", "fr"))
    End Sub

End Class
