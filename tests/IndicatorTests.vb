Public Class IndicatorTests

    Private Shared Function NewQueries() As Queries
        Dim oQueries As New Queries
        oQueries.TablePrefix = "UT"
        oQueries.Language = "en"
        Return oQueries
    End Function

    <Fact>
    Public Sub ListsIndicatorsByNIds()
        Assert.Equal("SELECT I.Indicator_NId, I.Indicator_Name, I.Indicator_GId , I.Indicator_Info, I.Indicator_Global  FROM [UT_Indicator_en] I Where I.Indicator_NId in(1,2) ORDER BY I.Indicator_Name",
                     NewQueries().Get_IndicatorInfo_Ids("1,2"))
    End Sub

End Class
