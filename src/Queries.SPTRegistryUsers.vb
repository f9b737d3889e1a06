Imports System.Text

Partial Public Class Queries

#Region "Private variables"
#End Region


#Region "Create Indexes"
    Public Function createIndex(ByVal tbl_name As String, ByVal lng_code As String) As String

        ' The key column is picked by comparing the upper-cased table name, so "area_level" and
        ' "Area_Level" both map to LEVEL_NID; names not listed fall through to the default rule.
        Dim sIndexName As String = tbl_name.ToUpper
        Select Case sIndexName
            Case "INDICATOR_CLASSIFICATIONS"
                sIndexName = "IC_NID"

            Case "AGEPERIOD"
                sIndexName = "AGEPERIOD_NID"

            Case "FOOTNOTE"
                sIndexName = "FootNote_NID"

            Case "AREA_LEVEL"
                sIndexName = "LEVEL_NID"

            Case "AREA_FEATURE_TYPE"
                sIndexName = "FEATURE_TYPE_NID"

            Case "SUBGROUP_VALS"
                sIndexName = "SUBGROUP_VAL_NID"

            Case "SUBGROUP"
                sIndexName = "SUBGROUP_NID"

            Case "AREA_MAP_METADATA"
                sIndexName = "METADATA_NID"

            Case "NOTES_CLASSIFICATION"
                sIndexName = "CLASSIFICATION_NID"

            Case "NOTES"
                sIndexName = "NOTES_NID"

            Case "ASSISTANT_TOPIC"
                sIndexName = "TOPIC_NID"

            Case "ASSISTANT"
                sIndexName = "ASSISTANT_NID"

            Case Else
                ' The default uses tbl_name as passed, not the upper-cased copy:
                ' createIndex("Area", "en") gives key Area_NID and the text "create unique  index
                ' idx_Area on " & msTblPrefix & "Area_en(Area_NID)".
                sIndexName = tbl_name & "_NID"
        End Select
        ' The statement is stored in the shared _SQLString and also returned; the index is always
        ' unique and always named idx_ plus the table name.
        _SQLString = "create unique " & " index idx_" & tbl_name & " on " & msTblPrefix & tbl_name & "_" & lng_code & "(" & sIndexName & ")"
        Return _SQLString
    End Function
#End Region

#Region "Update/Insert Query"
    ''' <summary>
    ''' Despite the name this builds an UPDATE, renaming only the DB_Available_Databases row flagged
    ''' with AvlDB_Default=-1.
    ''' </summary>
    Public Function SPT_Insert_newDBName(ByVal sNewDBName As String) As String
        _SQLString = "Update DB_Available_Databases"
        ' Single quotes in the name are doubled so the value stays inside the SQL string literal,
        ' e.g. O'Neil becomes O''Neil.
        _SQLString = _SQLString + " set AvlDB_Name='" & Replace(sNewDBName, "'", "''") & "' where AvlDB_Default=-1"
        Return _SQLString
    End Function
#End Region


#Region "Indicator Classification Index Selection"
    ''' <summary>
    ''' Each SPT_Get builder below only composes a SELECT text, overwrites the shared _SQLString
    ''' with it and returns it; nothing runs against a database here.
    ''' </summary>
    Public Function SPT_GetSubgroupTable() As String
        _SQLString = "SELECT " & _
                        " Subgroup_NId, " & _
                        " Subgroup_Type" & _
                        " FROM " & msTblPrefix & "Subgroup" & mlngTbl_Suffix
        Return _SQLString
    End Function

    ''' <summary>
    ''' Unlike the Subgroup query, Area_Map is named without mlngTbl_Suffix; DISTINCT returns each
    ''' layer id once.
    ''' </summary>
    Public Function SPT_GetLayerId_AreaMapTable() As String
        _SQLString = "SELECT DISTINCT Layer_NId " & _
                   "FROM " & msTblPrefix & "Area_Map"
        Return _SQLString
    End Function
    Public Function SPT_GetIC_NId_FrmIndicatorClassifications_IUS() As String
        _SQLString = "SELECT DISTINCT IC_NID from " & msTblPrefix & "Indicator_Classifications_IUS "
        Return _SQLString
    End Function

    ''' <summary>
    ''' sIC_NID is a comma-separated list placed verbatim inside IN ( ), e.g. "4,7" gives "where
    ''' IC_NID in ( 4,7)"; the result is the distinct parents of those classifications.
    ''' </summary>
    Public Function SPT_GetParent_IC_NID_SR_TYPE_IndicatorClassifications(ByVal sIC_NID As String) As String
        _SQLString = "SELECT DISTINCT IC_Parent_NId from " & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix
        _SQLString = _SQLString & " where IC_NID in ( " & sIC_NID & ")"
        Return _SQLString
    End Function

    Public Function SPT_GetIC_NId_FrmIndicatorClassifications(Optional ByVal bFindSR_ICNID As Boolean = True) As String
        _SQLString = "SELECT DISTINCT IC_NID from " & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix
        ' With bFindSR_ICNID False, rows of IC_Type 'SR' are left out; the default True returns
        ' every IC_NID.
        If Not bFindSR_ICNID Then _SQLString = _SQLString & " where IC_TYPE <> 'SR' "
        Return _SQLString
    End Function

    Public Function SPT_GetIUSNId_FrmIndicatorClassifications_IUS() As String
        _SQLString = "SELECT DISTINCT IUSNID from " & msTblPrefix & "Indicator_Classifications_IUS "
        Return _SQLString
    End Function
    Public Function SPT_GetAreaLevel_AreaTable() As String
        _SQLString = "SELECT DISTINCT Area_Level from " & msTblPrefix & "Area" & mlngTbl_Suffix
        Return _SQLString
    End Function
    Public Function SPT_GetAreaFeature_AreaMapTable() As String
        _SQLString = "SELECT DISTINCT Feature_Type_NId " & _
                                        "FROM " & msTblPrefix & "Area_Map"
        Return _SQLString
    End Function
    Public Function SPT_GetSubgroupValsTable() As String
        _SQLString = "SELECT " & _
                    " Subgroup_Val_Age, " & _
                    " Subgroup_Val_Sex ," & _
                    "Subgroup_Val_Location ," & _
                    "  Subgroup_Val_Others" & _
                    " FROM " & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix
        Return _SQLString
    End Function

    Public Function SPT_GetAge_SubgroupValsTable() As String
        _SQLString = "SELECT DISTINCT Subgroup_Val_Age" & _
                        " FROM " & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix
        Return _SQLString
    End Function

    Public Function SPT_GetSex_SubgroupValsTable() As String
        _SQLString = "SELECT DISTINCT Subgroup_Val_Sex" & _
                        " FROM " & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix
        Return _SQLString
    End Function

    Public Function SPT_GetLocation_SubgroupValsTable() As String
        _SQLString = "SELECT DISTINCT Subgroup_Val_Location" & _
                        " FROM " & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix
        Return _SQLString
    End Function

    Public Function SPT_GetOthers_SubgroupValsTable() As String
        _SQLString = "SELECT DISTINCT Subgroup_Val_Others" & _
                        " FROM " & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix
        Return _SQLString
    End Function
    ''' <summary>
    ''' The default -1 means no filter and returns every Indicator_unit_SubGroup row; any other
    ''' value, including 0, adds WHERE Indicator_NId=&lt;value&gt;.
    ''' </summary>
    Public Function SPT_GetIUSTable(Optional ByVal iIndicatorNId As Integer = -1) As String
        _SQLString = "SELECT * From " & msTblPrefix & "Indicator_unit_SubGroup "
        If Not iIndicatorNId = -1 Then _SQLString = _SQLString & " WHERE Indicator_NId=" & iIndicatorNId

        Return _SQLString
    End Function

    ''' <summary>
    ''' The Data-table builders in this region each return the distinct values of one key column,
    ''' i.e. the set of ids that data rows still refer to.
    ''' </summary>
    Public Function SPT_GetTimePeriodNID_DataTable() As String
        _SQLString = "SELECT Distinct TimePeriod_NId  " & _
                    "FROM  " & msTblPrefix & "Data"
        Return _SQLString
    End Function
    Public Function SPT_GetFootnoteNID_DataTable() As String
        _SQLString = "SELECT Distinct FootNote_NID  " & _
                    "FROM  " & msTblPrefix & "Data"
        Return _SQLString
    End Function

    Public Function SPT_GetAreaNID_DataTable() As String
        _SQLString = "SELECT Distinct Area_NId " & _
                    "FROM  " & msTblPrefix & "Data"
        Return _SQLString
    End Function
    Public Function SPT_GetIUSNID_DataTable() As String
        _SQLString = "SELECT Distinct IUSNId " & _
                    "FROM  " & msTblPrefix & "Data"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Despite the name, the column read is Source_NId.
    ''' </summary>
    Public Function SPT_GetICNID_DataTable() As String
        _SQLString = "SELECT Distinct Source_NId " & _
                    "FROM  " & msTblPrefix & "Data"
        Return _SQLString
    End Function
#End Region

#Region "Selection Query for getting Chiil Area IDs for a parent"
    ''' <summary>
    ''' area_nid sits inside "= ( )", so it has to be a single id, unlike SPT_GetAreaNID_Area, which
    ''' accepts a list through IN.
    ''' </summary>
    Public Function SPT_GetAreaParentNID_Area(ByVal area_nid As String) As String
        _SQLString = "SELECT area_parent_nid " & _
                    "from " & msTblPrefix & "area" & mlngTbl_Suffix & "  where area_nid = (" & area_nid & ")"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Returns only the direct children of the listed parents; reaching deeper levels means feeding
    ''' the returned ids back in as the next list.
    ''' </summary>
    Public Function SPT_GetAreaNID_Area(ByVal Area_Parent_Nid As String) As String
        _SQLString = "SELECT area_nid " & _
                    "from " & msTblPrefix & "area" & mlngTbl_Suffix & "  where area_parent_nid in (" & Area_Parent_Nid & ")"
        Return _SQLString
    End Function
    Public Function SPT_GetAreaID_AreaParentNID_Area(Optional ByVal sArea_Nid As String = "") As String
        _SQLString = "SELECT distinct area_nid, area_parent_nid from " & msTblPrefix & "area" & mlngTbl_Suffix
        ' An empty sArea_Nid, the default, returns every area with its parent; otherwise only the
        ' listed areas.
        If sArea_Nid.Length > 0 Then
            _SQLString = _SQLString & "  where area_nid in (" & sArea_Nid & ")"
        End If

        Return _SQLString
    End Function
#End Region

#Region "DELETE STATEMENTS"
    ''' <summary>
    ''' The delete builders below take a keep-list: the comma-separated ids go verbatim inside NOT
    ''' IN, and every row whose key is absent from the list is removed. Those declared without As
    ''' return an Object holding the same text left in _SQLString.
    ''' </summary>
    Public Function SPT_DeleteUnit(ByVal iUnit_NIds As String)
        _SQLString = " Delete  FROM " & msTblPrefix & "UNIT" & mlngTbl_Suffix & "  Where UNIT_NId NOT IN( " & iUnit_NIds & ")"
        Return _SQLString
    End Function
    Public Function SPT_DeleteIUSSubGroup(ByVal sNID As String, ByVal sID_Type As String)
        ' sID_Type is matched case-insensitively against four column choices; any other value
        ' assigns nothing, so the text left in _SQLString by the previous builder call is what
        ' gets returned.
        Select Case sID_Type.ToLower
            Case "indicator"
                _SQLString = " Delete  FROM " & msTblPrefix & "Indicator_Unit_SubGroup  Where Indicator_NID  not in (" & sNID & ")"
            Case "unit"
                _SQLString = " Delete  FROM " & msTblPrefix & "Indicator_Unit_SubGroup  Where Unit_NID  not in (" & sNID & ")"
            Case "subgroup_vals"
                _SQLString = " Delete  FROM " & msTblPrefix & "Indicator_Unit_SubGroup  Where Subgroup_Val_NID  not in (" & sNID & ")"
            Case "iusnid"
                _SQLString = " Delete  FROM " & msTblPrefix & "Indicator_Unit_SubGroup  Where IUSNId  not in (" & sNID & ")"
        End Select
        Return _SQLString
    End Function
    Public Function SPT_DeleteIndicator(ByVal sIndicator_NIds As String)
        _SQLString = " Delete  FROM " & msTblPrefix & "Indicator" & mlngTbl_Suffix & "  Where Indicator_NId NOT IN( " & sIndicator_NIds & ")"
        Return _SQLString
    End Function

    Public Function SPT_DeleteSubgroupVals(ByVal sNids As String)
        _SQLString = " Delete  FROM " & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & "  Where SubGroup_Val_NId NOT IN( " & sNids & ")"
        Return _SQLString
    End Function
    Public Function SPT_DeleteData(ByVal sNID As String, Optional ByVal DelCriteria As String = "")
        ' DelCriteria is compared case-sensitively; an empty or unmatched value falls through to
        ' the IUSNId keep-list.
        If DelCriteria = "TimePeriod_NID" Then
            _SQLString = " Delete  FROM " & msTblPrefix & "Data Where TimePeriod_NID NOT IN( " & sNID & ")"
        ElseIf DelCriteria = "Area_NId" Then
            _SQLString = " Delete  FROM " & msTblPrefix & "Data Where Area_NId NOT IN( " & sNID & ")"
        Else
            _SQLString = " Delete  FROM " & msTblPrefix & "Data Where IUSNId NOT IN( " & sNID & ")"
        End If
        Return _SQLString
    End Function
    Public Function SPT_DeleteIndicatorClassificationIUS(ByVal sNID As String, Optional ByVal bICNID As Boolean = False)
        ' bICNID picks which column the keep-list applies to: IC_NId when True, IUSNId by default.
        If bICNID Then
            _SQLString = " Delete  FROM " & msTblPrefix & "Indicator_Classifications_IUS  Where IC_NId NOT IN(" & sNID & ")"
        Else
            _SQLString = " Delete  FROM " & msTblPrefix & "Indicator_Classifications_IUS  Where IUSNId NOT IN(" & sNID & ")"
        End If
        Return _SQLString
    End Function
    Public Function SPT_DeleteSubgroup(ByVal iSubgroup_NIds As String)
        _SQLString = " Delete  FROM " & msTblPrefix & "Subgroup" & mlngTbl_Suffix & " Where Subgroup_NId NOT IN( " & iSubgroup_NIds & ")"
        Return _SQLString
    End Function
    Public Function SPT_DeleteTimePeriodNId(ByVal sTimePeriodNid As String)
        _SQLString = "Delete From " & msTblPrefix & "TimePeriod" & " where TimePeriod_NId not in (" & sTimePeriodNid & ")"
        Return _SQLString
    End Function

    Public Function SPT_DeleteArea(ByVal sArea_NId As String)
        _SQLString = "Delete From " & msTblPrefix & "Area" & mlngTbl_Suffix & " where Area_NId not in (" & sArea_NId & ")"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Removes Data rows whose Area_Nid no longer exists in the Area table; the subquery reads Area
    ''' as it stands, so it only catches rows orphaned by an earlier area delete such as
    ''' SPT_DeleteArea_BasisOn_Arealevel.
    ''' </summary>
    Public Function SPT_Deletedata_BasisOn_Arealevel()
        _SQLString = "Delete From " & msTblPrefix & "Data " & " where Area_Nid" & _
                     " not in (select area_nid from " & msTblPrefix & "Area" & mlngTbl_Suffix & " )"
        Return _SQLString
    End Function
    Public Function SPT_DeleteArea_BasisOn_Arealevel(ByVal sArea_level As String)
        ' Removes areas deeper than the given level: with sArea_level "2", rows of Area_level 3
        ' and above go, levels 1 and 2 stay.
        _SQLString = "Delete From " & msTblPrefix & "Area" & mlngTbl_Suffix & " where Area_level > " & sArea_level
        Return _SQLString
    End Function
    ''' <summary>
    ''' Same orphan rule as SPT_Deletedata_BasisOn_Arealevel, applied to Area_Map rows whose area
    ''' has been removed.
    ''' </summary>
    Public Function SPT_DeleteArea_Map()
        _SQLString = "Delete From " & msTblPrefix & "Area_Map " & " where Area_NId" & _
                     " not in ( Select area_nid from " & msTblPrefix & "Area" & mlngTbl_Suffix & ")"
        Return _SQLString
    End Function
    Public Function SPT_DeleteFootnote(ByVal sFootnote_NId As String)
        _SQLString = "Delete From " & msTblPrefix & "Footnote" & mlngTbl_Suffix & " where Footnote_NId not in (" & sFootnote_NId & ")"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Removes Area_Level rows above the given level, the same cut that
    ''' SPT_DeleteArea_BasisOn_Arealevel makes in the Area table.
    ''' </summary>
    Public Function SPT_DeleteArea_level(ByVal sArea_level As String)
        _SQLString = "Delete From " & msTblPrefix & "Area_Level" & mlngTbl_Suffix & " where Area_level  > " & sArea_level
        Return _SQLString
    End Function

    ''' <summary>
    ''' The parameter has no type, so it is Object; its value is concatenated into the NOT IN list
    ''' as text.
    ''' </summary>
    Public Function SPT_DeleteArea_Feature_Type(ByVal sArea_Feature_NId)
        _SQLString = "DELETE FROM " & msTblPrefix & "Area_Feature_Type" & mlngTbl_Suffix & " where Feature_Type_NId not in (" & sArea_Feature_NId & ")"
        Return _SQLString
    End Function
    Public Function SPT_DeleteArea_Map_layer(ByVal sLayer_NId As String)
        _SQLString = "DELETE FROM " & msTblPrefix & "Area_Map_Layer" & " where Layer_NId not in (" & sLayer_NId & ")"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Metadata rows are kept by Layer_NId, the same key used for Area_Map_Layer just above.
    ''' </summary>
    Public Function SPT_DeleteArea_Map_Metadata(ByVal sLayer_NId As String)
        _SQLString = "DELETE  FROM " & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & " where Layer_NId not in (" & sLayer_NId & ")"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Deletes classifications outside the keep-list sIC_NId, limited by IC_Type: only 'SR' rows
    ''' when bDeleteSource is True, otherwise only non-'SR' rows. When bDeleteChildAlso is False,
    ''' rows whose parent is in the list are spared too. Example: sIC_NId "1,2", False, False
    ''' deletes non-'SR' rows whose IC_NID and IC_Parent_NId both lie outside {1,2}.
    ''' </summary>
    Public Function SPT_Delete_IC_NId(ByVal sIC_NId As String, ByVal bDeleteChildAlso As Boolean, Optional ByVal bDeleteSource As Boolean = False)
        _SQLString = "DELETE FROM " & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & " where IC_NID not in (" & sIC_NId & ")"
        If Not bDeleteChildAlso Then
            _SQLString = _SQLString & " and  IC_Parent_NId not in (" & sIC_NId & ")"
        End If
        If Not bDeleteSource Then
            _SQLString = _SQLString & " and IC_Type <> 'SR' "
        Else
            _SQLString = _SQLString & " and IC_Type = 'SR' "
        End If
        Return _SQLString
    End Function

#End Region

#Region "Local Registry"
    ''' <summary>
    ''' bMax True wraps the column in MAX so one value comes back; otherwise every RegVersion row is
    ''' returned.
    ''' </summary>
    Public Function Get_RegistryVersion(Optional ByVal bMax As Boolean = False) As String
        _SQLString = "SELECT "
        If bMax Then
            _SQLString = _SQLString & " MAX(RegVersion) "
        Else
            _SQLString = _SQLString & " RegVersion "
        End If
        _SQLString = _SQLString & "FROM DB_RegVersion"

        Return _SQLString
    End Function

    ''' <summary>
    ''' Uses the caller's sTblPrefix instead of msTblPrefix, so the language list of any prefix can
    ''' be read.
    ''' </summary>
    Public Function Get_RegistryLanguages(ByVal sTblPrefix As String) As String
        _SQLString = "SELECT Language_Code FROM " & sTblPrefix & "Language "
        Return _SQLString
    End Function

    Public Function Get_RegistryVersionDetails(ByVal iVerNum As Integer) As String
        _SQLString = "SELECT " & _
                        "Reg_TableName, " & _
                        "Reg_Mode, " & _
                        "Reg_FldNId, " & _
                        "Reg_LngCode_Updated "
        ' The version number is part of the table name: iVerNum 3 reads DB_RegVer3, rows sorted by
        ' Reg_TableName.
        _SQLString = _SQLString & " FROM DB_RegVer" & iVerNum
        _SQLString = _SQLString & " ORDER BY Reg_TableName"

        Return _SQLString
    End Function

    ''' <summary>
    ''' Generic lookup: sFlds becomes the select list, sTblName is wrapped in msTblPrefix and
    ''' mlngTbl_Suffix, and sSearchNIds goes verbatim into IN on sSearchFldName, e.g. ("Area",
    ''' "Area_NId, Area_Name", "5,6", "Area_NId").
    ''' </summary>
    Public Function Get_RegistryTableDetails(ByVal sTblName As String, _
                                             ByVal sFlds As String, _
                                             ByVal sSearchNIds As String, _
                                             ByVal sSearchFldName As String) As String
        _SQLString = "SELECT " & sFlds
        _SQLString = _SQLString & " FROM " & msTblPrefix & sTblName & mlngTbl_Suffix
        _SQLString = _SQLString & " WHERE " & sSearchFldName & " in(" & _
                        sSearchNIds & ")"
        Return _SQLString
    End Function

    Public Function DB_Update_LocalRegistry(ByVal iVerNum As Integer) As String
        ' There is no WHERE clause, so every row of DB_RegVersion is set to iVerNum.
        _SQLString = "UPDATE DB_RegVersion set RegVersion=" & iVerNum
        Return _SQLString
    End Function
#End Region

#Region "User Management Area"

    ''' <summary>
    ''' The user builders below never assign _SQLString; each returns its text through the function
    ''' name, so _SQLString keeps whatever an earlier builder left. [User] is bracketed because USER
    ''' is a reserved word in SQL.
    ''' </summary>
    Public Function UserMgmt_Authenticate(ByVal sUserName As String, _
                                          ByVal sPassword As String) As String
        Dim stmt As New StringBuilder
        ' Only rows with isAdmin <> 0 can match, so a non-admin user with correct credentials gets
        ' no row back.
        stmt.Append("SELECT U.User_NId, U.isLoggedIn " & _
                    " FROM [User] U " & _
                    " WHERE U.User_Name = '" & Replace(sUserName, "'", "''") & "' AND U.User_PWD = '" & Replace(sPassword, "'", "''") & "' AND isAdmin <> 0")

        UserMgmt_Authenticate = stmt.ToString()
        stmt = Nothing 'Release memory
    End Function

    ''' <summary>
    ''' The inner join returns a user only if at least one User_Access row exists. Non-admins appear
    ''' for the given prefix only; admins appear whatever the prefix, once per access row because
    ''' User_Access_NId is in the DISTINCT list, so an admin with three access rows yields three
    ''' rows.
    ''' </summary>
    Public Function UserMgmt_GetUsers(ByVal sDataPrefix As String) As String
        Dim stmt As New StringBuilder
        stmt.Append("SELECT DISTINCT U.User_NID, U.User_Name, U.User_PWD, isAdmin, U.isLoggedIn, ")
        stmt.Append(" UA.User_Access_NId, UA.Access_To, UA.Last_Login, UA.Last_Logout ")
        stmt.Append(" FROM [User] U INNER JOIN User_Access UA ON U.User_NId = UA.User_NId")
        stmt.Append(" WHERE (UA.DB_Prefix='" & Replace(sDataPrefix, "'", "''") & "') OR (U.isAdmin <> 0)")
        UserMgmt_GetUsers = stmt.ToString()
        stmt = Nothing 'Release memory
    End Function

    Public Function UserMgmt_CheckUserExistence(ByVal sUserName As String, _
                                                Optional ByVal bEditMode As Boolean = False, _
                                                Optional ByVal iUserNId As Integer = 0) As String
        Dim stmt As New StringBuilder
        stmt.Append("SELECT COUNT(*) ")
        stmt.Append(" FROM [USER]")
        stmt.Append(" WHERE User_Name='" & Replace(sUserName, "'", "''") & "'")

        ' In edit mode the user's own row is excluded, so keeping an unchanged name is not counted
        ' as a clash; a COUNT above 0 means the name is taken.
        If bEditMode Then
            stmt.Append(" AND User_Nid <> " & iUserNId)
        End If

        UserMgmt_CheckUserExistence = stmt.ToString()
        stmt = Nothing 'Release memory
    End Function

    Public Function UserMgmt_AddUser(ByVal sUserName As String, _
                                     ByVal sPassword As String, _
                                     ByVal bAdmin As Boolean) As String
        Dim stmt As New StringBuilder
        stmt.Append("INSERT INTO [User](User_Name,User_PWD,isAdmin) ")
        ' In VB CType(True, Integer) is -1, so Math.Abs turns the flag into 1 for an admin and 0
        ' otherwise.
        stmt.Append(" VALUES('" & Replace(sUserName, "'", "''") & "','" & Replace(sPassword, "'", "''") & "'," & Math.Abs(CType(bAdmin, Integer)) & ")")

        UserMgmt_AddUser = stmt.ToString()
        stmt = Nothing 'Release memory
    End Function

    ''' <summary>
    ''' UserMgmt_AddUser supplies no id, so this exact-name lookup is how the id that
    ''' UserMgmt_AddUserAccess takes is obtained.
    ''' </summary>
    Public Function UserMgmt_GetUserNId(ByVal sUserName As String) As String
        Dim stmt As New StringBuilder
        stmt.Append("SELECT User_NId ")
        stmt.Append(" FROM [User] ")
        stmt.Append(" WHERE User_Name='" & Replace(sUserName, "'", "''") & "'")

        UserMgmt_GetUserNId = stmt.ToString()
        stmt = Nothing 'Release memory
    End Function

    ''' <summary>
    ''' cAccessTo is written as a one-character quoted literal; each call links one user to one
    ''' DB_Prefix.
    ''' </summary>
    Public Function UserMgmt_AddUserAccess(ByVal iUserNId As Integer, _
                                           ByVal cAccessTo As Char, _
                                           ByVal sDataPrefix As String) As String
        Dim stmt As New StringBuilder
        stmt.Append("INSERT INTO User_Access(User_NId, Access_To, DB_Prefix) ")
        stmt.Append(" VALUES(" & iUserNId & ",'" & cAccessTo & "','" & Replace(sDataPrefix, "'", "''") & "')")

        UserMgmt_AddUserAccess = stmt.ToString()
        stmt = Nothing 'Release memory
    End Function

    Public Function UserMgmt_EditUserAccess(ByVal iUserNId As Integer, _
                                            ByVal cAccessTo As Char, _
                                            ByVal sDataPrefix As String) As String
        Dim stmt As New StringBuilder
        stmt.Append("UPDATE User_Access")
        stmt.Append(" Set Access_To='" & cAccessTo & "'")
        ' The update is scoped by both user and prefix, so the user's access for other prefixes is
        ' untouched.
        stmt.Append(" WHERE User_NId=" & iUserNId)
        stmt.Append(" AND DB_Prefix = '" & Replace(sDataPrefix, "'", "''") & "'")

        UserMgmt_EditUserAccess = stmt.ToString()
        stmt = Nothing 'Release memory
    End Function

    Public Function UserMgmt_EditUser(ByVal iUserNId As Integer, _
                                      ByVal sUserName As String) As String
        Dim stmt As New StringBuilder
        stmt.Append("UPDATE [User]")
        stmt.Append(" Set User_Name='" & Replace(sUserName, "'", "''") & "'")
        stmt.Append(" WHERE User_NId=" & iUserNId)

        UserMgmt_EditUser = stmt.ToString()
        stmt = Nothing 'Release memory
    End Function

    ''' <summary>
    ''' Only the [User] row is removed; User_Access rows are removed separately through
    ''' UserMgmt_DeleteUserAccess, one prefix per call.
    ''' </summary>
    Public Function UserMgmt_DeleteUser(ByVal iUserNId As Integer) As String
        Dim stmt As New StringBuilder
        stmt.Append("DELETE FROM [User]")
        stmt.Append(" WHERE User_NId=" & iUserNId)

        UserMgmt_DeleteUser = stmt.ToString()
        stmt = Nothing 'Release memory
    End Function

    Public Function UserMgmt_DeleteUserAccess(ByVal iUserNId As Integer, ByVal sDataPrefix As String) As String
        Dim stmt As New StringBuilder
        stmt.Append("DELETE FROM User_Access")
        stmt.Append(" WHERE User_NId=" & iUserNId & " AND DB_Prefix = '" & Replace(sDataPrefix, "'", "''") & "'")

        UserMgmt_DeleteUserAccess = stmt.ToString()
        stmt = Nothing 'Release memory
    End Function

    ''' <summary>
    ''' Counts access rows across all prefixes; zero means the user has no User_Access row left.
    ''' </summary>
    Public Function UserMgmt_CheckUserAssociation(ByVal iUserNId As Integer) As String
        Dim stmt As New StringBuilder
        stmt.Append("SELECT COUNT(*) ")
        stmt.Append(" FROM User_Access ")
        stmt.Append(" WHERE User_NId=" & iUserNId)

        UserMgmt_CheckUserAssociation = stmt.ToString()
        stmt = Nothing 'Release memory
    End Function
#End Region

#Region "Export Queries"
    ''' <summary>
    ''' bIUS True returns one row per IUS linked to the classification, with indicator, unit and
    ''' subgroup names and their global flags; False returns only the distinct indicators. Both
    ''' branches alias the indicator table as I, so the optional name filter can be appended to
    ''' either.
    ''' </summary>
    Public Function EXP_FindChild_ICNID(ByVal ICNID As Integer, Optional ByVal bIUS As Boolean = True, Optional ByVal sSearch As String = "") As String

        If bIUS Then
            _SQLString = "SELECT IUS.IUSNId, I.Indicator_Name, U.Unit_Name, SG.Subgroup_val, I.Indicator_NId, I.Indicator_Global, U.Unit_Global, SG.Subgroup_Val_Global " & _
                            "FROM " & msTblPrefix & "Indicator_Unit_Subgroup IUS, " & msTblPrefix & "Indicator_Classifications_IUS CIUS, " & msTblPrefix & "Indicator" & mlngTbl_Suffix & " I, " & msTblPrefix & "Unit" & mlngTbl_Suffix & " U, " & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & " SG " & _
                            " WHERE IUS.IUSNId = CIUS.IUSNID AND " & _
                            "  CIUS.IC_NId = " & ICNID & "  AND IUS.Indicator_NId=I.Indicator_NId AND IUS.Unit_NId=U.Unit_NId AND IUS.Subgroup_Val_NId=SG.Subgroup_Val_NId"
        Else
            _SQLString = "SELECT DISTINCT I.Indicator_Name, I.Indicator_NId, I.Indicator_Global" & _
                                       " FROM " & msTblPrefix & "Indicator_Unit_Subgroup IUS, " & msTblPrefix & "Indicator_Classifications_IUS CIUS, " & _
                                       msTblPrefix & "Indicator" & mlngTbl_Suffix & " I " & _
                                       " WHERE IUS.IUSNId = CIUS.IUSNID AND " & _
                                       "  CIUS.IC_NId = " & ICNID & "  AND IUS.Indicator_NId=I.Indicator_NId "
        End If
        If sSearch.Length > 0 Then
            ' The filter is a substring match: "rate" matches any indicator name containing rate.
            _SQLString = _SQLString & " And I.Indicator_Name like('%" & Replace(sSearch, "'", "''") & "%') "
        End If
        Return _SQLString


    End Function
    ''' <summary>
    ''' Builds the text in the function-name variable and leaves _SQLString untouched; an enum value
    ''' not listed leaves nothing between the IC_Type quotes.
    ''' </summary>
    Public Function EXP_Get_IC_Info_Type(ByVal p_Classification As ClassificationType) As String
        EXP_Get_IC_Info_Type = "SELECT IC_Name,IC_GId, IC_Global FROM " & _
                    msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & _
                    "  WHERE IC_Type='"

        ' The classification enum maps to two-letter IC_Type codes, the same mapping the
        ' classification builders below repeat.
        Select Case p_Classification
            Case ClassificationType.Sector
                EXP_Get_IC_Info_Type = EXP_Get_IC_Info_Type + "SC"
            Case ClassificationType.CF
                EXP_Get_IC_Info_Type = EXP_Get_IC_Info_Type + "CF"
            Case ClassificationType.Convention
                EXP_Get_IC_Info_Type = EXP_Get_IC_Info_Type + "CN"
            Case ClassificationType.Goal
                EXP_Get_IC_Info_Type = EXP_Get_IC_Info_Type + "GL"
            Case ClassificationType.Institution
                EXP_Get_IC_Info_Type = EXP_Get_IC_Info_Type + "IT"
            Case ClassificationType.Source
                EXP_Get_IC_Info_Type = EXP_Get_IC_Info_Type + "SR"
            Case ClassificationType.Theme
                EXP_Get_IC_Info_Type = EXP_Get_IC_Info_Type + "TH"
        End Select

        EXP_Get_IC_Info_Type = EXP_Get_IC_Info_Type + "' "

        EXP_Get_IC_Info_Type = EXP_Get_IC_Info_Type + " ORDER BY  IC_Name"

    End Function

#End Region

End Class
