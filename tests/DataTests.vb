' Jobs 8, 9, 11, 12 and 28: time periods, sources, data values, footnotes and removing unmatched data.
Public Class DataTests

    <Fact>
    Public Sub ListsTimePeriodsByNIds()
        ' The NId list "1,2" goes unquoted into in(...) after a constant WHERE 1=1, and the
        ' periods come out newest first.
        Assert.Equal("Select Distinct TimePeriod_NID,TimePeriod from UT_TimePeriod  WHERE 1=1 AND TimePeriod_Nid in(1,2)Order by TimePeriod DESC",
                     NewQueries().GetTimePeriod("1,2"))
    End Sub

    <Fact>
    Public Sub AddsASourceUnderItsPublisher()
        ' The publisher "WHO" does not appear in the insert. The source name WHO_2020 is stored
        ' with type 'SR' under parent 5.
        Assert.Equal("INSERT INTO UT_Indicator_classifications_en(IC_Parent_Nid,IC_Name,IC_Info,IC_Type,IC_GId,IC_Global) Values(5,'WHO_2020','','SR','',-1)",
                     NewQueries().DB_AddSource(Queries.QueryType.Insert, "WHO", "WHO_2020", iParentid:=5))
    End Sub

    <Fact>
    Public Sub AddsAFootnote()
        Assert.Equal("Insert Into UT_FootNote_en(Footnote) Values('Estimate')", NewQueries().Insert_Footnotes("Estimate"))
        ' With an NId of 3 and True, the call updates instead of inserting, and the apostrophe in
        ' the text is doubled.
        Assert.Equal("Update UT_FootNote_en Set Footnote = 'Ministry''s estimate' Where Footnote_Nid =3", NewQueries().Insert_Footnotes("Ministry's estimate", 3, True))
    End Sub

    <Fact>
    Public Sub FindsDataOfUnmatchedAreas()
        Assert.Equal("Select Distinct Data_Nid FROM UT_Data where Data_Nid not in  ( SELECT Data_Nid FROM UT_Data AS D INNER JOIN UT_Area_en AS A ON D.Area_NId = A.Area_NId)",
                     NewQueries().DT_GetDataNidForUnmatchedArea("UT_", "_en"))
    End Sub

    <Fact>
    Public Sub SavesAStartOrAnEndDateWithItsOwnColumn()
        Dim oQueries As Queries = NewQueries()
        ' Save_Data given only a start date writes just Start_Date, with Footnote_Nid -1. The
        ' regex accepts any date text without quotes or commas, so the stored format stays open.
        Assert.Matches("^Insert Into UT_Data\(IUSNID,TimePeriod_NId,Area_Nid,Source_Nid,Data_Value,Footnote_Nid,Start_Date\) Values\('1','2','3','4','5\.5',-1,'[^',]+'\)$",
                       oQueries.Save_Data(Queries.QueryType.Insert, "1", "2", "3", "4", "5.5", "2020-01-31", ""))
        ' WDI_Save_Data given only an end date writes End_Date in the same place.
        Assert.Matches("^Insert Into UT_Data\(IUSNID,TimePeriod_NId,Area_Nid,Source_Nid,Data_Value,Footnote_Nid,End_Date\) Values\('1','2','3','4','5\.5',-1,'[^',]+'\)$",
                       oQueries.WDI_Save_Data(Queries.QueryType.Insert, "1", "2", "3", "4", "5.5", "", "2020-12-31"))
    End Sub

End Class
