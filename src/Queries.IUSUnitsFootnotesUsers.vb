Imports System.Text

Partial Public Class Queries

    ''' <summary>
    ''' With bForIUS, sNid is a single IUSNId matched directly in the link table. Otherwise sNid is
    ''' an Indicator_NId, and the query reaches classifications through every IUS row of that
    ''' indicator, so one classification can appear once per IUS. sICType is placed directly between
    ''' quotes, and rows are sorted by IC_Parent_NId with the largest first.
    ''' </summary>
    Public Function GetIC_IUS(ByVal sNid As String, ByVal sICType As String, Optional ByVal bForIUS As Boolean = True) As String
        Dim sSQL As String = ""
        If bForIUS Then
            sSQL = "Select IC.IC_Name, IC.IC_NId, IC.IC_Parent_NId, IC.IC_GId, IC.IC_Type, IC.IC_Info, IC.IC_Global  From " _
                & TablePrefix & "Indicator_Classifications" & mlngTbl_Suffix & " IC, " & TablePrefix & "Indicator_Classifications_IUS IC_IUS  Where IC_IUS.IC_NId=IC.IC_NId AND IC.IC_Type = '" _
                & sICType & "' AND IC_IUS.IUSNId = " & sNid & " ORDER BY IC.IC_Parent_NId desc"

        Else
            sSQL = "Select IC.IC_Name, IC.IC_NId, IC.IC_Parent_NId, IC.IC_GId, IC.IC_Type, IC.IC_Info, IC.IC_Global  From " _
                    & TablePrefix & "Indicator_Classifications" & mlngTbl_Suffix & " IC, " & TablePrefix & "Indicator_Classifications_IUS IC_IUS, " _
                    & TablePrefix & "Indicator_Unit_Subgroup IUS " _
                    & " Where IUS.IUSNId=IC_IUS.IUSNId" _
                    & " AND IC_IUS.IC_NId=IC.IC_NId" _
                    & " AND IC.IC_Type = '" & sICType & "'" _
                    & " AND IUS.Indicator_NId = " & sNid & " ORDER BY IC.IC_Parent_NId desc"
        End If
        Return sSQL
    End Function

    ''' <summary>
    ''' Returns IUS rows with their indicator, unit and subgroup names and GIds. bShowius decides
    ''' whether sIndicatorID holds IUSNIds or indicator NIds, and the unit and subgroup join
    ''' conditions are appended after either branch. The result is returned as Object.
    ''' </summary>
    Public Function GetIUSforDataSet(ByVal sIndicatorID As String, ByVal bShowius As Boolean)
        Dim sSQL As String = ""
        sSQL = "Select IUG.IUSNId,I.Indicator_Nid, SG.Subgroup_Val, I.Indicator_Name,U.Unit_Name, U.Unit_GId, SG.Subgroup_Val_GId, I.Indicator_GId From " _
                        & TablePrefix & "Indicator" & mlngTbl_Suffix & "  I, " _
                        & TablePrefix & "Unit" & mlngTbl_Suffix & " U, " _
                        & TablePrefix & "Subgroup_Vals" & mlngTbl_Suffix & " SG, " _
                        & TablePrefix & "Indicator_Unit_Subgroup IUG"

        If bShowius Then
            sSQL = sSQL & " Where IUG.IUSNId in(" & sIndicatorID & ") and IUG.Indicator_Nid = I.Indicator_NId"
        Else
            sSQL = sSQL & " Where I.Indicator_NID in(" & sIndicatorID & ")" _
                & " and I.Indicator_Nid = IUG.Indicator_Nid"
        End If
        sSQL = sSQL & " and U.Unit_Nid = IUG.Unit_Nid and SG.Subgroup_Val_NId = IUG.Subgroup_Val_NId"
        Return sSQL
    End Function

    ''' <summary>
    ''' Any returned row means this IUS is already linked to classification iSourceid.
    ''' InsertSourceIUS_IUS is the builder that creates that link.
    ''' </summary>
    Public Function CheckIUSExistance_IUS(ByVal iIUSNid As Integer, ByVal iSourceid As Integer) As String
        _SQLString = "Select IUSNId From " & TablePrefix & "Indicator_Classifications_IUS " _
                    & " Where IC_NId = " & iSourceid & " and IUSNId = " & iIUSNid
        Return _SQLString

    End Function

    Public Function InsertSourceIUS_IUS(ByVal iIUSNid As Integer, ByVal iSourceid As Integer) As String
        ' RecommendedSource is written as 0 in every insert.
        _SQLString = "Insert Into " & TablePrefix & "Indicator_Classifications_IUS (IC_NId,IUSNId,RecommendedSource) Values (" _
                        & iSourceid & "," & iIUSNid & ",0)"
        Return _SQLString

    End Function

#Region "**----*****FootNote-Start************************************"
    Public Function Select_Footnotes() As String
        Dim sSQL As String
        ' The row with Footnote_Nid -1 is left out of the list.
        sSQL = "Select Footnote_Nid,Footnote From " & TablePrefix & "FootNote" & mlngTbl_Suffix & " Where FootNote_Nid <> -1"
        Return sSQL
    End Function

    ' Creates a SQL for insertion into Footnotes ( Or Updates if Update is required hence Always instantiate with iFootnote_nid
    Public Function Insert_Footnotes(ByVal sFootnotevalue As String, Optional ByVal iFootnote_nid As Integer = -1,
                                     Optional ByVal bUpdate As Boolean = False, Optional ByVal Lng As String = "") As String
        ' An explicit Lng replaces the default suffix and is appended exactly as given, so it must
        ' carry whatever separator the table names use.
        If Lng.Length = 0 Then Lng = mlngTbl_Suffix
        If bUpdate Then
            ' With the default iFootnote_nid of -1, the update targets only the -1 row, which is
            ' the row Select_Footnotes leaves out.
            Return "Update " & TablePrefix & "FootNote" & Lng & " Set Footnote = '" & SqlText(sFootnotevalue) & "' Where Footnote_Nid =" & iFootnote_nid
        Else
            Return "Insert Into " & TablePrefix & "FootNote" & Lng & "(Footnote) Values('" & SqlText(sFootnotevalue) & "')"
        End If
    End Function

    Public Function Delete_Footnotes(ByVal sFootnoteNid As String, Optional ByVal sLng As String = "") As String
        If sLng.Length = 0 Then sLng = mlngTbl_Suffix
        ' sFootnoteNid is compared with =, so it must be a single id.
        _SQLString = "Delete From " & TablePrefix & "FootNote" & sLng & " Where Footnote_Nid = " & sFootnoteNid
        Return _SQLString
    End Function

    ''' <summary>
    ''' NAMEs wraps the whole of sIDs in one pair of quotes, so it matches a single footnote text.
    ''' NIDs expects a numeric list, and rows are sorted by footnote text descending.
    ''' </summary>
    Public Function Get_Footnotes(ByVal sIDs As String, Optional ByVal eIDType As IDType = IDType.NIDs) As String
        _SQLString = "Select Footnote, Footnote_Nid From " & TablePrefix & "FootNote" & mlngTbl_Suffix & " "
        _SQLString = _SQLString & " WHERE 1=1"
        If eIDType = IDType.NIDs Then
            _SQLString = _SQLString & " AND Footnote_Nid in(" & sIDs & ")"
        ElseIf eIDType = IDType.NAMEs Then
            _SQLString = _SQLString & " AND Footnote in('" & sIDs & "')"
        End If
        _SQLString = _SQLString & "Order by Footnote DESC"
        Return _SQLString
    End Function


#End Region

#Region "---**->*****User_Start********************************************"


    ' Authenticates a user for login for a DI Datasystem,
    ' params: Database Prefix, UserName and UserPassword
    Public Function User_Authenticate(ByVal sUserName As String, ByVal sPassword As String, ByVal sDataPrefix As String) As String
        Dim oStringBuilder As New StringBuilder
        Dim sSQL As String

        ' The user tables carry no prefix; the database is chosen through the DB_Prefix column of
        ' User_access. A row comes back only when name, password and prefix all match, one row per
        ' matching access row. User is bracketed because it is a reserved word in SQL.
        oStringBuilder.Append("SELECT UD.Access_To, U.User_NId, U.isAdmin " _
                & " FROM [User] U , User_access UD " _
                & " WHERE UD.User_NId = U.User_NId" _
                & " AND UD.DB_Prefix = '" & SqlText(sDataPrefix) & "'" _
                & " AND U.User_Name = '" & SqlText(sUserName) & "'" _
                & " AND U.User_PWD = '" & SqlText(sPassword) & "'")

        sSQL = oStringBuilder.ToString
        oStringBuilder = Nothing

        Return sSQL

    End Function

    ' Returns a SQL Query which can be used to check the userscope for a certain DB
    ' params: User NID and Database Prefix
    Public Function User_AccessScope(ByVal sUserNId As String, ByVal sDataPrefix As String) As String
        Dim oStringBuilder As New StringBuilder
        Dim sSQL As String

        ' User_NId is compared as quoted text. The database is resolved by joining DB_Nid to
        ' DB_Available_Databases.AvlDB_NId and matching AvlDB_Prefix.
        oStringBuilder.Append("SELECT U.DB_Nid, U.Access_To," _
                               & " U.Last_Login, U.Last_Logout " _
                               & " FROM User_Access U ," _
                               & " DB_Available_Databases DB" _
                               & " WHERE U.User_NId = '" & SqlText(sUserNId) & "'" _
                               & " AND U.DB_Nid = DB.AvlDB_NId " _
                               & " AND DB.AvlDB_Prefix = '" & SqlText(sDataPrefix) & "'")

        sSQL = oStringBuilder.ToString
        oStringBuilder = Nothing

        Return sSQL

    End Function

    ' Creates a query to update the login or logout time in User_Access
    ' params: UserId, DBPrefix and Login time flag (login or logout)
    Public Function User_UpdateSessionTime(ByVal sUserNId As String,
                                           ByVal sDataPrefix As String,
                                           ByVal bLoginTime As Boolean) As String
        Dim oStringBuilder As New StringBuilder
        Dim sSQL As String

        If bLoginTime = True Then

            ' The time comes from the local clock, formatted as "MM.dd.yyyy hh:mm:ss tt": a
            ' 12-hour clock with the current culture's AM/PM designator, stored as quoted text.
            ' The two branches differ only in the column they write.
            oStringBuilder.Append("UPDATE User_Access SET Last_Login = '" _
                                & Format(DateTime.Now, "MM.dd.yyyy hh:mm:ss tt") & "'")
            oStringBuilder.Append(" WHERE User_NId = '" & SqlText(sUserNId) & "'" _
                                & " AND DB_Prefix = '" & SqlText(sDataPrefix) & "'")

        Else

            oStringBuilder.Append("UPDATE User_Access SET Last_Logout = '" _
                                & Format(DateTime.Now, "MM.dd.yyyy hh:mm:ss tt") & "'")
            oStringBuilder.Append(" WHERE User_NId = '" & SqlText(sUserNId) & "'" _
                                & "AND DB_Prefix = '" & SqlText(sDataPrefix) & "'")

        End If

        sSQL = oStringBuilder.ToString
        oStringBuilder = Nothing
        Return sSQL
    End Function

    ' Creates a SQL query to update the 'IsLoggedIn' field in User Table
    ' parmas: UserNID and blnSession Start (True- Login, False - Logout )
    Public Function User_LogStatus(ByVal sUserNId As Integer, ByVal bSessionStart As Boolean) As String

        Dim oStringBuilder As New StringBuilder
        Dim sSQL As String
        oStringBuilder.Append("UPDATE [User] ")
        ' In Visual Basic, CInt(True) is -1, so Math.Abs turns it into 1, and False gives 0.
        ' sUserNId is an Integer here.
        oStringBuilder.Append(" SET isLoggedIn=" & Math.Abs(CInt(bSessionStart)))
        oStringBuilder.Append(" WHERE User_NId=" & sUserNId)
        sSQL = oStringBuilder.ToString
        oStringBuilder = Nothing
        Return sSQL
    End Function


    ' Creates a SQL Query to make NULL the logout time for a certain user for a DB.
    Public Function User_ClearLogoutTime(ByVal sUserNId As String, ByVal sDataPrefix As String) As String
        Dim oStringBuilder As New StringBuilder

        ' Writes null into Last_Logout for one user, matched together with User_Access.DB_Prefix.
        oStringBuilder.Append("UPDATE User_Access SET Last_Logout = null ")
        oStringBuilder.Append(" WHERE User_NId = '" & SqlText(sUserNId) & "'" _
                            & " AND DB_Prefix = '" & SqlText(sDataPrefix) & "'")
        Return oStringBuilder.ToString
    End Function
#End Region

#Region "=IUS"

    Public Function Get_IUSInfo_Ids(Optional ByVal sIDs As String = "", Optional ByVal eLightHeavy As LightHeavy = LightHeavy.Heavy, Optional ByVal sSearch As String = "", Optional ByVal sItmSortOrder As String = "") As String
        ' Light mode returns these ten columns followed by Unit_NId and Subgroup_Val_NId. Heavy
        ' inserts its extra columns between them, so those last two columns keep their names but
        ' not their positions.
        _SQLString = "SELECT IUS.IUSNId, I.Indicator_Name, I.Indicator_NID, I.Indicator_Global, U.Unit_Name, U.Unit_Global, SG.Subgroup_Val, SG.Subgroup_Val_Global,IUS.Min_Value,IUS.Max_Value "
        If eLightHeavy = LightHeavy.Heavy Then
            'the complete query
            _SQLString = _SQLString & ", I.Indicator_GId, I.Indicator_Info, U.Unit_GId, SG.Subgroup_Val_GId, SG.Subgroup_Val_Age, SG.Subgroup_Val_Sex, SG.Subgroup_Val_Location, SG.Subgroup_Val_Others "
        End If
        _SQLString = _SQLString & " , U.Unit_NId, SG.Subgroup_Val_NId "
        _SQLString = _SQLString & " FROM [" & msTblPrefix & "Indicator" & mlngTbl_Suffix & "] I, " _
           & msTblPrefix & "Unit" & mlngTbl_Suffix & " U, " _
           & msTblPrefix & "Subgroup_vals" & mlngTbl_Suffix & " SG, " _
           & msTblPrefix & "Indicator_Unit_Subgroup IUS" _
           & " WHERE IUS.Indicator_NId=I.Indicator_NId" _
           & " And IUS.Unit_NID=U.UNit_NId AND IUS.Subgroup_Val_Nid=SG.Subgroup_Val_Nid "
        If sIDs.Length > 0 Then
            _SQLString = _SQLString & " AND IUS.IUSNId in (" & sIDs & ")"
        End If

        ' The ID and search filters are independent and combine with AND. sItmSortOrder is
        ' appended raw as the ORDER BY clause, e.g. "I.Indicator_Name".
        If sSearch.Length > 0 Then
            _SQLString = _SQLString & " And I.Indicator_Name like('%" & SqlText(sSearch) & "%') "
        End If
        If sItmSortOrder.Length > 0 Then
            _SQLString = _SQLString & " Order By " & sItmSortOrder
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' A non-zero iIUSNID selects by IUS id and ignores the other three ids. Otherwise all three
    ''' ids must match, and their default of 0 matches only rows holding 0. sWhereField is appended
    ''' raw as an extra And condition.
    ''' </summary>
    Public Function Get_OnlyIUS_Ids(Optional ByVal iIUSNID As Integer = 0, Optional ByVal iIndicatorNid As Integer = 0, Optional ByVal iUnitNid As Integer = 0, Optional ByVal iSubValue As Integer = 0, Optional ByVal sWhereField As String = "") As String
        _SQLString = "SELECT IUS.Indicator_NID, IUS.IUSNId " _
                 & " From " & msTblPrefix & "Indicator_unit_SubGroup IUS "
        If iIUSNID <> 0 Then
            _SQLString = _SQLString & " Where IUS.IUSNID=" & iIUSNID
        Else
            _SQLString = _SQLString _
               & " Where IUS.Indicator_NID=" & iIndicatorNid _
               & " And IUS.Unit_NID=" & iUnitNid _
               & " And SubGroup_Val_Nid=" & iSubValue
        End If
        If sWhereField.Length > 0 Then _SQLString = _SQLString & " And " & sWhereField

        Return _SQLString

    End Function

    Public Function Get_OnlyIUS_Names(ByVal sInd As String, ByVal sUnit As String, ByVal sSGVal As String, Optional ByVal eIDType As IDType = IDType.NAMEs) As String
        _SQLString = "SELECT IUS.IUSNId " _
                  & " From " & msTblPrefix & "Indicator_unit_SubGroup IUS , " & msTblPrefix & "Indicator" & mlngTbl_Suffix & " I , " _
                    & msTblPrefix & "Unit" & mlngTbl_Suffix & " U , " _
                    & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & " SG " _
                    & " Where IUS.Indicator_NID=I.Indicator_NID And IUS.Unit_NID=U.Unit_NID " _
                    & " And IUS.SubGroup_Val_Nid=SG.SubGroup_Val_Nid "
        ' NAMEs compares the three names and GIDs the three GIds. Any other eIDType adds no filter
        ' and returns every IUS row.
        If eIDType = IDType.NAMEs Then
            _SQLString = _SQLString _
               & " AND I.Indicator_Name='" & SqlText(sInd) & "' " _
               & " AND U.Unit_Name='" & SqlText(sUnit) & "' " _
               & " AND SG.Subgroup_Val='" & SqlText(sSGVal) & "' "

        ElseIf eIDType = IDType.GIDs Then
            _SQLString = _SQLString _
               & " AND I.Indicator_GId='" & SqlText(sInd) & "' " _
               & " AND U.Unit_GId='" & SqlText(sUnit) & "' " _
               & " AND SG.Subgroup_Val_GId ='" & SqlText(sSGVal) & "' "
        End If
        Return _SQLString

    End Function

    Public Function Check_Unit_Subgroup_NID(ByVal sIndicatorNid As Integer)
        Dim sSQL As String = ""
        ' Lists every unit and subgroup pair already combined with this indicator, returned as
        ' Object.
        sSQL = "Select Unit_NId, Subgroup_Val_NId FROM " & msTblPrefix & "Indicator_Unit_Subgroup " _
            & " WHERE Indicator_NID=" & sIndicatorNid
        Return sSQL
    End Function

    Public Function Get_IUS_Ids_IUS(Optional ByVal sIndicatorNid As String = "", Optional ByVal sUnitNid As String = "", Optional ByVal sSGNId As String = "") As String
        _SQLString = "SELECT IUS.IUSNId " _
                    & " From " & msTblPrefix & "Indicator_unit_SubGroup IUS "
        ' Only the first non-empty list is used, checked in the order indicator, unit, subgroup.
        ' If all three are empty, every IUS row is returned.
        If sIndicatorNid.Length > 0 Then
            _SQLString = _SQLString & " Where IUS.Indicator_NId in(" & sIndicatorNid & ")"
        ElseIf sUnitNid.Length > 0 Then
            _SQLString = _SQLString & " Where IUS.Unit_NID in(" & sUnitNid & ")"
        ElseIf sSGNId.Length > 0 Then
            _SQLString = _SQLString & " Where IUS.SubGroup_Val_Nid in(" & sSGNId & ")"
        End If
        Return _SQLString

    End Function

    Public Function Create_TempTBL_IUS(ByVal sIUS_NID As String)
        ' SELECT INTO creates temp_ius as a copy of the listed IUS rows. Because the name is fixed
        ' and unprefixed, the table must not already exist; dropTempIUS removes it.
        _SQLString = "select * into temp_ius from  " & msTblPrefix & "Indicator_Unit_Subgroup where iusnid in (" & sIUS_NID & ")"
        Return _SQLString
    End Function

    Public Function Create_TempTBL_Indicator_Classification_IUS(ByVal sIUS_NID As String)
        ' Copies the listed IUS classification links into temp_i_c_ius in the same way, and
        ' dropTempIC_IUS removes that table.
        _SQLString = "select * into temp_i_c_ius from " & msTblPrefix & "Indicator_Classifications_IUS where iusnid in ( " & sIUS_NID & " )"
        Return _SQLString

    End Function

    Public Function Get_Match_IUSNID_frmTemp()
        ' Requires temp_ius. Pairs each copied IUSNId (first column) with every current IUS row
        ' (second column) that has the same indicator, unit and subgroup. A copied row also
        ' matches itself while the original row still exists.
        _SQLString = "SELECT t.IUSNId, ius.IUSNId FROM " & msTblPrefix & "Indicator_Unit_Subgroup ius" _
            & " INNER JOIN temp_ius t ON (ius.Subgroup_Val_NId = t.Subgroup_Val_NId) AND " _
            & "  (ius.Unit_NId = t.Unit_NId) AND (ius.Indicator_NId = t.Indicator_NId)"
        Return _SQLString

    End Function

    Public Function Get_ICNID_FrmTemp(ByVal sIUSnid As String)
        ' Reads the classification ids saved for one copied IUSNId. sIUSnid is joined with + and
        ' must be a single number.
        _SQLString = " select ic_nid from temp_i_c_ius t where t.iusnid=" + sIUSnid
        Return _SQLString

    End Function

    Public Function update_ICNIDAndIUSNid(ByVal sIUSnid As String, ByVal sICnid As String)
        ' Builds an INSERT of one classification link, with values in the order IC_NId then
        ' IUSNId.
        _SQLString = "insert into " & msTblPrefix & "Indicator_Classifications_IUS(IC_NId,IUSNId) " & _
                      " values(" & sICnid + "," + sIUSnid + " )"
        Return _SQLString
    End Function

    Public Function dropTempIUS()
        _SQLString = "Drop table temp_ius "
        Return _SQLString
    End Function

    Public Function dropTempIC_IUS()
        _SQLString = "Drop table temp_i_c_ius"
        Return _SQLString
    End Function

    Public Function Insert_IUSInfo_Ids(ByVal iIndNid As Integer, ByVal iUnitNid As Integer, ByVal iSubGroupValNid As Integer, Optional ByVal iIUSNID As Integer = 0) As String
        ' An iIUSNID of 0 inserts a new combination; any other value rewrites the three ids of
        ' that row.
        If iIUSNID = 0 Then
            _SQLString = "INSERT INTO [" & msTblPrefix & "Indicator_Unit_SubGroup ] (Indicator_Nid,Unit_Nid,SubGroup_Val_Nid)" _
                         & " Values(" & iIndNid & "," & iUnitNid & "," & iSubGroupValNid & ")"
        Else
            _SQLString = "Update [" & msTblPrefix & "Indicator_Unit_SubGroup] " _
                        & " Set Indicator_Nid=" & iIndNid & ", Unit_Nid=" & iUnitNid & ", SubGroup_Val_Nid=" & iSubGroupValNid _
                        & " where IUSNID=" & iIUSNID
        End If
        Return _SQLString

    End Function

    Public Function Update_MaxMin_Values(ByVal iIUSNid As Integer, ByVal iMaxVal As String, ByVal iMinVal As String) As String
        _SQLString = "Update [" & msTblPrefix & "Indicator_Unit_SubGroup] Set "
        ' An empty string writes null, and any other text is spliced in unquoted, so it must be a
        ' numeric literal. Passing "" for max and "5" for min gives "Max_Value =null  ,Min_Value=
        ' 5".
        If iMaxVal.Length > 0 Then
            _SQLString = _SQLString & " Max_Value =" & iMaxVal
        Else
            _SQLString = _SQLString & " Max_Value =null"
        End If
        If iMinVal.Length > 0 Then
            _SQLString = _SQLString & "  ,Min_Value= " & iMinVal
        Else
            _SQLString = _SQLString & "  ,Min_Value= null"
        End If
        _SQLString = _SQLString & " where IUSNID=" & iIUSNid
        Return _SQLString
    End Function

    Public Function DB_DeleteIUSSubGroup(ByVal sIUSNID As String)
        ' Deletes the IUS rows whose ids appear in the comma list.
        _SQLString = " Delete FROM [" & msTblPrefix & "Indicator_Unit_SubGroup ] Where IUSNID in (" & sIUSNID & ")"
        Return _SQLString
    End Function

    Public Function Delete_IUS(Optional ByVal sIndNids As String = "", Optional ByVal sUnitNids As String = "", Optional ByVal sSGNIds As String = "") As String
        Dim sSQL As String
        sSQL = "Delete From [" & msTblPrefix & "Indicator_Unit_Subgroup] IUS"
        ' Only the first non-empty list applies. With all three empty the statement has no Where
        ' clause and covers every row.
        If sIndNids.Length > 0 Then
            sSQL = sSQL & " Where IUS.Indicator_NID in (" & sIndNids & ")"
        ElseIf sUnitNids.Length > 0 Then
            sSQL = sSQL & " Where IUS.Unit_NID in (" & sUnitNids & ")"
        ElseIf sSGNIds.Length > 0 Then
            sSQL = sSQL & " Where IUS.Subgroup_Val_Nid in (" & sSGNIds & ")"
        End If
        Return sSQL
    End Function

    Public Function Delete_Lng_Values(ByVal slng As String, Optional ByVal sIndNids As String = "", Optional ByVal sUnitNids As String = "", Optional ByVal sSGNIds As String = "") As String
        Dim sSQL As String = "Delete From "
        ' slng forms the language table name after an underscore; "en" gives the Indicator_en
        ' table after the prefix. The same precedence applies, and with all lists empty only
        ' "Delete From " is returned.
        If sIndNids.Length > 0 Then
            sSQL = sSQL & "[" & msTblPrefix & "Indicator_" & slng & "] I"
            sSQL = sSQL & " Where I.Indicator_NID in(" & sIndNids & ")"
        ElseIf sUnitNids.Length > 0 Then
            sSQL = sSQL & "[" & msTblPrefix & "Unit_" & slng & "] I"
            sSQL = sSQL & " Where Unit_NID in(" & sUnitNids & ")"
        ElseIf sSGNIds.Length > 0 Then
            sSQL = sSQL & "[" & msTblPrefix & "Subgroup_Vals_" & slng & "] I"
            sSQL = sSQL & " Where Subgroup_Val_NID in(" & sSGNIds & ")"
        End If
        Return sSQL
    End Function

    Public Function DB_Delete_IUS(ByVal sIUSNId As String)
        ' Removes the classification links for the listed IUS ids, not the IUS rows themselves.
        _SQLString = "Delete FROM [" & msTblPrefix & "Indicator_Classifications_IUS] ICI Where ICI.IUSNID in (" & sIUSNId & ")"
        Return _SQLString
    End Function

    Public Function DB_DeleteIndicator_classificationTBLs(ByVal slng As String, ByVal sIC_NId As String)
        ' Deletes from the classification table named by the given language.
        _SQLString = " Delete FROM [" & msTblPrefix & "Indicator_Classifications_" & slng & "]  Where IC_NId in (" & sIC_NId & ")"
        Return _SQLString
    End Function

#End Region


#Region "**-Unit_Start-****"
    ''' <summary>
    ''' Works like the area lookup: NAMEs and GIDs need quoted items, and SEARCH builds a contains
    ''' pattern. Rows are ordered by unit name.
    ''' </summary>
    Public Function Get_UnitInfo_IDs(Optional ByVal sIDs As String = "", Optional ByVal eIDType As IDType = IDType.NIDs) As String
        _SQLString = "SELECT  U.Unit_NId, U.Unit_Name, U.Unit_Global, U.Unit_GId " _
                   & " FROM [" & msTblPrefix & "Unit" & mlngTbl_Suffix & "] U "

        If sIDs.Length > 0 Then
            If eIDType = IDType.NIDs Then
                _SQLString = _SQLString & " Where U.Unit_NId in(" & sIDs & ")"
            ElseIf eIDType = IDType.GIDs Then
                _SQLString = _SQLString & " Where U.Unit_GId in(" & sIDs & ")"
            ElseIf eIDType = IDType.NAMEs Then
                _SQLString = _SQLString & " Where U.Unit_Name in(" & sIDs & ")"
            ElseIf eIDType = IDType.SEARCH Then
                _SQLString = _SQLString & " Where U.Unit_Name like('%" & SqlText(sIDs) & "%')"
            End If
        End If
        _SQLString = _SQLString & " ORDER BY U.Unit_Name"
        Return _SQLString
    End Function

    Public Function DB_InsertUpdate_Unit(ByVal eQueryType As QueryType, ByVal sUnitName As String, ByVal sUnitGid As String, ByVal bUnitGlobal As Boolean, Optional ByVal sWhereFld As String = "", Optional ByVal sWhereFldVal As String = "") As String
        If eQueryType = QueryType.Insert Then
            _SQLString = "INSERT INTO [" & msTblPrefix & "Unit" & mlngTbl_Suffix & "] " _
                & " (Unit_Name,Unit_GId,Unit_Global) Values('" & SqlText(sUnitName) & "','" & SqlText(sUnitGid) & "'," _
                & bUnitGlobal & ")"
        Else
            _SQLString = "UPDATE [" & msTblPrefix & "Unit" & mlngTbl_Suffix & "]" _
                & " set Unit_Name='" & SqlText(sUnitName) & "', " _
                & " Unit_GId='" & SqlText(sUnitGid) & "', Unit_Global=" & bUnitGlobal

            ' The default update targets the row by the new sUnitGid, so it cannot change a unit's
            ' GId. sWhereFld, spliced in raw, lets the caller key on another column with a quoted
            ' value.
            If sWhereFld = "" Then
                _SQLString = _SQLString & " WHERE Unit_GId='" & SqlText(sUnitGid) & "'"
            Else
                _SQLString = _SQLString & " WHERE " & sWhereFld & "='" & SqlText(sWhereFldVal) & "'"
            End If
        End If
        Return _SQLString
    End Function

    Public Function DB_Delete_Unit(ByVal sGid As String) As String
        ' Matches the unit by GId only.
        _SQLString = "DELETE * FROM [" & msTblPrefix & "Unit" & mlngTbl_Suffix & "] WHERE Unit_GId='" & SqlText(sGid) & "'"
        Return _SQLString
    End Function
#End Region

#Region "Delete subgroup"

    Public Function DeleteSubgroupValForAge(ByVal sSubgorupNIDs As String) As String
        ' Deletes the subgroup value rows whose age column holds one of the listed ids.
        _SQLString = " delete FROM " + msTblPrefix & "Subgroup_Vals" + mlngTbl_Suffix & " As sg " _
            & " where  sg.Subgroup_Val_Age in (" + sSubgorupNIDs + ") "
        Return _SQLString

    End Function
    Public Function GetSubgroupValNID(ByVal sNIDs As String) As String
        ' Each id is tested against the sex, age, others and location columns, so a row matches
        ' when any one of the four holds a listed id.
        _SQLString = " SELECT Subgroup_Val_NId FROM " + msTblPrefix & "Subgroup_Vals" + mlngTbl_Suffix & " As sg " _
            & " where sg.Subgroup_Val_Sex in (" & sNIDs & ")" _
            & " or sg.Subgroup_Val_Age in (" & sNIDs & ") " _
            & " or sg.Subgroup_Val_Others in (" & sNIDs & ")" _
            & " or sg.Subgroup_Val_Location in (" & sNIDs & ") "
        Return _SQLString
    End Function
#End Region

End Class
