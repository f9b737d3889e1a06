' Jobs 1 to 5: indicators, units, subgroups, IUS combinations and their copy through temp tables.
Public Class IndicatorTests

    <Fact>
    Public Sub ListsIndicatorsByNIds()
        ' The NId list goes unquoted into in(...), and each form here sorts by indicator name.
        Assert.Equal("SELECT I.Indicator_NId, I.Indicator_Name, I.Indicator_GId , I.Indicator_Info, I.Indicator_Global  FROM [UT_Indicator_en] I Where I.Indicator_NId in(1,2) ORDER BY I.Indicator_Name",
                     NewQueries().Get_IndicatorInfo_Ids("1,2"))
        ' Passing only sNotInIN turns the filter into Not in.
        Assert.EndsWith(" FROM [UT_Indicator_en] I Where I.Indicator_NId Not in(3,4) ORDER BY I.Indicator_Name", NewQueries().Get_IndicatorInfo_Ids(sNotInIN:="3,4"))
        ' IDType.SEARCH wraps the text as like('%...%') and doubles its apostrophe.
        Assert.EndsWith(" Where I.Indicator_Name like('%Women''s%') ORDER BY I.Indicator_Name", NewQueries().Get_IndicatorInfo_Ids("Women's", Queries.IDType.SEARCH))
        ' For Insert, every text value is quoted with apostrophes doubled, and the Boolean is
        ' written bare as True or False.
        Assert.Equal("INSERT INTO [UT_Indicator_en]  (Indicator_Name,Indicator_GId, Indicator_Info,Indicator_Global) Values('Women''s share','I1','Share of women''s seats',True)",
                     NewQueries().DB_InsertUpdate_Indicator(Queries.QueryType.Insert, "Women's share", "I1", "Share of women's seats", True))
        ' Update writes all four columns and, with no key column given, matches the row by its GId
        ' I1.
        Assert.Equal("UPDATE [UT_Indicator_en] set Indicator_Name='Women''s share',  Indicator_GId='I1', Indicator_Info='Share of women''s seats', Indicator_Global=False WHERE Indicator_GId='I1'",
                     NewQueries().DB_InsertUpdate_Indicator(Queries.QueryType.Update, "Women's share", "I1", "Share of women's seats", False))
    End Sub

    <Fact>
    Public Sub SearchesUnitsByName()
        ' A unit search returns NId, name, Global and GId in that order, sorted by name.
        Assert.Equal("SELECT  U.Unit_NId, U.Unit_Name, U.Unit_Global, U.Unit_GId  FROM [UT_Unit_en] U  Where U.Unit_Name like('%Num%') ORDER BY U.Unit_Name",
                     NewQueries().Get_UnitInfo_IDs("Num", Queries.IDType.SEARCH))
        Assert.Contains(" Where U.Unit_Name like('%Women''s%')", NewQueries().Get_UnitInfo_IDs("Women's", Queries.IDType.SEARCH))
        ' Apostrophes are doubled in the GId as well as the name. The delete then matches that
        ' escaped GId, so "U'1" becomes 'U''1'.
        Assert.Equal("INSERT INTO [UT_Unit_en]  (Unit_Name,Unit_GId,Unit_Global) Values('Women''s seats','U''1',True)",
                     NewQueries().DB_InsertUpdate_Unit(Queries.QueryType.Insert, "Women's seats", "U'1", True))
        Assert.Equal("DELETE * FROM [UT_Unit_en] WHERE Unit_GId='U''1'", NewQueries().DB_Delete_Unit("U'1"))
    End Sub

    <Fact>
    Public Sub AddsASubgroupValueWithTheDimensionsGiven()
        ' The two numbers after the Boolean come out swapped: 3 goes to Subgroup_Val_Age and 2 to
        ' Subgroup_val_Sex. The two -1 arguments leave their columns out here.
        Assert.Equal("INSERT INTO [UT_Subgroup_Vals_en]  (Subgroup_Val, Subgroup_Val_GId, Subgroup_Val_Global, Subgroup_val_Sex, Subgroup_Val_Age) Values('Female 0-4','SG1',True,2, 3)",
                     NewQueries().DB_InsertUpdate_SubGroupVal(Queries.QueryType.Insert, "Female 0-4", "SG1", True, 3, 2, -1, -1))
        ' The last two arguments name the key column and its value, and the value's apostrophe is
        ' doubled in the WHERE.
        Assert.EndsWith(" WHERE Subgroup_Val='Women''s'",
                        NewQueries().DB_InsertUpdate_SubGroupVal(Queries.QueryType.Update, "Women", "SG1", True, -1, -1, -1, -1, "Subgroup_Val", "Women's"))
    End Sub

    <Fact>
    Public Sub ListsAndFindsIUSByNames()
        Dim oQueries As Queries = NewQueries()
        ' sSearch filters the IUS list by indicator name with like.
        Assert.EndsWith(" And I.Indicator_Name like('%Women''s%') ", oQueries.Get_IUSInfo_Ids(sSearch:="Women's"))
        ' Exact names are matched with = after escaping, in indicator, unit, subgroup order.
        Assert.EndsWith(" AND I.Indicator_Name='Women''s share'  AND U.Unit_Name='Percent'  AND SG.Subgroup_Val='Total' ",
                        oQueries.Get_OnlyIUS_Names("Women's share", "Percent", "Total"))
    End Sub

    <Fact>
    Public Sub CopiesIUSClassificationsThroughTempTables()
        Dim oQueries As Queries = NewQueries()
        ' The chosen IUS rows are copied whole into temp_ius by IUSNId.
        Assert.Equal("select * into temp_ius from  UT_Indicator_Unit_Subgroup where iusnid in (1,2)", CStr(oQueries.Create_TempTBL_IUS("1,2")))
        ' The arguments come IUSNId first and IC_NId second, but the values list is 3,7 to fit the
        ' column order.
        Assert.Equal("insert into UT_Indicator_Classifications_IUS(IC_NId,IUSNId)  values(3,7 )", CStr(oQueries.update_ICNIDAndIUSNid("7", "3")))
    End Sub

    <Fact>
    Public Sub DeletesIUSRowsFromTheIUSTable()
        ' The list is matched on Indicator_NID, so every IUS of indicators 1 and 2 is removed.
        Assert.Equal("Delete From [UT_Indicator_Unit_Subgroup] IUS Where IUS.Indicator_NID in (1,2)", NewQueries().Delete_IUS("1,2"))
    End Sub

    <Fact>
    Public Sub ChangesAnIUSRowInTheIUSTableWithoutLanguageSuffix()
        ' Given an IUSNId of 9, the call updates that row. The IUS table takes the prefix but no
        ' language suffix.
        Assert.Equal("Update [UT_Indicator_Unit_SubGroup]  Set Indicator_Nid=1, Unit_Nid=2, SubGroup_Val_Nid=3 where IUSNID=9",
                     NewQueries().Insert_IUSInfo_Ids(1, 2, 3, 9))
    End Sub

    <Fact>
    Public Sub JoinsUnitAndSubgroupToEachIUSOfADataSet()
        Dim oQueries As Queries = NewQueries()
        ' True filters by IUSNId and False by indicator NId. Both join the unit and subgroup of
        ' each IUS.
        Assert.EndsWith(" From UT_Indicator_en  I, UT_Unit_en U, UT_Subgroup_Vals_en SG, UT_Indicator_Unit_Subgroup IUG Where IUG.IUSNId in(7,8) and IUG.Indicator_Nid = I.Indicator_NId and U.Unit_Nid = IUG.Unit_Nid and SG.Subgroup_Val_NId = IUG.Subgroup_Val_NId",
                        oQueries.GetIUSforDataSet("7,8", True))
        Assert.EndsWith(" Where I.Indicator_NID in(1) and I.Indicator_Nid = IUG.Indicator_Nid and U.Unit_Nid = IUG.Unit_Nid and SG.Subgroup_Val_NId = IUG.Subgroup_Val_NId",
                        oQueries.GetIUSforDataSet("1", False))
    End Sub

    <Fact>
    Public Sub AddsAWhereFieldAfterASpace()
        ' The extra condition is appended after " And ", so it needs no leading space of its own.
        Assert.Equal("SELECT IUS.Indicator_NID, IUS.IUSNId  From UT_Indicator_unit_SubGroup IUS  Where IUS.IUSNID=5 And IUS.Unit_NID=2",
                     NewQueries().Get_OnlyIUS_Ids(5, sWhereField:="IUS.Unit_NID=2"))
    End Sub

End Class
