' Builds SQL statements for an import that matches records from one database against another.
' First, SELECT ... INTO copies source tables into underscore-prefixed working tables that carry
' extra mapping columns. Later statements look up, update and clear rows in those working tables.
' Each method writes its statement into the shared _SQLString field and returns it, so a caller
' must use the text before the next call overwrites it. Table names join TablePrefix with
' mlngTbl_Suffix, except Data, Indicator_Unit_Subgroup and TimePeriod, which take only the prefix.
' Callers pick a table by a short code such as "IND", "UNIT" or "SUB"; a code not listed returns
' only the opening fragment of the statement.
Partial Public Class Queries
  

    ''' <summary>
    ''' Copies every Data row into _Data and adds empty text columns for the matched names. It also
    ''' adds zero-valued _Updated, Indicator_NId, Unit_NId and Subgroup_Val_NId columns; the literal
    ''' in each position sets whether the new column is text or numeric.
    ''' </summary>
    Public Function Create_TempDataTable() As String

        'create a temp table data tbl for mapping record of differnet db
        _SQLString = "Select *, '' as MIndName, '' as MUnitName, '' as MSubName,'' as AreaName, '' as TimeName, '' as Source, 0 as _Updated , " & _
        " 0 as Indicator_NId, 0 as Unit_NId, 0 as Subgroup_Val_NId  Into  _Data  From " & TablePrefix & "Data"
       
        Return _SQLString

    End Function
    
    ''' <summary>
    ''' SELECT ... INTO creates the working table, so that table must not already exist when the
    ''' returned statement runs.
    ''' </summary>
    Public Function Create_TempTable(ByVal sTable_Name As String) As String 'create a united table 
        _SQLString = "Select *, '' as MNId, '' as MName, '' as MGid Into "
        Select Case sTable_Name
            
            ' IND, UNIT, SUB, AREA and IUS append to the prefix built above, so their copies gain
            ' the text columns MNId, MName and MGid.
            Case "IND"
                _SQLString &= "_Indicator  From " & TablePrefix & "Indicator" & mlngTbl_Suffix & ""
                
            Case "UNIT"
                _SQLString &= "_Unit From " & TablePrefix & "Unit" & mlngTbl_Suffix & ""
                
            Case "SUB"
                _SQLString &= "_Subgroup From " & TablePrefix & "Subgroup_Vals" & mlngTbl_Suffix & ""
               

            Case "AREA"
                _SQLString &= "_Area From " & TablePrefix & "Area" & mlngTbl_Suffix & ""
                
            Case "IUS"
                ' Indicator_Unit_Subgroup takes no language suffix, unlike the tables it links.
                _SQLString &= "_IUS From " & TablePrefix & "Indicator_Unit_Subgroup"
                
            Case "TIME"
                ' TIME, SRC and FOOTNOTE replace the whole string rather than appending. Their
                ' copies therefore get a numeric MNId, a boolean Mapped and SrcDBName instead of
                ' MName and MGid.
                _SQLString = "SELECT *, 0 as MNId, False as Mapped, '' as SrcDBName INTO _TimePeriod FROM " & TablePrefix & "TimePeriod"
            Case "SRC"
                _SQLString = "SELECT *, 0 as MNId, False as Mapped, '' as SrcDBName INTO _Source  FROM " & TablePrefix & "Indicator_Classifications" & mlngTbl_Suffix
            Case "FOOTNOTE"
                ' WHERE 1=2 matches no row, so _Footnote gets the columns of the Footnote table
                ' and starts empty.
                _SQLString = "SELECT *, 0 as MNId, False as Mapped, '' as SrcDBName INTO _Footnote  FROM " & TablePrefix & "Footnote" & mlngTbl_Suffix & " WHERE 1=2"
        End Select
        Return _SQLString
    End Function


    ''' <summary>
    ''' Builds a SELECT ... INTO that writes into a table named with a UM suffix, for example
    ''' _UnitUM for "UNIT". It adds the columns MMap, MMapto, DB_Src_NId, Mapped and SrcDBName; only
    ''' IND, UNIT, SUB, AREA and IUS are handled.
    ''' </summary>
    Public Function Create_TempBlankTable(ByVal sTable_Name As String) As String

        'create a blank temp table to save unmatch record of differnet db

        _SQLString = "Select *, 0 as MMap ,'' as MMapto, '' as DB_Src_NId, 0 as Mapped, '' as SrcDBName  INTO "

        Select Case sTable_Name
            Case "IND"
                _SQLString &= "_IndicatorUM  From " & TablePrefix & "Indicator" & mlngTbl_Suffix & ""
            Case "UNIT"
                _SQLString &= "_UnitUM From " & TablePrefix & "Unit" & mlngTbl_Suffix & ""
            Case "SUB"
                _SQLString &= "_SubgroupUM From " & TablePrefix & "Subgroup_Vals" & mlngTbl_Suffix & ""
            Case "AREA"
                _SQLString &= "_AreaUM From " & TablePrefix & "Area" & mlngTbl_Suffix & ""
            Case "IUS"
                _SQLString &= "_IUSUM From " & TablePrefix & "Indicator_Unit_Subgroup"
               
        End Select
        Return _SQLString

    End Function
    ''' <summary>
    ''' sTable is concatenated unquoted, so it must be a plain table name. Example:
    ''' ClearValues("_Unit", True) gives "Delete From _Unit Where MName = ''", which removes the
    ''' rows that InsertTable left with its default empty name; with bwhere False every row goes.
    ''' </summary>
    Public Function ClearValues(ByVal sTable As String, Optional ByVal bwhere As Boolean = False) As String
        'used for delete the empty value from the database 
        _SQLString = "Delete From " & sTable
        If bwhere = True Then
            _SQLString &= " Where MName = ''"
        End If
        Return _SQLString
    End Function
    Public Function GetPresent_IUSID(ByVal sIUS As String, ByVal iVal As Integer) As String

        'Used to get the other database ids to compare the nid with the other db and get ius

        _SQLString = "Select I.* From "
        ' Each case joins the chosen table with Indicator_Unit_Subgroup, so only records used by
        ' at least one IUS row come back. There is no DISTINCT, so a record appears once per IUS
        ' row that uses it. Cases 2 and 3 replace the string and use their own alias.
        Select Case iVal
            Case 1
                _SQLString &= TablePrefix & "Indicator" & mlngTbl_Suffix & " I," & TablePrefix & "Indicator_Unit_Subgroup IUS Where I.Indicator_Nid = IUS.Indicator_Nid "
            Case 2
                _SQLString = "Select U.* From " & TablePrefix & "Unit" & mlngTbl_Suffix & " U, " & TablePrefix & "Indicator_Unit_Subgroup IUS Where U.Unit_Nid = IUS.Unit_Nid "
            Case 3
                _SQLString = "Select SG.* From " & TablePrefix & "Subgroup_Vals" & mlngTbl_Suffix & " SG, " & TablePrefix & "Indicator_Unit_Subgroup IUS Where SG.Subgroup_Val_Nid = IUS.Subgroup_Val_Nid "
        End Select
        Return _SQLString

    End Function
    
    Public Function CheckValuesExists(ByVal sNid As String, ByVal sTable As String, Optional ByVal iGuid As Integer = 0) As String

        'For general purposes check if match value present in temp table or not based on GID/Name .......

        _SQLString = "Select Distinct * From "
        ' iGuid selects the match column: 0 for NId, 1 for GID, 2 for name. For 0, sNid is
        ' inserted unquoted and must be numeric text, so ("12", "IND") gives "Select Distinct *
        ' From _Indicator I Where I.Indicator_Nid = 12". For 1 and 2 the value is passed through
        ' SqlText and quoted.
        Select Case iGuid
            Case 0
                Select Case sTable
                Case "IND"
                    _SQLString &= "_Indicator I Where I.Indicator_Nid = " & sNid
                Case "UNIT"
                    _SQLString &= "_Unit U Where U.Unit_Nid = " & sNid
                Case "SUB"
                    _SQLString &= "_Subgroup S Where S.Subgroup_Val_Nid = " & sNid
                End Select
            Case 1
                Select Case sTable
                    Case "IND"
                        _SQLString &= "_Indicator I Where I.Indicator_Gid = '" & SqlText(sNid) & "'"
                    Case "UNIT"
                        _SQLString &= "_Unit U Where U.Unit_Gid = '" & SqlText(sNid) & "'"
                    Case "SUB"
                        _SQLString &= "_Subgroup S Where S.Subgroup_Val_Gid = '" & SqlText(sNid) & "'"
                End Select
            Case 2
                Select Case sTable
                    Case "IND"
                        _SQLString &= "_Indicator I Where I.Indicator_Name = '" & SqlText(sNid) & "'"
                    Case "UNIT"
                        _SQLString &= "_Unit U Where U.Unit_Name = '" & SqlText(sNid) & "'"
                    Case "SUB"
                        _SQLString &= "_Subgroup S Where S.Subgroup_Val = '" & SqlText(sNid) & "'"
                End Select
        End Select

        Return _SQLString
    End Function
    ''' <summary>
    ''' Returns the IUSNId of IUS rows whose indicator, unit and subgroup GIDs all equal the three
    ''' arguments; an empty result means no such combination exists. The joins are nested in
    ''' parentheses, one pair per extra join.
    ''' </summary>
    Public Function CheckIUSValuesExistsbyGid(ByVal sIndicator_Gid As String, ByVal sUnit_Gid As String, ByVal sSubGroup_Gid As String) As String
        'For links Update check if IUS present with same GID or not for a match value based on GID/Name .......
        _SQLString = "SELECT IUS.IUSNId FROM (("
        _SQLString &= TablePrefix & "Indicator_Unit_Subgroup AS IUS INNER JOIN "
        _SQLString &= TablePrefix & "Indicator" & mlngTbl_Suffix & " AS I  ON IUS.Indicator_NId = I.Indicator_NId) INNER JOIN "
        _SQLString &= TablePrefix & "Unit" & mlngTbl_Suffix & " AS U ON IUS.Unit_NId = U.Unit_NId) INNER JOIN "
        _SQLString &= TablePrefix & "Subgroup_Vals" & mlngTbl_Suffix & " AS S ON IUS.Subgroup_Val_NId = S.Subgroup_Val_NId "
        _SQLString &= "Where I.Indicator_GId = '" & SqlText(sIndicator_Gid) & "' and U.Unit_GId = '" & SqlText(sUnit_Gid) & "' and S.Subgroup_Val_GId ='" & SqlText(sSubGroup_Gid) & "'"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Same check as above but by name, against the working table _IUS, so the MIndName, MUnitName
    ''' and MSGName columns must exist there when the statement runs.
    ''' </summary>
    Public Function CheckIUSValuesExists(ByVal sIndName As String, ByVal sUnitName As String, ByVal sSGName As String) As String

        'For links Update check if IUS present with same GID or not for a match value based on GID/Name .......

        _SQLString = "Select IUSNId From _IUS "
        _SQLString &= " Where MIndName = '" & SqlText(sIndName) & "'  AND MUnitName = '" & SqlText(sUnitName) & "'  AND MSGName = '" & SqlText(sSGName) & "' "

        Return _SQLString

    End Function

    ''' <summary>
    ''' Builds an UPDATE, not an insert, that writes match data into the working table row whose
    ''' source NId equals sTargetNid. MName is always set, even to an empty string. Example: ("5",
    ''' "UNIT", "9", "G1", "Kg") gives "Update _Unit set MName = 'Kg',MNId = 9,MGId = 'G1' Where
    ''' Unit_Nid = 5", with the texts passed through SqlText.
    ''' </summary>
    Public Function InsertTable(ByVal sTargetNid As String, ByVal sTablename As String, Optional ByVal sNID As String = "", Optional ByVal sGid As String = "", Optional ByVal sName As String = "")
        _SQLString = "Update "
        Select Case sTablename
            Case "IND"
                _SQLString &= "_Indicator "
            Case "UNIT"
                _SQLString &= "_Unit "
            Case "SUB"
                _SQLString &= "_Subgroup "
        End Select
        _SQLString &= "set MName = '" & SqlText(sName) & "'"
        ' CInt raises an exception when sNID is not numeric text; an empty sNID or sGid leaves
        ' that column out of the SET list.
        If sNID.Length <> 0 Then _SQLString &= ",MNId = " & CInt(sNID)
        If sGid.Length <> 0 Then _SQLString &= ",MGId = '" & SqlText(sGid) & "'"
        Select Case sTablename
            Case "IND"
                _SQLString &= " Where Indicator_Nid = " & sTargetNid
            Case "UNIT"
                _SQLString &= " Where Unit_Nid = " & sTargetNid
            Case "SUB"
                _SQLString &= " Where Subgroup_Val_Nid = " & sTargetNid
        End Select
        Return _SQLString
    End Function

    
End Class
