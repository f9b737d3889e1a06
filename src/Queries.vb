Partial Public Class Queries

    ''' <summary>
    ''' Every query builder except Save_Data and Export_getSector overwrites this field and then
    ''' returns it, so it only ever holds the most recently built statement.
    ''' </summary>
    Private _SQLString As String
    ''' <summary>
    ''' Starts as Nothing. The &amp; operator treats Nothing as an empty string, so table names
    ''' carry no prefix until TablePrefix is set.
    ''' </summary>
    Private msTblPrefix As String
    ''' <summary>
    ''' Appended after the table names that have per-language copies. The default targets the "_en"
    ''' tables, for example Indicator_en.
    ''' </summary>
    Private mlngTbl_Suffix As String = "_en"

    Public Property TablePrefix() As String
        Get
            Return msTblPrefix
        End Get
        Set(ByVal value As String)
            ' The value must not be Nothing, because its Length is read. A non-empty value gains a
            ' trailing underscore: "DI" is stored as "DI_", so the tables become DI_Indicator_en,
            ' DI_TimePeriod and so on.
            If value.Length > 0 Then
                msTblPrefix = value & "_"
            Else
                msTblPrefix = value
            End If
        End Set
    End Property

    Public Property Language() As String
        Get
            Return mlngTbl_Suffix
        End Get
        Set(ByVal value As String)
            ' This mirrors TablePrefix but adds the underscore in front: "fr" is stored as "_fr".
            ' An empty string removes the suffix, so the unsuffixed tables are used. The getter
            ' returns the stored form with its underscore.
            If value.Length > 0 Then
                mlngTbl_Suffix = "_" & value
            Else
                mlngTbl_Suffix = value
            End If
        End Set
    End Property

    Private Shared Function SqlText(ByVal sValue As String) As String
        ' Each apostrophe is doubled so the text can sit inside a single-quoted SQL literal:
        ' O'Neil becomes O''Neil. Nothing passes through unchanged.
        If sValue Is Nothing Then Return sValue
        Return sValue.Replace("'", "''")
    End Function

    Public Function Get_IndicatorInfo_Ids(Optional ByVal sIDs As String = "", Optional ByVal eIDType As IDType = IDType.NIDs, Optional ByVal sNotInIN As String = "", Optional ByVal bGetInfo As Boolean = True) As String
        _SQLString = "SELECT I.Indicator_NId, I.Indicator_Name, I.Indicator_GId "
        ' Indicator_Info is only selected when bGetInfo is True, so callers that only need names
        ' and ids leave it out.
        If bGetInfo = True Then
            _SQLString = _SQLString & ", I.Indicator_Info"
        End If
        _SQLString = _SQLString & ", I.Indicator_Global  FROM [" & msTblPrefix & "Indicator" & mlngTbl_Suffix & "] I"

        ' Only the SEARCH branch quotes and escapes the input. Every other branch inserts sIDs
        ' as-is, so for GIDs and NAMEs the caller must supply already-quoted items, for example
        ' 'A1','B2'. Example: sIDs "1,2" with NIDs, prefix "DI_" and suffix "_en" gives SELECT ...
        ' FROM [DI_Indicator_en] I Where I.Indicator_NId in(1,2) ORDER BY I.Indicator_Name.
        If sIDs.Length > 0 Then
            If eIDType = IDType.NIDs Then
                _SQLString = _SQLString & " Where I.Indicator_NId in(" & sIDs & ")"
            ElseIf eIDType = IDType.GIDs Then
                _SQLString = _SQLString & " Where I.Indicator_GId in(" & sIDs & ")"
            ElseIf eIDType = IDType.NAMEs Then
                _SQLString = _SQLString & " Where I.Indicator_Name in(" & sIDs & ")"
            ElseIf eIDType = IDType.NID_NOT_IN Then
                _SQLString = _SQLString & " Where I.Indicator_NId Not in(" & sIDs & ")"
            ElseIf eIDType = IDType.SEARCH Then
                _SQLString = _SQLString & " Where I.Indicator_Name like('%" & SqlText(sIDs) & "%')"
            End If

        End If
        If sNotInIN.Length > 0 Then
            ' The connector depends on whether a WHERE clause was already started from sIDs. This
            ' lets an exclusion list combine with any filter, or stand alone.
            _SQLString = _SQLString & If(sIDs.Length > 0, " and", " Where") & " I.Indicator_NId Not in(" & sNotInIN & ")"
        End If
        _SQLString = _SQLString & " ORDER BY I.Indicator_Name"

        Return _SQLString
    End Function
    Public Function DB_InsertUpdate_Indicator(ByVal eQueryType As QueryType, ByVal sIndName As String, ByVal sIndGid As String, ByVal sIndInfo As String, ByVal sIndGlobal As Boolean, Optional ByVal sWhereFld As String = "", Optional ByVal sWhereFldVal As String = "") As String
        ' Indicator_Global receives the Boolean's text form, True or False, unquoted. The string
        ' fields go through SqlText.
        If eQueryType = QueryType.Insert Then
            _SQLString = "INSERT INTO [" & msTblPrefix & "Indicator" & mlngTbl_Suffix & "]  (Indicator_Name,Indicator_GId, Indicator_Info,Indicator_Global) Values('" & SqlText(sIndName) & "','" & SqlText(sIndGid) & "','" & SqlText(sIndInfo) & "'," & sIndGlobal & ")"
        Else
            _SQLString = "UPDATE [" & msTblPrefix & "Indicator" & mlngTbl_Suffix & "] set Indicator_Name='" & SqlText(sIndName) & "',  Indicator_GId='" & SqlText(sIndGid) & "', Indicator_Info='" & SqlText(sIndInfo) & "', Indicator_Global=" & sIndGlobal
            ' With no explicit key field, the row is matched by the same GId that is being
            ' written, so an update by GId cannot change the GId itself. With sWhereFld given,
            ' both the field name and its value are inserted verbatim, so a text value must arrive
            ' already quoted.
            If sWhereFld = "" Then
                _SQLString = _SQLString & " WHERE Indicator_GId='" & SqlText(sIndGid) & "'"
            Else
                _SQLString = _SQLString & " WHERE " & sWhereFld & "=" & sWhereFldVal
            End If
        End If

        Return _SQLString
    End Function

    Public Function DB_Delete_Indicator(ByVal sIndGid As String) As String
        ' "DELETE * FROM" is the Jet/Access form of DELETE. The bracketed table name matches the
        ' one used by the select and insert builders.
        _SQLString = "DELETE * FROM [" & msTblPrefix & "Indicator" & mlngTbl_Suffix & "] WHERE Indicator_GId='" & SqlText(sIndGid) & "'"
        Return _SQLString
    End Function
    Public Function DB_Delete_IndicatorByNID(ByVal sIndicator_NID As String) As String
        ' This deletes every indicator whose NId is NOT in the list, which keeps only the listed
        ' ones. For example, "3,7" removes all rows except NIds 3 and 7.
        _SQLString = "DELETE * FROM [" & msTblPrefix & "Indicator" & mlngTbl_Suffix & "] WHERE Indicator_NId not in (" & sIndicator_NID & ")"
        Return _SQLString
    End Function
    Public Function DB_Update_Indicator_Info(ByVal sINFo As String, ByVal sID As String, Optional ByVal eIDType As IDType = IDType.NIDs) As String
        ' Unlike the other indicator builders, the table name is not bracketed here. Only the GIDs
        ' and NIDs cases add a key condition after WHERE. The GId is quoted and escaped; the NId
        ' is inserted as a bare number.
        _SQLString = "UPDATE " & msTblPrefix & "Indicator" & mlngTbl_Suffix & " set Indicator_Info='" & SqlText(sINFo) & "'  WHERE "
        Select Case eIDType
            Case IDType.GIDs
                _SQLString = _SQLString & "Indicator_GId='" & SqlText(sID) & "'"
                Exit Select
            Case IDType.NIDs
                _SQLString = _SQLString & "Indicator_NId=" & sID
                Exit Select
        End Select
        Return _SQLString
    End Function
    Public Function DE_GetDatabase() As String
        ' The Db_Available_Databases table takes neither the prefix nor the language suffix. The
        ' AvlDB_Prefix values it returns are candidate values for TablePrefix.
        Return "SELECT AvlDB_Name,AvlDB_Prefix,AvlDB_NId FROM Db_Available_Databases"
    End Function
#Region "Time specific querys"
    ''' <summary>
    ''' Inserts or updates time details
    ''' </summary>
    ''' <param name="eQueryType">plase pass the Query type</param>
    ''' <param name="sTime">Name of the time which will be inserted</param>
    ''' <param name="sTimeNid">time nid which will be updated</param>
    ''' <returns>Query string</returns>
    Public Function DB_InsertUpdate_Time(ByVal eQueryType As QueryType, ByVal sTime As String, Optional ByVal sTimeNid As String = "") As String
        If eQueryType = QueryType.Insert Then
            ' TimePeriod has no language suffix. sTime is placed between quotes without SqlText,
            ' so its text goes into the statement exactly as passed.
            _SQLString = "INSERT INTO " & TablePrefix & "TimePeriod(TimePeriod) Values('" & sTime & "')"
        ElseIf eQueryType = QueryType.Update Then
            _SQLString = "Update " & TablePrefix & "TimePeriod Set TimePeriod ='" & sTime & "' Where TimePeriod_NId = " & sTimeNid
        End If

        Return _SQLString
    End Function
    ''' <summary>
    ''' Checks the existing time command
    ''' </summary>
    ''' <returns>Sql Query as string</returns>
    Public Function GetTimePeriod(Optional ByVal sIDs As String = "", Optional ByVal eIDType As IDType = IDType.NIDs) As String
        ' "Distinct" removes repeated period rows. The trailing space after the table name is what
        ' separates it from the "Order by" added at the end when there is no filter.
        _SQLString = "Select Distinct TimePeriod_NID,TimePeriod from " & TablePrefix & "TimePeriod "
        If sIDs.Length <> 0 Then
            ' "1=1" lets each filter below begin with AND, whichever branch is taken.
            _SQLString = _SQLString & " WHERE 1=1"
            If eIDType = IDType.NIDs Then
                _SQLString = _SQLString & " AND TimePeriod_Nid in(" & sIDs & ")"
            ElseIf eIDType = IDType.NAMEs Then
                ' The whole sIDs string is wrapped in one pair of quotes. "2001,2002" therefore
                ' becomes the single literal '2001,2002'. To match several periods, the caller
                ' must supply the inner separators, as in 2001','2002, which gives
                ' in('2001','2002').
                _SQLString = _SQLString & " AND TimePeriod in('" & sIDs & "')"
            End If
        End If
        _SQLString = _SQLString & "Order by TimePeriod DESC"
        Return _SQLString
    End Function

    Public Function Delete_Time(ByVal id As Integer) As String
        ' Taking id as an Integer means only a number can reach the WHERE clause.
        _SQLString = "DELETE FROM " & TablePrefix & "TIMEPERIOD WHERE TIMEPERIOD_NID=" & id
        Return _SQLString
    End Function
#End Region

    Public Function DB_DataGetsource(ByVal sId As String)
        ' The function is declared without a return type, so the string comes back typed as
        ' Object. sId is a comma-separated list of classification NIds, inserted verbatim.
        _SQLString = "Select IC_Name,IC_NId From " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & " Where IC_Nid in (" & sId & ")"
        Return _SQLString
    End Function
    Public Function DB_SelectParentId(ByVal iChildid As Integer) As String
        ' The subquery first reads the parent NId of the child, but only if the child is a source
        ' row (type 'SR'). The outer query then returns that parent's name and NId. The result is
        ' empty when the child is not 'SR' or has no matching parent row.
        _SQLString = "Select IC_Name,IC_NId From " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & " Where IC_Nid = (Select IC_Parent_Nid From " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & " Where IC_Type = " & "'" & "SR" & "'" & " and IC_Nid = " & iChildid & ")"
        Return _SQLString
    End Function
    Public Function DB_InformationCheckXSLT(ByVal sElementid As String, Optional ByVal mBool As Boolean = True) As String
        ' When mBool is True, sElementid is an element NId: this returns the XSLT rows linked to
        ' that element through Element_XSLT with element type 'S'. When mBool is False, the same
        ' argument is treated as an XSLT file name and matched against XSLT_File.
        If mBool Then
            _SQLString = "SELECT X.* FROM " & TablePrefix & "Element_XSLT AS E INNER JOIN " & TablePrefix & "XSLT AS X ON E.XSLT_NId = X.XSLT_NId WHERE (((E.Element_NId)=" & sElementid & ") AND ((E.Element_Type)='S'))"
        Else
            _SQLString = "Select * from " & TablePrefix & "XSLT Where XSLT_File = '" & sElementid & "'"
        End If

        Return _SQLString
    End Function
    Public Function DB_InsertXSLT(ByVal XSLT_Text As String, ByVal XSLT_File As String, Optional ByVal bBool As Boolean = True)
        ' The parameters change meaning with bBool. When it is True, they are the stylesheet text
        ' and file name for a new XSLT row. When it is False, XSLT_Text carries an element NId and
        ' XSLT_File carries an XSLT NId, which are joined in Element_XSLT with type 'S'. This is
        ' the link that DB_InformationCheckXSLT reads.
        If bBool Then
            _SQLString = "Insert into " & TablePrefix & "XSLT(XSLT_Text,XSLT_File) Values  ('" & XSLT_Text & "','" & XSLT_File & "')"
        Else
            _SQLString = "Insert into " & TablePrefix & "Element_XSLT(Element_NId,Element_Type,XSLT_NId) Values(" & XSLT_Text & ",'S'," & XSLT_File & ")"
        End If
        Return _SQLString
    End Function
    Public Function DB_GetMetadata(ByVal iChildId As Integer) As String
        ' This reads the IC_Info text of a single source classification, restricted to type 'SR'
        ' like the other source queries.
        _SQLString = "Select IC_Info From " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & " Where IC_Type = " & "'" & "SR" & "'" & " and IC_Nid = " & iChildId
        Return _SQLString
    End Function
    Public Function DB_SelectISO(Optional ByVal iParentid As Integer = -1, Optional ByVal sChildname As String = "") As String
        _SQLString = "Select IC_NId,IC_Name From " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & " "
        ' Top-level source rows have IC_Parent_Nid = -1, so the default of -1 and an explicit -1
        ' produce the same filter. For example, iParentid 5 lists the children of row 5.
        If iParentid <> -1 Then
            _SQLString = _SQLString & " Where IC_Type = " & "'" & "SR" & "'" & " and IC_Parent_Nid = " & iParentid
        Else
            _SQLString = _SQLString & " Where IC_Type = " & "'" & "SR" & "'" & " and IC_Parent_Nid = -1"
        End If
        ' The name is trimmed only for the emptiness test. The untrimmed text is what goes into
        ' the quoted comparison.
        If sChildname.Trim.Length > 0 Then
            _SQLString = _SQLString & " and IC_Name = '" & sChildname & "'"
        End If

        Return _SQLString
    End Function
    Public Function DB_SelectAllSource(Optional ByVal sSearch As String = "") As String
        ' IC_Parent_Nid <> -1 keeps only child sources, never the top-level rows. The sSearch
        ' argument does not affect the statement.
        _SQLString = "Select IC_NId,IC_Name From " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & " Where IC_Type = " & "'" & "SR" & "'" & " and IC_Parent_Nid <> -1"

        Return _SQLString
    End Function
    Public Function DB_SelectSource(ByVal sIsoName As String, Optional ByVal bParentchild As Boolean = True)
        ' When bParentchild is True, the name match is limited to top-level sources. When it is
        ' False, a child with the same name can also match, so more than one NId may come back.
        If bParentchild Then
            _SQLString = "Select IC_Nid from " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & " Where IC_Type = " & "'" & "SR" & "'" & " and " & " IC_Parent_Nid = -1 and IC_Name = '" & sIsoName & "'"
        Else
            _SQLString = "Select IC_Nid from " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & " Where IC_Type = " & "'" & "SR" & "'" & " and " & " IC_Name = '" & sIsoName & "'"
        End If

        Return _SQLString
    End Function
    Public Function DB_AddSource(ByVal eQueryType As QueryType, ByVal sISOData As String, ByVal sAbbrData As String, Optional ByVal sInformation As String = "", Optional ByVal sGuId As String = "", Optional ByVal iParentid As Integer = 0, Optional ByVal iChildid As Integer = -1, Optional ByVal sLng As String = "") As String
        ' An explicit sLng is concatenated raw, so it must include its leading underscore, for
        ' example "_fr". When it is empty, the current Language suffix is used. This lets a source
        ' be written into another language's table without changing Language.
        If sLng.Length = 0 Then
            sLng = mlngTbl_Suffix
        End If
        If eQueryType = QueryType.Insert Then
            ' An iParentid of 0 creates a top-level source: its name comes from sISOData and its
            ' parent is stored as -1. Any other value creates a child of that parent, named from
            ' sAbbrData. IC_Global is written as -1 in both cases.
            If iParentid = 0 Then
                _SQLString = "INSERT INTO " & TablePrefix & "Indicator_classifications" & sLng & "(IC_Parent_Nid,IC_Name,IC_Info,IC_Type,IC_GId,IC_Global) Values(-1,'" & sISOData & "'" & ",'" & sInformation & "'" & ",'" & "SR" & "'" & ",'" & sGuId & "'" & ",-1)"
            Else
                _SQLString = "INSERT INTO " & TablePrefix & "Indicator_classifications" & sLng & "(IC_Parent_Nid,IC_Name,IC_Info,IC_Type,IC_GId,IC_Global) Values(" & iParentid & ",'" & sAbbrData & "'" & ",'" & sInformation & "'" & ",'" & "SR" & "'" & ",'" & sGuId & "'" & ",-1)"
            End If

        Else
            ' For updates, iParentid is the NId of the row being renamed, and only sAbbrData is
            ' used as its new name. sISOData, sInformation and sGuId are not written.
            _SQLString = "Update " & TablePrefix & "Indicator_classifications" & sLng & " Set IC_Name = '" & sAbbrData & "'Where IC_Nid = " & iParentid

        End If
        Return _SQLString
    End Function
    Public Function Delete_Source(ByVal id As Integer, Optional ByVal sLng As String = "") As String
        If sLng.Length = 0 Then
            ' The same sLng rule as DB_AddSource applies, so the delete can target another
            ' language's classification table.
            sLng = mlngTbl_Suffix
        End If
        _SQLString = "DELETE FROM " & TablePrefix & "Indicator_classifications" & sLng & " WHERE IC_NID=" & id
        Return _SQLString
    End Function

    Public Function getParentId(ByVal id As Integer) As String
        _SQLString = "Select IC_Parent_NId From " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & " WHERE IC_NID = " & id
        Return _SQLString
    End Function
    Public Function CheckParentisvalid(ByVal id As Integer) As String
        ' The count of rows that name this id as their parent. A non-zero result means the row
        ' still has children.
        _SQLString = "Select Count(*) FROM " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & " WHERE IC_Parent_NId = " & id
        Return _SQLString
    End Function
    Public Function CheckParentName(ByVal SName As String) As String
        ' This matches any source row with this exact name, at any level, since the parent id is
        ' not tested.
        _SQLString = "Select IC_Nid FROM " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & " WHERE IC_Name = '" & SName & "' AND IC_Type = 'SR'"
        Return _SQLString
    End Function

    Public Function Area_SelectByNId(ByVal sArea_Nid As String) As String
        ' sArea_Nid is a comma-separated list of area NIds, inserted verbatim.
        _SQLString = "Select Area_Id,Area_Name,Area_Nid From " & TablePrefix & "AREA" & mlngTbl_Suffix & " Where Area_NId in (" & sArea_Nid & ")"
        Return _SQLString
    End Function
    Public Function getdata(ByVal sIUSNid As String, ByVal sArea_Nid As String, ByVal sTimeNid As String, ByVal sSourceNid As String, ByVal bShowIUS As Boolean) As String
        ' When bShowIUS is True, sIUSNid holds IUSNIds that are matched directly against Data.
        ' When it is False, the same argument holds indicator NIds. Data is then joined to
        ' Indicator_Unit_Subgroup, so every unit and subgroup combination of those indicators is
        ' returned. Data and Indicator_Unit_Subgroup have no language suffix.
        If bShowIUS = True Then
            _SQLString = "Select Distinct Data_Value, Data_Denominator, IUSNID, TimePeriod_Nid, Area_Nid, FootNote_Nid, Source_Nid ,Data_Nid From " & TablePrefix & "Data " & " Where IUSNid in(" & sIUSNid & ") and " & " TimePeriod_Nid in(" & sTimeNid & ") and " & " Area_Nid in(" & sArea_Nid & ") and " & "  Source_Nid in(" & sSourceNid & ")"
        Else
            _SQLString = "Select Distinct Data_Value, Data_Denominator, D.IUSNID, TimePeriod_Nid, Area_Nid, FootNote_Nid, Source_Nid ,Data_Nid From " & TablePrefix & "Data D, " & TablePrefix & "Indicator_Unit_Subgroup IUS " & "Where IUS.Indicator_NId in (" & sIUSNid & ") and " & " IUS.IUSNId = D.IUSNId and " & " TimePeriod_Nid in(" & sTimeNid & ") and " & " Area_Nid in(" & sArea_Nid & ") and " & "  Source_Nid in(" & sSourceNid & ")"
        End If

        Return _SQLString
    End Function
    Public Function GetSelectedDataValues(ByVal sIndicatorID As String, ByVal sAreaid As String, ByVal sTimeId As String, ByVal sSourceid As String, ByVal bShowIUS As Boolean, Optional ByVal sSort As String = "")
        ' Seven tables are listed with no joins in the FROM clause. The WHERE clause joins only
        ' indicator, unit, subgroup and IUS; area, time period and source are just filtered by
        ' their lists. The result is every combination of the chosen IUS rows with the chosen
        ' areas, periods and sources, whether or not data exists. For example, 2 IUS × 3 areas × 1
        ' period × 1 source gives 6 rows. The function is declared without a return type, so it
        ' returns Object.
        _SQLString = "Select Distinct T.TimePeriod, A.Area_id, A.Area_Name,SG.Subgroup_Val, IC.IC_Name, I.Indicator_Name,U.Unit_Name, T.TimePeriod_NId, A.Area_Nid, I.Indicator_Nid, IC_Nid, IUG.IUSNId, U.Unit_GId, SG.Subgroup_Val_GId, I.Indicator_GId ,I.Indicator_Global,U.Unit_Global,SG.Subgroup_Val_Global,A.Area_Global,IUG.Min_Value,IUG.Max_Value  From " & TablePrefix & "Indicator" & mlngTbl_Suffix & "  I, " & TablePrefix & "Unit" & mlngTbl_Suffix & " U, " & TablePrefix & "Subgroup_Vals" & mlngTbl_Suffix & " SG, " & TablePrefix & "Indicator_Unit_Subgroup IUG, " & TablePrefix & "Area" & mlngTbl_Suffix & " A, " & TablePrefix & "TimePeriod T, " & TablePrefix & "Indicator_Classifications" & mlngTbl_Suffix & " IC Where"
        If bShowIUS = True Then
            _SQLString = _SQLString & " IUG.IUSNId in(" & sIndicatorID & ")"
        Else
            _SQLString = _SQLString & " I.Indicator_NID in(" & sIndicatorID & ")"
        End If
        _SQLString = _SQLString & " and IUG.Indicator_Nid = I.Indicator_NId and U.Unit_Nid = IUG.Unit_Nid " & " and " & " SG.Subgroup_Val_NId = IUG.Subgroup_Val_NId and A.Area_Nid in (" & sAreaid & ") and " & " T.TimePeriod_NId in(" & sTimeId & ") and IC.IC_NId in (" & sSourceid & ")"
        ' The condition above ends with ")", so "Order by" can follow without a space. A
        ' caller-supplied sSort is used verbatim as the ORDER BY list.
        If sSort.Length = 0 Then
            _SQLString = _SQLString & "Order by I.Indicator_Name"
        Else
            _SQLString = _SQLString & "Order by " & sSort
        End If
        Return _SQLString
    End Function
    Public Function Selected_values(ByVal sIndicatorID As String, ByVal sAreaid As String, ByVal sTimeId As String, ByVal sSourceid As String, ByVal bShowIUS As Boolean, Optional ByVal sSort As String = "") As String
        ' This builds the same grid as GetSelectedDataValues. Three correlated subqueries look up
        ' the Data row for each time, area, source and IUS combination and return its value,
        ' denominator and footnote NId. Combinations with no Data row still appear, with those
        ' three columns Null, so the caller can show empty cells to fill in.
        _SQLString = "Select Distinct T.TimePeriod, A.Area_id, A.Area_Name, " & " (Select Distinct D.Data_Value From " & TablePrefix & "Data D Where D.TimePeriod_Nid = T.TimePeriod_Nid " & " and D.Area_Nid = A.Area_Nid" & " and D.Source_Nid = IC.IC_Nid" & " and D.IUSNId = IUG.IUSNID) as Data, SG.Subgroup_Val, IC.IC_Name," & "(Select Distinct D.Data_Denominator From " & TablePrefix & "Data D " & "Where D.TimePeriod_Nid = T.TimePeriod_Nid" & " and  D.Area_Nid = A.Area_Nid" & " and D.Source_Nid = IC.IC_Nid" & " and D.IUSNId = IUG.IUSNID) as Denominator, I.Indicator_Name,U.Unit_Name, T.TimePeriod_NId, A.Area_Nid, IC_Nid, IUG.IUSNId, U.Unit_GId, SG.Subgroup_Val_GId, " & " I.Indicator_GId,I.Indicator_Nid, " & " (Select D.FootNote_Nid" & " From " & TablePrefix & "Data D" & " Where D.TimePeriod_Nid = T.TimePeriod_Nid" & " and  D.Area_Nid = A.Area_Nid" & " and D.Source_Nid = IC.IC_Nid" & " and D.IUSNId = IUG.IUSNID) as Footnote_Nid " & "From " & TablePrefix & "Indicator" & mlngTbl_Suffix & "  I, " & TablePrefix & "Unit" & mlngTbl_Suffix & " U, " & TablePrefix & "Subgroup_Vals" & mlngTbl_Suffix & " SG, " & TablePrefix & "Indicator_Unit_Subgroup IUG, " & TablePrefix & "Area" & mlngTbl_Suffix & " A, " & TablePrefix & "TimePeriod T, " & TablePrefix & "Indicator_Classifications" & mlngTbl_Suffix & " IC Where"

        If bShowIUS = True Then
            _SQLString = _SQLString & " IUG.IUSNId in(" & sIndicatorID & ")"
        Else
            _SQLString = _SQLString & " I.Indicator_NID in(" & sIndicatorID & ")"
        End If
        _SQLString = _SQLString & " and IUG.Indicator_Nid = I.Indicator_NId and U.Unit_Nid = IUG.Unit_Nid " & " and " & " SG.Subgroup_Val_NId = IUG.Subgroup_Val_NId and A.Area_Nid in (" & sAreaid & ") and " & " T.TimePeriod_NId in(" & sTimeId & ") and IC.IC_NId in (" & sSourceid & ")"
        If sSort.Length = 0 Then
            _SQLString = _SQLString & "Order by I.Indicator_Name"
        Else
            _SQLString = _SQLString & "Order by " & sSort
        End If
        Return _SQLString
    End Function
    Public Function Save_Data(ByVal eQueryType As QueryType, ByVal sIndicatorid As String, ByVal sTimeid As String, ByVal sAreaid As String, ByVal sSourceid As String, ByVal sData As String, ByVal sStart_date As String, ByVal sEnd_Date As String, Optional ByVal sDenominator As String = "", Optional ByVal iFootnotes As Integer = -1, Optional ByVal sDataNid As String = "") As String
        Dim sQuery As String = Nothing
        If eQueryType = QueryType.Insert Then
            ' The optional columns Start_Date, End_Date and Data_Denominator are added to the
            ' column list under the same conditions, and in the same order, as their values are
            ' added below. This keeps the two lists aligned. Every id and the data value are
            ' written as quoted text.
            sQuery = "Insert Into " & TablePrefix & "Data(IUSNID,TimePeriod_NId,Area_Nid,Source_Nid,Data_Value,Footnote_Nid"
            If sStart_date.Length <> 0 Then
                sQuery = sQuery & ",Start_Date"
            End If
            If sEnd_Date.Length <> 0 Then
                sQuery = sQuery & ",End_Date"
            End If
            If sDenominator.Length <> 0 Then
                sQuery = sQuery & ",Data_Denominator)"
            Else
                sQuery = sQuery & ")"
            End If
            sQuery = sQuery & " Values('" & sIndicatorid & "','" & sTimeid & "','" & sAreaid & "','" & sSourceid & "','" & sData & "'," & iFootnotes

            If sStart_date.Length <> 0 Then
                ' CDate parses the text and the & operator turns it back into a string using the
                ' current culture's date format. That formatted date is what lands between the
                ' quotes.
                sQuery = sQuery & ",'" & CDate(sStart_date) & "'"
            End If
            If sEnd_Date.Length <> 0 Then
                sQuery = sQuery & ",'" & CDate(sEnd_Date) & "'"
            End If
            If sDenominator.Length <> 0 Then
                sQuery = sQuery & ",'" & sDenominator & "')"
            Else
                sQuery = sQuery & ")"
            End If
        ElseIf eQueryType = QueryType.Update Then
            ' An update changes only the value, the optional denominator and the footnote of the
            ' row identified by sDataNid. The dates and the id arguments are not used in this
            ' branch.
            sQuery = "Update " & TablePrefix & "Data Set Data_value = '" & sData & "'"
            If sDenominator.Length <> 0 Then
                sQuery = sQuery & ",Data_Denominator ='" & sDenominator & "'"
            End If
            ' The footnote NId is quoted here, whereas the insert writes it as a bare number. The
            ' default of -1 is written when no footnote is given.
            sQuery = sQuery & ",Footnote_Nid = '" & iFootnotes & "'"
            sQuery = sQuery & " Where Data_Nid = " & sDataNid
        End If

        ' This method builds in a local variable and leaves _SQLString untouched. A QueryType
        ' other than Insert or Update returns Nothing.
        Return sQuery
    End Function
    Public Function Check_Existance(ByVal sIndicatorid As String, ByVal stimeid As String, ByVal sAreaid As String, ByVal sSourceid As String) As String
        _SQLString = "Select D.Data_NId"
        _SQLString = _SQLString & " , Data_Value  From " & TablePrefix & "Area" & mlngTbl_Suffix & " A, " & TablePrefix & "Timeperiod T, " & TablePrefix & "Indicator_Classifications" & mlngTbl_Suffix & " IC," & TablePrefix & "Data D"
        _SQLString = _SQLString & "," & TablePrefix & "Indicator_Unit_Subgroup IUS"
        ' Each id is compared with "=", so every argument must be exactly one value, not a list.
        ' An empty result means no Data row exists yet for that IUS, period, area and source.
        ' Save_Data can then insert instead of update, using the returned Data_NId for updates.
        _SQLString = _SQLString & " Where A.Area_Nid =" & sAreaid & " and T.Timeperiod_Nid =" & stimeid & " And Ic.Ic_Nid =" & sSourceid
        _SQLString = _SQLString & " And IUS.IUSNId = " & sIndicatorid
        _SQLString = _SQLString & " And D.IUSNid = IUS.IUSNId and D.TimePeriod_Nid = T.TimePeriod_NId and D.Area_NId = A.Area_NId and D.Source_NId = IC.IC_Nid "
        Return _SQLString
    End Function
    Public Function Delete_Data(ByVal sDataNid As String) As String
        ' Data_NId is inserted as a bare number taken from the string.
        _SQLString = "Delete From " & TablePrefix & "Data Where Data_NId = " & sDataNid
        Return _SQLString
    End Function
    Public Function Export_getSector(ByVal sIUSNid As String) As String
        Dim sReturnVal As String = ""
        ' This returns the names of sector classifications (type 'SC') that are linked to one IUS
        ' through Indicator_Classifications_IUS. Rows are ordered by parent NId, so higher-level
        ' sectors tend to come before their children. The statement is built in a local variable,
        ' so _SQLString keeps its previous value.
        sReturnVal = "Select IC_Name From " & TablePrefix & "Indicator_Classifications" & mlngTbl_Suffix & " Where IC_Type = 'SC' and IC_Nid in( Select IC_NId From " & TablePrefix & "Indicator_Classifications_IUS Where IUSNId = " & sIUSNid & ") Order by IC_Parent_NId "
        Return sReturnVal
    End Function

End Class
