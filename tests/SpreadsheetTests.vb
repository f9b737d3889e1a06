' Job 30: spreadsheet data entry checks and look-ups.
Public Class SpreadsheetTests

    <Fact>
    Public Sub LooksUpTheChildAreasOfAParent()
        Assert.Equal("Select A.Area_Name, A.Area_NId, A.Area_ID, A.Area_GId  From UT_Area_en A where A.Area_Parent_Nid = 7  ORDER BY Area_Name ",
                     NewQueries().DxXLSGetArea("7", Queries.IDType.PARENT))
    End Sub

End Class
