' Builds Access (Jet) SQL text for importing a source database into a target: it remaps staged
' data rows to target indicator/unit/subgroup, area, time period, footnote and source ids, merges
' notes with their profiles and classifications, flags recommended sources, and finds orphan data
' and footnote rows. Every function only returns a string, and most also leave it in the shared
' _SQLString field, which each call overwrites. The caller runs the statements, and staging tables
' such as _Data, _IUS, _Notes and Temp_Notes carry state from one statement to the next, so the
' order of calls matters. Target table names are built by joining a table prefix, a base name and,
' where used, a language code.
Imports System.Text
Partial Public Class Queries

#Region "Fields"

#End Region

#Region "Funcations"

    ''' <summary>
    ''' Two steps that must run in order. With bCompare True it builds a SELECT INTO that creates
    ''' gtempIUSMapped, pairing each source IUSNId with the target M_IUS_Nid of a mapped _IUS row
    ''' whose indicator, unit and subgroup GIds match the lnk_ tables. With bCompare False it builds
    ''' the UPDATE that reads that table to rewrite _Data.IUSNId and set IUSMapped. Because SELECT
    ''' INTO creates a new table, gtempIUSMapped must not already exist when the first statement
    ''' runs.
    ''' </summary>
    Public Function IMP_Update_IUS_Data(ByVal bCompare As Boolean) As String
        If bCompare Then
            _SQLString = " SELECT TIUS.M_IUS_Nid as Mapped,LIUS.IUSNID " & _
                " Into gtempIUSMapped " & _
                " FROM " & _
                "_IUS AS TIUS INNER JOIN (((" & _
                "lnk_Ind AS LI INNER JOIN lnk_IUS AS LIUS ON LI.Indicator_NId = LIUS.Indicator_NId)" & _
                " INNER JOIN lnk_SG AS LSG ON LIUS.Subgroup_Val_NId = LSG.Subgroup_Val_NId) " & _
                " INNER JOIN lnk_Unit AS LU ON LIUS.Unit_NId = LU.Unit_NId) " & _
                "ON (TIUS.S_I_GId = LI.Indicator_GId) AND (TIUS.S_U_GId = LU.Unit_GId) AND " & _
                "(TIUS.S_SG_GId = LSG.Subgroup_Val_GId) " & _
                "WHERE (((TIUS.Mapped)=True))"
        Else
            _SQLString = "UPDATE _Data INNER JOIN gtempIUSMapped ON [_Data].IUSNId = " & _
                    "gtempIUSMapped.IUSNID SET _Data.IUSNID = Mapped, IUSMapped = True"
        End If
        Return _SQLString
    End Function
    ''' <summary>
    ''' sFor picks one statement in the staging pipeline. No Case Else exists, so any other value
    ''' returns whatever _SQLString last held. sLnkTable is concatenated in unquoted. sSrcDBName is
    ''' embedded with its single quotes doubled, so A'B becomes A''B.
    ''' </summary>
    Public Function IMP_CreateData_DB(ByVal sFor As String, Optional ByVal sLnkTable As String = "", Optional ByVal sSrcDBName As String = "") As String
        Select Case sFor
            Case "DATA"
                ' Copies the linked data table into _Data with AreaMapped and IUSMapped set to
                ' False. The AREA/AREAUM and IUS updates later set these flags, and DATA_DEL
                ' relies on them, so "DATA" must run first.
                _SQLString = "Select *, False as AreaMapped, False as IUSMapped, 0 as _Updated" & _
                            " into [_Data] FROM " & sLnkTable
            Case "TIME"

                ' Only periods flagged Mapped for this source database are rewritten, from the
                ' staged id to the target MNId. Rows with unmapped periods keep their source id
                ' and do not affect either mapping flag.
                _SQLString = "UPDATE [_Data] d INNER JOIN [_TimePeriod] TP ON d.TimePeriod_NId = TP.TimePeriod_NId " & _
                                " SET d.TimePeriod_NId = TP.MNId " & _
                                " WHERE (((TP.Mapped)=True) AND ((TP.SrcDBName)='" & Replace(sSrcDBName, "'", "''") & "'))"
            Case "FOOTNOTE"
                _SQLString = "UPDATE [_Data] d INNER JOIN [_FootNote] F ON d.FootNote_NId = F.FootNote_NId " & _
                                " SET d.FootNote_NId = F.MNId " & _
                                " WHERE (((F.Mapped)=True) AND ((F.SrcDBName)='" & Replace(sSrcDBName, "'", "''") & "'))"
            ' Unlike TIME and FOOTNOTE, this joins _Data.Source_NId to the _Source IC_NId column
            ' rather than to a column named after the data field.
            Case "SRC"
                _SQLString = "UPDATE [_Data] d INNER JOIN [_Source] S ON d.Source_NId = S.IC_NId " & _
                                " SET d.Source_NId = S.MNId " & _
                                " WHERE (((S.Mapped)=True) AND ((S.SrcDBName)='" & Replace(sSrcDBName, "'", "''") & "'))"
            Case "AREA"
                ' There is no WHERE clause, so every _Data row whose linked area GId equals an
                ' _Area MGid gets that target Area_NId and AreaMapped=true.
                _SQLString = "UPDATE [_Area] AS TA" & _
                            " INNER JOIN (" & sLnkTable & " AS LA INNER JOIN [_Data] AS D ON  LA.Area_NId" & _
                            " = D.Area_NId) ON TA.MGid = LA.Area_GId" & _
                            " SET D.Area_NId = [TA].[Area_NId], D.AreaMapped=true "
            Case "AREAUM"
                ' Applies only _AreaUM rows with MMap=1, sending the data row to the chosen MMapTo
                ' area. Both this case and AREA write D.Area_NId, so for a row reached by both,
                ' the statement run later decides the value.
                _SQLString = "UPDATE (" & sLnkTable & " AS LA INNER JOIN [_Data] AS D ON LA.Area_NId = D.Area_NId) " & _
                            " INNER JOIN [_AreaUM] AS TA ON LA.Area_GId = TA.Area_GId" & _
                            " SET D.Area_NId = [TA].[MMapTo]  , D.AreaMapped=true" & _
                            " WHERE (((TA.MMap)=1))"
            ' Performs the same GId matching as IMP_Update_IUS_Data, but in one UPDATE joined
            ' directly to _Data instead of going through gtempIUSMapped.
            Case "IUS"
                _SQLString = "UPDATE [_IUS] AS TIUS" & _
                            " INNER JOIN ((((lnk_Ind AS LI INNER JOIN lnk_IUS AS LIUS ON " & _
                            " LI.Indicator_NId = LIUS.Indicator_NId)" & _
                            " INNER JOIN lnk_SG AS LSG ON " & _
                            " LIUS.Subgroup_Val_NId = LSG.Subgroup_Val_NId)" & _
                            " INNER JOIN lnk_Unit AS LU ON " & _
                            " LIUS.Unit_NId = LU.Unit_NId)" & _
                            " INNER JOIN _Data AS D ON LIUS.IUSNId = D.IUSNId) ON " & _
                            " (TIUS.S_SG_GId = LSG.Subgroup_Val_GId) AND (TIUS.S_U_GId =" & _
                            " LU.Unit_GId) AND " & _
                            " (TIUS.S_I_GId = LI.Indicator_GId) SET" & _
                            " D.IUSNId = [TIUS].[M_IUS_NId], D.IUSMapped=true  " & _
                            " WHERE (((TIUS.Mapped)=True))"
            Case "DATA_DEL"
                ' Removes every staged row still lacking an area or an IUS mapping. Run it only
                ' after the area and IUS updates, or otherwise mappable rows are deleted as well.
                _SQLString = "DELETE FROM _Data WHERE IUSMapped=False or AreaMapped=False"
        End Select
        Return _SQLString
    End Function
    ''' <summary>
    ''' Records indicator, unit and subgroup names in _MIUS with _Updated False. With bDatabase True
    ''' it inserts one row per _IUS row whose three GIds all join to the lnk_ tables. Otherwise it
    ''' inserts the single row given by sIName, sUName and sSGName, with each quote doubled.
    ''' </summary>
    Public Function IMP_MissedIUS(ByVal bDatabase As Boolean, ByVal sSourceName As String, Optional ByVal sIName As String = "", Optional ByVal sUName As String = "", Optional ByVal sSGName As String = "") As String
        _SQLString = "INSERT INTO  [_MIUS] (MIndName,MUnitName,MSubName,SrcDBName,_Updated)"

        If bDatabase Then
            _SQLString &= "SELECT S_I_N,S_U_N,S_SG_N,'" & Replace(sSourceName, "'", "''") & "',False " & _
                        " FROM ((_IUS INNER JOIN lnk_Ind ON [_IUS].S_I_GId = lnk_Ind.Indicator_GId) " & _
                        " INNER JOIN lnk_Unit ON [_IUS].S_U_GId = lnk_Unit.Unit_GId) " & _
                        " INNER JOIN lnk_SG ON [_IUS].S_SG_GId = lnk_SG.Subgroup_Val_GId"
        Else
            _SQLString &= " Values('" & Replace(sIName, "'", "''") & "','" & Replace(sUName, "'", "''") & "','" & Replace(sSGName, "'", "''") & "','" & Replace(sSourceName, "'", "''") & "',False)"
        End If
        Return _SQLString
    End Function
#End Region

#Region "#Notes"

    Public Function IMP_Create_NotesTbl() As String
        ' Stages the linked note/data links with Mapped 0. IMP_Update_Notes raises Mapped to 1,
        ' and IMP_DeleteUnMatchedNotes later drops rows that are still not 1.
        Return "Select *, 0 as Mapped into [_Notes] FROM lnk_Notes_data"
    End Function

    Public Function IMP_Update_Notes(ByVal sTblPrefix As String) As String
        ' Runs after _Data's ids have been rewritten to target ids. Each staged note is moved to
        ' the target Data row that agrees on all five keys: source, footnote, area, time period
        ' and IUS. For example, a note on staged data 12 whose keys equal those of target data 40
        ' becomes Data_NId 40 with Mapped=1. Notes with no identical target row keep Mapped 0.
        _SQLString = "UPDATE (_Notes AS N INNER JOIN _Data ON N.Data_NId = [_Data].Data_NId) " & _
                        "INNER JOIN " & sTblPrefix & "Data DD " & _
                        "ON ([_Data].Source_NId = DD.Source_NId) AND " & _
                        " ([_Data].FootNote_NId = DD.FootNote_NId) AND " & _
                        " ([_Data].Area_NId = DD.Area_NId) AND " & _
                        " ([_Data].TimePeriod_NId = DD.TimePeriod_NId) AND " & _
                        " ([_Data].IUSNId = DD.IUSNId) " & _
                        "SET N.Data_Nid=DD.Data_Nid, Mapped=1 ;"
        Return _SQLString
    End Function
    ''' <summary>
    ''' Uses the same five-key match, but rewrites the target prefix Notes_Data table directly
    ''' instead of the staged _Notes.
    ''' </summary>
    Public Function IMP_Update_UTNotesData(ByVal sTblPrefix As String) As String
        _SQLString = "UPDATE " & sTblPrefix & "Notes_Data AS N INNER JOIN (" & _
                        "_Data INNER JOIN " & sTblPrefix & "Data AS DD ON" & _
                        " ([_Data].IUSNId = DD.IUSNId)" & _
                        " AND ([_Data].TimePeriod_NId = DD.TimePeriod_NId)" & _
                        " AND ([_Data].Area_NId = DD.Area_NId) AND " & _
                        " ([_Data].FootNote_NId = DD.FootNote_NId) AND" & _
                        " ([_Data].Source_NId = DD.Source_NId)) " & _
                        " ON N.Data_NId = [_Data].Data_NId" & _
                        " SET N.Data_NId = DD.Data_Nid;"
        Return _SQLString

    End Function

    Public Function IMP_Update_AlreadyExistsNotes(ByVal sTblPrefix As String, ByVal sLngCode As String) As String

        ' Joins the staged note chain (lnk_ classification, note, profile and _Notes) to the
        ' target chain with a comma, that is a cross join, and then filters it in WHERE. A staged
        ' link is reset to MAPPED 0 when the target already holds the same classification name,
        ' note text and profile email on the same Data_NId. IMP_DeleteUnMatchedNotes then drops
        ' it, so the link is not added twice.
        _SQLString = "UPDATE (lnk_Notes_Classification AS TCN INNER JOIN " & _
                    " (lnk_Notes AS TN INNER JOIN _Notes AS TND ON TN.Notes_Nid = TND.Notes_NId) " & _
                    " ON TCN.Classification_Nid = TN.Classification_NId) " & _
                    " INNER JOIN lnk_Notes_profile AS TNP ON TN.Profile_NId = TNP.Profile_NId, " & _
                    sTblPrefix & "Notes_Data AS ND INNER JOIN (( " & _
                    sTblPrefix & "Notes_Profile AS NP INNER JOIN " & sTblPrefix & "Notes" & sLngCode & _
                    " AS N ON " & _
                    "  NP.Profile_NId = N.Profile_NId) INNER JOIN " & sTblPrefix & _
                    "Notes_Classification" & sLngCode & " AS NC ON " & _
                    " N.Classification_NId = NC.Classification_Nid) " & _
                    "ON ND.Notes_NId = N.Notes_Nid " & _
                    " SET TND.MAPPED = 0 " & _
                    " WHERE (((TCN.Classification_Name)=[NC].[Classification_Name]) AND " & _
                    "((TN.Notes)=[N].[Notes]) AND " & _
                    "((TNP.Profile_EMail)=[NP].[Profile_Email]) AND " & _
                    "((TND.Data_NId)=[ND].[DATA_NID]))"
        Return _SQLString
    End Function


    Public Function IMP_InsertInNotesDataForDA(ByVal sTblPrefix As String) As String
        ' Links each staged data id to the target note id held in Temp_Notes.New_Notes_Nid. The
        ' row is joined on the original Notes_NId, so New_Notes_Nid must already be resolved for
        ' the links to point at target notes.
        _SQLString = " INSERT INTO  " & sTblPrefix & "Notes_Data " & _
                    " (DATA_NID,NOTES_NID) " & _
                    " SELECT TND.DATA_NID,TN.NEW_NOTES_NID" & _
                    " FROM Temp_Notes AS TN " & _
                    " INNER JOIN _Notes AS TND ON TN.Notes_Nid = TND.Notes_NId"
        Return _SQLString
    End Function
    Public Function IMP_DeleteUnMatchedNotes() As String

        ' Keeps only links that found target data and were not already present. Run it after
        ' IMP_Update_Notes and IMP_Update_AlreadyExistsNotes.
        _SQLString = "Delete * from _Notes where Mapped <>1"
        Return _SQLString
    End Function

    Public Function IMP_DeleteMatchedFrmTempNotes() As String
        'Delete from Temp_Notes those records which are matched with already existing notes in database
        'Delete only those records in which Mapped is true
        _SQLString = "DELETE * FROM Temp_Notes AS TN WHERE TN.MAPPED=1;"
        Return _SQLString
    End Function


    Public Function IMP_Create_Notes_Data(ByVal sTblPrefix As String) As String
        ' This builder and the three that follow use SELECT INTO, which creates a new table. They
        ' copy staged or linked rows with their source ids unchanged instead of merging them into
        ' existing target rows.
        _SQLString = "Select Notes_Data_Nid, Notes_Nid, Data_Nid into " & _
                    sTblPrefix & "Notes_Data " & _
                    " from _Notes "
        Return _SQLString

    End Function
    Public Function IMP_Create_Notes_profile(ByVal sTblPrefix As String) As String
        _SQLString = "Select * into " & _
                    sTblPrefix & "Notes_profile " & _
                    " from lnk_Notes_profile "
        Return _SQLString

    End Function
    Public Function IMP_Create_Notes(ByVal sTblPrefix As String, ByVal sLngCode As String) As String
        _SQLString = "Select * into " & _
                    sTblPrefix & "Notes" & sLngCode & _
                    " from lnk_Notes "
        Return _SQLString

    End Function
    Public Function IMP_Create_Notes_Classification(ByVal sTblPrefix As String, ByVal sLngCode As String) As String
        _SQLString = "Select * into " & _
                    sTblPrefix & "Notes_Classification" & sLngCode & _
                    "  from lnk_Notes_Classification "
        Return _SQLString

    End Function


    ''' <summary>
    ''' Removes notes that no Notes_Data row references. For example, after all of lnk_Notes is
    ''' copied, a note whose only data link was dropped is deleted here.
    ''' </summary>
    Public Function IMP_DeleteUnMatchedFrm_Notes(ByVal sTblPrefix As String, ByVal sLngCode As String) As String
        _SQLString = " DELETE N.* FROM " & sTblPrefix & "Notes" & sLngCode & _
                    " N " & _
                    " where N.Notes_Nid not  in (select distinct ND.Notes_Nid from " & _
                    sTblPrefix & "Notes_Data ND)"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Copies the linked notes with New_ ids and Mapped at 0. A zero means the target id has not
    ''' been resolved yet. The later match and update statements fill these columns.
    ''' </summary>
    Public Function IMP_CreateTemp_Notes() As String
        _SQLString = "Select *,0 as  New_Notes_Nid, 0 as New_Profile_Nid, " & _
                    "0 as New_Classification_Nid,0 as Mapped" & _
                    " into Temp_Notes from lnk_Notes "
        Return _SQLString
    End Function
    ''' <summary>
    ''' Provides the New_Classification_Nid slot that IMP_UpdateNewNId_NotesClassification fills.
    ''' The profile copy below works the same way for New_Profile_Nid.
    ''' </summary>
    Public Function IMP_CreateTemp_Notes_Classification() As String
        _SQLString = "Select *, 0 as New_Classification_Nid" & _
                    " into Temp_Notes_Classification from lnk_Notes_Classification "
        Return _SQLString

    End Function
    Public Function IMP_CreateTemp_Notes_Profile() As String
        _SQLString = "Select *, 0 as New_Profile_Nid" & _
                    " into Temp_Notes_Profile from lnk_Notes_profile "
        Return _SQLString

    End Function

    Public Function IMP_DeleteUnMatchedFrm_Temp_Notes() As String
        'the Notes from Temp_Notes  which are not related to current source will be deleted
        _SQLString = " DELETE T.* FROM Temp_Notes T " & _
                    "where T.Notes_Nid not in (select distinct ND.Notes_Nid from _Notes ND)"
        Return _SQLString

    End Function

    ''' <summary>
    ''' Cross joins every staged note with every target note and keeps pairs whose text,
    ''' classification name and profile email are equal. For each such staged note it stores the
    ''' target note, profile and classification ids and sets Mapped=1. Later statements treat
    ''' Mapped=1 as "already exists" and Mapped 0 as "insert".
    ''' </summary>
    Public Function IMP_MatchNotes(ByVal sTblPrefix As String, ByVal sLngCode As String) As String
        'Match notes comparing text,profile_email,Classification_name
        _SQLString = " UPDATE (Temp_Notes AS TN " & _
                    "INNER JOIN Temp_Notes_Classification AS TNC " & _
                    " ON TN.Classification_NId = TNC.Classification_Nid) " & _
                    "INNER JOIN Temp_Notes_Profile AS " & _
                    " TNP ON TN.Profile_NId = TNP.Profile_NId, " & _
                    sTblPrefix & "Notes_Profile AS NP " & _
                    "INNER JOIN  (" & sTblPrefix & _
                    "Notes" & sLngCode & " AS N INNER JOIN " & sTblPrefix & "Notes_Classification" & sLngCode & _
                    " AS NC ON N.Classification_NId = NC.Classification_Nid)  " & _
                    "ON NP.Profile_NId = N.Profile_NId " & _
                    "SET TN.New_Notes_Nid= N.Notes_Nid , " & _
                    " TN.New_Profile_Nid=NP.Profile_Nid," & _
                    " TN.New_Classification_Nid=NC.Classification_Nid, " & _
                    " TN.Mapped = 1 " & _
                    "WHERE (((TN.Notes)=[N].[NOTES]) AND " & _
                    " ((TNC.Classification_Name)=[NC].[Classification_Name]) AND " & _
                    " ((TNP.Profile_EMail)=[NP].[Profile_Email]));"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Needs the Mapped=1 rows and New_ ids from IMP_MatchNotes, so it must run before
    ''' IMP_DeleteMatchedFrmTempNotes removes them. Matching already required equal text, so it only
    ''' writes back text that the comparison treated as equal.
    ''' </summary>
    Public Function IMP_UpdatedMatchedNotes(ByVal sTblPrefix As String, ByVal sLngCode As String) As String
        _SQLString = " UPDATE Temp_Notes AS TN" & _
                     " INNER JOIN " & sTblPrefix & "Notes" & sLngCode & " AS N  " & _
                    " ON (TN.New_Notes_Nid = N.Notes_Nid)" & _
                    " AND (TN.New_Profile_Nid = N.Profile_NId) " & _
                    " AND (TN.New_Classification_Nid = N.Classification_NId) " & _
                    "SET N.Notes = TN.Notes where TN.Mapped=1;"
        Return _SQLString

    End Function
    ''' <summary>
    ''' Deduplicates against the target by profile_email only. Two staged profiles that share a new
    ''' email are both inserted, because the NOT IN check reads the target as it was before the
    ''' insert.
    ''' </summary>
    Public Function IMP_InsertNotesProfile(ByVal sTblPrefix As String) As String
        _SQLString = " INSERT INTO " & sTblPrefix & "Notes_Profile " & _
                   "(profile_name,profile_email,profile_country,profile_org , profile_org_type) " & _
                   " SELECT  tnp.profile_name," & _
                   " tnp.profile_email," & _
                   " tnp.profile_country," & _
                   " tnp.profile_org," & _
                   " tnp.profile_org_type FROM " & _
                    " Temp_Notes_Profile TNP " & _
                    " WHERE " & _
                    " tnp.profile_email NOT IN (SELECT" & _
                    " DISTINCT profile_email from " & sTblPrefix & "Notes_profile ) "
        Return _SQLString
    End Function

    ''' <summary>
    ''' Same pattern as the profile insert, keyed on Classification_name, for the language-suffixed
    ''' classification table.
    ''' </summary>
    Public Function IMP_InsertNotesClassification(ByVal sTblPrefix As String, ByVal sLngCode As String) As String
        _SQLString = " Insert into " & sTblPrefix & "Notes_Classification" & sLngCode & _
                     "  (Classification_name)  " & _
                     " SELECT TNC.Classification_name " & _
                     " FROM  Temp_Notes_Classification TNC " & _
                     " WHERE TNC.Classification_name  NOT IN (SELECT" & _
                     " DISTINCT  Classification_name from " & sTblPrefix & "Notes_Classification" & sLngCode & ") "
        Return _SQLString
    End Function
    ''' <summary>
    ''' Must follow IMP_InsertNotesClassification so that newly inserted names find their target
    ''' row. Matching is by name, so a staged classification that matches no target name keeps
    ''' New_Classification_Nid 0.
    ''' </summary>
    Public Function IMP_UpdateNewNId_NotesClassification(ByVal sTblPrefix As String, ByVal sLngCode As String) As String

        _SQLString = " UPDATE Temp_Notes_Classification AS TNC INNER JOIN " & _
                     " " & sTblPrefix & "Notes_Classification" & sLngCode & " AS NC " & _
                     "ON TNC.Classification_Name = NC.Classification_Name " & _
                     " SET TNC.NEW_Classification_Nid =NC.Classification_Nid "

        Return _SQLString

    End Function
    ''' <summary>
    ''' Passes the resolved classification id from Temp_Notes_Classification to each Temp_Notes row
    ''' through the original Classification_NId.
    ''' </summary>
    Public Function IMP_UpdateNewClassificationNid_TempNotes() As String
        _SQLString = " UPDATE Temp_Notes AS TN " & _
                     " INNER JOIN  " & _
                     " Temp_Notes_Classification AS TNC ON TN.Classification_Nid = TNC.Classification_NId " & _
                     " SET TN.NEW_Classification_Nid = TNC.NEW_Classification_NId "
        Return _SQLString

    End Function
    ''' <summary>
    ''' Resolves profile ids by email after IMP_InsertNotesProfile, in the same way as the
    ''' classification step.
    ''' </summary>
    Public Function IMP_UpdateNewNId_NotesProfile(ByVal sTblPrefix As String) As String
        _SQLString = " UPDATE Temp_Notes_Profile AS TNP INNER JOIN " & _
                     " " & sTblPrefix & "Notes_Profile " & " AS NP " & _
                     "ON TNP.PROFILE_Email = NP.PROFILE_Email " & _
                     " SET TNP.NEW_PROFILE_Nid =NP.Profile_Nid "
        Return _SQLString

    End Function
    ''' <summary>
    ''' Passes the resolved profile id to each staged note through its original Profile_Nid.
    ''' </summary>
    Public Function IMP_UpdateNewProfileNid_TempNotes() As String
        _SQLString = " UPDATE Temp_Notes AS TN " & _
                     " INNER JOIN  " & _
                     " Temp_Notes_Profile AS TNP ON TN.Profile_Nid = TNP.Profile_NId " & _
                     " SET TN.NEW_Profile_Nid = TNP.NEW_Profile_NId "
        Return _SQLString

    End Function
    ''' <summary>
    ''' Inserts only notes that matched nothing (Mapped = 0), using the New_ profile and
    ''' classification ids. The four resolve-and-propagate updates must therefore run first, or the
    ''' inserted notes carry 0 ids.
    ''' </summary>
    Public Function IMP_InsertInNotes(ByVal sTblPrefix As String, ByVal sLngCode As String) As String

        _SQLString = " Insert into " & sTblPrefix & _
                    "Notes" & sLngCode & _
                    " ( Profile_Nid,Classification_Nid,Notes, Notes_DateTime,Notes_Approved ) " & _
                    " SELECT TN.NEW_Profile_Nid, TN.NEW_Classification_Nid, " & _
                    "TN.Notes, TN.Notes_DateTime ,TN.Notes_Approved " & _
                    " FROM  Temp_Notes TN " & _
                    " WHERE(TN.Mapped = 0) "
        Return _SQLString

    End Function
#End Region



#Region "Recommended Sources"
    ''' <summary>
    ''' Declared without a return type, so it returns Object, assigned through the function name. It
    ''' lists each IUS attached to a classification of type 'SR' that has a parent other than -1,
    ''' with local and global names and the current RecommendedSource flag. Tables are joined
    ''' through WHERE equalities, using the class fields msTblPrefix and mlngTbl_Suffix.
    ''' </summary>
    Public Function REC_SRC_GetData()
        Dim sb As New System.Text.StringBuilder

        sb.Append("SELECT ICIUS.IC_IUSNId, ICIUS.RecommendedSource, ")

        sb.Append(" I.Indicator_Name, U.Unit_Name, S.Subgroup_val, IC.IC_Name, ")
        sb.Append(" I.Indicator_Global, U.Unit_Global, S.Subgroup_Val_Global, IC.IC_Global ")

        sb.Append(" FROM " & msTblPrefix & "Indicator_Classifications_IUS ICIUS, ")
        sb.Append(msTblPrefix & "Indicator_Unit_Subgroup IUS, ")
        sb.Append(msTblPrefix & "Indicator" & mlngTbl_Suffix & " I, ")
        sb.Append(msTblPrefix & "Unit" & mlngTbl_Suffix & " U, ")
        sb.Append(msTblPrefix & "Subgroup_Vals" & mlngTbl_Suffix & " S, ")
        sb.Append(msTblPrefix & "Indicator_Classifications" & mlngTbl_Suffix & " IC ")

        sb.Append(" WHERE ")
        sb.Append(" I.Indicator_NId = IUS.Indicator_NId AND ")
        sb.Append(" U.Unit_NId = IUS.Unit_NId AND ")
        sb.Append(" S.Subgroup_Val_NId = IUS.Subgroup_Val_NId AND ")
        sb.Append(" IUS.IUSNId = ICIUS.IUSNId AND ")
        sb.Append(" IC.IC_NId = ICIUS.IC_NId AND ")
        sb.Append(" IC.IC_Type = 'SR' AND IC.IC_Parent_NId <> -1 ")

        REC_SRC_GetData = sb.ToString
        sb = Nothing
    End Function
    ''' <summary>
    ''' Sets RecommendedSource on one IC_IUSNId row. iNId is an Integer, so it is embedded without
    ''' quotes.
    ''' </summary>
    Public Function REC_SRC_UpdateRecommendation(ByVal iNId As Integer, ByVal bValue As Boolean) As String
        Dim sb As New System.Text.StringBuilder

        sb.Append("UPDATE ")
        sb.Append(msTblPrefix & "Indicator_classifications_IUS ICIUS")
        ' CInt(True) is -1 in VB, and Math.Abs turns that into 1. False gives 0, so the column
        ' receives 1 or 0.
        sb.Append(" SET ICIUS.RecommendedSource=" & Math.Abs(CInt(bValue)))
        sb.Append(" WHERE ICIUS.IC_IUSNId=" & iNId)

        REC_SRC_UpdateRecommendation = sb.ToString
        sb = Nothing
    End Function
#End Region

#Region "Data Totals"

    ''' <summary>
    ''' Returns data rows whose IUSNId has no Indicator_Unit_Subgroup row. For example, a Data row
    ''' with IUSNId 7 is listed when no IUS 7 exists, because it is absent from the joined subquery.
    ''' </summary>
    Public Function DT_GetDataNidForUnmatchedIUS(ByVal dataPrefix As String) As String
        Dim strSql As String = String.Empty
        strSql = "Select Distinct Data_Nid FROM " & dataPrefix & "Data where Data_Nid not in "
        strSql = strSql & " ( SELECT Data_Nid FROM " & dataPrefix & "Data AS D INNER JOIN "
        strSql = strSql & dataPrefix & "Indicator_Unit_Subgroup AS IUS ON D.IUSNId = IUS.IUSNId)"
        Return strSql
    End Function

    ''' <summary>
    ''' Same orphan check against the language-suffixed Area table, keyed on Area_NId.
    ''' </summary>
    Public Function DT_GetDataNidForUnmatchedArea(ByVal dataPrefix As String, ByVal lngCode As String) As String
        Dim strSql As String = String.Empty
        strSql = "Select Distinct Data_Nid FROM " & dataPrefix & "Data where Data_Nid not in "
        strSql = strSql & " ( SELECT Data_Nid FROM " & dataPrefix & "Data AS D INNER JOIN "
        strSql = strSql & dataPrefix & "Area" & lngCode & " AS A ON D.Area_NId = A.Area_NId)"
        Return strSql
    End Function

    ''' <summary>
    ''' Works in the reverse direction: it lists footnotes that no Data row references, not data
    ''' rows that lack a footnote.
    ''' </summary>
    Public Function DT_GetUnmatchedFootnoteNidFormData(ByVal dataPrefix As String, ByVal lngCode As String) As String
        Dim strSql As String = String.Empty
        strSql = " Select Distinct FootNote_NId FROM " & dataPrefix & "Footnote" & lngCode & "  where FootNote_NId  not in (" & _
            " SELECT distinct D.FootNote_NId FROM " & dataPrefix & "Data AS D INNER JOIN " & _
            dataPrefix & "Footnote" & lngCode & "  AS F ON F.FootNote_NId =D.FootNote_NId)"
        Return strSql
    End Function

    ''' <summary>
    ''' dataNids is inserted verbatim as a comma-separated list, so "3,8,15" gives in (3,8,15). The
    ''' caller must pass at least one id, because an empty string yields in ().
    ''' </summary>
    Public Function DT_DeleteFromData(ByVal dataPrefix As String, ByVal dataNids As String) As String
        Dim strSql As String = String.Empty
        strSql = "Delete FROM " & dataPrefix & "Data where Data_Nid  in (" & dataNids & ")"
        Return strSql
    End Function

    ''' <summary>
    ''' footnoteNids follows the same comma-list rule as DT_DeleteFromData, and the result is
    ''' typically fed from DT_GetUnmatchedFootnoteNidFormData.
    ''' </summary>
    Public Function DT_DeleteFootnote(ByVal dataPrefix As String, ByVal lngCode As String, ByVal footnoteNids As String) As String
        Dim strSql As String = String.Empty
        strSql = "Delete FROM " & dataPrefix & "Footnote" & lngCode & " where Footnote_Nid  in (" & footnoteNids & ")"
        Return strSql
    End Function
#End Region

End Class
