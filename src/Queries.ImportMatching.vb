Partial Public Class Queries

    Public Function GetArea() As String
        _SQLString = "Select Distinct A.*  From " & TablePrefix & "Data D," & TablePrefix & "Area" & mlngTbl_Suffix & " A Where D.Area_Nid = A.Area_NId"
        Return _SQLString
    End Function

    '  ADO FIXES - 04/10/2007

    Public Function CompareArea(ByVal sArea As String, ByVal bArea As Boolean) As String
        _SQLString = "Select *  From _Area A "
        If bArea = True Then
            _SQLString = _SQLString & " Where A.Area_id = '" & SqlText(sArea) & "'"
        End If
        If bArea = False Then
            _SQLString = _SQLString & " Where A.Area_Nid = " & CInt(sArea)
        End If
        Return _SQLString
    End Function

    Public Function UpdateArea(ByVal iAreaTargetNID As Integer, Optional ByVal sAreaName As String = "", Optional ByVal sAreaID As String = "") As String
        _SQLString = "Update _Area Set "
        If sAreaName.Length <> 0 Then
            _SQLString = _SQLString & " MName = '" & SqlText(sAreaName) & "'"
        End If
        If sAreaID.Length <> 0 Then
            If sAreaName.Length <> 0 Then _SQLString = _SQLString & ","
            _SQLString = _SQLString & " MNID = '" & SqlText(sAreaID) & "'"
        End If
        _SQLString = _SQLString & " Where Area_Nid = " & iAreaTargetNID
        Return _SQLString

    End Function

    Public Function InsertBlankTable(Optional ByVal sAreaName As String = "", Optional ByVal sAreaID As String = "", Optional ByVal sAreaNid As String = "") As String
        _SQLString = "Insert Into _AreaUM (MMap,Area_Name"
        If sAreaID.Length <> 0 Then
            _SQLString = _SQLString & ",Area_id"
        End If
        _SQLString = _SQLString & " )" & "Values (0,'" & SqlText(sAreaName) & "'"
        If sAreaID.Length <> 0 Then
            _SQLString = _SQLString & ",'" & SqlText(sAreaID) & "'"
        End If
        _SQLString = _SQLString & ")"
        Return _SQLString

    End Function


    ''' <summary>
    ''' Import GOQI - 07/29/2009 - Return IUS not Mapped from _IUSUM
    ''' </summary>
    Public Function GetIUStoImport(ByVal sIndicator As String, ByVal sUnit As String, ByVal sSubgroup As String)
        _SQLString = " Select * From _IUSUM Where MIndName = '" & SqlText(sIndicator) & "' and MUnitName = '" & SqlText(sUnit) & "' and MSGName = '" & SqlText(sSubgroup) & "'"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Create Insert/Update for _Data table
    ''' </summary>
    ''' <param name="eQueryType">QueryType.Insert or QueryType.Update</param>
    ''' <param name="sIndicatorname">_Data.Indicator_NId</param>
    ''' <param name="sUnitName">_Data.Unit_NId</param>
    ''' <param name="sSGName">_Data.SubgroupVal_NId</param>
    ''' <param name="sTimeid">_Data.TimePeriod_Nid</param>
    ''' <param name="sTime">_Data.TimeName</param>
    ''' <param name="sAreaid">_Data.Area_Nid</param>
    ''' <param name="sArea">_Data.AreaName</param>
    ''' <param name="sSourceid">_Data.Source_Nid</param>
    ''' <param name="sSource">_Data.Source</param>
    ''' <param name="sData">_Data.DataValue</param>
    ''' <param name="sDenominator">_Data.DataDenominator</param>
    ''' <param name="sFootnotes">_Data.Footnotes_Nid</param>
    ''' <param name="sIUSnid">_IUS.IUSNId</param>
    ''' <returns>String</returns>
    ''' <remarks>
    ''' Bug 941: modified on 29-03-2010
    ''' </remarks>
    Public Function Import_Save_Data(ByVal eQueryType As QueryType, ByVal sIndicatorname As String, ByVal sUnitName As String, ByVal sSGName As String, ByVal iInd_Nid As Integer, ByVal iUnit_Nid As Integer, ByVal iSub_Nid As Integer, Optional ByVal sTimeid As String = "", Optional ByVal sTime As String = "", Optional ByVal sAreaid As String = "", Optional ByVal sArea As String = "", Optional ByVal sSourceid As String = "", Optional ByVal sSource As String = "", Optional ByVal sData As String = "", Optional ByVal sDenominator As String = "", Optional ByVal sFootnotes As String = "", Optional ByVal sIUSnid As String = "") As String
        Dim sSQL As String

        ' Only QueryType.Insert and QueryType.Update assign sSQL. For any other value sSQL is
        ' never set, so the function returns Nothing.
        If eQueryType = QueryType.Insert Then
            ' There are fourteen fixed columns. Area_NId, Data_Denominator and Footnote_Nid are
            ' appended only when their arguments are non-empty. The value list further down
            ' appends them under the same tests and in the same order, so any change here must be
            ' mirrored there or columns and values will no longer line up.
            sSQL = "Insert Into _Data(MIndName,MUnitName,MSubName,AreaName,Timename,Timeperiod_Nid,Source,Source_Nid,IUSNId,Data_Value, _Updated,Indicator_NId,Unit_NId,Subgroup_Val_NId"
            If sAreaid.Length <> 0 Then
                sSQL = sSQL & ",Area_NId"
            End If
            If sDenominator.Length <> 0 Then
                sSQL = sSQL & ",Data_Denominator"
            End If
            If sFootnotes.Length <> 0 Then
                sSQL = sSQL & ",Footnote_Nid)"
            Else
                sSQL = sSQL & ")"
            End If
            ' An empty sIUSnid is written as -1, and _Updated is always 0. TimePeriod_Nid and
            ' Source_Nid are passed as quoted text. For example, with empty area, denominator and
            ' footnote arguments and the three NIds 5, 3 and 7, the statement ends with
            ' "',0,5,3,7)".
            sSQL = sSQL & " Values('" & SqlText(sIndicatorname) & "','" & SqlText(sUnitName) & "','" & SqlText(sSGName) & "','" & SqlText(sArea) & "','" & SqlText(sTime) & "','" & SqlText(sTimeid) & "','" & SqlText(sSource) & "','" & SqlText(sSourceid) & "'," & IIf(sIUSnid.Length = 0, -1, sIUSnid) & ",'" & SqlText(sData) & "',0," & iInd_Nid & "," & iUnit_Nid & "," & iSub_Nid
            If sAreaid.Length <> 0 Then
                sSQL = sSQL & ",'" & SqlText(sAreaid) & "'"
            End If
            If sDenominator.Length <> 0 Then
                sSQL = sSQL & ",'" & SqlText(sDenominator) & "'"
            End If
            If sFootnotes.Length <> 0 Then
                sSQL = sSQL & ",'" & SqlText(sFootnotes) & "')"
            Else
                sSQL = sSQL & ")"
            End If
        ElseIf eQueryType = QueryType.Update Then
            ' sIUSnid is placed unquoted and goes to every _Data row that has the three given
            ' names, not to a single record.
            sSQL = "Update _Data Set IUSNid = " & sIUSnid

            sSQL = sSQL & " Where MindName = '" & SqlText(sIndicatorname) & "' and MunitName = '" & SqlText(sUnitName) & "' and MSubName = '" & SqlText(sSGName) & "'"
        End If
        Return sSQL

    End Function

    '  ADO FIXES - 04/10/2007

    ''' <summary>
    ''' Create queries for Update Duplicate data- _data table
    ''' </summary>
    Public Function IMP_CheckUpdate_Duplicate_Data(ByVal sIndicatorNAme As String, ByVal sUnitName As String, ByVal sSubgroupName As String, ByVal sAreaName As String, ByVal sTimeId As String, ByVal sSOurceid As String, Optional ByVal sData As String = "", Optional ByVal sFootnoteID As String = "", Optional ByVal sDenominator As String = "", Optional ByVal bCheck As Boolean = True) As String
        ' bCheck True returns a lookup of the matching Data_NId values. False returns an update of
        ' the same rows. Both branches build the same WHERE clause on six keys and must stay
        ' identical so that the update hits exactly what the check found.
        If bCheck = True Then
            ' sTimeId and sSOurceid are inserted unquoted, so they must be numeric text for the
            ' comparison to run.
            _SQLString = "Select Data_NId From _Data Where " & " MIndName ='" & SqlText(sIndicatorNAme) & "' AND MUnitName = '" & SqlText(sUnitName) & "' AND MSubName = '" & SqlText(sSubgroupName) & "' AND TimePeriod_NId = " & sTimeId & " AND " & " Source_NId = " & sSOurceid & " AND AreaName = '" & SqlText(sAreaName) & "'"
            Return _SQLString
        Else
            ' Data_Value is always overwritten, even with an empty sData. The denominator and
            ' footnote are changed only when supplied, and CInt raises an error if either is
            ' non-numeric.
            _SQLString = "Update _Data Set Data_Value = '" & SqlText(sData) & "'"
            If sDenominator.Length <> 0 Then
                _SQLString = _SQLString & ",Data_Denominator = " & CInt(sDenominator)
            End If
            If sFootnoteID.Length <> 0 Then
                _SQLString = _SQLString & ",FootNote_NId = " & CInt(sFootnoteID)
            End If
            _SQLString = _SQLString & " Where MIndName ='" & SqlText(sIndicatorNAme) & "' AND MUnitName = '" & SqlText(sUnitName) & "' AND MSubName = '" & SqlText(sSubgroupName) & "' AND TimePeriod_NId = " & sTimeId & " AND " & " Source_NId = " & sSOurceid & " AND AreaName = '" & SqlText(sAreaName) & "'"
            Return _SQLString
        End If

    End Function

    Public Function UpdateDataArea(ByVal sAreaName As String, ByVal sAreaNid As String) As String
        ' Every _data row with this AreaName receives the same Area_nid. sAreaNid is inserted
        ' unquoted, so it must be numeric text.
        _SQLString = "Update _data set Area_nid = " & sAreaNid & " Where AreaName = '" & SqlText(sAreaName) & "'"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Returns the query for the distinct IUSNId and Source_NId of the data table
    ''' </summary>
    ''' <returns>String</returns>
    Public Function Getvaluesfromdatatable() As String
        ' -1 is the IUSNId that Import_Save_Data writes when no IUS NId is given, so such rows are
        ' excluded. Each remaining IUS and source pair is returned once.
        _SQLString = " Select Distinct IUSNId,Source_NId From _Data Where IUSNId <> -1 and Area_Nid <> -1 "
        Return _SQLString
    End Function
    ''' <summary>
    ''' It will return the string value for dropping tables
    ''' </summary>
    ''' <param name="sTable_Name">table name</param>
    ''' <returns>sting value for drop table</returns>
    ''' <remarks>
    ''' Modified - Jan 29 2008 - to get table name for drop table
    ''' </remarks>
    Public Function Droptable(ByVal sTable_Name As String) As String
        ' The short codes map to fixed table names. Any code not listed returns only the leading
        ' "Drop Table " text with no table named.
        _SQLString = "Drop Table "
        Select Case sTable_Name
            Case "IND"
                _SQLString = _SQLString & "_Indicator "
            Case "UNIT"
                _SQLString = _SQLString & "_Unit "
            Case "SUB"
                _SQLString = _SQLString & "_Subgroup "
            Case "AREA"
                _SQLString = _SQLString & "_Area "
            Case "IUS"
                _SQLString = _SQLString & "_IUS "
            Case "DATA"
                _SQLString = _SQLString & "_Data "
            Case "INDUM"
                _SQLString = _SQLString & "_IndicatorUM "
            Case "UNITUM"
                _SQLString = _SQLString & "_UnitUM "
            Case "SUBUM"
                _SQLString = _SQLString & "_SubgroupUM "
            Case "AREAUM"
                _SQLString = _SQLString & "_AreaUM "
            Case "IUSUM"
                _SQLString = _SQLString & "_IUSUM "
            Case "FN"
                _SQLString = _SQLString & "_Footnote "
            Case "TIME"
                _SQLString = _SQLString & "_TimePeriod "
            Case "SOURCE"
                _SQLString = _SQLString & "_Source "
            Case "DIUS"
                ' Unlike the other cases, this name has no leading underscore.
                _SQLString = _SQLString & "gtempIUSMapped"
        End Select
        Return _SQLString
    End Function

    Public Function IMP_UpdateMatch_DB(ByVal sFor As String, ByVal sLnkTbl As String, Optional ByVal bForAreaGID As Boolean = False) As String
        ' Each branch overwrites the shared _SQLString field. For an sFor value not listed, the
        ' field is not reassigned, and whatever query an earlier call left there is returned.
        If sFor = "IND" Then
            ' The temp table is joined to the linked table sLnkTbl on GId. The linked row's name,
            ' GId and NId are copied into MName, MGId and MNId, which marks the temp row as
            ' matched.
            _SQLString = "UPDATE _Indicator" & " INNER JOIN " & sLnkTbl & " LI" & " ON [_Indicator].Indicator_GId = LI.Indicator_GId " & " SET _Indicator.MName=LI.Indicator_Name, _Indicator.MGId=LI.Indicator_GId, " & " _Indicator.MNId=LI.Indicator_NId"
        ElseIf sFor = "UNIT" Then
            _SQLString = "UPDATE _Unit" & " INNER JOIN " & sLnkTbl & " LI" & " ON [_Unit].Unit_GId = LI.Unit_GId " & " SET _Unit.MName=LI.Unit_Name, _Unit.MGId = LI.Unit_GId, " & " _Unit.MNId=LI.Unit_NId"
        ElseIf sFor = "SG" Then
            _SQLString = "UPDATE _Subgroup" & " INNER JOIN " & sLnkTbl & " LI" & " ON [_Subgroup].Subgroup_Val_GId = LI.Subgroup_Val_GId " & " SET _Subgroup.MName=LI.Subgroup_Val, _Subgroup.MGId = LI.Subgroup_Val_GId, " & " _Subgroup.MNId=LI.Subgroup_Val_NId"
        ElseIf sFor = "AREA" Then
            ' bForAreaGID chooses the join key. Areas are matched on Area_GId when it is True and
            ' on Area_Id otherwise. The same switch appears in IMP_InsertUnmatch_DB and
            ' IMP_UpdateUnmatchMatch_DB, and all three should be called with the same value.
            If bForAreaGID = True Then
                _SQLString = "UPDATE _Area" & " INNER JOIN " & sLnkTbl & " LI" & " ON [_Area].Area_GId = LI.Area_GId "
            Else
                _SQLString = "UPDATE _Area" & " INNER JOIN " & sLnkTbl & " LI" & " ON [_Area].Area_Id = LI.Area_Id "
            End If
            _SQLString = _SQLString & " SET _Area.MName=LI.Area_Name, _Area.MGId = LI.Area_GId, " & " _Area.MNId=LI.Area_NId"
        ElseIf sFor = "IUS" Then
            ' This branch ignores sLnkTbl. It resolves each _IUS row to an IUSNId through three
            ' nested joins, requiring the indicator, unit and subgroup GIds to match one
            ' indicator-unit-subgroup row, and then sets Mapped True.
            _SQLString = "UPDATE _IUS INNER JOIN (" & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & " AS Avl_SG " & " INNER JOIN (" & msTblPrefix & "Unit" & mlngTbl_Suffix & " AS Avl_U " & " INNER JOIN (" & msTblPrefix & "Indicator" & mlngTbl_Suffix & " AS Avl_I " & " INNER JOIN " & msTblPrefix & "Indicator_Unit_Subgroup AS Avl_IUS" & " ON Avl_I.Indicator_NId = Avl_IUS.Indicator_NId) " & " ON Avl_U.Unit_NId = Avl_IUS.Unit_NId)" & " ON Avl_SG.Subgroup_Val_NId = Avl_IUS.Subgroup_Val_NId)" & " ON  ([_IUS].S_I_GId = Avl_I.Indicator_GId)" & " AND ([_IUS].S_U_GId = Avl_U.Unit_GId) " & " AND ([_IUS].S_SG_GId = Avl_SG.Subgroup_Val_GId)" & " SET [_IUS].M_IUS_NId = Avl_IUS.IUSNId, [_IUS].Mapped = True"

        End If
        Return _SQLString
    End Function

    Public Function IMP_InsertUnmatch_DB(ByVal sFor As String, ByVal sLnkTbl As String, Optional ByVal sDBName As String = "", Optional ByVal bTemplate As Boolean = False, Optional ByVal sLng As String = "", Optional ByVal bForAreaGID As Boolean = False) As String
        ' sLng is used only by the FOOTNOTE template branch. When it is empty, it falls back to
        ' the shared table suffix.
        If sLng.Length = 0 Then sLng = mlngTbl_Suffix
        If sFor = "IND" Then
            ' The NOT IN subquery skips GIds already in _IndicatorUM, so repeating the call adds
            ' no duplicate rows. DB_Src_NId receives the source table's NId, and MMap starts at 0.
            _SQLString = "INSERT INTO _IndicatorUM (Indicator_Name, Indicator_GId, DB_Src_NId, MMap)" & "SELECT Indicator_Name, Indicator_GId, Indicator_NId, 0 as MMap " & "FROM " & sLnkTbl & " LI" & " WHERE LI.Indicator_GId not in (Select Indicator_GId FROM _IndicatorUM) "
        ElseIf sFor = "UNIT" Then
            _SQLString = "INSERT INTO _UnitUM (Unit_Name, Unit_GId, DB_Src_NId, MMap)" & "SELECT Unit_Name, Unit_GId, Unit_NId, 0 as MMap " & "FROM " & sLnkTbl & " LI" & " WHERE LI.Unit_GId not in (Select Unit_GId FROM _UnitUM) "
        ElseIf sFor = "SG" Then
            _SQLString = "INSERT INTO _SubgroupUM (Subgroup_Val, Subgroup_Val_GId, DB_Src_NId, MMap)" & "SELECT Subgroup_Val, Subgroup_Val_GId, Subgroup_Val_NId, 0 as MMap " & "FROM " & sLnkTbl & " LI" & " WHERE LI.Subgroup_Val_GId not in (Select Subgroup_Val_GId FROM _SubgroupUM) "
        ElseIf sFor = "AREA" Then
            ' The area branch also copies Area_Id and Area_Level. Its duplicate check uses
            ' Area_GId or Area_Id according to bForAreaGID.
            _SQLString = "INSERT INTO _AreaUM (Area_Name, Area_GId, DB_Src_NId, MMap,Area_Id,Area_Level)" & "SELECT Area_Name, Area_GId, Area_NId, 0 as MMap, Area_Id, Area_Level "
            If bForAreaGID = True Then
                _SQLString = _SQLString & " FROM " & sLnkTbl & " LI" & " WHERE LI.Area_GId not in (Select Area_GId FROM _AreaUM) "
            Else
                _SQLString = _SQLString & " FROM " & sLnkTbl & " LI" & " WHERE LI.Area_Id not in (Select Area_Id FROM _AreaUM) "
            End If
        ElseIf sFor = "TIME" Then
            If bTemplate = True Then
                ' With bTemplate the direction reverses. Only time periods still flagged unmapped
                ' in _TimePeriod are inserted into the prefixed target table.
                _SQLString = "INSERT INTO " & msTblPrefix & "TimePeriod (TimePeriod) " & " SELECT TimePeriod FROM _TimePeriod T WHERE T.Mapped=False"

            Else
                ' This copies every time period from sLnkTbl with Mapped False and the source name
                ' sDBName. It has no duplicate check, unlike the UM branches above.
                _SQLString = "INSERT INTO _TimePeriod (TimePeriod_NId, TimePeriod, SrcDBName, Mapped) " & " SELECT TimePeriod_NId, TimePeriod, '" & SqlText(sDBName) & "' as SrcDBName, " & "False as Mapped FROM " & sLnkTbl
            End If
        ElseIf sFor = "SRC" Then
            If bTemplate = True Then
                ' This case returns a SELECT of unmapped source names rather than an insert, and
                ' leaves the function early.
                _SQLString = " SELECT IC_Name FROM _Source WHERE Mapped=False"
                Return _SQLString
            Else
                ' Only classification rows of type SR whose parent NId is not -1 are imported as
                ' sources.
                _SQLString = "INSERT INTO _Source (IC_NId, IC_Name, SrcDBName, Mapped) " & " SELECT IC_NId, IC_Name, '" & SqlText(sDBName) & "' as SrcDBName, " & "False as Mapped " & " FROM " & sLnkTbl & " WHERE IC_Type='SR' AND IC_Parent_NId <>-1"
            End If
        ElseIf sFor = "IUS" Then
            ' This uses the fixed tables lnk_Ind, lnk_IUS, lnk_SG and lnk_Unit instead of sLnkTbl.
            ' It stores each combination's source GIds and names with Mapped False, and has no
            ' duplicate filter.
            _SQLString = "INSERT INTO _IUS (S_I_GId, S_U_GId, S_SG_GId, S_I_N, S_U_N, S_SG_N, Mapped,SrcDBName) " & "SELECT l_I.Indicator_GId, l_U.Unit_GId, l_SG.Subgroup_Val_GId, l_I.Indicator_Name, l_U.Unit_Name, l_SG.Subgroup_Val, False as Mapped,'" & SqlText(sDBName) & "'" & " FROM ((lnk_Ind AS l_I INNER JOIN lnk_IUS AS l_IUS" & " ON l_I.Indicator_NId = l_IUS.Indicator_NId)" & " INNER JOIN lnk_SG AS l_SG " & " ON l_IUS.Subgroup_Val_NId = l_SG.Subgroup_Val_NId)" & " INNER JOIN lnk_Unit AS l_U" & " ON l_IUS.Unit_NId = l_U.Unit_NId"
        ElseIf sFor = "FOOTNOTE" Then
            If bTemplate = True Then
                _SQLString = "INSERT INTO " & msTblPrefix & "FootNote" & sLng & " (Footnote) " & " SELECT FootNote FROM _FootNote T WHERE T.Mapped=False"

            Else
                ' Footnote rows with NId -1 are left out of the copy.
                _SQLString = "INSERT INTO _FootNote (FootNote_NId, FootNote, SrcDBName, Mapped) " & " SELECT FootNote_NId, FootNote, '" & SqlText(sDBName) & "' as SrcDBName, " & "False as Mapped FROM " & sLnkTbl & " Where Footnote_Nid <> -1"
            End If
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' This runs after the temp tables have been matched. Any UM row whose GId (or Area_Id) now
    ''' exists in the corresponding temp table gets Mapped true and MMap 1.
    ''' IMP_DeleteUnmatchMatch_DB then removes those rows, so this call must come first.
    ''' </summary>
    Public Function IMP_UpdateUnmatchMatch_DB(ByVal sFor As String, Optional ByVal bForAreaGID As Boolean = False) As String
        If sFor = "IND" Then
            _SQLString = "UPDATE _IndicatorUM" & " INNER JOIN _Indicator AS I ON " & " [_IndicatorUM].Indicator_GId = I.Indicator_GId" & " SET _IndicatorUM.Mapped=true, _IndicatorUM.MMap=1"

        ElseIf sFor = "UNIT" Then
            _SQLString = "UPDATE _UnitUM" & " INNER JOIN _Unit AS U ON " & " [_UnitUM].Unit_GId = U.Unit_GId" & " SET _UnitUM.Mapped=true, _UnitUM.MMap=1"

        ElseIf sFor = "SG" Then
            _SQLString = "UPDATE _SubgroupUM" & " INNER JOIN _Subgroup AS SG ON " & " [_SubgroupUM].Subgroup_Val_GId = SG.Subgroup_Val_GId" & " SET _SubgroupUM.Mapped=true, _SubgroupUM.MMap=1"
        ElseIf sFor = "AREA" Then
            If bForAreaGID = True Then
                _SQLString = "UPDATE _AreaUM" & " INNER JOIN _Area AS A ON [_AreaUM].Area_GId = A.Area_GId" & " SET _AreaUM.Mapped=true, _AreaUM.MMap=1"
            Else
                _SQLString = "UPDATE _AreaUM" & " INNER JOIN _Area AS A ON [_AreaUM].Area_Id = A.Area_Id" & " SET _AreaUM.Mapped=true, _AreaUM.MMap=1"
            End If
        ElseIf sFor = "TIME" Then
            ' Time periods are matched to the target table by their text value. The target NId is
            ' stored in MNId so that imported data can be renumbered.
            _SQLString = "UPDATE _TimePeriod INNER JOIN " & msTblPrefix & "TimePeriod AS TP ON  [_TimePeriod].TimePeriod = " & "TP.TimePeriod SET _TimePeriod.Mapped=true, " & "_TimePeriod.MNId=TP.TimePeriod_NId "
        ElseIf sFor = "SRC" Then
            ' CStr on both sides forces a text comparison of the classification names. On a match,
            ' Mapped is set and the target IC_NId is stored in MNId.
            _SQLString = "UPDATE _Source" & " INNER JOIN " & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & " AS TP ON " & " cstr([_Source].IC_Name) = cstr(TP.IC_Name)" & " SET _Source.Mapped=true, _Source.MNId=TP.IC_NId "
        ElseIf sFor = "FOOTNOTE" Then
            _SQLString = "UPDATE _FootNote" & " INNER JOIN " & msTblPrefix & "FootNote" & mlngTbl_Suffix & " AS TP ON " & " cstr([_FootNote].FootNote)= cstr(TP.FootNote)" & " SET _FootNote.Mapped=true, _FootNote.MNId=TP.FootNote_NId "
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' Only the four UM tables are handled here. After the update above, this leaves just the
    ''' records that still have no match. Any other sFor returns the previous shared query text
    ''' unchanged.
    ''' </summary>
    Public Function IMP_DeleteUnmatchMatch_DB(ByVal sFor As String) As String
        If sFor = "IND" Then
            _SQLString = "DELETE FROM _IndicatorUM WHERE mapped=true"

        ElseIf sFor = "UNIT" Then
            _SQLString = "DELETE FROM _UnitUM WHERE mapped=true"

        ElseIf sFor = "SG" Then
            _SQLString = "DELETE FROM _SubgroupUM WHERE mapped=true"
        ElseIf sFor = "AREA" Then
            _SQLString = "DELETE FROM _AreaUM WHERE mapped=true"
        End If
        Return _SQLString
    End Function

    Public Function IMP_UpadateIUS(ByVal sFor As String, ByVal sGid As String, ByVal sMapTo As String) As String
        ' One dimension's mapped-to name is set on every _IUS row sharing the given source GId.
        ' Any other sFor value returns just "UPDATE _IUS ".
        _SQLString = "UPDATE _IUS "
        Select Case sFor
            Case "IND"
                _SQLString = _SQLString & " SET _IUS.M_I_N = '" & SqlText(sMapTo) & "' " & "Where [_IUS].S_I_GId  = '" & SqlText(sGid) & "'"
            Case "UNIT"
                _SQLString = _SQLString & " SET _IUS.M_U_N = '" & SqlText(sMapTo) & "' " & "Where [_IUS].S_U_GId  = '" & SqlText(sGid) & "'"
            Case "SG"
                _SQLString = _SQLString & " SET _IUS.M_SG_N = '" & SqlText(sMapTo) & "' " & "Where [_IUS].S_SG_GId  = '" & SqlText(sGid) & "'"

        End Select
        Return _SQLString
    End Function


    Public Function IMP_Update_MAP_IUS()
        ' This resolves each _IUS row to a target IUSNid by joining on the mapped names M_I_N,
        ' M_U_N and M_SG_N. Those names come from IMP_Update_MatchedIUS or IMP_UpadateIUS, so one
        ' of those must run first. Mapped = -1 is the Jet value for True, and rows whose three
        ' names do not all match stay unmapped.
        _SQLString = "UPDATE _IUS INNER JOIN (" & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & " INNER JOIN " & "(" & msTblPrefix & "Unit" & mlngTbl_Suffix & " INNER JOIN " & "(" & msTblPrefix & "Indicator" & mlngTbl_Suffix & " INNER JOIN " & msTblPrefix & "Indicator_Unit_Subgroup ON " & " " & msTblPrefix & "Indicator" & mlngTbl_Suffix & ".Indicator_NId = " & msTblPrefix & "Indicator_Unit_Subgroup.Indicator_NId) ON " & " " & msTblPrefix & "Unit" & mlngTbl_Suffix & ".Unit_NId = " & msTblPrefix & "Indicator_Unit_Subgroup.Unit_NId) ON" & " " & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & ".Subgroup_Val_NId = " & msTblPrefix & "Indicator_Unit_Subgroup.Subgroup_Val_NId)" & " ON ([_IUS].M_SG_N = " & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & ".Subgroup_Val)" & " AND ([_IUS].M_U_N = " & msTblPrefix & "Unit" & mlngTbl_Suffix & ".Unit_Name)" & " AND ([_IUS].M_I_N = " & msTblPrefix & "Indicator" & mlngTbl_Suffix & ".Indicator_Name)" & " SET _IUS.M_IUS_Nid = " & msTblPrefix & "Indicator_Unit_Subgroup.IUSNid,_IUS.Mapped = -1"
        Return _SQLString

    End Function

    Public Function IMP_Update_MatchedIUS(ByVal sfor As String) As String
        Select Case sfor
            Case "IND"
                ' The name is filled from the target indicator table when the source GId exists
                ' there. The UNIT and SG cases do the same for their own dimension.
                _SQLString = "UPDATE _IUS" & " INNER JOIN  " & msTblPrefix & "Indicator" & mlngTbl_Suffix & " LI" & " ON [_IUS].S_I_GId = LI.Indicator_GId " & " SET _IUS.M_I_N=LI.Indicator_Name"
            Case "UNIT"
                _SQLString = "UPDATE _IUS INNER JOIN " & msTblPrefix & "Unit" & mlngTbl_Suffix & " LI" & " ON [_IUS].S_U_GId = LI.Unit_GId " & " SET _IUS.M_U_N=LI.Unit_Name"
            Case "SG"
                _SQLString = "UPDATE _IUS" & " INNER JOIN " & msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & " LI" & " ON [_IUS].S_SG_GId = LI.Subgroup_Val_GId " & " SET _IUS.M_SG_N=LI.Subgroup_Val"
        End Select
        Return _SQLString
    End Function
    Public Function IMP_GetIUSfromDB()
        ' Mapped = 0 selects rows that the name and GId joins above did not resolve. Each distinct
        ' combination of source names and GIds is returned once for manual handling.
        _SQLString = "Select distinct S_I_N,S_U_N,S_SG_N,S_I_Gid,S_U_Gid,S_SG_Gid From _IUS " & " Where Mapped = 0"
        Return _SQLString
    End Function
    Public Function IMP_Update_IUS_Unmatched(ByVal sIGid As String, ByVal sUGid As String, ByVal sSGGid As String, ByVal iIUSNid As Integer) As String
        ' All three GIds must match, so only rows of that exact combination get the chosen IUS NId
        ' and are flagged mapped with -1.
        _SQLString = "UPDATE _IUS " & "SET [_IUS].M_IUS_NID=" & iIUSNid & ", [_IUS].Mapped = -1 " & " Where [_IUS].S_I_GId =  '" & SqlText(sIGid) & "' And [_IUS].S_U_GId = '" & SqlText(sUGid) & "' And [_IUS].S_SG_Gid = '" & SqlText(sSGGid) & "'"
        Return _SQLString
    End Function

End Class
