Partial Public Class Queries

#Region "IMP_LOG"

    ''' <summary>
    ''' Builds an INSERT that adds one unmapped row (Mmap 0) to the _IndicatorUM, _UnitUM or
    ''' _SubgroupUM staging table. The column list and the value list grow in step, so an empty NID
    ''' or GID drops both its column and its value. For example, ("IND", "5", "", "Water") gives
    ''' Insert Into _IndicatorUM (Mmap,Indicator_Name,Indicator_Nid) Values (0,'Water',5), with the
    ''' name passed through SqlText.
    ''' </summary>
    Public Function InsertTableBlank(ByVal stablename As String, Optional ByVal sIndicatorNID As String = "", Optional ByVal sIndicator_Gid As String = "", Optional ByVal sIndicator_Name As String = "")
        _SQLString = "Insert Into "
        Select Case stablename
            Case "IND"
                _SQLString = _SQLString & "_IndicatorUM (Mmap,Indicator_Name"
                If sIndicatorNID.Length <> 0 Then
                    _SQLString = _SQLString & ",Indicator_Nid"
                End If
                If sIndicator_Gid.Length <> 0 Then
                    _SQLString = _SQLString & ",Indicator_Gid"
                End If
                ' The row always starts unmapped with Mmap 0. getUnlinkedTargetCombo's default
                ' filter looks for exactly this value, and UpdateStatus later raises it to 1.
                _SQLString = _SQLString & ") Values (0,'" & SqlText(sIndicator_Name) & "'"
                If sIndicatorNID.Length <> 0 Then
                    ' CType converts the NID text to an Integer before concatenation, so text that
                    ' is not numeric raises a conversion exception and no statement is returned.
                    _SQLString = _SQLString & "," & CType(sIndicatorNID, Integer)
                End If
                If sIndicator_Gid.Length <> 0 Then
                    _SQLString = _SQLString & ",'" & SqlText(sIndicator_Gid) & "'"
                End If
            Case "UNIT"
                _SQLString = _SQLString & "_UnitUM (Mmap,Unit_Name "
                If sIndicatorNID.Length <> 0 Then
                    _SQLString = _SQLString & ",Unit_Nid"
                End If
                If sIndicator_Gid.Length <> 0 Then
                    _SQLString = _SQLString & ",Unit_Gid"
                End If
                _SQLString = _SQLString & ") Values (0,'" & SqlText(sIndicator_Name) & "'"
                If sIndicatorNID.Length <> 0 Then
                    _SQLString = _SQLString & "," & CType(sIndicatorNID, Integer)
                End If
                If sIndicator_Gid.Length <> 0 Then
                    _SQLString = _SQLString & ",'" & SqlText(sIndicator_Gid) & "'"
                End If
            Case "SUB"
                _SQLString = _SQLString & "_SubgroupUM (Mmap,Subgroup_Val"
                If sIndicatorNID.Length <> 0 Then
                    _SQLString = _SQLString & ",Subgroup_Val_Nid"
                End If
                If sIndicator_Gid.Length <> 0 Then
                    _SQLString = _SQLString & ",Subgroup_Val_Gid"
                End If
                _SQLString = _SQLString & ") Values (0,'" & SqlText(sIndicator_Name) & "'"
                If sIndicatorNID.Length <> 0 Then
                    _SQLString = _SQLString & "," & CType(sIndicatorNID, Integer)
                End If
                If sIndicator_Gid.Length <> 0 Then
                    _SQLString = _SQLString & ",'" & SqlText(sIndicator_Gid) & "'"
                End If
        End Select
        _SQLString = _SQLString & ")"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Lists the distinct staged names for one kind, with their MMapto link and GID columns,
    ''' filtered on the MMap flag. The default iValue of 0 selects rows not yet linked, and 1
    ''' selects rows that UpdateStatus has already linked.
    ''' </summary>
    Public Function getUnlinkedTargetCombo(ByVal mTableName As String, Optional ByVal iValue As Integer = 0) As String
        _SQLString = "Select "

        Select Case mTableName
            Case "IND"
                _SQLString = _SQLString + " Distinct Indicator_Name, MMapto, Indicator_GId From _IndicatorUM "
            Case "UNIT"
                _SQLString = _SQLString + " Distinct Unit_Name, MMapto,Unit_Gid From _UnitUM "
            Case "AREA"
                ' Area rows also return Area_Id and Area_Level, because UpdateStatus matches area
                ' rows by Area_Id rather than by name or GID.
                _SQLString = _SQLString + " Distinct Area_Name, MMapto,Area_Gid,Area_Id,Area_Level From _AreaUM "
            Case "SUB"
                _SQLString = _SQLString + " Distinct Subgroup_val, MMapto,Subgroup_val_Gid From _SubgroupUM "
            Case "IUS"

        End Select
        _SQLString = _SQLString + " Where MMap = " & iValue
        Return _SQLString
    End Function

    ''' <summary>
    ''' Returns every row of the target table (_Indicator, _Unit, _Area or _Subgroup), sorted by its
    ''' name column. The user picks a link target for an unlinked staged name from these rows.
    ''' </summary>
    Public Function getUnlinkedTarget(ByVal sTableName As String) As String
        _SQLString = "Select *  From "
        Select Case sTableName
            Case "IND"
                _SQLString = _SQLString & " _Indicator Order By Indicator_Name "
            Case "UNIT"
                _SQLString = _SQLString & " _Unit Order By Unit_Name"
            Case "AREA"
                _SQLString = _SQLString & " _Area Order By Area_Name"
            Case "SUB"
                _SQLString = _SQLString & " _Subgroup Order By Subgroup_Val"
        End Select

        Return _SQLString
    End Function


    ''' <summary>
    ''' Records a link by writing the imported name into the mName column of the chosen target row.
    ''' GetmappedValue later finds linked rows by testing mName &lt;&gt; ''.
    ''' </summary>
    Public Function LinkIndicator(ByVal sTAbleName As String _
                            , ByVal sIndicatorName As String, ByVal sTargetIndicatorId As String, Optional ByVal bGid As Boolean = False) As String

        _SQLString = "Update "
        Select Case sTAbleName
            Case "IND"
                ' The target id is concatenated without quotes, so it must be numeric text
                ' matching the Nid column.
                _SQLString = _SQLString & "_Indicator set mName = '" & SqlText(sIndicatorName) & "' Where Indicator_Nid = " & (sTargetIndicatorId)
            Case "UNIT"
                _SQLString = _SQLString & "_Unit set mName = '" & SqlText(sIndicatorName) & "' Where Unit_Nid = " & (sTargetIndicatorId)
            Case "SUB"
                _SQLString = _SQLString & "_Subgroup set mName = '" & SqlText(sIndicatorName) & "' Where Subgroup_Val_Nid = " & (sTargetIndicatorId)
            Case "AREA"
                _SQLString = _SQLString & "_area set mName = '" & SqlText(sIndicatorName) & "'"
                ' Only areas can be addressed by GID. In that case the id is quoted and passed
                ' through SqlText; otherwise it is compared as a number against AREA_Nid.
                If bGid Then
                    _SQLString = _SQLString & " Where Area_Gid = '" & (SqlText(sTargetIndicatorId) & "'")
                Else
                    _SQLString = _SQLString & " Where AREA_Nid = " & sTargetIndicatorId
                End If
            Case "IUS"
                _SQLString = _SQLString & "_Ius set mName = '" & SqlText(sIndicatorName) & "' Where IUSNId = " & (sTargetIndicatorId)
        End Select
        Return _SQLString

    End Function

    ''' <summary>
    ''' Marks staged rows as linked by setting MMap to 1 and storing the chosen target id in MMapto
    ''' as quoted text. Every staged row that shares the given name, or the given GID when bGid is
    ''' set, is updated together.
    ''' </summary>
    Public Function UpdateStatus(ByVal sTablename As String, ByVal sName As String, ByVal sID As String, Optional ByVal bGid As Boolean = False)
        _SQLString = "Update  "
        Select Case sTablename
            Case "IND"
                _SQLString = _SQLString & "_IndicatorUM set MMap = 1,MMapto = '" & SqlText(sID) & "'"
                If bGid Then
                    _SQLString = _SQLString & " Where Indicator_GId = '" & SqlText(sName) & "'"
                Else
                    _SQLString = _SQLString & " Where Indicator_Name = '" & SqlText(sName) & "'"
                End If
            Case "UNIT"
                _SQLString = _SQLString & "_UnitUM set MMap = 1 ,MMapto = '" & SqlText(sID) & "'"
                If bGid Then
                    _SQLString = _SQLString & " Where Unit_GId = '" & SqlText(sName) & "'"
                Else
                    _SQLString = _SQLString & " Where Unit_Name = '" & SqlText(sName) & "'"
                End If
            Case "AREA"
                ' Area rows ignore bGid and always match on Area_Id. This matches the extra
                ' Area_Id column returned by getUnlinkedTargetCombo.
                _SQLString = _SQLString & "_AreaUM set MMap = 1 , MMapto = '" & SqlText(sID) & "' Where Area_Id = '" & SqlText(sName) & "'"

            Case "SUB"
                _SQLString = _SQLString & "_SubgroupUM set MMap = 1 ,MMapto = '" & SqlText(sID) & "'"
                If bGid Then
                    _SQLString = _SQLString & " Where Subgroup_val_GId = '" & SqlText(sName) & "'"
                Else
                    _SQLString = _SQLString & " Where Subgroup_val = '" & SqlText(sName) & "'"
                End If
            Case "IUS"
                _SQLString = _SQLString & "_IUSUM set MMap = 1 "
        End Select
        Return _SQLString
    End Function

    ''' <summary>
    ''' Selects the target rows that LinkIndicator has given an mName, which are the names linked so
    ''' far. Only indicator, unit and subgroup tables are handled here.
    ''' </summary>
    Public Function GetmappedValue(ByVal sTable As String)
        _SQLString = "Select * From "
        Select Case sTable
            Case "IND"
                _SQLString = _SQLString & " _Indicator Where mName <> ''"
            Case "UNIT"
                _SQLString = _SQLString & " _Unit Where mName <> ''"
            Case "SUB"
                _SQLString = _SQLString & " _Subgroup Where mName <> ''"
        End Select
        Return _SQLString
    End Function

    ''' <summary>
    ''' Builds the import-log listings for each kind. Indicator, unit, subgroup and area rows are
    ''' sorted by MMapto descending, so rows with a stored link target come before rows whose MMapto
    ''' is empty. The subgroup key here is "SG", not "SUB".
    ''' </summary>
    Public Function GetIMP_LogInfotmation(ByVal sFor As String, Optional ByVal bDatabase As Boolean = False) As String
        Select Case sFor
            Case "IND"
                _SQLString = "Select Distinct MMapto, Indicator_Name, Indicator_GId From _IndicatorUM Order " &
                             "by MMapto Desc"
            Case "UNIT"
                _SQLString = "Select  Distinct MMapto, Unit_Name, Unit_GId From _UNITUM Order by MMapto Desc"
            Case "SG"
                _SQLString = "Select Distinct MMapto, Subgroup_Val, Subgroup_Val_GId From _SubgroupUM Order by " &
                             "MMapto Desc"
            Case "AREA"
                _SQLString = "Select Distinct MMapto, Area_Name From _AreaUM Order by MMapto Desc"
            Case "IUS"
                ' For a database import, the unmapped rows come from _IUS (Mapped = 0). Its S_
                ' columns are aliased to MIndName, MUnitName and MSGName so the caller reads the
                ' same column names as in the _IUSUM branch.
                If bDatabase Then
                    _SQLString = "Select Distinct S_I_N as MIndName,S_U_N as MUnitName,S_SG_N as MSGName,SrcDBName"
                    _SQLString = _SQLString & " From _IUS Where Mapped = 0"
                Else
                    ' MMap is compared with the quoted text '0'. Create_TempTableIUS creates MMap
                    ' in _IUSUM from a text literal.
                    _SQLString = "Select Distinct MIndName,MUnitName,MSGName,SrcDBName From _IUSUM Where MMap = '0'"
                End If

        End Select
        Return _SQLString
    End Function

    ''' <summary>
    ''' Lists, by readable names, the staged _Data rows that already exist in the main data table. A
    ''' row matches when Source_NId, Area_NId, TimePeriod_NId and IUSNId are all equal. Only sources
    ''' whose classification type is 'SR' are included. The Area, Subgroup_Vals,
    ''' Indicator_Classifications, Indicator and Unit table names carry mlngTbl_Suffix; the Data,
    ''' TimePeriod and Indicator_Unit_Subgroup names do not.
    ''' </summary>
    Public Function GetIMP_Log_DuplicateValues() As String
        _SQLString = "SELECT I.Indicator_Name,SG.Subgroup_Val,U.Unit_Name,A.Area_ID,T.TimePeriod," &
                     "S.IC_Name FROM " & TablePrefix & "Area" & mlngTbl_Suffix & " AS A INNER JOIN ((" &
                     TablePrefix & "Subgroup_Vals" & mlngTbl_Suffix & " AS SG INNER JOIN (((" & TablePrefix &
                     "Indicator_Unit_Subgroup AS IUS  INNER JOIN (" & TablePrefix & "TimePeriod AS T  INNER JOIN (" &
                     TablePrefix & "Indicator_Classifications" & mlngTbl_Suffix & " AS S  INNER JOIN " &
                     TablePrefix & "Data AS DT  ON S.IC_NId = DT.Source_NId) ON T.TimePeriod_NId = " &
                     "DT.TimePeriod_NId) ON IUS.IUSNId = DT.IUSNId) INNER JOIN " & TablePrefix & "Indicator" & mlngTbl_Suffix &
                     " AS I  ON IUS.Indicator_NId = I.Indicator_NId) INNER JOIN " & TablePrefix & "Unit" & mlngTbl_Suffix &
                     " AS U  ON IUS.Unit_NId = U.Unit_NId) ON SG.Subgroup_Val_NId = IUS.Subgroup_Val_NId) " &
                     "INNER JOIN _Data ON (DT.Source_NId = [_Data].Source_NId) AND (DT.Area_NId = [_Data].Area_NId) " &
                     "AND (DT.TimePeriod_NId = [_Data].TimePeriod_NId) AND (DT.IUSNId = [_Data].IUSNId)) ON " &
                     "A.Area_NId = DT.Area_NId WHERE (((S.IC_Type)='SR'))"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Counts staged rows for the import log. bSelect counts rows flagged _Updated = -1 by
    ''' Bulk_Update_Data, which already exist in the main table. Otherwise it counts rows with both
    ''' IUS and area resolved and not flagged. This is exactly the WHERE clause that
    ''' BulkInsert_DataBase inserts from.
    ''' </summary>
    Public Function GetIMP_Log_DataValues(ByVal bSelect As Boolean) As String
        If bSelect Then
            _SQLString = "Select Count(*) From _Data Where [_Updated] = -1"
        Else
            _SQLString = "Select Count(*) FROM _Data WHERE ( (IUSNId <> -1) AND (Area_NId <> -1) AND " &
                         "([_Updated] = 0))"
        End If

        Return _SQLString
    End Function

    ''' <summary>
    ''' Returns a count query chosen by iValue: 0 counts time periods, 1 counts 'SR' classification
    ''' rows whose IC_Parent_NID is not -1, and 2 counts main data rows.
    ''' </summary>
    Public Function IMP_Log_GetTimeSourceCount(ByVal iValue As Integer) As String
        Select Case iValue
            Case 0
                Return "Select Count(*) From " & TablePrefix & "Timeperiod"
            Case 1
                Return "Select Count(*) From " & TablePrefix & "Indicator_Classifications" & mlngTbl_Suffix &
                       " Where IC_Type = 'SR' and IC_Parent_NID<>-1"
            Case 2
                Return "Select Count(*) From " & TablePrefix & "Data"
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Deletes every main data row whose four key columns (TimePeriod, Source, Area and IUS NIds)
    ''' match a staged _Data row. These are the same join keys used by Bulk_Update and
    ''' Bulk_Update_Data.
    ''' </summary>
    Public Function Bulk_Delete() As String
        _SQLString = "Delete " & TablePrefix & "Data.* From " & TablePrefix & "Data INNER JOIN _Data ON (" & TablePrefix & "Data.TimePeriod_NId " _
                            & "= [_Data].TimePeriod_NId) AND (" & TablePrefix & "Data.Source_NId = [_Data].Source_NId) And " _
                            & "(" & TablePrefix & "Data.Area_NId = [_Data].Area_NId) AND (" & TablePrefix & "Data.IUSNId = [_Data].IUSNId)"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Overwrites Data_value in the main data table with the staged value, for every row matched on
    ''' the four key columns. Rows without a staged match are left untouched.
    ''' </summary>
    Public Function Bulk_Update() As String
        _SQLString = "UPDATE " & TablePrefix & "Data INNER JOIN _Data ON (" & TablePrefix & "Data.TimePeriod_NId " _
                            & "= [_Data].TimePeriod_NId) AND (" & TablePrefix & "Data.Source_NId = [_Data].Source_NId) And " _
                            & "(" & TablePrefix & "Data.Area_NId = [_Data].Area_NId) AND (" & TablePrefix & "Data.IUSNId = [_Data].IUSNId)" _
                            & "SET " & TablePrefix & "Data.Data_value =[_Data].Data_value"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Flags each staged _Data row that already has a main-table match by setting _Updated to -1. A
    ''' staged row is kept out of BulkInsert_DataBase and counted by GetIMP_Log_DataValues(True)
    ''' only after this flag is set.
    ''' </summary>
    Public Function Bulk_Update_Data() As String
        _SQLString = "UPDATE _Data INNER JOIN " & TablePrefix & "Data ON (" & TablePrefix & "Data.TimePeriod_NId " _
                            & "= [_Data].TimePeriod_NId) AND (" & TablePrefix & "Data.Source_NId = [_Data].Source_NId) And " _
                            & "(" & TablePrefix & "Data.Area_NId = [_Data].Area_NId) AND (" & TablePrefix & "Data.IUSNId = [_Data].IUSNId)" _
                            & "SET _Data._Updated = -1 "
        Return _SQLString
    End Function

    ''' <summary>
    ''' Copies the staged rows that are new into the main data table. Rows still holding -1 for
    ''' IUSNId or Area_NId, or already flagged by Bulk_Update_Data, are skipped. The column lists of
    ''' the INSERT and the SELECT must stay in the same order.
    ''' </summary>
    Public Function BulkInsert_DataBase() As String
        _SQLString = "INSERT INTO " & TablePrefix & "Data (IUSNId, TimePeriod_NId, Area_NId, Data_Value, Start_Date, End_Date, " _
                        & "Data_Denominator, FootNote_NId, Source_NId) " _
                        & " Select IUSNId, TimePeriod_NId, Area_NId, Data_Value, Start_Date, End_Date, Data_Denominator, " _
                        & "FootNote_NId, Source_NId FROM _Data WHERE ( (IUSNId <> -1) AND (Area_NId <> -1) AND ([_Updated] = 0)) "
        Return _SQLString
    End Function

    ''' <summary>
    ''' Resolves IUS ids by matching the indicator, unit and subgroup NIds against
    ''' Indicator_Unit_Subgroup. With bData, the IUSNId is written directly into _Data. Otherwise it
    ''' is stored in _IUSUM.MMap, so a non-zero MMap marks a resolved combination for
    ''' IUSMapped(True) and Update_DataIUSNid.
    ''' </summary>
    Public Function UpdateIUSUM_IUSNID(Optional ByVal bData As Boolean = False) As String
        If bData Then
            _SQLString = "UPDATE _Data AS TIUS INNER JOIN " & TablePrefix & "Indicator_Unit_Subgroup AS IUS ON " _
                & "(TIUS.Subgroup_Val_NId = IUS.Subgroup_Val_NId) AND (TIUS.Unit_NId = IUS.Unit_NId) AND (TIUS.Indicator_NId" _
                            & " = IUS.Indicator_NId) SET TIUS.IUSNid=IUS.IUSNId"
        Else
            _SQLString = "UPDATE _IUSUM AS TIUS INNER JOIN " & TablePrefix & "Indicator_Unit_Subgroup AS IUS ON " _
                & "(TIUS.Subgroup_Val_NId = IUS.Subgroup_Val_NId) AND (TIUS.Unit_NId = IUS.Unit_NId) AND (TIUS.Indicator_NId" _
                            & " = IUS.Indicator_NId) SET TIUS.MMap=IUS.IUSNId"
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' Copies the IUS id held in _IUSUM.MMap into every _Data row with the same indicator, unit and
    ''' subgroup names. The subgroup name is MSubName in _Data and MSGName in _IUSUM. _IUSUM rows
    ''' with any NId still Null are skipped; InsertIUSUM leaves these Null when given -1.
    ''' </summary>
    Public Function Update_DataIUSNid() As String
        _SQLString = "UPDATE _Data INNER JOIN _IUSUM ON ([_Data].MSubName = [_IUSUM].MSGName) AND " _
                        & "([_Data].MUnitName = [_IUSUM].MUnitName) AND ([_Data].MIndName = [_IUSUM].MIndName) " _
                        & "SET _Data.IUSNId = MMAP" _
                & " Where [_IUSUM].Indicator_NId Is Not Null " _
                    & " and  [_IUSUM].Unit_NId Is Not Null " _
                    & " and [_IUSUM].Subgroup_Val_NId Is Not Null"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Returns the indicators actually used by at least one main data row, each paired with the
    ''' IUSNId that uses it. DISTINCT removes repeats caused by many data rows sharing one IUS.
    ''' </summary>
    Public Function GetIndicator() As String
        _SQLString = "Select Distinct I.*,IUS.IUSNId  From " & TablePrefix & "Data D," & TablePrefix & _
                        "Indicator_Unit_Subgroup IUS," & TablePrefix & "Indicator" & mlngTbl_Suffix & " I " _
                        & "Where D.IUSNId = IUS.IUSNId and IUS.Indicator_Nid = I.Indicator_Nid"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Does the same as GetIndicator for units: it returns each unit referenced through an IUS that
    ''' has data rows, together with that IUSNId.
    ''' </summary>
    Public Function GetUnit() As String
        _SQLString = "Select Distinct U.*,IUS.IUSNId  From " & TablePrefix & "Data D," & TablePrefix & _
                "Indicator_Unit_Subgroup IUS," & TablePrefix & "Unit" & mlngTbl_Suffix & " U Where D.IUSNId = IUS.IUSNId " _
                & "and IUS.Unit_Nid = U.Unit_Nid"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Does the same as GetIndicator for subgroup values, joined through Subgroup_Val_Nid.
    ''' </summary>
    Public Function GetSubgroup() As String
        _SQLString = "Select Distinct SG.*,IUS.IUSNId  From " & TablePrefix & "Data D," & TablePrefix & _
                    "Indicator_Unit_Subgroup IUS," & TablePrefix & "SubGroup_Vals" & mlngTbl_Suffix & " SG Where D.IUSNId" _
                    & " = IUS.IUSNId and IUS.Subgroup_Val_Nid = SG.Subgroup_Val_Nid"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Returns each IUS row that at least one main data row refers to.
    ''' </summary>
    Public Function GetIUS() As String
        _SQLString = "Select Distinct IUS.*  From " & TablePrefix & "Data D," & TablePrefix & _
                    "Indicator_Unit_Subgroup IUS Where D.IUSNId = IUS.IUSNId "
        Return _SQLString
    End Function

    ''' <summary>
    ''' Delegates to Get_OnlyIUS_Names. bGid selects IDType.GIDs, so the three arguments are
    ''' compared as GIDs; otherwise they are compared as names.
    ''' </summary>
    Public Function CompareIUS(ByVal sIndicator As String, ByVal sUNIT As String, ByVal sSub As String, ByVal bGid As Boolean)
        Return Get_OnlyIUS_Names(sIndicator, sUNIT, sSub, If(bGid, IDType.GIDs, IDType.NAMEs))
    End Function

    ''' <summary>
    ''' Creates a work table with SELECT INTO. bForDBImp takes precedence over bTable. With
    ''' bForDBImp, WHERE 1=2 copies no rows, so _IUS is created empty, its column types set by the
    ''' literal placeholders ('' for text, 0 for numbers, false for Mapped).
    ''' </summary>
    Public Function Create_TempTableIUS(ByVal bTable As Boolean, ByVal bForDBImp As Boolean) As String
        If bForDBImp Then
            _SQLString = "Select 0 as S_IUS_NId, '' as S_I_GId, '' as S_U_GId, '' as S_SG_GId,  '' as S_I_N, '' as S_U_N, '' as S_SG_N, false as Mapped, 0 as M_IUS_NId, '' as M_I_N, '' as M_U_N, '' as M_SG_N,'' as SrcDBName " _
          & " Into _IUS From " & TablePrefix & "Indicator_Unit_Subgroup WHERE 1=2"
        Else
            ' Copies every IUS row and adds empty MIndName, MUnitName and MSGName columns.
            ' UpdateIUS and UpdateIUSUM fill these in later.
            _SQLString = "Select *, '' as MIndName, '' as MUnitName, '' as MSGName "
            If bTable Then
                _SQLString = _SQLString & " Into _IUS From " & TablePrefix & "Indicator_Unit_Subgroup"
            Else
                ' The _IUSUM form also adds MMap and SrcDBName from text literals, so MMap is a
                ' text column here. The other queries compare it with the quoted '0'.
                _SQLString = _SQLString & ", '' as MMap,'' as SrcDBName  Into  _IUSUM From " & TablePrefix & "Indicator_Unit_Subgroup"
            End If
        End If

        Return _SQLString
    End Function

    ''' <summary>
    ''' Fills one imported-name column of _IUS for every row sharing the given NId. iVal selects the
    ''' column: 0 for indicator, 1 for unit and 2 for subgroup.
    ''' </summary>
    Public Function UpdateIUS(ByVal sName As String, ByVal iId As Integer, ByVal iVal As Integer) As String
        _SQLString = "Update _IUS"
        Select Case iVal
            Case 0
                _SQLString = _SQLString & " set MIndName = '" & SqlText(sName) & "' Where Indicator_Nid = " & iId
            Case 1
                _SQLString = _SQLString & " set MUnitName = '" & SqlText(sName) & "' Where Unit_Nid = " & iId
            Case 2
                _SQLString = _SQLString & " set MSGName = '" & SqlText(sName) & "' Where Subgroup_Val_Nid = " & iId

        End Select

        Return _SQLString
    End Function

    ''' <summary>
    ''' Adds one unresolved combination (MMap 0) to _IUSUM. Each NId argument of -1 omits both its
    ''' column and its value, so that column keeps the table's default. For example,
    ''' ("A","B","C",7,,,"S") gives (MMap, MindName, MUnitName, MSgName,SrcDBName, Indicator_NId)
    ''' Values (0,'A','B','C','S', 7), with each text passed through SqlText.
    ''' </summary>
    Public Function InsertIUSUM(ByVal sIndName As String, ByVal sUnitname As String, ByVal sSubName As String, Optional ByVal iIndNId As Integer = -1,
                                Optional ByVal iUnitNId As Integer = -1, Optional ByVal iSGNId As Integer = -1,
                                Optional ByVal sSource As String = "") _
    As String
        _SQLString = "Insert Into _IUSUM (MMap, MindName, MUnitName, MSgName,SrcDBName"

        If iIndNId <> -1 Then
            _SQLString = _SQLString & ", Indicator_NId"
        End If
        If iUnitNId <> -1 Then
            _SQLString = _SQLString & ", Unit_NId"
        End If
        If iSGNId <> -1 Then
            _SQLString = _SQLString & ", Subgroup_Val_NId"
        End If

        _SQLString = _SQLString & ") "

        ' The five fixed values are appended first, in the same order as the fixed columns. The
        ' optional NIds must then follow in the same order as their columns above.
        _SQLString = _SQLString & " Values (0,'" & SqlText(sIndName) & "','" & SqlText(sUnitname) & "','" & SqlText(sSubName) & "','" & SqlText(sSource) & "'"
        If iIndNId <> -1 Then
            _SQLString = _SQLString & ", " & iIndNId
        End If
        If iUnitNId <> -1 Then
            _SQLString = _SQLString & ", " & iUnitNId
        End If
        If iSGNId <> -1 Then
            _SQLString = _SQLString & ", " & iSGNId
        End If
        _SQLString = _SQLString & ") "

        Return _SQLString
    End Function

    ''' <summary>
    ''' Looks up _IUSUM rows by the exact triple of imported names. Callers can use it to check
    ''' whether a combination is already staged before calling InsertIUSUM.
    ''' </summary>
    Public Function GetIUSFrom_IUSUM(ByVal sIndName As String, ByVal sUnitname As String, ByVal sSubName As String) As String
        _SQLString = "Select * From _IUSUM Where MindName = '" & SqlText(sIndName) & "' and MUnitName = '" & SqlText(sUnitname) & "' and" _
                    & " MSGName = '" & SqlText(sSubName) & "'"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Stores a resolved NId against every row carrying the given imported name. iVal selects
    ''' indicator (0), unit (1) or subgroup (2). bData switches the target from _IUSUM to _Data,
    ''' where the subgroup name column is MSubName instead of MSGName.
    ''' </summary>
    Public Function UpdateIUSUM(ByVal sName As String, ByVal iId As Integer, ByVal iVal As Integer, Optional ByVal bMmap As Boolean = True, Optional ByVal bData As Boolean = False) As String
        If bData Then
            _SQLString = "Update _Data set "
            Select Case iVal
                Case 0
                    _SQLString = _SQLString & " Indicator_Nid = " & iId & ""
                    _SQLString = _SQLString & " Where MIndName = '" & SqlText(sName) & "'"
                Case 1
                    _SQLString = _SQLString & " Unit_Nid = " & iId
                    _SQLString = _SQLString & " Where MUnitName = '" & SqlText(sName) & "'"
                Case 2
                    _SQLString = _SQLString & " Subgroup_Val_Nid = " & iId
                    _SQLString = _SQLString & " Where MSubName = '" & SqlText(sName) & "'"

            End Select
        Else
            _SQLString = "Update _IUSUM set "

            Select Case iVal
                Case 0
                    _SQLString = _SQLString & " Indicator_Nid = " & iId & ""
                    _SQLString = _SQLString & " Where MIndName = '" & SqlText(sName) & "'"
                Case 1
                    _SQLString = _SQLString & " Unit_Nid = " & iId
                    _SQLString = _SQLString & " Where MUnitName = '" & SqlText(sName) & "'"
                Case 2
                    _SQLString = _SQLString & " Subgroup_Val_Nid = " & iId
                    _SQLString = _SQLString & " Where MSGName = '" & SqlText(sName) & "'"

            End Select

        End If

        Return _SQLString
    End Function

    ''' <summary>
    ''' Lists the distinct staged combinations whose MMap is still '0', meaning no IUS id has been
    ''' stored yet, together with any NIds resolved so far.
    ''' </summary>
    Public Function IMP_GetIUSfromExcel()
        _SQLString = "Select distinct MIndName,MUnitName,MSGName,MMap,Indicator_NId,Unit_NId,Subgroup_Val_NId From _IUSUM " _
        & " Where MMAP = '0'"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Stores an IUS id in MMap for every _IUSUM row with the given name triple. The id is
    ''' concatenated unquoted into the statement.
    ''' </summary>
    Public Function UpdateIusMMAP(ByVal sindicator As String, ByVal sunit As String, ByVal sSubgroup As String, ByVal sIUSNid As String) As String
        _SQLString = "Update _IUSUM set MMap = " & sIUSNid
        _SQLString = _SQLString & " Where MIndNAme = '" & SqlText(sindicator) & "'"
        _SQLString = _SQLString & " and MUnitName = '" & SqlText(sunit) & "'"
        _SQLString = _SQLString & " and MSGName = '" & SqlText(sSubgroup) & "'"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Selects the _IUSUM rows where all three NIds are non-zero. UpdateIUSUM fills these NIds one
    ''' kind at a time.
    ''' </summary>
    Public Function GetlinkIUS() As String
        _SQLString = "Select * from _IUSUM Where Indicator_Nid <> 0  and Unit_NID  <> 0 and Subgroup_Val_Nid" _
            & " <> 0 "
        Return _SQLString
    End Function

    ''' <summary>
    ''' With bvalue set, this returns _IUS rows whose three imported names are all non-empty.
    ''' Otherwise the NOT form returns the rest. Under SQL null rules, a row with a Null name
    ''' matches neither form.
    ''' </summary>
    Public Function GetallIUS(Optional ByVal bvalue As Boolean = True) As String
        _SQLString = "Select * from _IUS Where "
        If bvalue Then
            _SQLString = _SQLString & "MIndName <> ''  and MUnitName  <> '' and MSGName" _
            & " <> '' "
        Else
            _SQLString = _SQLString & "Not(MIndName <> ''  and MUnitName  <> '' and MSGName" _
                        & " <> '' )"
        End If

        Return _SQLString
    End Function

    ''' <summary>
    ''' Lists distinct _IUSUM combinations. By default it returns those with an IUS id stored in
    ''' MMap; with False it returns those whose three NIds are all non-zero, whether or not MMap is
    ''' set.
    ''' </summary>
    Public Function IUSMapped(Optional ByVal bValue As Boolean = True) As String
        _SQLString = "Select distinct MIndName,MUnitName,MSGName,MMap,Indicator_NId,Unit_NId,Subgroup_Val_NId " _
                        & "from _IUSUM Where"
        If bValue Then
            _SQLString = _SQLString + "  MMAP <> '0' "
        Else
            _SQLString = _SQLString + " Indicator_Nid <> 0 and Unit_Nid  <> 0 and Subgroup_val_Nid <> 0 "
        End If

        Return _SQLString
    End Function

    ''' <summary>
    ''' Builds TEMP_IC_IUS from the mapped sources of one source database. Each source
    ''' classification link in lnk_IC_IUS is paired with the IUS id from gtempIUSMapped.Mapped,
    ''' aliased TIUS_IUSNID, and with the source's MNId. The local variable is used instead of
    ''' _SQLString, so the shared field keeps its previous statement.
    ''' </summary>
    Public Function CreateTempICIusTable(ByVal dDataBasePath As String) As String
        Dim sqlstring As String = String.Empty

        sqlstring = " SELECT S.IC_Name, L_ICIUS.IC_NId, L_ICIUS.IUSNId, L_ICIUS.RecommendedSource, S.MNId, TIUS.Mapped AS TIUS_IUSNID " _
                    & "  INTO TEMP_IC_IUS "
        sqlstring = sqlstring & " FROM gtempIUSMapped AS TIUS INNER JOIN (_Source AS S INNER JOIN lnk_IC_IUS AS L_ICIUS ON S.IC_NId = L_ICIUS.IC_NId) ON TIUS.IUSNID = L_ICIUS.IUSNId "
        sqlstring = sqlstring & " WHERE (((S.Mapped)=True   and  S.SrcDBName='" & SqlText(dDataBasePath) & "'));"

        Return sqlstring
    End Function

    ''' <summary>
    ''' Copies RecommendedSource from TEMP_IC_IUS into the classification-IUS links matched on MNId
    ''' and TIUS_IUSNID. TEMP_IC_IUS must already have been created by executing
    ''' CreateTempICIusTable's statement.
    ''' </summary>
    Public Function IMP_UpdateRecommendedSource() As String
        Dim sqlstring As String = String.Empty
        sqlstring = " UPDATE TEMP_IC_IUS INNER JOIN " & TablePrefix & "Indicator_Classifications_IUS AS IC_IUS " _
                    & "ON (TEMP_IC_IUS.MNId = IC_IUS.IC_NId) AND (TEMP_IC_IUS.TIUS_IUSNID = IC_IUS.IUSNId) SET "
        sqlstring = sqlstring & " IC_IUS.RecommendedSource = TEMP_IC_IUS.RecommendedSource "

        Return sqlstring
    End Function
End Class
