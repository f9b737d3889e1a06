' Jobs 8, 9, 11, 12 and 28: time periods, sources, data values, footnotes and removing unmatched data.
Public Class DataTests

    <Fact>
    Public Sub SavesAStartOrAnEndDateWithItsOwnColumn()
        Dim oQueries As Queries = NewQueries()
        Assert.Matches("^Insert Into UT_Data\(IUSNID,TimePeriod_NId,Area_Nid,Source_Nid,Data_Value,Footnote_Nid,Start_Date\) Values\('1','2','3','4','5\.5',-1,'[^',]+'\)$",
                       oQueries.Save_Data(Queries.QueryType.Insert, "1", "2", "3", "4", "5.5", "2020-01-31", ""))
        Assert.Matches("^Insert Into UT_Data\(IUSNID,TimePeriod_NId,Area_Nid,Source_Nid,Data_Value,Footnote_Nid,End_Date\) Values\('1','2','3','4','5\.5',-1,'[^',]+'\)$",
                       oQueries.WDI_Save_Data(Queries.QueryType.Insert, "1", "2", "3", "4", "5.5", "", "2020-12-31"))
    End Sub

End Class
