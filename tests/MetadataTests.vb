' Jobs 15, 24 and 25: metadata and XSLT, assistant topics and e-book, icons.
Public Class MetadataTests

    <Fact>
    Public Sub BuildsThePathOfAnArea()
        ' A depth of 3 joins three copies of the area table. A2 is area 9, and each parent link
        ' climbs one level, so the names run top to bottom joined by ' - '.
        Assert.Equal("SELECT DISTINCT (A0.Area_Name + ' - ' + A1.Area_Name + ' - ' + A2.Area_Name) as AreaPathName  FROM UT_Area_en A0,UT_Area_en A1,UT_Area_en A2 WHERE A2.Area_NId=9 AND A1.Area_Parent_Nid=A0.Area_NId AND A2.Area_Parent_Nid=A1.Area_NId",
                     NewQueries().GetInformationPath(IndicatorClassifications.INFORMATION_TYPE.AREA, 9, 3))
    End Sub

    <Fact>
    Public Sub AddsAnAssistantTopic()
        Assert.Equal("INSERT INTO UT_Assistant_Topic_en ( Topic_Name,Indicator_GID,Topic_Intro ) values ('Health', 'G1' , 'Intro')",
                     NewQueries().InsertTopicInfo("UT_Assistant_Topic_en", "Health", "G1", "Intro"))
    End Sub

    <Fact>
    Public Sub DeletesTheIconOfAnElement()
        ' Mode 3 deletes the icon row for the element type and NId given, and "Icons" names the
        ' table after the UT_ prefix.
        Assert.Equal("DELETE FROM UT_Icons where Element_Type = 'I' and Element_NId = 4",
                     NewQueries().FetchAndUpdateIcons(3, "Icons", sElement_Type:="I", sElement_Nid:="4"))
    End Sub

End Class
