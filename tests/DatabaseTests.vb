' Jobs 17, 18 and 26: available databases and the registry, trimming a database, validation.
Public Class DatabaseTests

    <Fact>
    Public Sub ValidationNamesEveryTableWithTheGivenPrefix()
        Dim sSQL As String = NewQueries().validate_displayRecMatchTOTempdata("XX_", "_fr")
        Assert.Contains(" FROM ((( XX_Unit_fr U INNER JOIN (((tempDATA INNER JOIN XX_Area_fr A ", sSQL)
        Assert.DoesNotContain("UT_", sSQL)
    End Sub

End Class
