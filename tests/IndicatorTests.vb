' Jobs 1 to 5: indicators, units, subgroups, IUS combinations and their copy through temp tables.
Public Class IndicatorTests

    <Fact>
    Public Sub ListsIndicatorsByNIds()
        Assert.Equal("SELECT I.Indicator_NId, I.Indicator_Name, I.Indicator_GId , I.Indicator_Info, I.Indicator_Global  FROM [UT_Indicator_en] I Where I.Indicator_NId in(1,2) ORDER BY I.Indicator_Name",
                     NewQueries().Get_IndicatorInfo_Ids("1,2"))
    End Sub

    <Fact>
    Public Sub SearchesUnitsByName()
        Assert.Equal("SELECT  U.Unit_NId, U.Unit_Name, U.Unit_Global, U.Unit_GId  FROM [UT_Unit_en] U  Where U.Unit_Name like('%Num%') ORDER BY U.Unit_Name",
                     NewQueries().Get_UnitInfo_IDs("Num", Queries.IDType.SEARCH))
    End Sub

    <Fact>
    Public Sub AddsASubgroupValueWithTheDimensionsGiven()
        Assert.Equal("INSERT INTO [UT_Subgroup_Vals_en]  (Subgroup_Val, Subgroup_Val_GId, Subgroup_Val_Global, Subgroup_val_Sex, Subgroup_Val_Age) Values('Female 0-4','SG1',True,2, 3)",
                     NewQueries().DB_InsertUpdate_SubGroupVal(Queries.QueryType.Insert, "Female 0-4", "SG1", True, 3, 2, -1, -1))
    End Sub

    <Fact>
    Public Sub CopiesIUSClassificationsThroughTempTables()
        Dim oQueries As Queries = NewQueries()
        Assert.Equal("select * into temp_ius from  UT_Indicator_Unit_Subgroup where iusnid in (1,2)", CStr(oQueries.Create_TempTBL_IUS("1,2")))
        Assert.Equal("insert into UT_Indicator_Classifications_IUS(IC_NId,IUSNId)  values(3,7 )", CStr(oQueries.update_ICNIDAndIUSNid("7", "3")))
    End Sub

    <Fact>
    Public Sub DeletesIUSRowsFromTheIUSTable()
        Assert.Equal("Delete From [UT_Indicator_Unit_Subgroup] IUS Where IUS.Indicator_NID in (1,2)", NewQueries().Delete_IUS("1,2"))
    End Sub

    <Fact>
    Public Sub ChangesAnIUSRowInTheIUSTableWithoutLanguageSuffix()
        Assert.Equal("Update [UT_Indicator_Unit_SubGroup]  Set Indicator_Nid=1, Unit_Nid=2, SubGroup_Val_Nid=3 where IUSNID=9",
                     NewQueries().Insert_IUSInfo_Ids(1, 2, 3, 9))
    End Sub

    <Fact>
    Public Sub JoinsUnitAndSubgroupToEachIUSOfADataSet()
        Dim oQueries As Queries = NewQueries()
        Assert.EndsWith(" From UT_Indicator_en  I, UT_Unit_en U, UT_Subgroup_Vals_en SG, UT_Indicator_Unit_Subgroup IUG Where IUG.IUSNId in(7,8) and IUG.Indicator_Nid = I.Indicator_NId and U.Unit_Nid = IUG.Unit_Nid and SG.Subgroup_Val_NId = IUG.Subgroup_Val_NId",
                        oQueries.GetIUSforDataSet("7,8", True))
        Assert.EndsWith(" Where I.Indicator_NID in(1) and I.Indicator_Nid = IUG.Indicator_Nid and U.Unit_Nid = IUG.Unit_Nid and SG.Subgroup_Val_NId = IUG.Subgroup_Val_NId",
                        oQueries.GetIUSforDataSet("1", False))
    End Sub

    <Fact>
    Public Sub AddsAWhereFieldAfterASpace()
        Assert.Equal("SELECT IUS.Indicator_NID, IUS.IUSNId  From UT_Indicator_unit_SubGroup IUS  Where IUS.IUSNID=5 And IUS.Unit_NID=2",
                     NewQueries().Get_OnlyIUS_Ids(5, sWhereField:="IUS.Unit_NID=2"))
    End Sub

End Class
