Option Strict Off
Option Explicit On

Partial Public Class Queries

    ''' <summary>
    ''' Returns the DELETE for an Area_Map or layer table chosen by eTableType. No return type is
    ''' declared, so with Option Strict Off the string comes back as Object. sNId is spliced in as
    ''' text; for the two layer cases it may be a comma-separated list. If eTableType matches no
    ''' branch, _SQLString is not reassigned, and the statement from the previous call is returned.
    ''' </summary>
    Public Function DB_Delete_Area_Map_Layer(ByVal eTableType As TableType, ByVal sNId As String, Optional ByVal iNID2 As Integer = -1)
        If eTableType = Queries.TableType.AREA_MAP Then
            ' Removes only the area's non-feature map rows. AREA_MAP_ALLAREAS removes all of them,
            ' and AREA_MAP_FEAT removes only those of the feature type given in iNID2.
            _SQLString = "DELETE * FROM [" & msTblPrefix & "Area_Map] Where Area_NID=" & sNId & " AND Feature_Layer=false"
        ElseIf eTableType = Queries.TableType.AREA_MAP_ALLAREAS Then
            _SQLString = "DELETE * FROM [" & msTblPrefix & "Area_Map] Where Area_NID=" & sNId
        ElseIf eTableType = Queries.TableType.AREA_MAP_FEAT Then
            _SQLString = "DELETE * FROM [" & msTblPrefix & "Area_Map] Where Area_NID=" & sNId & " AND Feature_Type_NId=" & iNID2
        ElseIf eTableType = Queries.TableType.AREA_MAP_LAYER Then
            _SQLString = "DELETE * FROM [" & msTblPrefix & "Area_Map_Layer] Where Layer_NID in (" & sNId & ")"
        ElseIf eTableType = Queries.TableType.AREA_MAP_METADATA Then
            _SQLString = "DELETE * FROM [" & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & "] Where Layer_NID in (" & sNId & ")"
        End If
        Return _SQLString
    End Function

    Public Function DB_Delete_Area_Feature(ByVal iAreaNId As Integer, ByVal iFeatNId As Integer)
        ' Deletes the area's map rows for one feature type. With a single integer, the IN list
        ' holds one value.
        _SQLString = "DELETE * FROM [" & msTblPrefix & "Area_Map] Where Feature_Type_NId in (" & iFeatNId & ") AND Area_NID=" & iAreaNId
        Return _SQLString
    End Function
    Public Function DB_Delete_Area_Map(ByVal iAreaNId As Integer, ByVal iLayerNId As Integer)
        ' Deletes the one link between an area and a layer, leaving the layer and its metadata
        ' rows in place.
        _SQLString = "DELETE * FROM [" & msTblPrefix & "Area_Map] Where Layer_NId  = " & iLayerNId & " AND Area_NID=" & iAreaNId
        Return _SQLString
    End Function

    ''' <summary>
    ''' Builds the query by assigning to the function name. An ElementType outside I, A, S and IC
    ''' returns Nothing. The A form reads metadata by layer id directly, whereas Get_Metadata_Info
    ''' in the other partial file starts from an area id and goes through Area_Map.
    ''' </summary>
    Public Function GetMetadataInfo(ByVal ElementType As String, ByVal ElementNId As String) As String
        Select Case ElementType
            Case "I"
                GetMetadataInfo = "SELECT I.Indicator_Info "
                GetMetadataInfo += " FROM " & msTblPrefix & "Indicator" & mlngTbl_Suffix & " I "
                GetMetadataInfo += " WHERE  I.Indicator_NId=" & ElementNId
            Case "A"
                GetMetadataInfo = "SELECT AMM.Metadata_Text "
                GetMetadataInfo += " FROM " & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & " AMM "
                GetMetadataInfo += " WHERE AMM.Layer_NId= " & ElementNId
            Case "S"
                ' S reads only classification rows of type SR. IC reads any classification and
                ' also returns its name.
                GetMetadataInfo = "SELECT IC.IC_Info "
                GetMetadataInfo += " FROM " & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & " IC "
                GetMetadataInfo += " WHERE IC.IC_TYPE='SR' AND IC.IC_NId=" & ElementNId
            Case "IC"
                GetMetadataInfo = "SELECT IC.IC_Info,IC.IC_Name "
                GetMetadataInfo += " FROM " & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & " IC "
                GetMetadataInfo += " WHERE IC.IC_NId=" & ElementNId
        End Select
    End Function

    ''' <summary>
    ''' Writes sXml into the same column, under the same key, that GetMetadataInfo reads for each
    ''' element type. A read and a write with the same type and id therefore touch the same row.
    ''' </summary>
    Public Function UpdateMetadataInfo(ByVal iElementNId As Integer, ByVal sElementType As String, ByVal sXml As String) As String
        Select Case sElementType
            Case "I"
                UpdateMetadataInfo = "UPDATE [" & msTblPrefix & "Indicator" & mlngTbl_Suffix & "]  SET Indicator_Info = '" & SqlText(sXml) & "' WHERE  Indicator_NId=" & iElementNId
            Case "A"
                UpdateMetadataInfo = "UPDATE [" & msTblPrefix & "Area_Map_Metadata" & mlngTbl_Suffix & "]  SET Metadata_Text = '" & SqlText(sXml) & "' WHERE  Layer_NId=" & iElementNId
            Case "S"
                UpdateMetadataInfo = "UPDATE [" & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "]  SET IC_Info = '" & SqlText(sXml) & "' WHERE  IC_TYPE='SR' AND IC_NId=" & iElementNId
            Case "IC"
                UpdateMetadataInfo = "UPDATE [" & msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & "]  SET IC_Info = '" & SqlText(sXml) & "' WHERE IC_NId=" & iElementNId
        End Select
    End Function

    Public Function InsertElementXslt(ByVal iElementNId As Integer, ByVal sElementType As String, ByVal iXsltNId As Integer) As String
        ' Element_XSLT links an element to an XSLT by element id plus type code. UpdateElementXslt
        ' and DeleteElementXslt find the link by that same pair, and the XSLT queries join it to
        ' the XSLT table.
        InsertElementXslt = "INSERT INTO [" & msTblPrefix & "Element_XSLT]  (Element_NId,Element_Type,XSLT_NId) VALUES (" & iElementNId & ",'" & SqlText(sElementType) & "'," & iXsltNId & ")"
    End Function

    Public Function UpdateElementXslt(ByVal iElementNId As Integer, ByVal sElementType As String, ByVal iXsltNId As Integer) As String
        UpdateElementXslt = "UPDATE [" & msTblPrefix & "Element_XSLT]  SET XSLT_NId = " & iXsltNId & " WHERE  Element_NId=" & iElementNId & " AND Element_Type = '" & SqlText(sElementType) & "'"
    End Function

    Public Function DeleteElementXslt(ByVal iElementNId As Integer, ByVal sElementType As String) As String
        DeleteElementXslt = "DELETE * FROM [" & msTblPrefix & "Element_XSLT]  WHERE  Element_NId=" & iElementNId & " AND Element_Type = '" & SqlText(sElementType) & "'"
    End Function

    Public Function GetXSLT(ByVal ElementType As String, ByVal ElementNId As String) As String
        ' Runs the same query as Get_XSLT, but the type code is used exactly as passed, with no
        ' translation from information types.
        GetXSLT = "SELECT X.XSLT_NId, X.XSLT_Text, X.XSLT_File "
        GetXSLT += "FROM " & msTblPrefix & "Element_XSLT EX, " & msTblPrefix & "XSLT X"
        GetXSLT += " WHERE EX.XSLT_NId = X.XSLT_NId AND  EX.Element_NId=" & ElementNId & " AND EX.Element_Type='" & SqlText(ElementType) & "'"
    End Function

    Public Function GetXSLT(Optional ByVal FileName As String = "") As String
        GetXSLT = "SELECT XSLT_NId, XSLT_Text, XSLT_File FROM " & msTblPrefix & "XSLT "
        ' Trim is used only for the emptiness test; the untrimmed FileName goes into the filter. A
        ' blank name returns every XSLT row.
        If (FileName.Trim() <> "") Then
            GetXSLT += " WHERE XSLT_File='" & SqlText(FileName) & "'"
        End If
    End Function

    Public Function InsertXslt(ByVal sXsl As String, ByVal FileName As String) As String
        InsertXslt = "INSERT INTO [" & msTblPrefix & "XSLT] (XSLT_Text, XSLT_File) VALUES ('" & SqlText(sXsl) & "','" & SqlText(FileName) & "')"
    End Function

    Public Function UpdateXslt(ByVal sXsl As String, ByVal FileName As String) As String
        ' Rows are found by XSLT_File, so every row with that file name receives the new text.
        UpdateXslt = "UPDATE [" & msTblPrefix & "XSLT] SET XSLT_Text='" & SqlText(sXsl) & "' WHERE XSLT_File='" & SqlText(FileName) & "'"
    End Function

    Public Function Import_Prefix() As String
        ' Reads the prefix of the row flagged as default. -1 is how Access stores a True Yes/No
        ' value.
        _SQLString = "SELECT DB_Available_Databases.AvlDB_Prefix " & _
                    "  FROM DB_Available_Databases Where DB_Available_Databases.AvlDB_Default= -1 "
        Return _SQLString
    End Function

    Public Function GetDefaultLanguages(Optional ByVal sTBLPrefix As String = "", Optional ByVal bGetAllColumns As Boolean = False) As String
        ' An empty sTBLPrefix falls back to msTblPrefix. The table name is bracketed only in the
        ' all-columns form.
        If sTBLPrefix.Length = 0 Then
            sTBLPrefix = msTblPrefix
        End If
        If bGetAllColumns Then
            _SQLString = "Select * from [" & sTBLPrefix & "Language]"
        Else
            _SQLString = "Select Language_Name, Language_Code, Language_Default from " & sTBLPrefix & "Language"
        End If

        Return _SQLString
    End Function

    Public Function get_child_nodes_IndicatorClassification(ByVal lng_code As String, ByVal parentID As Integer, Optional ByVal sClassificationType As String = "") As String
        _SQLString = ""
        _SQLString = "SELECT IC_NID ,IC_NAME  FROM "
        ' Lists the direct children of parentID that have non-empty names. Each optional filter
        ' ends in AND, so the parent condition always closes the WHERE clause. The type is
        ' upper-cased, so "sc" filters on 'SC'.
        _SQLString += msTblPrefix & "INDICATOR_CLASSIFICATIONS" & mlngTbl_Suffix & " WHERE  IC_NAME <> '' AND "
        If (sClassificationType.Length > 0) Then
            _SQLString = _SQLString + " IC_TYPE ='" + SqlText(sClassificationType.ToUpper) + "' AND "
        End If
        _SQLString = _SQLString + " IC_Parent_NId = " & parentID
        Return _SQLString
    End Function

    Public Function get_child_nodes_Area(ByVal lng_code As String, ByVal parentID As Integer) As String
        _SQLString = ""
        _SQLString = "SELECT AREA_NID ,AREA_NAME  FROM "
        _SQLString += msTblPrefix & "AREA" & mlngTbl_Suffix & " WHERE "
        _SQLString = _SQLString + " AREA_Parent_NId = " & parentID
        Return _SQLString
    End Function

    ''' <summary>
    ''' Joins the base table (msTblPrefix, tbl_name, mlngTbl_Suffix) as s to its per-language copy
    ''' ending in "_" plus lng_code as t, on the id column. It returns the id, the base name and the
    ''' translated name. Both name columns share one name, so readers take them by position. Rows
    ''' with an empty base name are skipped.
    ''' </summary>
    Public Function get_name_id(ByVal tbl_nid_col As String, ByVal col_name As String, ByVal tbl_name As String, ByVal lng_code As String, Optional ByVal sClassificationType As String = "", Optional ByVal parentID As Integer = 0, Optional ByVal findSR_ICtype As Boolean = False) As String
        _SQLString = ""
        _SQLString = "SELECT s." & tbl_nid_col & ", s." & col_name & ", t." & col_name & " FROM "
        _SQLString += msTblPrefix & tbl_name & mlngTbl_Suffix & " s INNER JOIN " & msTblPrefix & tbl_name & "_" & lng_code
        _SQLString += " t ON  s." & tbl_nid_col & "= t." & tbl_nid_col
        _SQLString = _SQLString + " WHERE (s." + col_name & " <> '')  "
        ' For Indicator_Classifications without findSR_ICtype, all SR rows are dropped. With
        ' findSR_ICtype and no type given, SR rows are kept except roots, whose IC_PARENT_NID is
        ' -1.
        If (tbl_name.ToUpper = "INDICATOR_CLASSIFICATIONS") Then
            If (Not findSR_ICtype) Then
                _SQLString += " AND s.IC_TYPE<> 'SR' "
            ElseIf sClassificationType.Length <= 0 Then
                _SQLString += " AND ((s.IC_TYPE = 'SR'  AND s.IC_PARENT_NID<>-1) or s.IC_TYPE <> 'SR') "
            End If
            ' The ANDs are placed by hand: one before the type/parent block, and one between the
            ' two only when both are present, so no condition is left dangling.
            If ((sClassificationType.Length > 0) Or (parentID <> 0)) Then
                _SQLString += " AND "
            End If
            If (sClassificationType.Length > 0) Then
                If sClassificationType = "SR" Then
                    _SQLString += "  (s.IC_TYPE ='SR'  AND s.IC_PARENT_NID<>-1)  "
                Else
                    _SQLString = _SQLString + "  s.IC_TYPE ='" + SqlText(sClassificationType.ToUpper) + "'"
                End If
            End If
            If ((sClassificationType.Length > 0) And (parentID <> 0)) Then
                _SQLString += " AND "
            End If
            ' Trace with findSR_ICtype False, type "sc" and parentID 12: WHERE (s.IC_NAME <> '')
            ' AND s.IC_TYPE<> 'SR' AND s.IC_TYPE ='SC' AND s.IC_Parent_NId =12, followed by ORDER
            ' BY s.IC_TYPE.
            If ((parentID <> 0)) Then
                _SQLString = _SQLString + " s.IC_Parent_NId =" & parentID
            End If
            _SQLString += " ORDER BY s.IC_TYPE"
        ElseIf (tbl_name.ToUpper = "AREA") Then
            ' For areas, parentID 0 means no parent filter, so the children of an area with NId 0
            ' cannot be requested. Other table names get only the non-empty-name filter.
            If ((parentID <> 0)) Then
                _SQLString = _SQLString + " AND s.Area_Parent_NId = " & parentID
            End If
        End If
        Return _SQLString
    End Function

    Public Function getNotExitsRecord_SrcTbl(ByVal tbl_name As String, ByVal tbl_nid_col As String, ByVal lng_code As String) As String
        _SQLString = ""
        ' Finds base-table rows whose id is missing from the per-language copy. These are the rows
        ' that insertFoundNID copies across, one id at a time.
        _SQLString = "SELECT * FROM "
        _SQLString = _SQLString + msTblPrefix & tbl_name & mlngTbl_Suffix
        _SQLString = _SQLString & " WHERE " & tbl_nid_col & " NOT IN (SELECT "
        _SQLString += tbl_nid_col & " FROM " & msTblPrefix & tbl_name & "_" & lng_code & " )"
        Return _SQLString
    End Function

    Public Function insertFoundNID(ByVal tbl_name As String, ByVal lng_code As String, ByVal tbl_nid_col As String, ByVal NID_VAL As Integer) As Object
        _SQLString = ""
        ' An INSERT with no column list fed by SELECT * relies on both tables having the same
        ' columns in the same order, as make_newlanguage_table produces. The function is declared
        ' As Object but returns the SQL string.
        _SQLString = "INSERT INTO " & msTblPrefix & tbl_name & "_" & lng_code
        _SQLString += " SELECT * FROM " + msTblPrefix & tbl_name & mlngTbl_Suffix & " t "
        _SQLString += " WHERE t." & tbl_nid_col & " = " & NID_VAL
        Return _SQLString
    End Function

    Public Function check_language_exists(ByVal lng_code As String, Optional ByVal lng_code2 As String = "", Optional ByVal bDI4 As Boolean = False) As String
        _SQLString = ""
        ' Counts language rows matching one or two codes, each lower-cased before comparison. bDI4
        ' switches to a column named LanguageCode. With two codes, cc tells how many of them are
        ' present, provided each code appears once.
        _SQLString = "SELECT COUNT(*) as cc FROM "
        _SQLString = _SQLString & "[" & msTblPrefix & "LANGUAGE] WHERE "
        If (lng_code2.Length > 0) Then
            If bDI4 Then
                _SQLString += " LanguageCode IN ('" & SqlText(lng_code.ToLower) & "','" & SqlText(lng_code2.ToLower) & "') "
            Else
                _SQLString += " Language_Code IN ('" & SqlText(lng_code.ToLower) & "','" & SqlText(lng_code2.ToLower) & "') "
            End If
        Else
            If bDI4 Then
                _SQLString = _SQLString + " LanguageCode ='" + SqlText(lng_code.ToLower) + "'"
            Else
                _SQLString = _SQLString + " Language_Code ='" + SqlText(lng_code.ToLower) + "'"
            End If

        End If
        Return _SQLString
    End Function

    Public Function get_languageName(ByVal lng_code As String) As String
        _SQLString = ""
        _SQLString = "SELECT Language_Name FROM "
        ' The code is lower-cased before the comparison, as in check_language_exists.
        _SQLString = _SQLString & msTblPrefix & "LANGUAGE  WHERE Language_Code ='" & SqlText(lng_code.ToLower) & "'"
        Return _SQLString
    End Function

    Public Function make_newlanguage_table(ByVal tbl_name As String, ByVal lng_code As String) As String
        _SQLString = ""
        ' SELECT INTO creates the per-language table and fills it with every row of the base table
        ' in one statement. The target name must not exist yet.
        _SQLString = "SELECT * INTO "
        _SQLString = _SQLString & msTblPrefix & tbl_name & "_" & lng_code
        _SQLString = _SQLString + " FROM " + msTblPrefix & tbl_name & mlngTbl_Suffix
        Return _SQLString
    End Function

    Public Function drop_EngBasedTbl(ByVal tbl_name As String) As String
        _SQLString = ""
        _SQLString = "DROP TABLE "
        ' Always targets the table ending in _en, whatever suffix is active.
        _SQLString = _SQLString + msTblPrefix & tbl_name & "_en"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Rewrites the text column of a per-language table (tbl_name, "_", lng_code). The first Select
    ''' finds the id and text columns, falling back to tbl_name plus _NID and _NAME, so INDICATOR
    ''' maps to INDICATOR_NID and INDICATOR_NAME. The second sets lMaxLen, the length the text is
    ''' cut to, where -1 means no cut. bInsertText with no col_text prefixes existing text with
    ''' DefaultText; otherwise col_text or null is written.
    ''' </summary>
    Public Function insert_text_col(ByVal tbl_name As String, ByVal lng_code As String, Optional ByVal key_col As String = "", Optional ByVal col_text As String = "", Optional ByVal bInsertText As Boolean = False) As String
        Dim lMaxLen As Integer = -1
        Dim tbl_nid_col, col_name As String
        _SQLString = ""
        Dim DefaultText As String = "#"

        Select Case tbl_name.ToUpper()
            Case "INDICATOR_CLASSIFICATIONS"
                tbl_nid_col = "IC_NID"
                col_name = "IC_NAME"
            Case "AGEPERIOD"
                tbl_nid_col = "AGEPERIOD_NID"
                col_name = "AGEPERIOD"
            Case "FOOTNOTE"
                tbl_nid_col = "FootNote_NID"
                col_name = "FootNote"
            Case "AREA_LEVEL"
                tbl_nid_col = "LEVEL_NID"
                col_name = "Area_Level_Name"
            Case "AREA_FEATURE_TYPE"
                tbl_nid_col = "FEATURE_TYPE_NID"
                col_name = "FEATURE_TYPE"
            Case "SUBGROUP_VALS"
                tbl_nid_col = "SUBGROUP_VAL_NID"
                col_name = "SUBGROUP_VAL"
                lMaxLen = 254
            Case "SUBGROUP"
                tbl_nid_col = "SUBGROUP_NID"
                col_name = "SUBGROUP_NAME"
                lMaxLen = 127
            Case "AREA_MAP_METADATA"
                tbl_nid_col = "METADATA_NID"
                col_name = "LAYER_NAME"
            Case "NOTES"
                tbl_nid_col = "NOTES_Nid"
                col_name = "NOTES"
            Case "NOTES_CLASSIFICATION"
                tbl_nid_col = "Classification_Nid"
                col_name = "Classification_NAME"
            Case "ASSISTANT_TOPIC"
                tbl_nid_col = "TOPIC_NID"
                col_name = "TOPIC_NAME"
            Case "ASSISTANT"
                tbl_nid_col = "ASSISTANT_NID"
                col_name = "ASSISTANT"
                ' Assistant bodies get no marker. With DefaultText empty and no length cap, the
                ' prefixing branches leave the text as it was.
                DefaultText = ""
            Case Else
                tbl_nid_col = tbl_name + "_NID"
                col_name = tbl_name + "_NAME"
        End Select

        ' Adds caps for tables handled only by the default branch above. SUBGROUP_VALS and
        ' SUBGROUP repeat the values already set there.
        Select Case tbl_name.ToUpper()
            Case "INDICATOR"
                lMaxLen = 254
            Case "UNIT"
                lMaxLen = 127
            Case "SUBGROUP_VALS"
                lMaxLen = 254
            Case "SUBGROUP"
                lMaxLen = 127
            Case "AREA"
                lMaxLen = 59
            Case "ASSISTANT_TOPIC"
                lMaxLen = 254
            Case "NOTES_CLASSIFICATION"
                lMaxLen = 149
        End Select


        ' Whole-table marker pass, done in SQL with Jet's &, iif, len and left. With AREA (cap
        ' 59), a 70-character Area_Name becomes # plus its first 59 characters, 60 in all, so a
        ' capped result is at most lMaxLen + 1 long. SR classification rows are skipped entirely.
        If (bInsertText And key_col = "" And col_text = "") Then
            If lMaxLen = -1 Then
                _SQLString = "Update " + msTblPrefix & tbl_name & "_" & lng_code & " Set " & col_name _
                    & "='" & DefaultText & "'&" & col_name
            Else
                _SQLString = "Update " + msTblPrefix & tbl_name & "_" & lng_code & " Set " & col_name _
                    & "='" & DefaultText & "'& iif( len(" & col_name & ")>" & lMaxLen & " ,left(" & col_name & ", " & lMaxLen & " ) ," & col_name & ") "
            End If

            If tbl_name.ToUpper() = "INDICATOR_CLASSIFICATIONS" Then
                _SQLString += " where   IC_TYPE<>'SR'"
            End If

        ElseIf (bInsertText And key_col <> "" And col_text = "") Then
            ' Applies the same marker to the one row whose id equals key_col, spliced in unquoted.
            ' For classifications, the row is left alone if it is an SR root with IC_PARENT_NID
            ' -1.
            If lMaxLen = -1 Then
                _SQLString = "Update " + msTblPrefix & tbl_name & "_" & lng_code & " Set " & col_name _
                    & "='" & DefaultText & "'&" & col_name
            Else
                _SQLString = "Update " + msTblPrefix & tbl_name & "_" & lng_code & " Set " & col_name _
                     & "='" & DefaultText & "'&  iif( len(" & col_name & ")>" & lMaxLen & " ,left(" & col_name & ", " & lMaxLen & " ) ," & col_name & ") "
            End If

            _SQLString += " where " & tbl_nid_col & "=" & key_col
            If tbl_name.ToUpper() = "INDICATOR_CLASSIFICATIONS" Then
                _SQLString += " AND  NOT (IC_PARENT_NID= -1 AND  IC_TYPE='SR')"
            End If

        Else
            ' Reached when bInsertText is False or col_text is set. Explicit text is cut in .NET
            ' before quoting: a 200-character SUBGROUP name keeps its first 127 characters, and no
            ' marker is added.
            If col_text <> "" And lMaxLen <> -1 Then
                If col_text.Length > lMaxLen Then
                    col_text = col_text.Substring(0, lMaxLen)
                End If
            End If


            If key_col <> "" And col_text <> "" Then
                _SQLString = "Update " + msTblPrefix & tbl_name & "_" & lng_code & " Set " & col_name _
                           & "='" & SqlText(col_text)
                _SQLString = _SQLString + "' where " & tbl_nid_col & "=" & key_col
            ElseIf key_col <> "" And col_text = "" Then
                ' Without text, the column is set to null for the key_col row. With neither key
                ' nor text, every row's column becomes null.
                _SQLString = "Update " + msTblPrefix & tbl_name & "_" & lng_code & " Set " & col_name _
                          & "=null"
                _SQLString = _SQLString + " where " & tbl_nid_col & "=" & key_col
            Else
                _SQLString = "Update " + msTblPrefix & tbl_name & "_" & lng_code & " Set " & col_name _
                          & "=null "
            End If
        End If

        Return _SQLString
    End Function

    Public Function insert_newLang_NameCode(ByVal lng_name As String, ByVal lng_code As String) As String
        _SQLString = ""
        ' The code is stored exactly as passed, while check_language_exists and get_languageName
        ' compare against the lower-cased code.
        _SQLString = "INSERT INTO " & msTblPrefix & "Language(Language_Name,Language_Code) VALUES('" & SqlText(lng_name) & "','" & SqlText(lng_code) & "')"
        Return _SQLString
    End Function

End Class
