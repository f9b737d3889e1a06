' Jobs 6 and 7: areas, and area maps, layers, feature types and layer metadata.
Public Class AreaTests

    <Fact>
    Public Sub GetsAreasAndTheirChildren()
        ' With PARENT_CHILD_NID the ids match either Area_NId or Area_Parent_NId, so "1,2" returns
        ' areas 1 and 2 together with their children.
        Assert.Equal("SELECT A.Area_NId, A.Area_Parent_NId, A.Area_ID, A.Area_Name, A.Area_Level,  A.Area_Map, A.Area_Block, A.Area_Global, AL.Area_Level_Name  FROM UT_Area_en A, UT_Area_Level_en AL WHERE AL.Area_Level=A.Area_Level  AND (A.Area_NId IN (1,2) OR A.Area_Parent_NId IN (1,2)) ORDER BY A.Area_ID ",
                     NewQueries().GetAreaInfo("1,2", Queries.IDType.PARENT_CHILD_NID))
    End Sub

    <Fact>
    Public Sub ListsLayersAndAreaMapLayersOfTheIdsGiven()
        Dim oQueries As Queries = NewQueries()
        Assert.Equal("SELECT  AML.* FROM UT_Area_Map_Layer AS AML WHERE AML.Layer_NId in(1,2) ORDER BY AML.Layer_NId ", oQueries.DT_GetLayerInfo("1,2"))
        ' With no id type given, the ids filter on A.Area_NId. EndsWith checks only the filter and
        ' ordering at the end of the query.
        Assert.EndsWith(" WHERE 1=1  AND A.Area_NId in(1,2) ORDER BY AM.Layer_NId ", oQueries.DT_GetAreaMapLayerInfo("1,2"))
        ' Passing LAYER_NID moves the same id filter onto AM.Layer_NId.
        Assert.EndsWith(" WHERE 1=1  AND AM.Layer_NId in(3) ORDER BY AM.Layer_NId ", oQueries.DT_GetAreaMapLayerInfo("3", Queries.IDType.LAYER_NID))
    End Sub

    <Fact>
    Public Sub DeletesLayerMetadata()
        ' The id list is placed into the IN clause as given, so "4,5" becomes in (4,5).
        Assert.Equal("DELETE * FROM [UT_Area_Map_Metadata_en] Where Layer_NID in (4,5)",
                     CStr(NewQueries().DB_Delete_Area_Map_Layer(Queries.TableType.AREA_MAP_METADATA, "4,5")))
    End Sub

End Class
