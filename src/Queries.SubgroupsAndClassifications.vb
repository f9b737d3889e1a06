Option Strict Off
Option Explicit On
Partial Public Class Queries

    ''' <summary>
    ''' sNIDs is read according to eIDType: ids for NIDs, GIds for GIDs, names for NAMEs, each
    ''' placed verbatim in IN, so text values must arrive already quoted, e.g. 'a','b'. In SEARCH
    ''' mode it is a fragment for a LIKE match instead. An empty sNIDs, or any other IDType, returns
    ''' every subgroup value, always ordered by Subgroup_Val.
    ''' </summary>
    Public Function Get_SubgroupValInfo_Ids(Optional ByVal sNIDs As String = "", Optional ByVal eIDType As IDType = Queries.IDType.NIDs) As String
        Me._SQLString = "SELECT SGV.Subgroup_Val_NId, SGV.Subgroup_Val, SGV.Subgroup_Val_GId, SGV.Subgroup_Val_Global, SGV.Subgroup_val_Sex, SGV.Subgroup_Val_Age, SGV.Subgroup_Val_Location, SGV.Subgroup_Val_Others FROM [" & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & "] SGV "
        If sNIDs.Length > 0 Then
            If eIDType = Queries.IDType.NIDs Then
                _SQLString &= " WHERE SGV.Subgroup_Val_NId in(" & sNIDs & ")"
            ElseIf eIDType = Queries.IDType.GIDs Then
                _SQLString &= " WHERE SGV.Subgroup_Val_GId in(" & sNIDs & ")"
            ElseIf eIDType = Queries.IDType.NAMEs Then
                _SQLString &= " WHERE SGV.Subgroup_Val in(" & sNIDs & ")"
            ElseIf eIDType = Queries.IDType.SEARCH Then
                ' Only the SEARCH branch passes its text through SqlText; the IN branches take the
                ' list as given.
                _SQLString &= " WHERE SGV.Subgroup_Val like('%" & SqlText(sNIDs) & "%')"
            End If
        End If
        _SQLString = _SQLString & " order by SGV.Subgroup_Val"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Same pattern as Get_SubgroupValInfo_Ids but over Subgroup, with an extra SubgroupTypeNIds
    ''' mode that filters on Subgroup_Type.
    ''' </summary>
    Public Function Get_SubgroupInfo_Ids(Optional ByVal sNIDs As String = "", Optional ByVal eIDType As IDType = Queries.IDType.NIDs, Optional ByVal sSearch As String = "", Optional ByVal doSorting As Boolean = True) As String
        Me._SQLString = "SELECT SG.Subgroup_NId, SG.Subgroup_Name, SG.Subgroup_Type, SG.Subgroup_Global, SG.Subgroup_GId FROM [" & msTblPrefix & "Subgroup" & mlngTbl_Suffix & "] SG "
        If sNIDs.Length > 0 Then
            If eIDType = Queries.IDType.NIDs Then
                _SQLString &= " WHERE SG.Subgroup_NId in(" & sNIDs & ")"
            ElseIf eIDType = Queries.IDType.GIDs Then
                _SQLString &= " WHERE SG.Subgroup_GId in(" & sNIDs & ")"
            ElseIf eIDType = Queries.IDType.SubgroupTypeNIds Then
                _SQLString &= " WHERE SG.Subgroup_Type in(" & sNIDs & ")"
            ElseIf eIDType = Queries.IDType.NAMEs Then
                _SQLString &= " WHERE SG.Subgroup_Name in(" & sNIDs & ")"
            ElseIf eIDType = Queries.IDType.SEARCH Then
                ' In SEARCH mode the roles split: sSearch is the name fragment and sNIDs the
                ' single Subgroup_Type value, e.g. sNIDs "2" and sSearch "urban" give
                ' like('%urban%') And SG.Subgroup_Type =2. The branch is only reached when sNIDs
                ' is non-empty.
                Me._SQLString = _SQLString & " Where SG.Subgroup_Name like('%" & SqlText(sSearch) & "%') And SG.Subgroup_Type =" & sNIDs
            End If
        End If
        ' doSorting False leaves the row order to the database.
        If doSorting Then
            _SQLString = _SQLString & " order by  SG.Subgroup_Name"
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' Insert adds a subgroup row; any other eQueryType builds an UPDATE. bSubGlobal is
    ''' concatenated as VB text, True or False.
    ''' </summary>
    Public Function DB_InsertUpdate_SubGroup(ByVal eQueryType As QueryType, _
            ByVal sSubName As String, _
            ByVal sSubGid As String, _
            ByVal bSubGlobal As Boolean, _
            ByVal iSubGroupType As Integer, _
            Optional ByVal sWhereFld As String = "", _
            Optional ByVal sWhereFldVal As String = "") As String
        If eQueryType = Queries.QueryType.Insert Then
            Me._SQLString = "INSERT INTO [" & msTblPrefix & "SubGroup" & mlngTbl_Suffix & "]  (Subgroup_Name,SubGroup_GId,SubGroup_Global, Subgroup_Type) Values('" & SqlText(sSubName) & "','" & SqlText(sSubGid) & "'," & bSubGlobal & "," & iSubGroupType & ")"
        Else
            Me._SQLString = "UPDATE [" & msTblPrefix & "SubGroup" & mlngTbl_Suffix & "] set  Subgroup_Name='" & _
                    SqlText(sSubName) & "',   SubGroup_GId='" & _
                    SqlText(sSubGid) & "', SubGroup_Global=" & _
                    bSubGlobal & ", Subgroup_Type=" & _
                    iSubGroupType

            ' With no sWhereFld the row is found by GId, and the SET assigns that same GId, so
            ' this form never changes a GId; pass sWhereFld and sWhereFldVal, e.g. "Subgroup_NId"
            ' and "12", to change it. The where value is always quoted.
            If sWhereFld = "" Then
                _SQLString &= " WHERE SubGroup_GId='" & SqlText(sSubGid) & "'"
            Else
                Me._SQLString &= " WHERE " & sWhereFld & "='" & SqlText(sWhereFldVal) & "'"
            End If
        End If
        Return _SQLString
    End Function


    ''' <summary>
    ''' Each of the four dimension ids is optional: -1 leaves its column out, so an insert takes the
    ''' column default and an update leaves the stored value unchanged.
    ''' </summary>
    Public Function DB_InsertUpdate_SubGroupVal(ByVal eQueryType As QueryType, _
            ByVal sSGVName As String, _
            ByVal sSGVGid As String, _
            ByVal bGlobal As Boolean, _
            ByVal iSubgroup_Val_Age As Integer, _
            ByVal iSubgroup_Val_Sex As Integer, _
            ByVal iSubgroup_Val_Location As Integer, _
            ByVal iSubgroup_Val_Others As Integer, _
            Optional ByVal sWhereFld As String = "", _
            Optional ByVal sWhereFldVal As String = "") As String
        Dim sFields As String
        Dim sFldVals As String = ""
        Dim sUpdateFlds As String

        ' Example insert with Sex 2 and the other three -1: field list ", Subgroup_val_Sex", value
        ' list ",2", giving (Subgroup_Val, Subgroup_Val_GId, Subgroup_Val_Global,
        ' Subgroup_val_Sex) Values('…','…',True,2).
        If eQueryType = Queries.QueryType.Insert Then
            If (iSubgroup_Val_Sex <> -1) Then
                sFields &= ", Subgroup_val_Sex"
                sFldVals &= "," & iSubgroup_Val_Sex
            End If
            If (iSubgroup_Val_Location <> -1) Then
                sFields &= ", Subgroup_Val_Location"
                sFldVals &= ", " & iSubgroup_Val_Location
            End If
            If (iSubgroup_Val_Age <> -1) Then
                sFields &= ", Subgroup_Val_Age"
                sFldVals &= ", " & iSubgroup_Val_Age
            End If
            If (iSubgroup_Val_Others <> -1) Then
                sFields &= ", Subgroup_Val_Others"
                sFldVals &= ", " & iSubgroup_Val_Others
            End If
            Me._SQLString = "INSERT INTO [" & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & "]  (Subgroup_Val, Subgroup_Val_GId, Subgroup_Val_Global" & sFields & ") Values('" & SqlText(sSGVName) & "','" & SqlText(sSGVGid) & "'," & bGlobal & sFldVals & ")"
        Else
            If (iSubgroup_Val_Sex <> -1) Then
                sUpdateFlds &= ", Subgroup_val_Sex=" & iSubgroup_Val_Sex
            End If
            If (iSubgroup_Val_Location <> -1) Then
                sUpdateFlds &= ", Subgroup_val_Location=" & iSubgroup_Val_Location
            End If
            If (iSubgroup_Val_Age <> -1) Then
                sUpdateFlds &= ", Subgroup_val_Age=" & iSubgroup_Val_Age
            End If
            If (iSubgroup_Val_Others <> -1) Then
                sUpdateFlds &= ", Subgroup_val_Others=" & iSubgroup_Val_Others
            End If

            ' The update never sets Subgroup_Val_GId; as in DB_InsertUpdate_SubGroup, the default
            ' WHERE matches on that GId instead.
            Me._SQLString = "UPDATE [" & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & "] set  Subgroup_Val='" & _
                    SqlText(sSGVName) & "',   Subgroup_Val_Global=" & _
                    bGlobal & sUpdateFlds

            If sWhereFld = "" Then
                _SQLString &= " WHERE Subgroup_Val_GId='" & SqlText(sSGVGid) & "'"
            Else
                Me._SQLString &= " WHERE " & sWhereFld & "='" & SqlText(sWhereFldVal) & "'"
            End If
        End If
        Return _SQLString
    End Function
    ''' <summary>
    ''' Deletes by a verbatim NId list; the GId twin below needs its GIds already quoted.
    ''' </summary>
    Public Function DB_Delete_SubGroupVals_NID(ByVal sSubGroupValNID As String) As Object
        Me._SQLString = " Delete  FROM [" & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & "] Where SubGroup_Val_Nid in (" & sSubGroupValNID & ")"
        Return _SQLString
    End Function
    Public Function DB_Delete_SubGroupVals_GID(ByVal sSubGroupValGID As String) As Object
        Me._SQLString = " Delete  FROM [" & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & "] Where SubGroup_Val_GId in (" & sSubGroupValGID & ")"
        Return _SQLString
    End Function
    ''' <summary>
    ''' sLngCode is appended straight after "Subgroup", in place of mlngTbl_Suffix and with no
    ''' separator added, so it alone picks the table; the list is matched against SubGroup_NID.
    ''' </summary>
    Public Function Delete_Lng_Subgroup(ByVal sLngCode As String, ByVal sSubGroupValNID As String) As String
        Me._SQLString = " Delete * FROM [" & msTblPrefix & "Subgroup" & sLngCode & "] Where SubGroup_NID in (" & sSubGroupValNID & ")"
        Return _SQLString
    End Function
    Public Function Get_SubVal_AgePeriod() As String
        Me._SQLString = "SELECT AP.ageperiod FROM [" & msTblPrefix & "AgePeriod" & mlngTbl_Suffix & "] AP"
        Return _SQLString
    End Function

#Region "Classifications"
    ''' <summary>
    ''' classificationName is placed verbatim in IN, so names must come quoted and comma-separated.
    ''' The text is built in a local, leaving _SQLString unchanged, as in the other strSQL builders
    ''' below.
    ''' </summary>
    Public Function Get_IC_NId(ByVal classificationName As String) As String

        Dim strSQL As String = ""
        strSQL = "SELECT IC_NId,IC_Name FROM " & Me.msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & " WHERE IC_Name IN (" & classificationName & ")"

        Return strSQL
    End Function

    ''' <summary>
    ''' Lists the children of p_ParentNId within one classification type, sorted by name. The fourth
    ''' column is a correlated count of rows whose IC_Parent_NId equals the row's IC_NID, its direct
    ''' children, so 0 marks a leaf.
    ''' </summary>
    Public Function Indicator_GetTreeNodes(ByVal p_Classification As Integer, ByVal p_ParentNId As Integer) As String
        Dim strSQL As String
        strSQL = "SELECT IC1.IC_NID, IC1.IC_Name, IC1.IC_GLOBAL, " & _
                "(SELECT COUNT(*) FROM [" & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "]  IC2 " & _
                " Where IC1.IC_NID=IC2.IC_Parent_NId) " & _
                "FROM [" & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "] IC1 " & _
                " WHERE IC1.IC_Parent_NID=" & p_ParentNId & _
                "  AND IC1.IC_Type='"

        Select Case p_Classification
            Case ClassificationType.Sector
                strSQL &= "SC"
            Case ClassificationType.CF
                strSQL &= "CF"
            Case ClassificationType.Convention
                strSQL &= "CN"
            Case ClassificationType.Goal
                strSQL &= "GL"
            Case ClassificationType.Institution
                strSQL &= "IT"
            Case ClassificationType.Source
                strSQL &= "SR"
            Case ClassificationType.Theme
                strSQL &= "TH"

        End Select
        strSQL &= "' ORDER BY IC1.IC_Name"
        Return strSQL
    End Function
    ''' <summary>
    ''' Finds a classification of the same type with the same name under the same parent. iClasfNId
    ''' -99 skips self-exclusion; any other value excludes that row so an item being edited does not
    ''' match itself.
    ''' </summary>
    Public Function Get_IC_Duplicate_Name(ByVal sName As String, ByVal iClasfNId As Integer, ByVal iParentNId As Integer, ByVal p_Classification As ClassificationType) As String
        Dim strSQL As String
        strSQL = "SELECT IC.IC_NID, IC.IC_Name " & _
                " FROM [" & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "] IC" & _
                " Where IC.IC_Name='" & SqlText(sName) & "' AND IC.IC_Parent_NId=" & iParentNId & " AND IC.IC_Type='"
        Select Case p_Classification
            Case ClassificationType.Sector
                strSQL &= "SC"
            Case ClassificationType.CF
                strSQL &= "CF"
            Case ClassificationType.Convention
                strSQL &= "CN"
            Case ClassificationType.Goal
                strSQL &= "GL"
            Case ClassificationType.Institution
                strSQL &= "IT"
            Case ClassificationType.Source
                strSQL &= "SR"
            Case ClassificationType.Theme
                strSQL &= "TH"
        End Select
        strSQL &= "'"

        If Not iClasfNId = -99 Then
            strSQL &= " AND IC.IC_NID<>" & iClasfNId
        End If
        Return strSQL
    End Function
    Public Function Get_IC_Info_NId(ByVal sClasfNId As String) As String
        Dim strSQL As String
        strSQL = "SELECT IC.IC_NID, IC.IC_Parent_NId, IC.IC_GId, IC.IC_Name, IC.IC_Global, IC.IC_Info, IC.IC_Type " & _
                " FROM [" & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "] IC Where IC.IC_NID in(" & sClasfNId & ")"
        Return strSQL
    End Function

    Public Function Get_IC_ChildInfo_NId(ByVal sICNIDs As String) As String
        Dim strSQL As String
        strSQL = "SELECT IC.IC_NID, IC.IC_Parent_NId, IC.IC_GId, IC.IC_Name, IC.IC_Global, IC.IC_Info, IC.IC_Type " & _
                " FROM [" & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "] IC Where IC.IC_Parent_NId in(" & sICNIDs & ")"
        Return strSQL
    End Function
    ''' <summary>
    ''' Filters by type, then optionally by an NId list and by a name substring; ordering by
    ''' IC_Parent_NId then IC_Name keeps siblings together.
    ''' </summary>
    Public Function Get_IC_Info_Type(ByVal p_Classification As ClassificationType, Optional ByVal sNIDs As String = "", Optional ByVal sSearchStr As String = "") As String
        Dim strSQL As String
        strSQL = "SELECT IC_NID, IC_Parent_NId, IC_GId, IC_Name, IC_Global, IC_Info, IC_Type " & _
                " FROM " & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "  WHERE IC_Type='"
        Select Case p_Classification
            Case ClassificationType.Sector
                strSQL &= "SC"
            Case ClassificationType.CF
                strSQL &= "CF"
            Case ClassificationType.Convention
                strSQL &= "CN"
            Case ClassificationType.Goal
                strSQL &= "GL"
            Case ClassificationType.Institution
                strSQL &= "IT"
            Case ClassificationType.Source
                strSQL &= "SR"
            Case ClassificationType.Theme
                strSQL &= "TH"
        End Select
        strSQL &= "' "
        If sNIDs.Length > 0 Then
            strSQL &= " AND IC_NID in(" & sNIDs & ") "
        End If

        If sSearchStr.Length > 0 Then
            strSQL &= " AND IC_Name like '%" & SqlText(sSearchStr) & "%' "
        End If

        strSQL &= " ORDER BY IC_Parent_NId, IC_Name"
        Return strSQL
    End Function
    ''' <summary>
    ''' Lite returns only the IUS ids linked to the classification; Heavy adds indicator, unit and
    ''' subgroup names. The three Heavy checks must stay in step, since the columns, the tables and
    ''' the join conditions are each added separately.
    ''' </summary>
    Public Function Get_IC_IUS(ByVal iClasfNId As Integer, Optional ByVal eLightHeavy As LightHeavy = Queries.LightHeavy.Lite) As Object
        Me._SQLString = "SELECT DISTINCT IUS.IUSNId "
        If eLightHeavy = Queries.LightHeavy.Heavy Then
            _SQLString &= ", I.Indicator_Name, U.Unit_Name, SG.Subgroup_val "
        End If
        _SQLString &= "FROM " & msTblPrefix & "Indicator_Unit_Subgroup IUS, " & msTblPrefix & "Indicator_Classifications_IUS CIUS," & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & " IC "
        If eLightHeavy = Queries.LightHeavy.Heavy Then
            Me._SQLString &= ", [" & msTblPrefix & "Indicator" & mlngTbl_Suffix & "] I "
            Me._SQLString &= ", [" & msTblPrefix & "Unit" & mlngTbl_Suffix & "] U "
            Me._SQLString &= ", [" & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & "] SG "
        End If
        _SQLString &= " WHERE IUS.IUSNId = CIUS.IUSNID AND  CIUS.IC_NId = IC.IC_NId AND IC.IC_NId =" & iClasfNId
        If eLightHeavy = Queries.LightHeavy.Heavy Then
            _SQLString &= " AND IUS.Indicator_NId=I.Indicator_NId AND IUS.Unit_NId=U.Unit_NId AND IUS.Subgroup_Val_NId=SG.Subgroup_Val_NId"
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' iClasfNId sets the scope: above 0 filters by the listed classifications; -1 joins the
    ''' classification table and returns IUS linked to any classification of p_Classification; any
    ''' other value adds no WHERE and returns every linked IUSNId. With Option Strict Off the string
    ''' is converted for the numeric comparisons.
    ''' </summary>
    Public Function Get_IC_IUS_NIDs(ByVal iClasfNId As String, ByVal p_Classification As ClassificationType) As Object
        Me._SQLString = "SELECT DISTINCT IUSNId "
        _SQLString &= "FROM " & msTblPrefix & "Indicator_Classifications_IUS CIUS "
        If iClasfNId > 0 Then
            _SQLString &= " WHERE IC_NId in (" & iClasfNId & ") "
        ElseIf iClasfNId = -1 Then
            _SQLString &= ", [" & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "] IC " & _
                " WHERE IC.IC_NId=CIUS.IC_NId AND IC_Type='"
            Select Case p_Classification
                Case ClassificationType.Sector
                    _SQLString &= "SC"
                Case ClassificationType.CF
                    _SQLString &= "CF"
                Case ClassificationType.Convention
                    _SQLString &= "CN"
                Case ClassificationType.Goal
                    _SQLString &= "GL"
                Case ClassificationType.Institution
                    _SQLString &= "IT"
                Case ClassificationType.Source
                    _SQLString &= "SR"
                Case ClassificationType.Theme
                    _SQLString &= "TH"
            End Select
            _SQLString &= "' "
        End If

        Return _SQLString
    End Function
    ''' <summary>
    ''' Counts links between one IUS and the listed classifications; a result above 0 means the IUS
    ''' already sits under one of them.
    ''' </summary>
    Public Function Get_IC_IUS_NIDsCount(ByVal iIUSNId As Integer, ByVal iClasfNId As String) As Object
        Me._SQLString = "SELECT Count(IUSNId) "
        _SQLString &= "FROM " & msTblPrefix & "Indicator_Classifications_IUS CIUS "
        Me._SQLString &= " WHERE IC_NId in (" & iClasfNId & ") AND IUSNId=" & iIUSNId
        Return _SQLString
    End Function

    ''' <summary>
    ''' Returns the IUSNIds from the given list that are linked to any of the listed
    ''' classifications.
    ''' </summary>
    Public Function Get_IC_NOT_IUS_NIDs(ByVal iIUSNId As String, ByVal iClasfNId As String) As Object
        Me._SQLString = "SELECT IUSNId "
        _SQLString &= "FROM " & msTblPrefix & "Indicator_Classifications_IUS CIUS "
        Me._SQLString &= " WHERE IC_NId in (" & iClasfNId & ") AND IUSNId in(" & iIUSNId & ")"
        Return _SQLString
    End Function
    Public Function Get_IC_CF() As Object
        Me._SQLString = "SELECT CF_FlowChart FROM " & msTblPrefix & "CF_FlowChart"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Renames one classification by IC_NId; every other column is left as is.
    ''' </summary>
    Public Function DB_Update_ICName(ByVal sICName As String, ByVal iNid As Integer) As String
        Me._SQLString = "UPDATE [" & _
            msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "] set IC_Name='" & _
                SqlText(sICName) & "' "
        _SQLString &= " WHERE IC_NId=" & iNid & ""
        Return _SQLString
    End Function
    ''' <summary>
    ''' Insert uses iParentNId and the type code, ignoring iNId. Update rewrites GId, name, info and
    ''' global flag of row iNId and leaves parent and type unchanged, so iParentNId and
    ''' p_Classification have no effect there.
    ''' </summary>
    Public Function DB_InsertUpdate_IC(ByVal eQueryType As QueryType, ByVal sClsfName As String, ByVal sClsfInfo As String, ByVal sClsfGId As String, ByVal iNId As Integer, ByVal iParentNId As Integer, ByVal bGlobal As Boolean, ByVal p_Classification As ClassificationType) As String
        Dim strSQL As String

        If eQueryType = Queries.QueryType.Insert Then
            strSQL = "INSERT INTO [" & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "]  (IC_Parent_NId, IC_GId, IC_Name, IC_Global, IC_Info, IC_Type) Values(" & iParentNId & ",'" & SqlText(sClsfGId) & "','" & SqlText(sClsfName) & "'," & bGlobal & ", '" & SqlText(sClsfInfo) & "','"
            Select Case p_Classification
                Case ClassificationType.Sector
                    strSQL &= "SC"
                Case ClassificationType.CF
                    strSQL &= "CF"
                Case ClassificationType.Convention
                    strSQL &= "CN"
                Case ClassificationType.Goal
                    strSQL &= "GL"
                Case ClassificationType.Institution
                    strSQL &= "IT"
                Case ClassificationType.Source
                    strSQL &= "SR"
                Case ClassificationType.Theme
                    strSQL &= "TH"
            End Select
            strSQL &= "')"
        Else
            strSQL = "UPDATE [" & _
                msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "] set IC_GId='" & _
                    SqlText(sClsfGId) & "',  IC_Name='" & _
                    SqlText(sClsfName) & "', IC_Info='" & _
                    SqlText(sClsfInfo) & "', IC_Global=" & _
                    bGlobal & ""
            strSQL &= " WHERE IC_NId=" & iNId & ""
        End If
        Return strSQL
    End Function
    ''' <summary>
    ''' No WHERE clause, so every CF_FlowChart row receives the new XML text.
    ''' </summary>
    Public Function DB_InsertUpdate_CF(ByVal sCFXML As String) As Object
        Me._SQLString = "UPDATE " & msTblPrefix & "CF_FlowChart set CF_FlowChart='" & SqlText(sCFXML) & "'"
        Return _SQLString
    End Function
    Public Function DB_Insert_IUS_IC(ByVal iIUSNId As Integer, ByVal iClasfNId As Integer) As Object
        Me._SQLString = "INSERT INTO " & msTblPrefix & "Indicator_Classifications_IUS (IUSNId, IC_NId) " & _
                " VALUES(" & iIUSNId & "," & iClasfNId & ")"
        Return _SQLString
    End Function

    ''' <summary>
    ''' NAMEs matches by quoted, SqlText-processed name; NIDs puts the id text in as given. These
    ''' are the only two branches.
    ''' </summary>
    Public Function DB_Update_IC_Info(ByVal sINFo As String, ByVal sID As String, Optional ByVal eIDType As IDType = Queries.IDType.NIDs) As String
        Me._SQLString = "UPDATE " & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & " set IC_Info='" & SqlText(sINFo) & "'  WHERE "
        Select Case eIDType
            Case IDType.NAMEs
                _SQLString &= "IC_Name='" & SqlText(sID) & "'"
            Case IDType.NIDs
                _SQLString &= "IC_NId=" & sID
        End Select
        Return _SQLString
    End Function
    ''' <summary>
    ''' Deletes one classification row only; its children and its Indicator_Classifications_IUS
    ''' links are not touched by this statement.
    ''' </summary>
    Public Function DB_Delete_IC(ByVal iClasfNId As Integer) As Object
        Me._SQLString = "DELETE  FROM [" & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "] IC Where IC.IC_NID=" & iClasfNId
        Return _SQLString
    End Function
    ''' <summary>
    ''' WHERE 1=1 lets each optional condition start with AND. "-1" or -1 omits a condition: ("5,6",
    ''' -1) removes all links of IUS 5 and 6, ("-1", 9) all links of classification 9, and both
    ''' defaults remove every link.
    ''' </summary>
    Public Function DB_DELETE_IUS_IC(Optional ByVal iIUSNId As String = "-1", Optional ByVal iClasfNId As Integer = -1) As Object
        Me._SQLString = "DELETE  FROM " & msTblPrefix & "Indicator_Classifications_IUS WHERE 1=1 "
        If iIUSNId <> "-1" Then
            Me._SQLString &= " AND IUSNId in (" & iIUSNId & ")"
        End If
        If iClasfNId <> -1 Then
            Me._SQLString &= " AND IC_NId=" & iClasfNId
        End If
        Return _SQLString
    End Function
#End Region

    ''' <summary>
    ''' layerName goes verbatim into IN, so layer names must arrive quoted; the lookup reads
    ''' Area_Map_Metadata with mlngTbl_Suffix.
    ''' </summary>
    Public Function DT_GetLayerNId(ByVal layerName As String) As String

        Dim strSQL As String = ""
        strSQL = "SELECT Layer_NId,Layer_Name FROM " & Me.msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & " WHERE Layer_Name IN (" & layerName & ")"

        Return strSQL
    End Function
End Class
