' Jobs 19 to 21: import from a spreadsheet, the import log and bulk load, import from another database.
Public Class ImportTests

    <Fact>
    Public Sub GetsPresentIndicatorUnitOrSubgroupOfTheIUSTable()
        Dim oQueries As Queries = NewQueries()
        ' The second argument picks the table: 1 gives indicators, 2 units and 3 subgroup values.
        ' Each is joined to the IUS table, so only rows used by some combination return. With an
        ' empty first argument there is no further condition.
        Assert.Equal("Select I.* From UT_Indicator_en I,UT_Indicator_Unit_Subgroup IUS Where I.Indicator_Nid = IUS.Indicator_Nid ", oQueries.GetPresent_IUSID("", 1))
        Assert.Equal("Select U.* From UT_Unit_en U, UT_Indicator_Unit_Subgroup IUS Where U.Unit_Nid = IUS.Unit_Nid ", oQueries.GetPresent_IUSID("", 2))
        Assert.Equal("Select SG.* From UT_Subgroup_Vals_en SG, UT_Indicator_Unit_Subgroup IUS Where SG.Subgroup_Val_Nid = IUS.Subgroup_Val_Nid ", oQueries.GetPresent_IUSID("", 3))
    End Sub

    <Fact>
    Public Sub ReadsTheSubgroupNameColumnOfIUSUM()
        ' Import tables start with an underscore and carry no prefix or language. The three names
        ' are matched exactly, with the subgroup in MSGName.
        Assert.Equal("Select * From _IUSUM Where MindName = 'Births' and MUnitName = 'Number' and MSGName = 'Total'",
                     NewQueries().GetIUSFrom_IUSUM("Births", "Number", "Total"))
    End Sub

    <Fact>
    Public Sub LinksAnIUSByItsIUSNId()
        ' The "IUS" kind selects the _Ius table, and the text "4" is written unquoted as a number.
        Assert.Equal("Update _Ius set mName = 'Births' Where IUSNId = 4", NewQueries().LinkIndicator("IUS", "Births", "4"))
    End Sub

    <Fact>
    Public Sub GetsTheLinkedIUSByTheirNumericIds()
        ' A row counts as linked only when its indicator, unit and subgroup NIds are all non-zero.
        Assert.Equal("Select * from _IUSUM Where Indicator_Nid <> 0  and Unit_NID  <> 0 and Subgroup_Val_Nid <> 0 ", NewQueries().GetlinkIUS())
    End Sub

    <Fact>
    Public Sub ComparesAnIUSByGIdsOrByNames()
        Dim oQueries As Queries = NewQueries()
        ' True compares by GIds and False by names, with the values in indicator, unit, subgroup
        ' order.
        Dim sByGIds As String = oQueries.CompareIUS("IG", "UG", "SG", True)
        Assert.StartsWith("SELECT IUS.IUSNId  From UT_Indicator_unit_SubGroup IUS , UT_Indicator_en I , UT_Unit_en U , UT_Subgroup_Vals_en SG ", sByGIds)
        Assert.EndsWith(" AND I.Indicator_GId='IG'  AND U.Unit_GId='UG'  AND SG.Subgroup_Val_GId ='SG' ", sByGIds)
        Assert.EndsWith(" AND I.Indicator_Name='Births'  AND U.Unit_Name='Number'  AND SG.Subgroup_Val='Total' ",
                        oQueries.CompareIUS("Births", "Number", "Total", False))
    End Sub

    <Fact>
    Public Sub UpdatesAreaNameAndIDWithACommaOnlyBetweenThem()
        Dim oQueries As Queries = NewQueries()
        ' Each optional value adds its own assignment, and a comma appears only when both are
        ' given.
        Assert.Equal("Update _Area Set  MName = 'North' Where Area_Nid = 5", oQueries.UpdateArea(5, "North"))
        Assert.Equal("Update _Area Set  MNID = 'N1' Where Area_Nid = 5", oQueries.UpdateArea(5, sAreaID:="N1"))
        Assert.Equal("Update _Area Set  MName = 'North', MNID = 'N1' Where Area_Nid = 5", oQueries.UpdateArea(5, "North", "N1"))
    End Sub

    <Fact>
    Public Sub BulkDeleteDeletesTheMatchingDataRows()
        ' A target data row is deleted when its time period, source, area and IUS all match a row
        ' of _Data.
        Assert.Equal("Delete UT_Data.* From UT_Data INNER JOIN _Data ON (UT_Data.TimePeriod_NId = [_Data].TimePeriod_NId) AND (UT_Data.Source_NId = [_Data].Source_NId) And (UT_Data.Area_NId = [_Data].Area_NId) AND (UT_Data.IUSNId = [_Data].IUSNId)",
                     NewQueries().Bulk_Delete())
    End Sub

    <Fact>
    Public Sub RecommendedSourcesJoinOnTheTargetIUSNId()
        Dim oQueries As Queries = NewQueries()
        ' The temp table keeps the mapped target IUSNId as TIUS_IUSNID, and the recommended-source
        ' update joins on that, not the imported IUSNId.
        Assert.Contains(", S.MNId, TIUS.Mapped AS TIUS_IUSNID   INTO TEMP_IC_IUS ", oQueries.CreateTempICIusTable("a.mdb"))
        Assert.Contains("(TEMP_IC_IUS.TIUS_IUSNID = IC_IUS.IUSNId)", oQueries.IMP_UpdateRecommendedSource())
    End Sub

End Class
