' Jobs 10, 27 and 29: indicator classifications and their IUS links, recommended sources, export.
Public Class ClassificationTests

    ''' <summary>
    ''' The expected insert shows where each argument lands: "Health" becomes IC_Name, "G1" IC_GId,
    ''' -1 IC_Parent_NId, True IC_Global, and ClassificationType.Sector the code 'SC'. The 0
    ''' argument appears nowhere in the text.
    ''' </summary>
    <Fact>
    Public Sub AddsAClassificationOfItsType()
        Assert.Equal("INSERT INTO [UT_Indicator_Classifications_en]  (IC_Parent_NId, IC_GId, IC_Name, IC_Global, IC_Info, IC_Type) Values(-1,'G1','Health',True, '','SC')",
                     NewQueries().DB_InsertUpdate_IC(Queries.QueryType.Insert, "Health", "", "G1", 0, -1, True, Queries.ClassificationType.Sector))
    End Sub

    <Fact>
    Public Sub RecommendsASource()
        ' True is written as RecommendedSource=1, and 12 is matched against IC_IUSNId.
        Assert.Equal("UPDATE UT_Indicator_classifications_IUS ICIUS SET ICIUS.RecommendedSource=1 WHERE ICIUS.IC_IUSNId=12",
                     NewQueries().REC_SRC_UpdateRecommendation(12, True))
    End Sub

    <Fact>
    Public Sub ExportsTheIndicatorsOfAClassification()
        Assert.Equal("SELECT DISTINCT I.Indicator_Name, I.Indicator_NId, I.Indicator_Global FROM UT_Indicator_Unit_Subgroup IUS, UT_Indicator_Classifications_IUS CIUS, UT_Indicator_en I  WHERE IUS.IUSNId = CIUS.IUSNID AND   CIUS.IC_NId = 5  AND IUS.Indicator_NId=I.Indicator_NId  And I.Indicator_Name like('%Births%') ",
                     NewQueries().EXP_FindChild_ICNID(5, False, "Births"))
    End Sub

End Class
