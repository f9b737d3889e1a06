' The rules that many jobs rest on.
Public Class RuleTests

    <Fact>
    Public Sub TablePrefixAndLanguageNameTheTables()
        ' An underscore joins prefix and name, so "UT" gives UT_Unit. With Language unset the
        ' suffix is still _en, and "fr" gives _fr. Clearing both leaves just [Unit].
        Dim oQueries As New Queries
        oQueries.TablePrefix = "UT"
        Assert.Equal("DELETE * FROM [UT_Unit_en] WHERE Unit_GId='G1'", oQueries.DB_Delete_Unit("G1"))
        oQueries.Language = "fr"
        Assert.Equal("DELETE * FROM [UT_Unit_fr] WHERE Unit_GId='G1'", oQueries.DB_Delete_Unit("G1"))
        oQueries.TablePrefix = ""
        oQueries.Language = ""
        Assert.Equal("DELETE * FROM [Unit] WHERE Unit_GId='G1'", oQueries.DB_Delete_Unit("G1"))
    End Sub

    <Fact>
    Public Sub IDTypeChoosesTheColumnOfTheList()
        Dim oQueries As Queries = NewQueries()
        ' IDType picks the column compared with in(...): NIds Area_NId, GIds Area_GId, NAMEs
        ' Area_Name, PARENT Area_Parent_NId, AREA_ID Area_ID. SEARCH switches to like '%...%'. The
        ' list text is pasted as given, so the caller must quote GIds, names and area IDs.
        Assert.EndsWith(" FROM [UT_Area_en] A  WHERE 1=1  AND A.Area_NId in(1,2) ORDER BY A.Area_ID ", oQueries.Get_AreaInfo_IDs("1,2", Queries.IDType.NIDs))
        Assert.EndsWith(" WHERE 1=1  AND A.Area_GId in('G1') ORDER BY A.Area_ID ", oQueries.Get_AreaInfo_IDs("'G1'", Queries.IDType.GIDs))
        Assert.EndsWith(" WHERE 1=1  AND A.Area_Name in('North') ORDER BY A.Area_ID ", oQueries.Get_AreaInfo_IDs("'North'", Queries.IDType.NAMEs))
        Assert.EndsWith(" WHERE 1=1  AND A.Area_Name like '%Nor%'  ORDER BY A.Area_ID ", oQueries.Get_AreaInfo_IDs("Nor", Queries.IDType.SEARCH))
        Assert.EndsWith(" WHERE 1=1  AND A.Area_Parent_NId in(3) ORDER BY A.Area_ID ", oQueries.Get_AreaInfo_IDs("3", Queries.IDType.PARENT))
        Assert.EndsWith(" WHERE 1=1  AND A.Area_ID in('IND') ORDER BY A.Area_ID ", oQueries.Get_AreaInfo_IDs("'IND'", Queries.IDType.AREA_ID))
    End Sub

    <Fact>
    Public Sub LightHeavyLeavesOutOrAddsTheDetailColumns()
        Dim oQueries As Queries = NewQueries()
        ' Lite ends the IUS columns at Max_Value. Heavy adds the GIds, indicator info and the four
        ' subgroup dimensions before the unit columns.
        Assert.Contains("IUS.Max_Value  , U.Unit_NId", oQueries.Get_IUSInfo_Ids("1", Queries.LightHeavy.Lite))
        Assert.Contains("IUS.Max_Value , I.Indicator_GId, I.Indicator_Info, U.Unit_GId, SG.Subgroup_Val_GId, SG.Subgroup_Val_Age, SG.Subgroup_Val_Sex, SG.Subgroup_Val_Location, SG.Subgroup_Val_Others  , U.Unit_NId",
                        oQueries.Get_IUSInfo_Ids("1", Queries.LightHeavy.Heavy))
    End Sub

    <Fact>
    Public Sub QueryTypeInsertsOrUpdates()
        Dim oQueries As Queries = NewQueries()
        ' Insert lists name, GId and Global. Update sets all three and matches on the GId by
        ' default.
        Assert.Equal("INSERT INTO [UT_Unit_en]  (Unit_Name,Unit_GId,Unit_Global) Values('Number','U1',True)",
                     oQueries.DB_InsertUpdate_Unit(Queries.QueryType.Insert, "Number", "U1", True))
        Assert.Equal("UPDATE [UT_Unit_en] set Unit_Name='Number',  Unit_GId='U1', Unit_Global=False WHERE Unit_GId='U1'",
                     oQueries.DB_InsertUpdate_Unit(Queries.QueryType.Update, "Number", "U1", False))
        ' Passing a column and value replaces the GId key, and the value is quoted even for a
        ' numeric NId, giving '5'.
        Assert.EndsWith(" WHERE Unit_NId='5'", oQueries.DB_InsertUpdate_Unit(Queries.QueryType.Update, "Number", "U1", False, "Unit_NId", "5"))
    End Sub

    <Fact>
    Public Sub ClassificationTypeGivesItsCode()
        Dim oQueries As Queries = NewQueries()
        ' These are the codes for enum values 0 to 6, with 0 being Sector. The list query takes
        ' the enum, while Indicator_GetTreeNodes takes the plain integer and yields the same code.
        Dim sCodes() As String = {"SC", "GL", "CF", "TH", "SR", "IT", "CN"}
        For iType As Integer = 0 To 6
            Assert.Contains(" WHERE IC_Type='" & sCodes(iType) & "'  ORDER BY", oQueries.Get_IC_Info_Type(CType(iType, Queries.ClassificationType)))
            Assert.Contains(" AND IC1.IC_Type='" & sCodes(iType) & "' ORDER BY", oQueries.Indicator_GetTreeNodes(iType, -1))
        Next
    End Sub

    <Fact>
    Public Sub OptionalArgumentsAddAWhereOrLeaveItOut()
        Dim oQueries As Queries = NewQueries()
        ' With no argument there is no WHERE, and a list adds WHERE Layer_NId in(...).
        Assert.EndsWith(" FROM UT_Area_Map_Layer AML", oQueries.Get_Area_Map_Layer())
        Assert.EndsWith(" FROM UT_Area_Map_Layer AML WHERE Layer_NId in(1,2)", oQueries.Get_Area_Map_Layer("1,2"))
        ' The delete starts from WHERE 1=1 so each optional condition can be appended with AND.
        ' With none, every link row matches.
        Assert.Equal("DELETE  FROM UT_Indicator_Classifications_IUS WHERE 1=1 ", CStr(oQueries.DB_DELETE_IUS_IC()))
        Assert.Equal("DELETE  FROM UT_Indicator_Classifications_IUS WHERE 1=1  AND IUSNId in (4,5) AND IC_NId=3", CStr(oQueries.DB_DELETE_IUS_IC("4,5", 3)))
        ' Without topic and type no WHERE appears. Given both, 1=1 opens the conditions.
        Assert.Equal("Select Assistant_Nid from T", oQueries.GetAssistantNid("T"))
        Assert.Equal("Select Assistant_Nid from T where 1=1  and Topic_NID = 3 and Assistant_Type='X'", oQueries.GetAssistantNid("T", 3, "X"))
    End Sub

    <Fact>
    Public Sub SingleQuotesInTextValuesAreDoubled()
        Dim oQueries As Queries = NewQueries()
        Dim sName As String = "Côte d'Ivoire"
        ' Every text value has its apostrophe doubled inside the single-quoted literal, so
        ' d'Ivoire becomes d''Ivoire. "IND" with 2 checks _Indicator by name, and UpdateIUS with 0
        ' sets MIndName for indicator 4.
        Assert.Equal("UPDATE [UT_Area_en]  set [Area_Name]='Côte d''Ivoire'  WHERE [Area_NID]=5", oQueries.DB_Update_AreaName(sName, 5))
        Assert.Equal("Select Distinct * From _Indicator I Where I.Indicator_Name = 'Côte d''Ivoire'", oQueries.CheckValuesExists(sName, "IND", 2))
        Assert.Equal("Update _IUS set MIndName = 'Côte d''Ivoire' Where Indicator_Nid = 4", oQueries.UpdateIUS(sName, 4, 0))
        Assert.Equal("UPDATE [UT_Indicator_Classifications_en] set IC_Name='Côte d''Ivoire'  WHERE IC_NId=4", oQueries.DB_Update_ICName(sName, 4))
        Assert.Contains(" where A.Area_Name='Côte d''Ivoire')", oQueries.DxXLSGetChildArea(sName))
        Assert.Equal("Select  count(*) from UT_Area_en Where Area_Name='Côte d''Ivoire' and Area_ID='CIV'", oQueries.DxXLSCheckArea(sName, "CIV"))
    End Sub

    <Fact>
    Public Sub ABlankFileNameAddsNoWhere()
        ' A file name of only spaces counts as blank and adds no WHERE.
        Assert.Equal("SELECT XSLT_NId, XSLT_Text, XSLT_File FROM UT_XSLT ", NewQueries().GetXSLT("  "))
    End Sub

End Class
