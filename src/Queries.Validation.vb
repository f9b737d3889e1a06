' Builds SELECT statements that check a database for problems. It finds records whose GID and name
' pair differ from a reference table, blank names, duplicate GIDs or names, and records unused by
' other tables. It also finds records lacking metadata, IUS rows without classification, and
' duplicate data rows. Like the rest of Queries, each method stores its text in _SQLString and
' returns it. Most table names come from a prefix and language code passed in, not from the class
' fields. Column names arrive as raw strings concatenated into the SQL. Validate_findDuplicateData
' must run before validate_displayRecMatchTOTempdata, which reads the TempData table it creates.
Partial Public Class Queries

    ''' <summary>
    ''' Returns source rows with sGlobalCol True whose NId is absent from the set of source rows
    ''' matching a reference row on both GID and name. Example: a source row with GID G1 and name Kg
    ''' is returned when the reference row with G1 is named Kilogram.
    ''' </summary>
    Public Function Validate_checkWithReg(ByVal sSrcTblName As String, ByVal sTrgTblName As String, ByVal sNIdCol As String, ByVal sNameCol As String, _
                                          ByVal sGIdCol As String, ByVal sGlobalCol As String, ByVal sGetCols As String, Optional ByVal bForIC As Boolean = False)
        _SQLString = "select " & sGetCols & "  from " & sSrcTblName

        _SQLString &= " where " & sNIdCol & " not in " & _
                    "(select src." & sNIdCol & " from " & sSrcTblName & " src  " & _
                    " inner join "
        ' With bForIC the name comparison uses Ic_Name converted by cstr on both sides, and
        ' sNameCol is not used.
        If bForIC = False Then
            _SQLString &= sTrgTblName & " reg on ( src." & sGIdCol & "= reg." & sGIdCol & _
                            " and src." & sNameCol & " =reg." & sNameCol & " )) and  "
        Else
            _SQLString &= sTrgTblName & " reg on ( src." & sGIdCol & "= reg." & sGIdCol & _
                         " and cstr(src.Ic_Name) = cstr(reg.Ic_name ))) and  "
        End If
        ' This filter sits in the outer query, which has no alias, so sGlobalCol must be a column
        ' of sSrcTblName.
        _SQLString &= sGlobalCol & " = True"


        Return _SQLString
    End Function
    ''' <summary>
    ''' Joins source to reference by name alone and keeps only source rows whose global flag is
    ''' False, i.e. non-global records whose name also exists in the reference table. Columns in
    ''' sGetCols present in both tables need the src. or reg. prefix.
    ''' </summary>
    Public Function Validate_checkWithRegGlobalFalse(ByVal sSrcTblName As String, ByVal sTrgTblName As String, _
                                                     ByVal sNameCol As String, ByVal sGlobalCol As String, ByVal sGetCols As String, Optional ByVal bForIc As Boolean = False)
        If bForIc = False Then
            _SQLString = "select " & sGetCols & " from " & sSrcTblName & " src  " & _
                                       " inner join  " & sTrgTblName & " reg on (src." & sNameCol & " =reg." & sNameCol & ")"
        Else
            _SQLString = "select " & sGetCols & " from " & sSrcTblName & " src  " & _
                                       " inner join  " & sTrgTblName & " reg on (cstr(src.IC_Name)  =cstr(reg.IC_name))"
        End If

        _SQLString &= " where (src." & sGlobalCol & " = False)  "
        ' For classifications, null and empty names are dropped so they cannot match each other.
        If bForIc Then _SQLString &= " and src.IC_Name is not null " & _
                                      "  and src.ic_name <>'' "
        Return _SQLString
    End Function
    ''' <summary>
    ''' Without bForIC both empty and null names count as blank; with bForIC only a null IC_name is
    ''' returned.
    ''' </summary>
    Public Function Validate_findRecords_BlankName(ByVal sSrcTblName As String, ByVal sNameCol As String, ByVal sGetCols As String, Optional ByVal bForIC As Boolean = False)
        If bForIC = False Then
            _SQLString = "select " & sGetCols & " from " & sSrcTblName & " where " & sNameCol & "='' or " & sNameCol & " is Null"
        Else
            _SQLString = "select " & sGetCols & " from " & sSrcTblName & " where  IC_name is Null"
        End If
        Return _SQLString
    End Function
    ''' <summary>
    ''' Returns each GID value that occurs more than once, one row per value rather than the rows
    ''' themselves. For example, three rows sharing G1 yield the single row G1.
    ''' </summary>
    Public Function Validate_findDupli_Gid(ByVal sSrcTblName As String, ByVal sGIdCol As String)
        _SQLString = "select " & sGIdCol & " from " & sSrcTblName & " group by " & _
                      sGIdCol & " having count(*)>1"
        Return _SQLString
    End Function
    Public Function Validate_findDupli_Name(ByVal sSrcTblName As String, ByVal sNameCol As String)
        _SQLString = "select " & sNameCol & " from " & sSrcTblName & " group by " & _
                        sNameCol & " having count(*)>1"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Lists source rows whose NId never appears in sMainTbl. If that column in sMainTbl holds a
    ''' NULL, NOT IN matches nothing and the result is empty.
    ''' </summary>
    Public Function Validate_findUnusedRecords(ByVal sSrcTblName As String, ByVal sMainTbl As String, ByVal sNIDCol As String, _
                        ByVal sGetCols As String)
        _SQLString = " select " & sGetCols & " from " & sSrcTblName & " where " & sNIDCol & "  not in(select distinct " & sNIDCol
        _SQLString &= " from " & sMainTbl & ") "
        Return _SQLString
    End Function
    ''' <summary>
    ''' Lists subgroup values where none of the age, location, sex or others columns holds a nonzero
    ''' value, counting null as zero.
    ''' </summary>
    Public Function Validate_findUnusedSubgroup_Val(ByVal sSrcTblName As String)
        _SQLString = "select Subgroup_Val as 'Subgroup Val'  from " & sSrcTblName & _
        "  where (subgroup_val_age =0 or subgroup_val_age is null) and (subgroup_val_location=0 or subgroup_val_location is null) and (subgroup_val_sex =0 or subgroup_val_sex is null) and (subgroup_val_others=0 or subgroup_val_others is null)"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Finds time periods that no Data row refers to; both tables take only the prefix.
    ''' </summary>
    Public Function Validate_TimePeriodNotInData(ByVal sTblPrefix As String)
        _SQLString = "Select TimePeriod from " & sTblPrefix & "TimePeriod where TimePeriod_NId not in (select distinct TimePeriod_NID  from " & sTblPrefix & "Data ) "
        Return _SQLString
    End Function
    ''' <summary>
    ''' Lists area levels whose name is null or empty, from the language-specific Area_level table.
    ''' </summary>
    Public Function validate_findBlankArealvl(ByVal sTblPrefix As String, ByVal slngCode As String)
        _SQLString = "Select Area_Level from " & sTblPrefix & "Area_level" & slngCode & " where area_level_name is null or area_level_name =''"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Lists areas with no row in area_map.
    ''' </summary>
    Public Function validate_FindAreaNotAssWMap(ByVal sTblPrefix As String, ByVal slngCode As String)
        _SQLString = "select Area_ID,Area_Name from  " & sTblPrefix & "Area" & slngCode & "  where area_nid not in(select distinct area_nid from   " & sTblPrefix & "area_map)"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Only sources (ic_type 'SR') are checked. instr returns 0 when the name has no underscore, so
    ''' "ABC" is listed while "ABC_X" passes, as is any null name.
    ''' </summary>
    Public Function validate_NotValidSource(ByVal sTblPrefix As String, ByVal slngCode As String)
        _SQLString = "SELECT IC_Name as 'Source Name' ,IC_Gid as 'Source GID' FROM " & sTblPrefix & "Indicator_Classifications" & slngCode & "    where (instr(ic_name,'_') = 0  or ic_name is null )  and ic_type ='SR' "
        Return _SQLString
    End Function
    ''' <summary>
    ''' Lists source classifications whose IC_Nid is never used as Source_Nid in Data.
    ''' </summary>
    Public Function Validate_SourceNotInData(ByVal sTblPrefix As String, ByVal slngCode As String)
        _SQLString = "Select IC_Name as 'Source Name' , IC_Gid As 'Source GID' from " & sTblPrefix & "Indicator_Classifications" & slngCode & "  where IC_Nid not in (select distinct Source_Nid from " & sTblPrefix & "Data )  and ic_type='sr' "
        Return _SQLString
    End Function

    ''' <summary>
    ''' Element_XSLT holds metadata for several kinds of element, told apart by element_Type. 'A'
    ''' selects area rows here, and the records returned have no such row.
    ''' </summary>
    Public Function Validate_AreaMetadata(ByVal sTblPrefix As String, ByVal slngCode As String)
        _SQLString = "Select Area_ID, Area_Name, Area_GID  from  " & sTblPrefix & "Area" & slngCode & " where Area_NID not in ( select Element_Nid from " & sTblPrefix & "Element_XSLT where element_Type='A' ) "
        Return _SQLString
    End Function
    ''' <summary>
    ''' Same metadata check for indicators, using element_Type 'I'.
    ''' </summary>
    Public Function Validate_IndicatorMetadata(ByVal sTblPrefix As String, ByVal slngCode As String)
        _SQLString = "Select Indicator_Name, Indicator_GID  from  " & sTblPrefix & "Indicator" & slngCode & " where Indicator_NID not in ( select Element_Nid from " & sTblPrefix & "Element_XSLT where element_Type='I' ) "
        Return _SQLString
    End Function
    ''' <summary>
    ''' Same metadata check for sources, using element_Type 'S' and limited to IC_Type 'SR'.
    ''' </summary>
    Public Function Validate_SourceMetadata(ByVal sTblPrefix As String, ByVal slngCode As String)
        _SQLString = "Select IC_Name as 'Source Name', IC_GID  as 'Source GID'  from  " & sTblPrefix & "Indicator_Classifications" & slngCode & " where IC_NID not in ( select Element_Nid from " & sTblPrefix & "Element_XSLT where element_Type='S' ) and IC_Type= 'SR' "
        Return _SQLString
    End Function

    Public Function Validate_TotalRecords(ByVal sSrcTblName As String)
        _SQLString = "Select count(*) as 'Total Records' from " & sSrcTblName

        Return _SQLString
    End Function

    ''' <summary>
    ''' Lists, by name, the IUS combinations whose IUSNId has no row in
    ''' Indicator_Classifications_IUS. The inner joins also drop IUS rows whose indicator, unit or
    ''' subgroup is missing from the language tables.
    ''' </summary>
    Public Function Validate_findUnMatchedIUS(ByVal sTblPrefix As String, ByVal slngCode As String)
        _SQLString = " SELECT I.Indicator_Name,U.Unit_Name,S.Subgroup_Val  FROM (( " & sTblPrefix & "Indicator_Unit_Subgroup IUS INNER JOIN " & sTblPrefix & "Indicator" & slngCode & " I ON "
        _SQLString &= " IUS.Indicator_NId = I.Indicator_NId) INNER JOIN " & sTblPrefix & "Subgroup_Vals" & slngCode & " S ON  "
        _SQLString &= "IUS.Subgroup_Val_NId = S.Subgroup_Val_NId) INNER JOIN  " & sTblPrefix & "Unit" & slngCode & " U ON IUS.Unit_NId = U.Unit_NId "
        _SQLString &= " where IUS.IUSNID not in (Select distinct IUSNID from " & sTblPrefix & "Indicator_Classifications_IUS ) "
        Return _SQLString
    End Function

    ''' <summary>
    ''' Writes one row per data key (IUS, time period, area, source) that occurs more than once into
    ''' TempData. SELECT ... INTO needs TempData to be absent beforehand.
    ''' </summary>
    Public Function Validate_findDuplicateData(ByVal sTblprefix)
        _SQLString = "SELECT iusnid, TimePeriod_nid,  Area_Nid, source_nid into TempData  from " & sTblprefix & "data group by iusnid, TimePeriod_nid,Area_Nid, source_nid having count(*)>1 "
        Return _SQLString
    End Function
    ''' <summary>
    ''' Returns the code of the language flagged as default.
    ''' </summary>
    Public Function Validate_FindDefaultLngCode(ByVal sTblprefix)
        _SQLString = "Select language_code from " & sTblprefix & "Language where Language_Default =True"
        Return _SQLString
    End Function


    ''' <summary>
    ''' Joins each TempData key back to readable names. Example: the key (IUS 4, time 2, area 7,
    ''' source 3) becomes one row naming its indicator, unit, subgroup, period, area and source.
    ''' Inner joins drop any key whose area, period, IUS or source has no match.
    ''' </summary>
    Public Function validate_displayRecMatchTOTempdata(ByVal sTblPrefix As String, ByVal lngCode As String)

        _SQLString = "SELECT I.Indicator_Name, U.Unit_Name, S.Subgroup_Val as Subgroup, T.TimePeriod , A.Area_Name, IC.IC_Name as Source"
        _SQLString &= " FROM ((( " & sTblPrefix & "Unit" & lngCode & " U INNER JOIN (((tempDATA INNER JOIN " & sTblPrefix & "Area" & lngCode & " A ON tempDATA.Area_Nid = A.Area_NId) "
        _SQLString &= " INNER JOIN " & sTblPrefix & "TimePeriod T ON tempDATA.TimePeriod_nid = T.TimePeriod_NId) INNER JOIN "
        _SQLString &= sTblPrefix & "Indicator_Unit_Subgroup IUS ON tempDATA.iusnid = IUS.IUSNId) ON U.Unit_NId = IUS.Unit_NId) "
        _SQLString &= " INNER JOIN " & sTblPrefix & "Subgroup_Vals" & lngCode & " S ON IUS.Subgroup_Val_NId = S.Subgroup_Val_NId) "
        _SQLString &= " INNER JOIN " & sTblPrefix & "Indicator" & lngCode & " I ON  IUS.Indicator_NId = I.Indicator_NId)  "
        _SQLString &= " INNER JOIN " & sTblPrefix & "Indicator_Classifications" & lngCode & "  IC ON tempDATA.source_nid = IC.IC_NId"

        Return _SQLString

    End Function

    ''' <summary>
    ''' Lists IUS combinations whose IUSNId is not among the M_IUS_NId values of the working table
    ''' _IUS. The IS NOT NULL filter is needed because a single null in the NOT IN list would make
    ''' every comparison unknown and return nothing.
    ''' </summary>
    Public Function Validate_IUS(ByVal sTblPrefix As String, ByVal lngCode As String)
        _SQLString = " SELECT I.Indicator_Name,I.Indicator_GID , U.UNIT_NAME, U.Unit_GID, S.SUBGROUP_VAL  , S.Subgroup_Val_Gid "
        _SQLString &= " FROM (( " & sTblPrefix & "Indicator_Unit_Subgroup AS IUS INNER JOIN " & sTblPrefix & "INDICATOR" & lngCode & " AS I ON IUS.Indicator_NId = I.Indicator_NId) INNER JOIN  "
        _SQLString &= sTblPrefix & "Subgroup_Vals" & lngCode & " AS S ON IUS.Subgroup_Val_NId = S.Subgroup_Val_NId) INNER JOIN " & sTblPrefix & "Unit" & lngCode & " AS U ON IUS.Unit_NId = U.Unit_NId  "
        _SQLString &= " WHERE (((IUS.IUSNId) Not In (SELECT DISTINCT M_IUS_NId  FROM  _IUS  WHERE M_IUS_NID IS NOT NULL))) "
        Return _SQLString
    End Function

End Class
