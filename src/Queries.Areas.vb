Partial Public Class Queries

#Region "             'AREA"


    '-------------------- *** Datatable *** ------------------
    Public Function DT_GetAreaMapLayerInfo(Optional ByVal sIDs As String = "", _
                        Optional ByVal eIDType As IDType = IDType.NIDs, _
                        Optional ByVal sOrderBy As IDType = IDType.LAYER_NID, _
                        Optional ByVal eLightHeavy As LightHeavy = LightHeavy.Heavy) As String
        ' Builds a layer listing by joining Area_Map, Area_Map_Layer, the suffixed metadata table
        ' and the suffixed Area table. Like the other builders in this class, it writes into the
        ' shared _SQLString field and returns that field, so two builds on one instance must not
        ' overlap. Light mode returns only Area_GId and Layer_Name, and Heavy adds the remaining
        ' columns around those two.
        _SQLString = "SELECT A.Area_GId "
        ' Heavy columns are inserted between Area_GId and Layer_Name, so column positions differ
        ' between the two modes. Any reader that uses column ordinals must match the mode it asked
        ' for.
        If eLightHeavy = LightHeavy.Heavy Then _SQLString = _SQLString & ", A.Area_Id, A.Area_Name, AM.Layer_NId, AM.Area_Map_NId, AM.Area_NId, AM.Feature_Layer, AM.Feature_Type_NId "
        _SQLString = _SQLString & ", MET.Layer_Name "

        If eLightHeavy = LightHeavy.Heavy Then _SQLString = _SQLString & ", AML.Metadata_NId, AML.Update_Timestamp, MET.Metadata_Text "

        ' Area_Map and Area_Map_Layer take only the prefix, while the metadata and Area tables
        ' also take mlngTbl_Suffix. The LEFT JOIN keeps layers that have no metadata row, and
        ' their Layer_Name and Metadata_Text come back null.
        _SQLString = _SQLString & " FROM ((" & msTblPrefix & "Area_Map AS AM INNER JOIN " & msTblPrefix & _
                            "Area_Map_Layer AS AML  ON AM.Layer_NId = AML.Layer_NId)  LEFT JOIN " & _
                            msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & " AS MET ON AML.Layer_NId = MET.Layer_NId)  INNER JOIN " & _
                            msTblPrefix & "Area" & mlngTbl_Suffix & " AS A ON AM.Area_NId = A.Area_NId "
        ' The always-true condition lets each optional filter below begin with AND, whether or not
        ' an earlier filter was added.
        _SQLString = _SQLString & " WHERE 1=1 "

        ' sIDs goes into IN(...) unchanged, so it must already be a comma-separated list of
        ' numbers; "3,7" gives " AND A.Area_NId in(3,7)". An empty string adds no filter, and so
        ' does an eIDType other than AREA_NID, NIDs or LAYER_NID; the query then covers every
        ' mapped area.
        If sIDs.Length > 0 Then
            If eIDType = IDType.AREA_NID Or eIDType = IDType.NIDs Then
                _SQLString = _SQLString & " AND A.Area_NId in(" & sIDs & ")"
            ElseIf eIDType = IDType.LAYER_NID Then
                _SQLString = _SQLString & " AND AM.Layer_NId in(" & sIDs & ")"
            End If
        End If

        ' Only LAYER_NID adds an ORDER BY, so any other value leaves row order to the database.
        Select Case sOrderBy
            Case IDType.LAYER_NID
                _SQLString = _SQLString & " ORDER BY AM.Layer_NId "
        End Select

        Return _SQLString
    End Function

    ''' <summary>
    ''' Lists every column of Area_Map_Layer. A non-empty sIDs limits the rows to those Layer_NId
    ''' values, and that filter itself opens the WHERE clause because no 1=1 is used here.
    ''' </summary>
    Public Function DT_GetLayerInfo(Optional ByVal sIDs As String = "", _
                        Optional ByVal eIDType As IDType = IDType.NIDs, _
                        Optional ByVal sOrderBy As IDType = IDType.LAYER_NID) As String

        _SQLString = "SELECT  AML.* FROM " & msTblPrefix & "Area_Map_Layer AS AML"
        If sIDs.Length > 0 Then _SQLString = _SQLString & " WHERE AML.Layer_NId in(" & sIDs & ")"

        Select Case sOrderBy
            Case IDType.LAYER_NID
                _SQLString = _SQLString & " ORDER BY AML.Layer_NId "
        End Select

        Return _SQLString
    End Function


    ''' <summary>
    ''' Selects rows from the suffixed Area table, and eIDType picks the column the list is matched
    ''' against. NAMEs, GIDs and AREA_ID compare columns that the insert below writes as quoted
    ''' text, so the caller must quote each item, e.g. "'A1','A2'". SEARCH instead passes the raw
    ''' text through SqlText into a contains pattern.
    ''' </summary>
    Public Function Get_AreaInfo_IDs(Optional ByVal sIDs As String = "", Optional ByVal eIDType As IDType = IDType.NIDs, _
                            Optional ByVal bCheckMap As Boolean = False) As String
        _SQLString = "SELECT A.Area_NId, A.Area_Parent_NId, A.Area_ID, A.Area_Name, A.Area_GId, A.Area_Level, "
        _SQLString = _SQLString & " A.Area_Map, A.Area_Block, A.Area_Global "
        ' With bCheckMap, Area_Map joins through the comma list and is narrowed by the Area_NId
        ' match added after the filters. Areas without a map row drop out, and an area with
        ' several map rows appears once per row.
        If bCheckMap = True Then _SQLString = _SQLString & ", AM.Layer_NId "
        _SQLString = _SQLString & " FROM [" & msTblPrefix & "Area" & mlngTbl_Suffix & "] A "
        If bCheckMap = True Then _SQLString = _SQLString & ", [" & msTblPrefix & "Area_Map] AM "
        _SQLString = _SQLString & " WHERE 1=1 "
        If sIDs.Length > 0 Then
            If eIDType = IDType.NIDs Then
                _SQLString = _SQLString & " AND A.Area_NId in(" & sIDs & ")"
            ElseIf eIDType = IDType.GIDs Then
                _SQLString = _SQLString & " AND A.Area_GId in(" & sIDs & ")"
            ElseIf eIDType = IDType.NAMEs Then
                _SQLString = _SQLString & " AND A.Area_Name in(" & sIDs & ")"
            ElseIf eIDType = IDType.SEARCH Then
                ' For a SEARCH on "del", the line becomes " AND A.Area_Name like '%del%' ", which
                ' matches any name containing that text.
                _SQLString = _SQLString & " AND A.Area_Name like '%" & SqlText(sIDs) & "%' "
            ElseIf eIDType = IDType.PARENT Then
                _SQLString = _SQLString & " AND A.Area_Parent_NId in(" & sIDs & ")"
            ElseIf eIDType = IDType.AREA_ID Then
                _SQLString = _SQLString & " AND A.Area_ID in(" & sIDs & ")"
            End If
        End If
        If bCheckMap = True Then _SQLString = _SQLString & " AND A.Area_NId=AM.Area_NId "
        ' Results are ordered by Area_ID whichever filter applied.
        _SQLString = _SQLString & " ORDER BY A.Area_ID "
        Return _SQLString
    End Function

    ''' <summary>
    ''' Uses the same filters as Get_AreaInfo_IDs but joins the suffixed Area_Level table on
    ''' Area_Level to add the level name. An area whose level has no Area_Level row is left out by
    ''' that join condition.
    ''' </summary>
    Public Function Get_AreaInfoLevels_IDs(Optional ByVal sIDs As String = "", _
                        Optional ByVal eIDType As IDType = IDType.NIDs) As String
        _SQLString = "SELECT A.Area_NId, A.Area_Parent_NId, A.Area_ID, A.Area_Name, A.Area_GId, A.Area_Level, "
        _SQLString = _SQLString & " A.Area_Map, A.Area_Block, A.Area_Global, AL.Area_Level_Name "
        _SQLString = _SQLString & " FROM " & msTblPrefix & "Area" & mlngTbl_Suffix & " A, " & msTblPrefix & "Area_Level" & mlngTbl_Suffix & " AL"
        _SQLString = _SQLString & " WHERE AL.Area_Level=A.Area_Level "
        If sIDs.Length > 0 Then
            If eIDType = IDType.NIDs Then
                _SQLString = _SQLString & " AND A.Area_NId in(" & sIDs & ")"
            ElseIf eIDType = IDType.GIDs Then
                _SQLString = _SQLString & " AND A.Area_GId in(" & sIDs & ")"
            ElseIf eIDType = IDType.NAMEs Then
                _SQLString = _SQLString & " AND A.Area_Name in(" & sIDs & ")"
            ElseIf eIDType = IDType.SEARCH Then
                _SQLString = _SQLString & " AND A.Area_Name like '%" & SqlText(sIDs) & "%' "
            ElseIf eIDType = IDType.PARENT Then
                _SQLString = _SQLString & " AND A.Area_Parent_NId in(" & sIDs & ")"
            ElseIf eIDType = IDType.AREA_ID Then
                _SQLString = _SQLString & " AND A.Area_ID in(" & sIDs & ")"
            End If
        End If
        _SQLString = _SQLString & " ORDER BY A.Area_ID "
        Return _SQLString
    End Function

    ''' <summary>
    ''' Filters by Area_NId only. For PARENT_CHILD_NID the list is also matched against
    ''' Area_Parent_NId, so "5" returns area 5 together with its direct children. Every other
    ''' eIDType closes the bracket after the first IN and returns only the listed areas.
    ''' </summary>
    Public Function GetAreaInfo(Optional ByVal sID As String = "", Optional ByVal eIDType As IDType = IDType.NIDs) As String
        _SQLString = "SELECT A.Area_NId, A.Area_Parent_NId, A.Area_ID, A.Area_Name, A.Area_Level, "
        _SQLString = _SQLString & " A.Area_Map, A.Area_Block, A.Area_Global, AL.Area_Level_Name "
        _SQLString = _SQLString & " FROM " & msTblPrefix & "Area" & mlngTbl_Suffix & " A, " & msTblPrefix & "Area_Level" & mlngTbl_Suffix & " AL"
        _SQLString = _SQLString & " WHERE AL.Area_Level=A.Area_Level "
        If sID.Length > 0 Then
            ' The bracket opened here is closed by each branch below, which keeps the
            ' PARENT_CHILD_NID OR grouped. Without the bracket, AND would bind first and the OR
            ' would bypass the level join condition.
            _SQLString = _SQLString & " AND (A.Area_NId IN (" & sID & ")"

            If eIDType = IDType.AREA_NID Then
                _SQLString = _SQLString & ")"
            ElseIf eIDType = IDType.PARENT_CHILD_NID Then
                _SQLString = _SQLString & " OR A.Area_Parent_NId IN (" & sID & "))"
            Else
                _SQLString = _SQLString & ")"
            End If
        End If

        _SQLString = _SQLString & " ORDER BY A.Area_ID "
        Return _SQLString
    End Function

    ''' <summary>
    ''' sAreaNId is required and goes straight into IN (...), so it must be a non-empty numeric
    ''' list. The joins mirror DT_GetAreaMapLayerInfo, but only the layer id, dates and name are
    ''' returned, ordered by layer.
    ''' </summary>
    Public Function GetAreaMapInfo(ByVal sAreaNId As String, Optional ByVal eLayerType As LayerType = LayerType.All) As String
        _SQLString = "SELECT AML.Layer_NId, AML.Start_Date, AML.End_Date, MET.Layer_Name " & _
          "  FROM ((" & msTblPrefix & "Area_Map AS AM INNER JOIN " & msTblPrefix & _
              "Area_Map_Layer AS AML  ON AM.Layer_NId = AML.Layer_NId) " & _
          " LEFT JOIN " & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & _
            " AS MET ON AML.Layer_NId = MET.Layer_NId) " & _
          " INNER JOIN " & msTblPrefix & "Area" & mlngTbl_Suffix & _
            " AS A ON AM.Area_NId = A.Area_NId " & _
          " WHERE A.Area_NId IN (" & sAreaNId & ") "
        ' Base keeps rows whose Feature_Layer is FALSE, Feature keeps rows where it is TRUE, and
        ' All adds no condition.
        If eLayerType = LayerType.Base Then
            _SQLString = _SQLString & " AND AM.Feature_Layer = FALSE "
        ElseIf eLayerType = LayerType.Feature Then
            _SQLString = _SQLString & " AND AM.Feature_Layer = TRUE "
        End If
        _SQLString = _SQLString & " ORDER BY AM.Layer_NId "
        Return _SQLString
    End Function

    ''' <summary>
    ''' Reads Area_Map alone. NIDs and AREA_NID both match Area_NId, but AREA_NID also keeps only
    ''' non-feature rows. FEATURE_NID matches Feature_Type_NId and only then uses sAreaNIds to
    ''' narrow by area.
    ''' </summary>
    Public Function Get_AreaMapInfo_IDs(Optional ByVal sIDs As String = "", Optional ByVal eIDType As IDType = IDType.NIDs, Optional ByVal sAreaNIds As String = "") As String
        _SQLString = "SELECT Area_Map_NId, Area_NId, Feature_Layer, Feature_Type_NId, Layer_NId "
        _SQLString = _SQLString & " FROM " & msTblPrefix & "Area_Map "
        _SQLString = _SQLString & " WHERE 1=1 "
        If sIDs.Length > 0 Then
            If eIDType = IDType.NIDs Then
                _SQLString = _SQLString & " AND Area_NId in(" & sIDs & ") "
            ElseIf eIDType = IDType.AREA_NID Then
                _SQLString = _SQLString & " AND Area_NId in(" & sIDs & ") AND Feature_Layer=False "
            ElseIf eIDType = IDType.LAYER_NID Then
                _SQLString = _SQLString & " AND Layer_NId in(" & sIDs & ")"
            ElseIf eIDType = IDType.FEATURE_NID Then
                _SQLString = _SQLString & " AND Feature_Type_NId in(" & sIDs & ")"
                ' sAreaNIds is read only in this branch, so it is ignored for any other eIDType.
                If sAreaNIds.Length > 0 Then _SQLString = _SQLString & " AND Area_NId in(" & sAreaNIds & ")"
            End If
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' Returns those listed layers that are also mapped to some area other than iAreaNId. For a
    ''' list "4,9" where only layer 9 is shared with another area, the result is a single row for 9.
    ''' An empty result means no listed layer is mapped to any other area.
    ''' </summary>
    Public Function Get_LayerNIDs_ExcludeArea(ByVal iAreaNId As Integer, ByVal sLayerNIDs As String) As String
        _SQLString = "SELECT Layer_NId "
        _SQLString = _SQLString & " FROM [" & msTblPrefix & "Area_Map] "
        _SQLString = _SQLString & " WHERE Area_NId <> " & iAreaNId & " AND Layer_NId in(" & sLayerNIDs & ")"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Uses the same joins and filters as DT_GetAreaMapLayerInfo, but Heavy adds the shape file and
    ''' extent columns. Start_Date and End_Date come back in both modes, so Light yields Area_GId,
    ''' Layer_Name, Start_Date and End_Date in that order.
    ''' </summary>
    Public Function Get_AreaMapLayerInfo_IDs(Optional ByVal sIDs As String = "", _
                        Optional ByVal eIDType As IDType = IDType.NIDs, _
                        Optional ByVal sOrderBy As IDType = IDType.LAYER_NID, _
                        Optional ByVal eLightHeavy As LightHeavy = LightHeavy.Heavy) As String
        _SQLString = "SELECT A.Area_GId "
        If eLightHeavy = LightHeavy.Heavy Then _SQLString = _SQLString & ", A.Area_Id, A.Area_Name, AM.Layer_NId, AM.Area_Map_NId, AM.Area_NId, AM.Feature_Layer, AM.Feature_Type_NId "
        _SQLString = _SQLString & ", MET.Layer_Name "
        ' MaxY is appended after Start_Date rather than next to MinX, MinY and MaxX, so the Heavy
        ' column positions do not follow the extent order.
        If eLightHeavy = LightHeavy.Heavy Then _SQLString = _SQLString & ", AML.Layer_Size, AML.Layer_Shp, AML.Layer_Shx, AML.Layer_dbf, AML.Layer_Type, AML.MinX, AML.MinY, AML.MaxX "
        _SQLString = _SQLString & ", AML.Start_Date "
        If eLightHeavy = LightHeavy.Heavy Then _SQLString = _SQLString & ", AML.MaxY "
        _SQLString = _SQLString & ", AML.End_Date "
        If eLightHeavy = LightHeavy.Heavy Then _SQLString = _SQLString & ", AML.Metadata_NId, AML.Update_Timestamp, MET.Metadata_Text "

        _SQLString = _SQLString & " FROM ((" & msTblPrefix & "Area_Map AS AM INNER JOIN " & msTblPrefix & _
                            "Area_Map_Layer AS AML  ON AM.Layer_NId = AML.Layer_NId) " & _
                            " LEFT JOIN " & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & _
                            " AS MET ON AML.Layer_NId = MET.Layer_NId) " & _
                            " INNER JOIN " & msTblPrefix & "Area" & mlngTbl_Suffix & _
                            " AS A ON AM.Area_NId = A.Area_NId "
        _SQLString = _SQLString & " WHERE 1=1 "

        If sIDs.Length > 0 Then
            If eIDType = IDType.AREA_NID Or eIDType = IDType.NIDs Then
                _SQLString = _SQLString & " AND A.Area_NId in(" & sIDs & ")"
            ElseIf eIDType = IDType.LAYER_NID Then
                _SQLString = _SQLString & " AND AM.Layer_NId in(" & sIDs & ")"
            End If
        End If

        Select Case sOrderBy
            Case IDType.LAYER_NID
                _SQLString = _SQLString & " ORDER BY AM.Layer_NId "
        End Select

        Return _SQLString
    End Function

    '-------------------- *** Datatable *** ------------------

    Public Function Get_AreaNameLayerInfo_IDs(Optional ByVal sIDs As String = "", Optional ByVal eIDType As IDType = IDType.NIDs) As String
        ' Lists areas that have at least one Area_Map row, joined on Area_NId. An area mapped to
        ' several layers appears once per map row, and the rows are sorted by area name.
        _SQLString = "SELECT A.Area_NId, A.Area_Id, A.Area_Name, A.Area_Level " & _
            " FROM " & msTblPrefix & "Area_Map AS AM, " & msTblPrefix & "Area" & mlngTbl_Suffix & " AS A " & _
            " WHERE AM.Area_NId=A.Area_NId "

        If sIDs.Length > 0 Then
            If eIDType = IDType.AREA_NID Or eIDType = IDType.NIDs Then
                _SQLString = _SQLString & " AND A.Area_NId in(" & sIDs & ")"
            ElseIf eIDType = IDType.LAYER_NID Then
                _SQLString = _SQLString & " AND AM.Layer_NId in(" & sIDs & ")"
            End If
        End If
        _SQLString = _SQLString & " ORDER BY A.Area_Name "
        Return _SQLString
    End Function

    ''' <summary>
    ''' Builds a lookup for a clashing entry. With bForAreaName the name must match within the same
    ''' parent iParentNId; otherwise Area_Id is matched across all parents. The function declares no
    ''' return type, so the string is returned as Object.
    ''' </summary>
    Public Function Get_Area_Duplicate_Name(ByVal sArea As String, ByVal iAreaNId As Integer, ByVal iParentNId As Integer, Optional ByVal bSameItemChcek As Boolean = True, Optional ByVal bForAreaName As Boolean = True)
        Dim sSql As String
        sSql = "SELECT Area_NID, Area_Name  FROM [" & msTblPrefix & "Area" & mlngTbl_Suffix & "] "
        If bForAreaName = True Then
            sSql = sSql & " Where Area_Name='" & SqlText(sArea) & "' AND Area_Parent_NId=" & iParentNId
        Else
            sSql = sSql & " Where Area_Id='" & SqlText(sArea) & "' "
        End If
        ' -99 marks an area that is not stored yet. Any other iAreaNId is excluded so that an
        ' edited area does not match itself; renaming area 12 adds " AND Area_NID<>12".
        If bSameItemChcek = True And iAreaNId <> -99 Then
            sSql = sSql & " AND Area_NID<>" & iAreaNId
        End If
        Get_Area_Duplicate_Name = sSql
    End Function

    ''' <summary>
    ''' Returns the stored layer file columns with bounds and dates from Area_Map_Layer, which
    ''' carries no language suffix.
    ''' </summary>
    Public Function Get_Area_Map_Layer(Optional ByVal sIDs As String = "") As String
        _SQLString = "SELECT Layer_NId, Layer_Size, Layer_Shp, Layer_Shx, Layer_dbf, Layer_Type, " & _
                        " MinX, MinY, MaxX, MaxY, Start_Date, End_Date, Update_Timestamp " & _
                        " FROM " & msTblPrefix & "Area_Map_Layer" & " AML"
        If sIDs.Length > 0 Then
            _SQLString = _SQLString & " WHERE Layer_NId in(" & sIDs & ")"
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' Layer names and metadata come from the suffixed metadata table, so they follow
    ''' mlngTbl_Suffix.
    ''' </summary>
    Public Function Get_Area_Map_LayerNames(Optional ByVal sIDs As String = "") As String
        _SQLString = "SELECT Layer_Name, Layer_NId, Metadata_Text " & _
                        " FROM " & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix
        If sIDs.Length > 0 Then
            _SQLString = _SQLString & " WHERE Layer_NId in(" & sIDs & ")"
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' Lists feature types. AREA_NID adds Area_Map to the FROM list and keeps the types used by the
    ''' listed areas, so a type appears once per matching map row.
    ''' </summary>
    Public Function Get_AreaFeat_IDs(Optional ByVal sIDs As String = "", Optional ByVal eIDType As IDType = IDType.NIDs) As String
        _SQLString = "SELECT F.Feature_Type_NId, F.Feature_Type "
        _SQLString = _SQLString & " FROM " & msTblPrefix & "Area_Feature_Type" & mlngTbl_Suffix & " F"
        If sIDs.Length > 0 Then
            If eIDType = IDType.NIDs Then
                _SQLString = _SQLString & " WHERE F.Feature_Type_NId in(" & sIDs & ")"
            ElseIf eIDType = IDType.NAMEs Then
                _SQLString = _SQLString & " WHERE F.Feature_Type in(" & sIDs & ")"
            ElseIf eIDType = IDType.AREA_NID Then
                _SQLString = _SQLString & ", " & msTblPrefix & "Area_Map A_M "
                _SQLString = _SQLString & " WHERE A_M.Area_NId in(" & sIDs & ") AND A_M.Feature_Type_NId=F.Feature_Type_NId"
            End If
        End If
        _SQLString = _SQLString & " ORDER BY F.Feature_Type "

        Return _SQLString
    End Function

    ''' <summary>
    ''' sIDs is matched against Area_Level, the level number, not against Level_NId. No ORDER BY is
    ''' applied, and the result is returned as Object.
    ''' </summary>
    Public Function Get_Area_Level(Optional ByVal sIDs As String = "")
        Dim sSql As String
        sSql = "SELECT Level_NId, Area_Level, Area_Level_Name  FROM " & msTblPrefix & "Area_Level" & mlngTbl_Suffix
        If sIDs.Length > 0 Then
            sSql = sSql & " WHERE Area_Level in(" & sIDs & ")"
        End If
        Get_Area_Level = sSql
    End Function

    ''' <summary>
    ''' Returns one unnamed aggregate column holding the highest Area_Level, which is null when the
    ''' table has no rows.
    ''' </summary>
    Public Function Get_AreaMaxLevel()
        Dim sSql As String
        sSql = "SELECT MAX(Area_Level)  FROM " & msTblPrefix & "Area" & mlngTbl_Suffix
        Get_AreaMaxLevel = sSql
    End Function

    ''' <summary>
    ''' Any returned row means the area already has a map row with that feature type.
    ''' </summary>
    Public Function Get_Area_Feat_Duplicate(ByVal iAreaNId As Integer, ByVal iFeatNId As Integer)
        Dim sSql As String
        sSql = "SELECT Area_NID, Feature_Type_NId  FROM " & msTblPrefix & "Area_Map "
        sSql = sSql & " Where Area_NID=" & iAreaNId & " AND Feature_Type_NId=" & iFeatNId
        Get_Area_Feat_Duplicate = sSql
    End Function
    ' ----Area-------
    Public Function DB_InsertUpdate_Area(ByVal eQueryType As QueryType, ByVal iNId As Integer, ByVal iParentNId As Integer, _
                                        ByVal sAreaID As String, ByVal sAreaName As String, ByVal sAreaGId As String, _
                                        ByVal iAreaLevel As Integer, ByVal sShpFileName As String, ByVal sAreaBlock As String, _
                                        ByVal bGlobal As Boolean, _
                                        Optional ByVal sAreaGIdUpdate As String = "") As String
        ' The insert leaves Area_NId to the database. Booleans are concatenated the way Visual
        ' Basic renders them, as True or False. The update rewrites every listed column except
        ' Area_Parent_NId, which only the insert sets.
        Dim sSql As String
        If eQueryType = Queries.QueryType.Insert Then
            sSql = "INSERT INTO [" & msTblPrefix & "Area" & mlngTbl_Suffix & _
                    "]  (Area_Parent_NId, Area_ID, Area_Name, Area_GId, Area_Level, " & _
                        "Area_Map, Area_Block, Area_Global) Values(" & iParentNId & ",'" & SqlText(sAreaID) & _
                        "', '" & SqlText(sAreaName) & "','" & SqlText(sAreaGId) & "', " & iAreaLevel & _
                        ",'" & SqlText(sShpFileName) & "', '" & SqlText(sAreaBlock) & "'," & bGlobal & ")"
        Else
            sSql = "UPDATE [" & msTblPrefix & "Area" & mlngTbl_Suffix & "] set Area_ID='" & SqlText(sAreaID) & _
                    "', Area_Name='" & SqlText(sAreaName) & "', Area_GId='" & SqlText(sAreaGId) & _
                    "',  Area_Level=" & iAreaLevel & ",  Area_Map='" & SqlText(sShpFileName) & _
                    "', Area_Block='" & SqlText(sAreaBlock) & "', Area_Global=" & bGlobal

            ' A non-empty sAreaGIdUpdate targets the row by GId, and iNId is then ignored.
            If sAreaGIdUpdate.Length > 0 Then
                sSql = sSql & " WHERE Area_GId='" & SqlText(sAreaGIdUpdate) & "'" ' Insert doesn't exist. Convert to Update
            Else
                sSql = sSql & " WHERE Area_NId=" & iNId & ""
            End If
        End If
        DB_InsertUpdate_Area = sSql
    End Function
    Public Function DB_Update_AreaName(ByVal sUpdateValue As String, ByVal iAreaNid As Integer) As String
        _SQLString = "UPDATE [" & msTblPrefix & "Area" & mlngTbl_Suffix & "] " & " set [Area_Name]='" & SqlText(sUpdateValue) & "' "
        _SQLString = _SQLString & " WHERE [Area_NID]=" & iAreaNid
        Return _SQLString
    End Function
    ''' <summary>
    ''' Field names and values are both spliced in raw: field names go inside brackets, values go in
    ''' without quotes. Text values must therefore arrive already quoted, e.g. ("Area_Block",
    ''' "'B1'", "Area_NId", "8").
    ''' </summary>
    Public Function DB_Update_Area_Blocks(ByVal sUpdateFld As String, ByVal sUpdateValue As String, ByVal sWhereFld As String, ByVal sWhereFldVal As String) As String
        _SQLString = "UPDATE [" & msTblPrefix & "Area" & mlngTbl_Suffix & "] " & " set [" & sUpdateFld & "]=" & sUpdateValue
        _SQLString = _SQLString & " WHERE [" & sWhereFld & "]=" & sWhereFldVal
        Return _SQLString
    End Function

    ' -----Area-Map
    Public Function DB_Insert_Area_Map(ByVal iAreaNId As Integer, ByVal bFeatureLayer As Boolean, _
                                            ByVal iFeatureTyepNId As Integer, ByVal iLayerNId As Integer) As String
        ' Feature_Layer is written from a Boolean as True or False, the same values that
        ' GetAreaMapInfo filters on.
        _SQLString = "INSERT INTO [" & msTblPrefix & "Area_Map] " & _
                    " (Area_NId, Feature_Layer, Feature_Type_NId, Layer_NId) " & _
                    " VALUES(" & iAreaNId & "," & bFeatureLayer & "," & iFeatureTyepNId & "," & iLayerNId & ")"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Changes the feature type only on this area's map rows that still carry the old type.
    ''' </summary>
    Public Function DB_Update_Area_Map_Feature(ByVal iAreaNId As Integer, ByVal iOldFeatureTyepNId As Integer, _
                                            ByVal iNewFeatureNId As Integer) As String
        _SQLString = "UPDATE [" & msTblPrefix & "Area_Map] " & _
                    " set Feature_Type_NId=" & iNewFeatureNId & _
                    " WHERE Area_NId=" & iAreaNId & " AND Feature_Type_NId=" & iOldFeatureTyepNId
        Return _SQLString
    End Function

    ' -----Area-Map-Metadata
    Public Function DB_Insert_Area_Map_Metadata(ByVal sMetaData As String, ByVal iLayerNId As Integer, ByVal sLayerName As String) As String
        ' The row is keyed by the caller's iLayerNId, and the metadata text and layer name pass
        ' through SqlText inside quotes.
        _SQLString = "INSERT INTO [" & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & "] " & _
                    " (Layer_NId, Metadata_Text, Layer_Name) VALUES(" & iLayerNId & _
                    ",'" & SqlText(sMetaData) & "','" & SqlText(sLayerName) & "')"
        Return _SQLString
    End Function
    Public Function DB_Update_Area_Map_Metadata(ByVal iLayerNId As Integer, ByVal sLayerName As String) As String
        _SQLString = "UPDATE [" & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & "] " & _
                    " set Layer_Name='" & SqlText(sLayerName) & "' WHERE Layer_NId=" & iLayerNId
        Return _SQLString
    End Function


    ' --Area-Feature-Type
    Public Function DB_Insert_Area_Map_Feature(ByVal sFeatType As String) As String
        _SQLString = "INSERT INTO [" & msTblPrefix & "Area_Feature_Type" & mlngTbl_Suffix & "] " & _
                    " (Feature_Type) VALUES('" & SqlText(sFeatType) & "')"
        Return _SQLString
    End Function

    ' --Area-Level
    Public Function DB_Insert_Area_Level(ByVal iAreaLevel As Integer, ByVal sAreaLevelName As String) As String
        _SQLString = "INSERT INTO [" & msTblPrefix & "Area_Level" & mlngTbl_Suffix & "] " & _
                    " (Area_Level, Area_Level_Name) VALUES(" & iAreaLevel & _
                    ",'" & SqlText(sAreaLevelName) & "')"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Renames the level identified by its number in the suffixed level table.
    ''' </summary>
    Public Function DB_Update_Area_Level(ByVal iAreaLevel As Integer, ByVal sAreaLevelName As String) As String
        _SQLString = "UPDATE " & msTblPrefix & "Area_Level" & mlngTbl_Suffix & _
                    " SET Area_Level_Name ='" & SqlText(sAreaLevelName) & _
                    "'  WHERE Area_Level = " & iAreaLevel
        Return _SQLString
    End Function

    ''' <summary>
    ''' Matches rows by Layer_Name, so every metadata row carrying that name receives the same text.
    ''' </summary>
    Public Function DB_Update_AreaMap_Info(ByVal sINFo As String, ByVal sLyrName As String) As String
        _SQLString = "UPDATE " & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & _
                    " set Metadata_Text='" & SqlText(sINFo) & _
                    "'  WHERE Layer_Name='" & SqlText(sLyrName) & "'"
        Return _SQLString
    End Function

    ''' <summary>
    ''' A non-empty sAreaGId takes precedence, and iAreaNId is then ignored. The result is returned
    ''' as Object.
    ''' </summary>
    Public Function DB_Delete_Area(ByVal iAreaNId As Integer, Optional ByVal sAreaGId As String = "")
        _SQLString = "DELETE * FROM [" & msTblPrefix & "Area" & mlngTbl_Suffix & "] "
        If sAreaGId.Length > 0 Then
            _SQLString = _SQLString & " Where Area_GID='" & SqlText(sAreaGId) & "'"
        Else
            _SQLString = _SQLString & " Where Area_NID=" & iAreaNId
        End If
        DB_Delete_Area = _SQLString
    End Function

#End Region


End Class
