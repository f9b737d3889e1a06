Imports DataAccessManager
Imports IndicatorClassifications
Partial Public Class Queries


#Region "selectdata"


    ''' <summary>
    ''' Builds an INSERT ... SELECT that copies rows from the table named by msTblPrefix, the entity
    ''' name and mlngTbl_Suffix into the same-named table ending in sLngCode. Only rows whose NId is
    ''' not yet in the target are copied, so running it twice adds nothing the second time. In each
    ''' copy the name column is prefixed with '#' through the Jet &amp; operator. An sType outside
    ''' the listed cases leaves strSql unassigned, and the function returns Nothing.
    ''' </summary>
    Public Function Ins_Ind_Unit_Subval_lng(ByVal sType As String, ByVal sLngCode As String) As String
        Dim strSql As String
        ' This quoted literal is joined to the name column in the SELECT list, so a source
        ' Indicator_Name of Water becomes #Water in the target row. insert_text_col uses the same
        ' # as its default marker text.
        Dim strConst As String = "'#'"

        Select Case sType
            Case "IND"
                ' sLngCode is appended straight to the table name with no separator. The
                ' language-table queries in the other partial file use "_" & lng_code instead.
                strSql = "INSERT INTO " & msTblPrefix & "Indicator" & sLngCode & "(Indicator_Nid,Indicator_Name,Indicator_GID,Indicator_Info,Indicator_Global) SELECT Indicator_Nid," & strConst & " & Indicator_Name,Indicator_GID,Indicator_Info,Indicator_Global  FROM " & msTblPrefix & "Indicator" & mlngTbl_Suffix & " AS I  WHERE I.Indicator_NId not in (SELECT DISTINCT Indicator_NId FROM " & msTblPrefix & "Indicator" & sLngCode & ")"

            Case "UNIT"
                strSql = "INSERT INTO " & msTblPrefix & "Unit" & sLngCode & "(Unit_NId,Unit_Name,Unit_GID,Unit_Global) SELECT Unit_NId," & strConst & " & Unit_Name,Unit_GID,Unit_Global  FROM " & msTblPrefix & "Unit" & mlngTbl_Suffix & " AS U  WHERE U.Unit_NId not in (SELECT DISTINCT Unit_NId FROM " & msTblPrefix & "Unit" & sLngCode & ")"

            Case "SG_VAL"
                strSql = "INSERT INTO " & msTblPrefix & "Subgroup_Vals" & sLngCode & "(Subgroup_Val_NId,Subgroup_Val,Subgroup_Val_GId,Subgroup_Val_Global,Subgroup_Val_Age,Subgroup_Val_Sex,Subgroup_Val_Location,Subgroup_Val_Others) SELECT Subgroup_Val_NId," & strConst & " & Subgroup_Val,Subgroup_Val_GId,Subgroup_Val_Global,Subgroup_Val_Age,Subgroup_Val_Sex,Subgroup_Val_Location,Subgroup_Val_Others  FROM " & msTblPrefix & "SubGroup_Vals" & mlngTbl_Suffix & "  WHERE Subgroup_Val_NId not in (SELECT DISTINCT Subgroup_Val_NId FROM " & msTblPrefix & "SubGroup_Vals" & sLngCode & ")"

            Case "SG"
                strSql = "INSERT INTO " & msTblPrefix & "Subgroup" & sLngCode & "(Subgroup_NId,Subgroup_Name,Subgroup_GId,Subgroup_Global,Subgroup_Type) SELECT Subgroup_NId," & strConst & " & Subgroup_Name,Subgroup_GId,Subgroup_Global,Subgroup_Type  FROM " & msTblPrefix & "Subgroup" & mlngTbl_Suffix & "  WHERE Subgroup_NId not in (SELECT DISTINCT Subgroup_NId FROM " & msTblPrefix & "Subgroup" & sLngCode & ")"

            Case "AREA"
                ' Only Area_Name gets the marker. Area_ID, the parent id, the level and the
                ' remaining columns are copied unchanged.
                strSql = "INSERT INTO " & msTblPrefix & "Area" & sLngCode & "(Area_NId,Area_Parent_NId,Area_ID,Area_Name,Area_GId,Area_Level,Area_Map,Area_Block,Area_Global) SELECT Area_NId,Area_Parent_NId,Area_ID," & strConst & " & Area_Name,Area_GId,Area_Level,Area_Map,Area_Block,Area_Global  FROM " & msTblPrefix & "Area" & mlngTbl_Suffix & "  WHERE Area_NId not in (SELECT DISTINCT Area_NId FROM " & msTblPrefix & "Area" & sLngCode & ")"

            Case "AREA_LEVEL"
                strSql = "INSERT INTO " & msTblPrefix & "Area_Level" & sLngCode & "(Level_NId,Area_Level,Area_Level_Name) SELECT Level_NId,Area_Level," & strConst & " & Area_Level_Name  FROM " & msTblPrefix & "Area_Level" & mlngTbl_Suffix & "  WHERE Level_NId not in (SELECT DISTINCT Level_NId FROM " & msTblPrefix & "Area_Level" & sLngCode & ")"

            Case "AREA_MAP_METADATA"
                strSql = "INSERT INTO " & msTblPrefix & "Area_Map_Metadata" & sLngCode & " (Metadata_NId,Layer_NId,Metadata_Text,Layer_Name) SELECT Metadata_NId,Layer_NId,Metadata_Text," & strConst & " & Layer_Name  FROM " & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & "  WHERE Metadata_NId not in (SELECT DISTINCT Metadata_NId FROM " & msTblPrefix & "Area_Map_Metadata" & sLngCode & ")"

            Case "AREA_FEATURE"
                strSql = "INSERT INTO " & msTblPrefix & "Area_Feature_Type" & sLngCode & "(Feature_Type_NId, Feature_Type) SELECT Feature_Type_NId," & strConst & " & Feature_Type  FROM " & msTblPrefix & "Area_Feature_Type" & mlngTbl_Suffix & "  WHERE Feature_Type_NId not in (SELECT DISTINCT Feature_Type_NId FROM " & msTblPrefix & "Area_Feature_Type" & sLngCode & ")"
            Case "IND_CLSS"
                strSql = "INSERT INTO " & msTblPrefix & "Indicator_Classifications" & sLngCode & "(IC_NId,IC_Parent_NId,IC_GId,IC_Name,IC_Global,IC_Info,IC_Type) SELECT IC_NId,IC_Parent_NId,IC_GId," & strConst & " & IC_Name,IC_Global,IC_Info,IC_Type  FROM " & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "  WHERE IC_NId not in (SELECT DISTINCT IC_NId FROM " & msTblPrefix & "Indicator_Classifications" & sLngCode & ")"
        End Select
        Return strSql
    End Function

    ''' <summary>
    ''' Returns a lookup of the display label for one item. For an indicator that is its name; for
    ''' an area it is the name together with Area_Id and Area_Level. Any other information type
    ''' returns Nothing.
    ''' </summary>
    Public Function GetInformationLabel(ByVal iInformationType As Integer, ByVal p_ItemID As Integer, Optional ByVal bIndNID As Boolean = False) As String
        Dim SQLString As String
        Select Case iInformationType
            Case INFORMATION_TYPE.Indicator
                SQLString = "SELECT Indicator_Name FROM " & msTblPrefix & "Indicator" & mlngTbl_Suffix & " WHERE Indicator_NId=" & p_ItemID

            Case INFORMATION_TYPE.AREA
                SQLString = "SELECT Area_Name, Area_Id, Area_Level FROM " & msTblPrefix & "Area" & mlngTbl_Suffix & " WHERE Area_NId=" & p_ItemID

        End Select
        Return SQLString
    End Function

    ''' <summary>
    ''' Both branches alias their single column as ItemInfo, so callers can read it by that name
    ''' whatever the item kind. For an area, the text comes from map metadata reached through
    ''' Area_Map, so an area linked to several layers can yield several rows.
    ''' </summary>
    Public Function GetInformation(ByVal iInformationType As Integer, _
                                   ByVal p_ItemID As Integer) As String

        Dim SQLString As String

        Select Case iInformationType
            Case INFORMATION_TYPE.Indicator
                SQLString = "SELECT Indicator_Info as ItemInfo FROM " & msTblPrefix & "Indicator" & mlngTbl_Suffix & " WHERE Indicator_NId=" & p_ItemID

            Case INFORMATION_TYPE.AREA
                ' Area_Map takes no mlngTbl_Suffix, so one link table serves every suffix while
                ' the metadata text is read from the suffixed table.
                SQLString = "SELECT AMM.Metadata_Text as ItemInfo FROM " & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & " AMM, " & " " & msTblPrefix & "Area_Map AM " & " WHERE AM.Layer_NId=AMM.Layer_NId AND AM.Area_NId=" & p_ItemID

        End Select
        Return SQLString
    End Function

    ''' <summary>
    ''' Runs the same lookups as GetInformation, but without the ItemInfo alias. ElementNId is
    ''' spliced in as text, so it must already be a valid numeric literal. An unmatched ElementType
    ''' reaches the empty Case Else and returns Nothing.
    ''' </summary>
    Public Function Get_Metadata_Info(ByVal ElementType As Integer, ByVal ElementNId As String) As String
        Dim sSelect As String

        Select Case ElementType
            Case INFORMATION_TYPE.Indicator
                sSelect = "SELECT I.Indicator_Info "
                sSelect = sSelect & " FROM " & msTblPrefix & "Indicator" & mlngTbl_Suffix & " I "
                sSelect = sSelect & " WHERE  I.Indicator_NId=" & ElementNId

            Case INFORMATION_TYPE.AREA
                sSelect = "SELECT AMM.Metadata_Text "
                sSelect = sSelect & " FROM " & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & " AMM, "
                sSelect = sSelect & msTblPrefix & "Area_Map AM "
                sSelect = sSelect & " WHERE AMM.Layer_NId = AM.Layer_NId AND AM.Area_NId = " & ElementNId

            Case Else
        End Select
        Return sSelect

    End Function

    Public Function Get_XSLT(ByVal ElementType As String, _
                            ByVal ElementNId As String, _
                Optional ByVal IUSNId As Boolean = False) As String
        'get the XSLT associated with the type of data.
        Dim sSelect As String
        Select Case ElementType
            Case INFORMATION_TYPE.Indicator
                ElementType = "I"
            Case INFORMATION_TYPE.AREA
                ElementType = "A"
        End Select

        sSelect = "SELECT X.XSLT_NId, X.XSLT_Text, X.XSLT_File  "
        sSelect = sSelect & "FROM " & msTblPrefix & "Element_XSLT EX, " & msTblPrefix & "XSLT X"
        ' The link table Element_XSLT is joined to XSLT on XSLT_NId, so an element with no link
        ' row returns no rows.
        sSelect = sSelect & " WHERE EX.XSLT_NId = X.XSLT_NId AND  " & "EX.Element_NId=" & ElementNId & " AND EX.Element_Type='" & SqlText(ElementType) & "'"

        Return sSelect
    End Function

    ''' <summary>
    ''' Builds a query returning one string, AreaPathName, that joins the names of an area and its
    ''' ancestors with ' - ', top ancestor first. p_item_level sets the number of Area self-joins:
    ''' iLevels = |1 - p_item_level|, and aliases A0 to A(iLevels) are chained by parent links. Only
    ''' AREA is handled; any other type leaves the function without a Return, so it yields Nothing.
    ''' </summary>
    Public Function GetInformationPath(ByVal iInformationType As Integer, ByVal p_ItemID As Integer, Optional ByVal p_item_level As Integer = -2) As String

        Dim sFrom As String
        Dim sSelect As String
        Dim sWhere As String
        Dim sSFrom As String
        Dim iLevels As Integer
        Dim Counter As Integer
        Dim Start As Integer = 1
        Select Case iInformationType

            Case INFORMATION_TYPE.AREA
                iLevels = p_item_level
                ' Trace for p_item_level = 3: iLevels = |1 - 3| = 2, which gives aliases A0, A1
                ' and A2 and SELECT DISTINCT (A0.Area_Name + ' - ' + A1.Area_Name + ' - ' +
                ' A2.Area_Name). Level 1 gives iLevels 0 and just the area's own name. The default
                ' -2 gives iLevels 3, a four-name path.
                iLevels = System.Math.Abs(Start - iLevels)

                sSelect = ""
                sFrom = ""
                sWhere = ""
                For Counter = 0 To iLevels
                    If Counter = 0 Then
                        sSelect = sSelect & "SELECT DISTINCT (A" & Counter & ".Area_Name"
                        sFrom = " FROM " & msTblPrefix & "Area" & mlngTbl_Suffix & " A" & Counter
                    Else
                        ' The + operator concatenates the names. The parenthesis opened with the
                        ' first name is closed after the loop.
                        sSelect = sSelect & " + ' - ' + A" & Counter & ".Area_Name"
                        sFrom = sFrom & "," & msTblPrefix & "Area" & mlngTbl_Suffix & " A" & Counter
                    End If
                Next
                sSelect = sSelect & ") as AreaPathName "
                ' Only the last alias is pinned to p_ItemID. Each later step ties alias Counter to
                ' its parent Counter-1, walking upward so that A0 ends on the top ancestor; that
                ' many ancestors must exist for a row to come back.
                sSFrom = " WHERE A" & iLevels & ".Area_NId=" & p_ItemID
                For Counter = 1 To iLevels
                    sSFrom = sSFrom & " AND A" & Counter & ".Area_Parent_Nid=A" & Counter - 1 & ".Area_NId"
                Next

                sSelect = sSelect & sFrom & sSFrom

                Return sSelect
        End Select

    End Function

#End Region

#Region " Get any/all object's map "

    ''' <summary>
    ''' Lists the distinct layers linked to one area in Area_Map, each with its layer name from the
    ''' suffixed metadata table. Feature_Layer=0 keeps only rows not marked as feature layers. These
    ''' are the same rows that DB_Delete_Area_Map_Layer removes for AREA_MAP, where the test is
    ''' written as Feature_Layer=false.
    ''' </summary>
    Public Function Area_GetMap(ByVal iAreaNId As Integer, ByVal p_DestinationPath As String) As String
        Dim strSelect As String
        strSelect = ""
        Dim sWhere As String
        sWhere = ""

        strSelect = "SELECT DISTINCT AML.Layer_NId, AMM.Layer_Name" & _
                    " FROM  " & msTblPrefix & "Area_Map AM ," & _
                    msTblPrefix & "Area_Map_Layer AML ," & _
                    msTblPrefix & "Area_Map_Metadata" & _
                    mlngTbl_Suffix & " AMM " & _
                    " WHERE AMM.Layer_NId=AML.Layer_Nid AND " & _
                            "AML.Layer_Nid = AM.Layer_NId" & _
                             " AND AM.Feature_Layer=0" & _
                             " AND AM.Area_Nid=" & iAreaNId

        Return strSelect
    End Function

#End Region


    Public Function GetDataCount() As String

        '----------------------------------------------
        'Returns the query for the number of data records.
        '----------------------------------------------

        Dim sSQL As String
        Dim sSelect As String

        ' Counts every row of the Data table. The table takes msTblPrefix but no mlngTbl_Suffix,
        ' so the count is the same whatever suffix is active.
        sSelect = "SELECT COUNT(*) FROM " & msTblPrefix & "Data"
        sSQL = sSelect
        sSelect = Nothing
        Return sSQL

    End Function


#Region "Update DB"

    Public Function UpdateDB_Insert_newDBName(ByVal sNewDBName As String, ByVal sPrefix As String) As String

        ' DB_Available_Databases is used without msTblPrefix, and Import_Prefix reads AvlDB_Prefix
        ' back from it. The statement is also left in the shared _SQLString field, which most
        ' builders below overwrite on every call.
        _SQLString = "Insert into DB_Available_Databases(AvlDB_Name,AvlDB_Prefix) " & _
            " Values('" & SqlText(sNewDBName) & "','" & SqlText(sPrefix) & "')"

        Return _SQLString
    End Function

#End Region


#Region "Assistant"
    ''' <summary>
    ''' Selects assistant ids from whatever table the caller names. An iTopicNid of -1 and an empty
    ''' sType each mean no filter on that column. sType must not be Nothing, because its Length is
    ''' read.
    ''' </summary>
    Public Function GetAssistantNid(ByVal sTblName As String, Optional ByVal iTopicNid As Integer = -1, Optional ByVal sType As String = "") As String
        _SQLString = "Select Assistant_Nid from " & sTblName
        If iTopicNid <> -1 Or sType.Length > 0 Then
            ' The always-true 1=1 lets each later filter start with " and", whether or not another
            ' filter came first. With iTopicNid 5 and sType "", the result ends "where 1=1  and
            ' Topic_NID = 5".
            _SQLString = _SQLString & " where 1=1 "
        End If
        If iTopicNid <> -1 Then
            _SQLString = _SQLString & " and Topic_NID = " & iTopicNid
        End If
        If sType.Length > 0 Then
            _SQLString = _SQLString & " and Assistant_Type='" & SqlText(sType) & "'"
        End If
        Return _SQLString
    End Function


    Public Function GetTopicInfo(ByVal sTblName As String, _
                                 Optional ByVal bWithIndicatorGid As Boolean = False, _
                                 Optional ByVal sTopicName As String = "", _
                                 Optional ByVal bWithTopicIntro As Boolean = False, _
                                 Optional ByVal bWithTopicNid As Boolean = False) As String
        ' By default the query returns distinct topic names. The flags below add Topic_Nid and
        ' Indicator_GID columns, and sTopicName narrows the result to one name.
        _SQLString = "Select distinct Topic_Name "

        If bWithTopicIntro Then
            ' Asking for the intro replaces the select list and drops DISTINCT, so topics that
            ' share a name then come back as separate rows.
            _SQLString = "Select  Topic_Name , Topic_Intro "
        Else
        End If

        If bWithTopicNid Then
            _SQLString = _SQLString & ", Topic_Nid "
        End If

        If bWithIndicatorGid Then
            _SQLString = _SQLString & ", Indicator_GID "
        End If
        _SQLString = _SQLString & " from  " & sTblName

        If sTopicName.Length > 0 Then
            _SQLString = _SQLString & " where Topic_Name='" & SqlText(sTopicName) & "'"
        End If

        Return _SQLString
    End Function

    ''' <summary>
    ''' Reads Topic_Intro filtered by name, by Topic_Nid, or by both. sTopicNid is spliced in
    ''' unquoted, so it must be a numeric literal.
    ''' </summary>
    Public Function GetTopicIntro(ByVal sTblName As String, Optional ByVal sTopicName As String = "", Optional ByVal sTopicNid As String = "") As String
        _SQLString = "Select Topic_Intro "

        _SQLString = _SQLString & " from  " & sTblName

        If sTopicName.Length > 0 Then
            _SQLString = _SQLString & " where Topic_Name='" & SqlText(sTopicName) & "'"
        End If

        If sTopicNid.Length > 0 Then
            ' The connector depends on whether the name filter was written. Name A with nid 7
            ' gives "where Topic_Name='A' and Topic_Nid=7", while nid 7 alone gives "where
            ' Topic_Nid=7".
            _SQLString = _SQLString & If(sTopicName.Length > 0, " and", " where") & " Topic_Nid=" & sTopicNid
        End If

        Return _SQLString
    End Function

    ''' <summary>
    ''' sWhere is appended with no separator or keyword, so callers pass the whole clause with a
    ''' leading space, for example " where Topic_Nid=3".
    ''' </summary>
    Public Function GetALLTopics(ByVal sTblName As String, Optional ByVal sWhere As String = "") As String
        _SQLString = "Select * from " & sTblName

        If sWhere.Length > 0 Then
            _SQLString = _SQLString & sWhere
        End If

        Return _SQLString
    End Function

    Public Function GetAssistantWTopicInfo(ByVal sTblPrefix As String, ByVal sLngCode As String, Optional ByVal sWhere As String = "") As String
        _SQLString = "Select * from " & sTblPrefix & "Assistant" & sLngCode

        ' Joins each assistant row to its topic on Topic_Nid. Both table names are built from
        ' sTblPrefix and sLngCode with no separator. The trailing space means sWhere needs its own
        ' WHERE keyword but no leading space.
        _SQLString = _SQLString & " A INNER JOIN " & sTblPrefix & _
                    "Assistant_Topic" & sLngCode & " T ON A.Topic_Nid = T.Topic_NId "

        If sWhere.Length > 0 Then
            _SQLString = _SQLString & sWhere
        End If

        Return _SQLString

    End Function

    Public Function GetAssistantValue(ByVal sTblName As String, ByVal sAssistantNid As String) As String
        ' sAssistantNid is a comma-separated id list placed inside IN (...), so it must hold at
        ' least one id.
        _SQLString = "Select * from " & sTblName & " where Assistant_NID in (" & sAssistantNid & ")"
        Return _SQLString
    End Function

    Public Function DeleteAssistantTopic(ByVal sTblName As String, ByVal sNID As String) As String
        ' Removes every assistant row of one topic, keyed by Topic_Nid. DeleteTopicFrmAssistant
        ' removes rows by a list of Assistant_Nid values instead.
        _SQLString = "Delete from  " & sTblName & " where Topic_Nid =" & sNID
        Return _SQLString
    End Function

    Public Function DeleteTopicFrmAssistant(ByVal sTblName As String, ByVal sNIDs As String) As String
        _SQLString = "Delete from  " & sTblName & " where Assistant_Nid in(" & sNIDs & ")"
        Return _SQLString
    End Function

    Public Function DeleteFrmEBook(ByVal sTblPrefix As String, ByVal sLngCode As String) As String
        ' There is no WHERE clause, so every row of the eBook table for that prefix and code is
        ' deleted.
        _SQLString = "Delete from " & sTblPrefix & "Assistant_eBook" & sLngCode
        Return _SQLString
    End Function


    ''' <summary>
    ''' bForOnline picks SQL Server types (Identity, Image) over Access Jet types (counter,
    ''' OLEObject). Both forms give an auto-numbered Ebook_NId key.
    ''' </summary>
    Public Function CreateAssistantEBookTbl(ByVal sTblName As String, Optional ByVal bForOnline As Boolean = False) As String
        If bForOnline Then
            _SQLString = "CREATE TABLE " & sTblName & " (Ebook_NId int Identity(1,1) primary key,EBook Image)"
        Else
            _SQLString = "CREATE TABLE " & sTblName & " (Ebook_NId counter primary key,EBook OLEObject)"
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' Uses the same online/offline split as the eBook table. The table gets an auto-numbered
    ''' Assistant_Nid, the body as ntext or memo, a three-character Assistant_Type, and an integer
    ''' Assistant_Order. Assistant_Order is written by UpdateViewSequence and by the five-argument
    ''' CreateNewAssistantInfo.
    ''' </summary>
    Public Function CreateAssistantTbl(ByVal sTblName As String, Optional ByVal bForOnline As Boolean = False) As String
        If bForOnline Then
            _SQLString = "CREATE TABLE " & sTblName & " (Assistant_Nid int Identity(1,1) primary key,Topic_Nid int, Assistant ntext, Assistant_Type varchar(3),Assistant_Order int)"
        Else
            _SQLString = "CREATE TABLE " & sTblName & " (Assistant_Nid counter primary key,Topic_Nid number, Assistant memo, Assistant_Type Text(3),Assistant_Order number )"
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' Topic_Name is limited to 255 characters in both forms. insert_text_col cuts Assistant_Topic
    ''' names to 254 characters before adding the # marker, so the result stays within that limit.
    ''' </summary>
    Public Function CreateAssistantTopicTbl(ByVal sTblName As String, Optional ByVal bForOnline As Boolean = False) As String
        If bForOnline Then
            _SQLString = "CREATE TABLE " & sTblName & " (Topic_NId int Identity(1,1) primary key,Topic_Name varchar(255), Indicator_GID varchar(255),Topic_Intro ntext)"
        Else
            _SQLString = "CREATE TABLE " & sTblName & " (Topic_NId counter primary key,Topic_Name text(255), Indicator_GID Text(255),Topic_Intro  memo)"
        End If
        Return _SQLString
    End Function

    Public Function UpdateAssistantContent(ByVal sTblName As String, ByVal sNewValue As String, ByVal iTopicNid As Integer, ByVal sType As String) As String
        ' The match is on Topic_Nid and Assistant_Type together, so every row of that topic and
        ' type receives the new text.
        _SQLString = "UPDATE " & sTblName & " SET " & " Assistant ='" & SqlText(sNewValue) & "' where Topic_Nid=" & iTopicNid
        _SQLString = _SQLString & " " & " and Assistant_Type='" & SqlText(sType) & "' "
        Return _SQLString
    End Function

    ''' <summary>
    ''' Sets the body of the Assistant_Nid rows in the comma-separated sNID list. An empty sType
    ''' leaves each row's existing type in place.
    ''' </summary>
    Public Function UpdateBlankTopicRecord(ByVal sTblName As String, ByVal sNewValue As String, ByVal sType As String, ByVal sNID As String) As String
        _SQLString = "UPDATE " & sTblName & " SET " & " Assistant ='" & SqlText(sNewValue) & "'"
        If sType.Length > 0 Then
            _SQLString = _SQLString & ", Assistant_Type='" & SqlText(sType) & "' "
        End If
        _SQLString = _SQLString & " where Assistant_Nid in( " & sNID & ")"
        Return _SQLString
    End Function

    Public Function UpdateTopicInfo(ByVal sTblName As String, ByVal sNewValue As String, ByVal sOldValue As String) As String
        ' Renames by value, so every row carrying the old name takes the new one.
        _SQLString = "UPDATE " & sTblName & " SET " & " Topic_Name ='" & SqlText(sNewValue) & "' where Topic_Name='" & SqlText(sOldValue) & "'"
        Return _SQLString
    End Function

    Public Function UpdateIndicatorGIDInfo(ByVal sTblName As String, ByVal sGID As String, ByVal sTopicName As String) As String
        _SQLString = "UPDATE " & sTblName & " SET " & " Indicator_GID ='" & SqlText(sGID) & "' where Topic_Name='" & SqlText(sTopicName) & "'"
        Return _SQLString
    End Function

    ''' <summary>
    ''' When sTopicNid is given, it selects the row and sTopicName is ignored; otherwise the name is
    ''' the key. An empty sIndicatorGid leaves Indicator_GID untouched.
    ''' </summary>
    Public Function UpdateTopicIntro(ByVal sTblName As String, ByVal sTopicIntro As String, ByVal sTopicName As String, Optional ByVal sIndicatorGid As String = "", Optional ByVal sTopicNid As String = "") As String
        _SQLString = "UPDATE " & sTblName & " SET " & " Topic_Intro ='" & SqlText(sTopicIntro) & "' "
        If sIndicatorGid.Length > 0 Then
            _SQLString = _SQLString & " , Indicator_GID='" & SqlText(sIndicatorGid) & "' "
        End If
        If sTopicNid.Length > 0 Then
            _SQLString = _SQLString & " where Topic_Nid=" & sTopicNid
        Else
            _SQLString = _SQLString & " where Topic_Name='" & SqlText(sTopicName) & "'"
        End If

        Return _SQLString
    End Function

    Public Function UpdateViewSequence(ByVal sTblName As String, ByVal iOrderNumber As Integer, Optional ByVal sTopicNid As String = "", Optional ByVal sAssistantType As String = "") As String
        ' Without sTopicNid, no WHERE clause is written and every row receives the same
        ' Assistant_Order. sAssistantType is only applied together with a topic.
        _SQLString = "UPDATE " & sTblName & " SET " & " Assistant_Order =" & iOrderNumber & " "
        If sTopicNid.Length > 0 Then
            _SQLString = _SQLString & " where Topic_Nid=" & sTopicNid & " And Assistant_Type='" & SqlText(sAssistantType) & "'"
        End If

        Return _SQLString
    End Function

    Public Function InsertTopicInfo(ByVal sTblName As String, ByVal sTopicName As String, Optional ByVal sIndicatorGID As String = "", Optional ByVal sTopicIntro As String = "") As String
        ' An omitted GID and intro are still written as quoted values through SqlText rather than
        ' dropped from the column list.
        _SQLString = "INSERT INTO " & sTblName & _
                        " ( Topic_Name,Indicator_GID,Topic_Intro ) values ('" _
                        & SqlText(sTopicName) & "', '" & SqlText(sIndicatorGID) & "' , '" & SqlText(sTopicIntro) & "')"

        Return _SQLString
    End Function

    Public Function InsertEBook(ByVal sTblPrefix As String, ByVal sLngCode As String, ByVal sEBook As String) As String
        _SQLString = "Insert Into " & sTblPrefix & "Assistant_eBook" & sLngCode & "(EBook) values('" & SqlText(sEBook) & "')"
        Return _SQLString
    End Function

    Public Function CreateNewAssistantInfo(ByVal sTblName As String, ByVal iTopicNid As Integer, ByVal sType As String, ByVal sAssistant As String) As String
        ' Omits Assistant_Order from the insert. The five-argument overload below supplies it.
        _SQLString = "INSERT INTO " & sTblName & "(Topic_Nid,Assistant_Type,Assistant) VALUES (" & iTopicNid & " ,'" & SqlText(sType) & "','" & SqlText(sAssistant) & "')"
        Return _SQLString
    End Function

    Public Function CreateNewAssistantInfo(ByVal sTblName As String, ByVal iTopicNid As Integer, ByVal sType As String, ByVal sAssistant As String, ByVal iOrderNo As Integer) As String
        _SQLString = "INSERT INTO " & sTblName & "(Topic_Nid,Assistant_Type,Assistant,Assistant_Order) VALUES (" & iTopicNid & " ,'" & SqlText(sType) & "','" & SqlText(sAssistant) & "'," & iOrderNo & ")"
        Return _SQLString
    End Function

#End Region

#Region "Notes and Classification"

    ''' <summary>
    ''' Creates the Notes_ table for the given prefix and code in one of three dialects. MySQL
    ''' syntax is used when online and iServerType equals DatabaseServerType.MySql. Identity-based
    ''' SQL Server syntax is used for any other online type, and Jet types are used offline. Notes
    ''' is LongText or memo in two forms but nvarchar(100) in the Identity form, so note length is
    ''' capped at 100 characters only there.
    ''' </summary>
    Public Function CreateNotes(ByVal bOnline As Boolean, ByVal sTblPrefix As String, ByVal sLngCode As String, Optional ByVal iServerType As Integer = -1) As String
        If bOnline Then
            If iServerType = DatabaseServerType.MySql Then
                ' MySQL needs AUTO_INCREMENT plus a separate PRIMARY KEY clause in place of
                ' Identity or counter.
                _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_" & sLngCode & " (Notes_Nid int(4) NOT NULL AUTO_INCREMENT ,PRIMARY KEY (Notes_Nid),Profile_NId int(4), Classification_NId int(4),Notes LongText,Notes_DateTime DateTime,Notes_Approved TINYINT)"

            Else
                _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_" & sLngCode & " (Notes_Nid int Identity(1,1) primary key,Profile_NId int, Classification_NId int, Notes nvarchar(100),Notes_DateTime DateTime ,Notes_Approved bit)"

            End If
        Else
            _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_" & sLngCode & " (Notes_Nid counter primary key,Profile_NId number, Classification_NId number, Notes memo,Notes_DateTime DateTime,Notes_Approved Bit)"

        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' Uses the same three-way dialect choice as CreateNotes. Classification_Name holds 255
    ''' characters online but 150 offline. insert_text_col cuts Notes_Classification names to 149
    ''' characters so that the #-prefixed value fits the offline column.
    ''' </summary>
    Public Function CreateClassification(ByVal bOnline As Boolean, ByVal sTblPrefix As String, ByVal sLngCode As String, Optional ByVal iServerType As Integer = -1) As String
        If bOnline Then
            If iServerType = DatabaseServerType.MySql Then
                _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_Classification_" & sLngCode & " (Classification_Nid int(4) NOT NULL AUTO_INCREMENT,PRIMARY KEY (Classification_Nid),Classification_Name varchar(255))"
            Else
                _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_Classification_" & sLngCode & " (Classification_Nid int Identity(1,1) primary key,Classification_Name varchar(255))"
            End If
        Else
            _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_Classification_" & sLngCode & " (Classification_Nid counter primary key,Classification_Name Text(150))"
        End If
        Return _SQLString
    End Function

#End Region

End Class
