Partial Public Class Queries

#Region "/*-----METHODS-----*/"
#Region " SQL Query Functions "

#Region "Notes"

    ''' <summary>
    ''' Builds the CREATE TABLE statement for the Notes_Profile table in one of three dialects. When
    ''' bOnline is set, the MySQL server type gets AUTO_INCREMENT with a separate PRIMARY KEY
    ''' clause. Any other iServerType, including the default -1, gets the Identity(1,1) form.
    ''' Offline gets the counter/Text form. The table name takes only the prefix and no language
    ''' code, so one profile table serves every language.
    ''' </summary>
    Public Function CreateProfile(ByVal bOnline As Boolean, ByVal sTblPrefix As String, ByVal sLngCode As String, Optional ByVal iServerType As Integer = -1 _
                                  ) As String
        If (bOnline) Then
            ' The server type is compared only when online. Offline, iServerType is never read, so
            ' callers can omit it.
            If iServerType = DataAccessManager.DatabaseServerType.MySql Then
                _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_Profile (" _
                    & "Profile_NId int(4) NOT NULL AUTO_INCREMENT," _
                    & "PRIMARY KEY (Profile_NId)," _
                    & "Profile_Name varchar(100)," _
                    & "Profile_EMail varchar(150)," _
                    & "Profile_Country varchar(100)," _
                    & "Profile_Org varchar(100)," _
                    & "Profile_Org_Type varchar(50))"
            Else
                _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_Profile (" _
                & "Profile_NId int Identity(1,1) primary key," _
                    & "Profile_Name varchar(100)," _
                    & "Profile_EMail varchar(150)," _
                    & "Profile_Country varchar(100)," _
                    & "Profile_Org varchar(100)," _
                    & "Profile_Org_Type varchar(50))"
            End If

        Else
            ' In this offline form, counter is an auto-numbering key and Text(n) a sized string.
            ' The column sizes match the online branches: 100, 150, 100, 100 and 50.
            _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_Profile (" _
                & "Profile_NId counter primary key," _
                & "Profile_Name Text(100)," _
                & "Profile_EMail Text(150)," _
                & "Profile_Country text(100)," _
                & "Profile_Org Text(100)," _
                & "Profile_Org_Type Text(50))"
        End If
        Return _SQLString
    End Function


    ''' <summary>
    ''' Builds the CREATE TABLE for Notes_Data, the link table that pairs a note id with a data id.
    ''' It branches on bOnline and the MySQL type the same way CreateProfile does. Like
    ''' Notes_Profile, the table name has no language code.
    ''' </summary>
    Public Function CreateNotesData(ByVal bOnline As Boolean, ByVal sTblPrefix As String, ByVal sLngCode As String, Optional ByVal iServerType As Integer = -1 _
                                  ) As String
        If (bOnline) Then
            If iServerType = DataAccessManager.DatabaseServerType.MySql Then
                _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_Data (" _
                    & "Notes_Data_NId int(4) NOT NULL AUTO_INCREMENT," _
                    & "PRIMARY KEY (Notes_Data_NId)," _
                    & "Notes_NId int(4)," _
                    & "Data_NId int(4))"
            Else
                _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_Data (" _
                    & "Notes_Data_NId int Identity(1,1) primary key," _
                    & "Notes_NId int," _
                    & "Data_NId int)"
            End If

        Else
            _SQLString = "CREATE TABLE " & sTblPrefix & "Notes_Data (" _
                & "Notes_Data_NId counter primary key," _
                & "Notes_NId number," _
                & "Data_NId number)"
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' Returns, for each profile that owns a row with the given Notes_Nid, that profile's total row
    ''' count across the whole language's notes table. For example, with prefix "UT_" and code
    ''' "_en", note 7 written by profile 3, and profile 3 owning 5 notes, it yields the single row
    ''' (3, 5).
    ''' </summary>
    Function GetProfileNidWCountFromNotes(ByVal notesNID As Integer, ByVal tblPrefix As String, ByVal lngCode As String) As String
        Dim TBLNotes As String
        Dim sqlRtn As String = String.Empty
        TBLNotes = tblPrefix & "Notes" & lngCode

        sqlRtn = " Select Profile_Nid,count(*)"
        sqlRtn = sqlRtn & " From(" & TBLNotes & ")"
        ' The subquery only picks which profiles to report. The outer count still covers all of
        ' their notes, not just note notesNID.
        sqlRtn = sqlRtn & " where  profile_nid in (SELECT distinct (Profile_NId)" _
                    & " FROM " & TBLNotes & " where Notes_Nid = " & notesNID & ")"

        sqlRtn = sqlRtn & " group by profile_Nid;"

        Return sqlRtn
    End Function

    ''' <summary>
    ''' Uses the same shape as GetProfileNidWCountFromNotes, grouped on Classification_NId. It gives
    ''' each classification used by the given note together with how many notes in the table use
    ''' that classification.
    ''' </summary>
    Function GetClassificationNidWCountFromNotes(ByVal notesNID As Integer, ByVal tblPrefix As String, ByVal lngCode As String) As String
        Dim TBLNotes As String
        Dim sqlRtn As String = String.Empty
        TBLNotes = tblPrefix & "Notes" & lngCode

        sqlRtn = " Select Classification_NId,count(*)"
        sqlRtn = sqlRtn & " From(" & TBLNotes & ")"
        sqlRtn = sqlRtn & " where  Classification_NId in (SELECT distinct (Classification_NId)" _
                    & " FROM " & TBLNotes & " where Notes_Nid =" & notesNID & ")"

        sqlRtn = sqlRtn & " group by Classification_NId;"

        Return sqlRtn
    End Function

    ''' <summary>
    ''' notesNID is a comma-separated id list pasted into IN(...), for example "4,9" gives in(4,9).
    ''' The list is matched against Data_Nid, so this removes every note link belonging to those
    ''' data rows.
    ''' </summary>
    Public Function DeleteNotesFromNotesData(ByVal notesNID As String, Optional ByVal sTBLPrefix As String = "", Optional ByVal sLngCode As String = "") As String
        _SQLString = String.Empty
        _SQLString = "Delete   from " & sTBLPrefix & "Notes_Data where Data_Nid in(" & notesNID & ")"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Deletes rows from the language-specific notes table whose Notes_Nid is in the
    ''' comma-separated list. With the defaults, the table name is just "Notes".
    ''' </summary>
    Public Function DeleteNotesFromNotes(ByVal notesNID As String, Optional ByVal sTBLPrefix As String = "",
                                        Optional ByVal sLngCode As String = "") As String

        _SQLString = String.Empty
        _SQLString = "Delete   from " & sTBLPrefix & "Notes" & sLngCode & " where Notes_Nid in (" & notesNID & ")"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Deletes profiles by a comma-separated Profile_Nid list. Notes_Profile carries no language
    ''' code, so sLngCode does not change the target table.
    ''' </summary>
    Public Function DeleteProfile(ByVal profileNIDs As String, Optional ByVal sTBLPrefix As String = "",
                                        Optional ByVal sLngCode As String = "") As String

        _SQLString = String.Empty
        _SQLString = "Delete   from " & sTBLPrefix & "Notes_Profile where Profile_Nid in(" & profileNIDs & ")"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Unlike Notes_Profile, the classification table name includes the language code, so the code
    ''' must match the one used when its notes were stored.
    ''' </summary>
    Public Function DeleteClassification(ByVal classificationNIDs As String, Optional ByVal sTBLPrefix As String = "",
                                        Optional ByVal sLngCode As String = "") As String
        _SQLString = String.Empty
        _SQLString = "Delete   from " & sTBLPrefix & "Notes_Classification" & sLngCode & " where Classification_Nid in(" & classificationNIDs & ")"
        Return _SQLString
    End Function

    ''' <summary>
    ''' The list is compared with Notes_NId, not Data_NId. The result is each listed note id that
    ''' has at least one Notes_Data row, returned once per id because of the GROUP BY.
    ''' </summary>
    Public Function GetNotesNidWCountFromNotesData(ByVal dataNIds As String, ByVal sTBLPrefix As String, ByVal sLngCode As String) As String
        _SQLString = String.Empty
        _SQLString = "Select Notes_NId"
        _SQLString = _SQLString & " FROM " & sTBLPrefix & "Notes_Data"
        _SQLString = _SQLString & " WHERE Notes_NId In (" & dataNIds & "  )"
        _SQLString = _SQLString & " GROUP BY Notes_NId having count(*)>0;"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Given data ids, returns each note id linked to any of them, without repeats.
    ''' </summary>
    Public Function GetDistinctNotesNidFromNotesData(ByVal dataNIds As String, ByVal sTBLPrefix As String, ByVal sLngCode As String) As String
        _SQLString = String.Empty
        _SQLString = "Select distinct(Notes_nid)  from " & sTBLPrefix & "Notes_Data "
        _SQLString = _SQLString & " where(Data_Nid IN (" & dataNIds & "))"
        Return _SQLString
    End Function

    Public Function GetNotesData(Optional ByVal sTBLPrefix As String = "", Optional ByVal sLngCode As String = "") As String
        _SQLString = String.Empty
        _SQLString = "Select *  from " & sTBLPrefix & "Notes_Data "
        Return _SQLString
    End Function
    ''' <summary>
    ''' Returns only the three key columns of the notes table. This is enough to see which
    ''' classification and profile each note points to.
    ''' </summary>
    Public Function GetNidsFromNotes(Optional ByVal sTBLPrefix As String = "", Optional ByVal sLngCode As String = "") As String
        _SQLString = String.Empty
        _SQLString = "Select notes_nid,classification_nid,profile_nid  from " & sTBLPrefix & "Notes" & sLngCode
        Return _SQLString
    End Function

#End Region
#Region "Imports"

    ''' <summary>
    ''' Adds DATABASENAME and ACCEPT columns to the fixed-name table UT_Notes_Data, ignoring any
    ''' prefix. These columns must exist before IMP_InsertInNotesData or IMP_GetNotes run, because
    ''' both read or write them.
    ''' </summary>
    Public Function IMP_ChangeNotesDataTable() As String
        Dim sqlRtn As String = String.Empty
        sqlRtn = "ALTER TABLE  UT_Notes_Data ADD COLUMN DATABASENAME TEXT(100) , ACCEPT YESNO"
        Return sqlRtn
    End Function

    ''' <summary>
    ''' Adds the same two columns to Temp_Notes. IMP_Update_NewNotesNid writes TN.DATABASENAME, so
    ''' this call has to come first whenever dbName is passed there.
    ''' </summary>
    Public Function IMP_ChangeTempNotesTable() As String
        Dim sqlRtn As String = String.Empty
        sqlRtn = "ALTER TABLE  Temp_Notes ADD COLUMN DATABASENAME TEXT(100) , ACCEPT YESNO"
        Return sqlRtn
    End Function

    ''' <summary>
    ''' Adds the import columns to the language-specific notes table. targetDbName is not part of
    ''' the statement.
    ''' </summary>
    Public Function IMP_ChangeDBStructure(ByVal sTblPrefix As String, ByVal sLngCode As String, ByVal targetDbName As String) As String
        Dim sqlRtn As String = String.Empty
        sqlRtn = "ALTER TABLE " & sTblPrefix & "Notes" & sLngCode & " ADD COLUMN DATABASENAME TEXT(100)   , ACCEPT YESNO"
        Return sqlRtn
    End Function

    ''' <summary>
    ''' Maps each imported note in Temp_Notes to an existing note. A match needs the same new
    ''' classification id, the same new profile id and the same Notes text. Each matched row gets
    ''' New_Notes_Nid and Mapped=1. Temp_Notes must already hold New_Classification_Nid and
    ''' New_Profile_Nid for the join to find anything.
    ''' </summary>
    Public Function IMP_Update_NewNotesNid(ByVal sTblPrefix As String, ByVal sLngCode As String, Optional ByVal dbName As String = "") As String
        _SQLString = " UPDATE " & sTblPrefix & "Notes" & sLngCode &
        " AS N INNER JOIN Temp_Notes AS TN ON (N.Classification_NId = TN.New_Classification_Nid) AND (N.Profile_NId = TN.New_Profile_Nid) " _
         & " SET TN.New_Notes_Nid = N.Notes_Nid , TN.Mapped=1 "
        ' Only the file name part of dbName is stored, so "folder\src.mdb" becomes 'src.mdb'. A
        ' blank or whitespace-only dbName leaves DATABASENAME unchanged.
        If (Trim(dbName).Length > 0) Then
            _SQLString = _SQLString & " , TN.DATABASENAME = '" & SqlText(System.IO.Path.GetFileName(dbName)) & "'"
        End If
        ' The text comparison sits in WHERE, not in the join, but it still limits the update to
        ' rows whose note text is identical.
        _SQLString = _SQLString & " where N.Notes=TN.notes"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Copies links into the target Notes_Data. It reads data ids from _Notes rows matched on the
    ''' old Notes_Nid and pairs them with the New_Notes_Nid and DATABASENAME recorded by
    ''' IMP_Update_NewNotesNid. Rows of Temp_Notes without a match in _Notes add nothing.
    ''' </summary>
    Public Function IMP_InsertInNotesData(ByVal sTblPrefix As String) As String
        _SQLString = " INSERT INTO  " & sTblPrefix & "Notes_Data " _
        & " (DATA_NID,NOTES_NID,DATABASENAME) " _
        & " SELECT TND.DATA_NID,TN.NEW_NOTES_NID,TN.DATABASENAME" _
        & " FROM Temp_Notes AS TN " _
        & " INNER JOIN _Notes AS TND ON TN.Notes_Nid = TND.Notes_NId"
        Return _SQLString
    End Function
    ''' <summary>
    ''' tableName is compared case-insensitively. Only "notes_data" and "notes" are recognised, and
    ''' any other name returns an empty string. The language code is appended only for the notes
    ''' table.
    ''' </summary>
    Public Function IMP_GetTables(ByVal tableName As String, Optional ByVal lang As String = "", Optional ByVal dbPrefix As String = "") As String
        Dim sqlRTN As String = String.Empty
        Select Case tableName.ToLower
            Case "Notes_Data".ToLower
                sqlRTN = "Select * from " & dbPrefix & "Notes_data"
            Case "Notes".ToLower
                sqlRTN = "Select * from " & dbPrefix & "Notes" & lang
        End Select

        Return sqlRTN
    End Function

    ''' <summary>
    ''' Lists every data value that has at least one note. The row is built from Notes to Notes_Data
    ''' to Data, then out to area, time period, indicator/unit/subgroup and the classification
    ''' joined through D.Source_NId. Because every join is INNER, a data row missing any of these
    ''' lookups is dropped.
    ''' </summary>
    Function IMP_GetDataView(ByVal dbPrefix As String, lang As String) As String
        Dim sqlRTN As String = String.Empty
        Dim sTBLUnit As String = String.Empty
        Dim sTBLSubGroupVal As String = String.Empty
        Dim sTBLIndicatorClassification As String = String.Empty
        Dim sTBLIUS As String = String.Empty
        Dim sTBLIndicator As String = String.Empty
        Dim sTBLData As String = String.Empty
        Dim sTBLArea As String = String.Empty
        Dim sTBLTimePeriod As String = String.Empty
        Dim sTBLND As String = String.Empty
        Dim sTBLNotes As String = String.Empty
        sTBLUnit = dbPrefix & "Unit" & lang
        sTBLSubGroupVal = dbPrefix & "Subgroup_Vals" & lang
        sTBLIUS = dbPrefix & "Indicator_Unit_Subgroup"
        sTBLIndicatorClassification = dbPrefix & "Indicator_Classifications" & lang
        sTBLData = dbPrefix & "Data"
        sTBLArea = dbPrefix & "Area" & lang
        sTBLTimePeriod = dbPrefix & "TimePeriod"
        sTBLIndicator = dbPrefix & "Indicator" & lang
        sTBLND = dbPrefix & "Notes_Data "
        sTBLNotes = dbPrefix & "Notes" & lang

        ' DISTINCT collapses the repeats that appear when one data row is linked to several notes.
        sqlRTN = "SELECT DISTINCT D.Data_NId, I.Indicator_Name, SG.Subgroup_Val, U.Unit_Name, A.Area_ID, A.Area_Name, T.TimePeriod, IC.IC_Name, D.Data_Value "
        sqlRTN = sqlRTN & "FROM  " & sTBLNotes & " AS N INNER JOIN (( "
        sqlRTN = sqlRTN & sTBLUnit & "  AS U INNER JOIN ( "
        sqlRTN = sqlRTN & sTBLSubGroupVal & " AS SG INNER JOIN ( "
        sqlRTN = sqlRTN & sTBLTimePeriod & " AS T INNER JOIN (( "
        sqlRTN = sqlRTN & sTBLIndicator & " AS I INNER JOIN "
        sqlRTN = sqlRTN & sTBLIUS & " AS IUS ON I.Indicator_NId = IUS.Indicator_NId)"
        sqlRTN = sqlRTN & " INNER JOIN ( "
        sqlRTN = sqlRTN & sTBLIndicatorClassification & " AS IC INNER JOIN ( "
        sqlRTN = sqlRTN & sTBLArea & "  AS A INNER JOIN "
        ' The nesting of these parentheses fixes the join order. A change to one ON clause has to
        ' keep each opening "((" or "( " paired with its closing ") ON".
        sqlRTN = sqlRTN & sTBLData & " AS D ON A.Area_NId = D.Area_NId) ON IC.IC_NId = D.Source_NId) ON IUS.IUSNId = D.IUSNId) ON T.TimePeriod_NId = D.TimePeriod_NId) "
        sqlRTN = sqlRTN & "ON SG.Subgroup_Val_NId = IUS.Subgroup_Val_NId) ON U.Unit_NId = IUS.Unit_NId) "
        sqlRTN = sqlRTN & "INNER JOIN " & sTBLND & " AS ND ON D.Data_NId = ND.Data_NId) ON N.Notes_NId = ND.Notes_NId;"
        Return sqlRTN
    End Function
    ''' <summary>
    ''' Lists each note link with its note text, date, approval flag, author profile fields and
    ''' classification name. It selects ND.Accept and ND.DatabaseName, so the prefixed Notes_Data
    ''' must already carry the columns added during import. N.Notes appears twice in the select
    ''' list.
    ''' </summary>
    Function IMP_GetNotes(ByVal dbPrefix As String, lang As String) As String
        Dim sqlRTN As String = String.Empty
        Dim sTBLNotesData As String = String.Empty
        Dim sTBLNotes As String = String.Empty
        Dim sTBLProfile As String = String.Empty
        Dim sTBLClassification As String = String.Empty

        sTBLNotesData = dbPrefix & "Notes_Data"
        sTBLNotes = dbPrefix & "Notes" & lang
        sTBLProfile = dbPrefix & "Notes_Profile"
        sTBLClassification = dbPrefix & "Notes_Classification" & lang

        sqlRTN = "SELECT ND.Accept, ND.Notes_Data_Nid ,ND.DatabaseName, N.Notes, "
        sqlRTN = sqlRTN & "N.Notes_DateTime, NP.Profile_Name, NP.Profile_EMail, "
        sqlRTN = sqlRTN & "NP.Profile_Country, NP.Profile_Org, NP.Profile_Org_Type, "
        sqlRTN = sqlRTN & " NC.Classification_Name , ND.Data_NId, ND.Notes_NId, N.Notes ,N.Notes_Approved " _
         & " FROM (( " & sTBLNotesData & "  AS ND INNER JOIN " & sTBLNotes & " AS N "
        sqlRTN = sqlRTN & "ON ND.Notes_NId = N.Notes_NId) INNER JOIN " & sTBLProfile & " AS NP ON N.Profile_NId = NP.Profile_NId) "
        sqlRTN = sqlRTN & "INNER JOIN " & sTBLClassification & "  AS NC ON N.Classification_NId = NC.Classification_NId;"
        Return sqlRTN
    End Function
    ''' <summary>
    ''' Drops the accept and DatabaseName columns from the prefixed Notes_Data. This undoes
    ''' IMP_ChangeNotesDataTable for that table once the import data is no longer needed.
    ''' </summary>
    Function IMP_RestoreDatabaseStructure(ByVal dbPrefix As String) As String
        Dim sqlRTN As String = String.Empty
        sqlRTN = "ALTER TABLE " & dbPrefix & "Notes_Data Drop column accept , DatabaseName"
        Return sqlRTN
    End Function

    ''' <summary>
    ''' Removes link rows by their own key, Notes_Data_Nid, taken as a comma-separated list. It does
    ''' not use note or data ids.
    ''' </summary>
    Function IMP_DeleteFromNotesData(ByVal dbPrefix As String, ByVal nID As String) As String
        Dim sqlRTN As String = String.Empty
        sqlRTN = "Delete from  " & dbPrefix & "Notes_Data where Notes_Data_Nid    IN (" & nID & ")"
        Return sqlRTN
    End Function

    ''' <summary>
    ''' Returns each note id that is still referenced by some Notes_Data row.
    ''' </summary>
    Function IMP_GetDistinctNotes_NID(ByVal dbPrefix As String) As String
        Dim sqlRTN As String = String.Empty
        sqlRTN = "Select Distinct Notes_NID from " & dbPrefix & "Notes_Data "
        Return sqlRTN
    End Function

    ''' <summary>
    ''' Uses NOT IN, so every note whose id is absent from the list is deleted. When nID holds the
    ''' ids returned by IMP_GetDistinctNotes_NID, this removes every note that no Notes_Data row
    ''' points to.
    ''' </summary>
    Function IMP_DeleteFromNOtes(ByVal dbPrefix As String, ByVal lang As String, ByVal nID As String) As String
        Dim sqlRTN As String = String.Empty
        sqlRTN = "Delete from  " & dbPrefix & "Notes" & lang & "  where Notes_Nid NOT  IN (" & nID & ")"
        Return sqlRTN
    End Function
#End Region

#Region "Get/Update Icon File"

    ''' <summary>
    ''' Creates the Icons table. The online form uses Identity and an Image column for the picture.
    ''' The offline form uses counter and OLEObject. Both limit Icon_Type to 3 characters and
    ''' Element_Type to 2.
    ''' </summary>
    Function CreateIconsTbl(ByVal sTblPrefix As String, Optional ByVal bForOnline As Boolean = False) As String
        If (bForOnline) Then
            _SQLString = "CREATE TABLE " & sTblPrefix & "Icons (Icon_NId int Identity   (1,1) primary key," _
            & "Icon_Type varchar(3)," _
            & "Icon_Dim_W int," _
            & "Icon_Dim_H int," _
            & "Element_Type varchar(2)," _
            & "Element_NId int," _
            & "Element_Icon Image)"
        Else
            _SQLString = "CREATE TABLE " & sTblPrefix & "Icons (Icon_NId counter primary key," _
            & "Icon_Type Text(3)," _
            & "Icon_Dim_W number," _
            & "Icon_Dim_H number," _
            & "Element_Type Text(2)," _
            & "Element_NId number," _
            & "Element_Icon OLEObject)"
        End If
        Return _SQLString
    End Function

    ''' <summary>
    ''' iAction picks the statement: 1 insert, 2 update, 3 delete, 4 fetch the icon with its size
    ''' and type, 5 check whether an icon exists. Every action except insert finds the row by
    ''' Element_Type plus Element_NId. Any other iAction returns an empty string. sElement_Nid is
    ''' pasted unquoted, so it must be numeric text.
    ''' </summary>
    Function FetchAndUpdateIcons(ByVal iAction As Integer, ByVal sTblName As String, Optional ByVal sIconType As String = "", Optional ByVal iWidth As Integer = 0, Optional ByVal iHeight As Integer = 0, Optional ByVal sElement_Type As String = "", Optional ByVal sElement_Nid As String = "") As String
        Dim strSQLString As String = ""
        If iAction = 1 Then 'add
            ' The image bytes are not in the text. The caller must bind one positional parameter
            ' for the trailing ?.
            strSQLString = "INSERT INTO " & TablePrefix & sTblName & " (Icon_Type,Icon_Dim_W,Icon_Dim_H,Element_Type,Element_NId,Element_Icon) VALUES ('" & SqlText(sIconType) & "'," & iWidth & "," & iHeight & ",'" & SqlText(sElement_Type) & "'," & sElement_Nid & ",?)"
        ElseIf iAction = 2 Then
            ' An empty sIconType means replace only the picture, using the named placeholder
            ' @Element_Icon. Otherwise type, width, height and picture are all rewritten, and the
            ' picture is bound through a positional ?.
            If sIconType = "" Then
                strSQLString = "UPDATE " & TablePrefix & sTblName & " set Element_Icon = @Element_Icon where Element_Type ='" & SqlText(sElement_Type) & "' and Element_NId =" & sElement_Nid
            Else
                strSQLString = "UPDATE " & TablePrefix & sTblName & " set Icon_Type ='" & SqlText(sIconType) & "',Icon_Dim_W =" & iWidth & " ,Icon_Dim_H =" & iHeight & ",Element_Icon = ? where Element_Type ='" & SqlText(sElement_Type) & "' and Element_NId =" & sElement_Nid
            End If
        ElseIf iAction = 3 Then
            strSQLString = "DELETE FROM " & TablePrefix & sTblName & " where Element_Type = '" & SqlText(sElement_Type) & "' and Element_NId = " & sElement_Nid
        ElseIf iAction = 4 Then
            strSQLString = "Select Element_Icon,Element_NId,Icon_Dim_W,Icon_Dim_H,Icon_Type,Icon_NId  from " & TablePrefix & sTblName & " where Element_Type = '" & SqlText(sElement_Type) & "' and Element_NId =" & sElement_Nid
        ElseIf iAction = 5 Then
            strSQLString = "Select Element_NId from " & TablePrefix & sTblName & " where Element_Type = '" & SqlText(sElement_Type) & "' AND Element_NId  =" & sElement_Nid
        End If
        Return strSQLString
    End Function

#End Region

#Region "WDI Related"
    ''' <summary>
    ''' For Insert, it builds the column list and the value list in parallel using the same three
    ''' conditions, so each optional column lines up with its value. For Update, it sets only the
    ''' fields supplied. Any other query type returns Nothing.
    ''' </summary>
    Public Function WDI_Save_Data(ByVal eQueryType As QueryType, ByVal sIndicatorid As String, ByVal sTimeid As String, ByVal sAreaid As String,
                            ByVal sSourceid As String, ByVal sData As String, ByVal sStart_date As String,
                            ByVal sEnd_Date As String, Optional ByVal sDenominator As String = "", Optional ByVal iFootnotes As Integer = -99, Optional ByVal sDataNid As String = "") As String

        If eQueryType = QueryType.Insert Then
            ' -99 stands for "not supplied". On insert, Footnote_Nid is still always written, so
            ' -99 is replaced with -1 first.
            If iFootnotes = -99 Then iFootnotes = -1

            Dim strSQLString As String = "Insert Into " & TablePrefix & "Data(IUSNID,TimePeriod_NId,Area_Nid,Source_Nid,Data_Value,Footnote_Nid"
            If sStart_date.Length <> 0 Then
                strSQLString = strSQLString & ",Start_Date"
            End If
            If sEnd_Date.Length <> 0 Then
                strSQLString = strSQLString & ",End_Date"
            End If
            If sDenominator.Length <> 0 Then
                ' The closing parenthesis of the column list is written here in both branches. Any
                ' new optional column has to go before this block and also have a matching value
                ' added below.
                strSQLString = strSQLString & ",Data_Denominator)"
            Else
                strSQLString = strSQLString & ")"
            End If
            strSQLString = strSQLString & " Values('" & SqlText(sIndicatorid) & "','" & SqlText(sTimeid) & "','" & SqlText(sAreaid) & "','" & SqlText(sSourceid) & "','" & SqlText(sData) & "'," & iFootnotes    '* Corrected database type
            If sStart_date.Length <> 0 Then
                ' CDate throws if sStart_date is not a date. The resulting Date is turned back
                ' into text by concatenation, so its format follows the current culture.
                strSQLString = strSQLString & ",'" & CDate(sStart_date) & "'"
            End If
            If sEnd_Date.Length <> 0 Then
                strSQLString = strSQLString & ",'" & CDate(sEnd_Date) & "'"
            End If
            If sDenominator.Length <> 0 Then
                strSQLString = strSQLString & ",'" & SqlText(sDenominator) & "')"
            Else
                strSQLString = strSQLString & ")"
            End If
            Return strSQLString
        ElseIf eQueryType = QueryType.Update Then
            ' Each comma is written only when an earlier field was written. For example, passing
            ' only a denominator and footnote 5 gives "Data_Denominator ='x' ,  Footnote_Nid = 5".
            ' At least one of the three fields must be supplied for the SET clause to have
            ' content.
            Dim strsqlstring As String = "Update " & TablePrefix & "Data Set "
            If sData.Length > 0 Then
                strsqlstring = strsqlstring & " Data_value = '" & SqlText(sData) & "'"
            End If
            If sDenominator.Length <> 0 Then
                If sData.Length > 0 Then strsqlstring = strsqlstring & " , "
                strsqlstring = strsqlstring & "Data_Denominator ='" & SqlText(sDenominator) & "'"
            End If
            ' Here -99 leaves Footnote_Nid untouched, so passing -1 explicitly is the way to write
            ' -1.
            If iFootnotes <> -99 Then
                If sData.Length > 0 Or sDenominator.Length <> 0 Then strsqlstring = strsqlstring & " , "
                strsqlstring = strsqlstring & " Footnote_Nid = " & iFootnotes
            End If
            strsqlstring = strsqlstring & " Where Data_Nid = " & sDataNid
            Return strsqlstring
        End If

        Return Nothing
    End Function

#Region "DxXmlSpreadSheet Queries"
    ''' <summary>
    ''' Reads every area using msTblPrefix, while the other spreadsheet queries use TablePrefix.
    ''' Both forms add mlngTbl_Suffix as the language part.
    ''' </summary>
    Function GetAllArea() As String
        _SQLString = "Select Area_Id, Area_GID, Area_Name, Area_Nid From " _
            & msTblPrefix & "AREA" & mlngTbl_Suffix
        Return _SQLString
    End Function

    ''' <summary>
    ''' Units reachable from one indicator through Indicator_Unit_Subgroup. DISTINCT removes
    ''' repeats, because one unit appears once per subgroup it is paired with.
    ''' </summary>
    Function DxXLSGetUnit(ByVal IndicatorNid As Integer) As String
        _SQLString = "Select Distinct U.Unit_Name,U.Unit_NId,U.Unit_GId From " _
        & TablePrefix & "Indicator_Unit_Subgroup IUS," & TablePrefix & "Unit" & mlngTbl_Suffix & " U" _
        & " Where IUS.Unit_Nid = U.Unit_Nid and IUS.Indicator_Nid=" & IndicatorNid & " ORDER BY Unit_Name"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Uses a substring match, so "rate" finds any indicator name that contains it, sorted by name.
    ''' </summary>
    Function DxXLSGetIndicator(ByVal Indicator As String) As String
        _SQLString = "Select Indicator_Name, Indicator_Nid ,Indicator_GId From " _
         & TablePrefix & "Indicator" & mlngTbl_Suffix & "  Where Indicator_Name like '%" & SqlText(Indicator) & "%' ORDER BY Indicator_Name"

        Return _SQLString
    End Function

    ''' <summary>
    ''' Subgroups valid for one indicator and unit pair, drawn from the same IUS table as
    ''' DxXLSGetUnit. This lets a picker narrow from indicator to unit to subgroup.
    ''' </summary>
    Function DxXLSGetSubgroup(ByVal UnitNid As Integer, ByVal IndicatorNid As Integer) As String
        _SQLString = "Select Distinct SG.Subgroup_Val_NId,SG.Subgroup_Val,SG.Subgroup_Val_GId From " & TablePrefix & "Indicator_Unit_Subgroup" _
            & " IUS," & TablePrefix & "SubGroup_Vals" & mlngTbl_Suffix & " SG" _
            & " where IUS.Subgroup_Val_Nid = SG.Subgroup_Val_Nid and IUS.Unit_NId=" _
            & UnitNid & " and IUS.Indicator_NId=" & IndicatorNid & _
            " ORDER BY Subgroup_Val"
        Return _SQLString
    End Function

    ''' <summary>
    ''' NAMEs filters by name substring. PARENT takes search as a parent area id, and CInt throws if
    ''' it is not numeric. NIDs, the default, or any other value applies no filter and returns all
    ''' areas.
    ''' </summary>
    Function DxXLSGetArea(ByVal search As String, Optional eIDType As IDType = IDType.NIDs) As String
        _SQLString = "Select A.Area_Name, A.Area_NId, A.Area_ID, A.Area_GId  From " & TablePrefix & "Area" & mlngTbl_Suffix & " A"

        If eIDType = IDType.NAMEs Then
            _SQLString = _SQLString & " where A.Area_Name like '%" & SqlText(search) & "%' "
        ElseIf eIDType = IDType.PARENT Then
            _SQLString = _SQLString & " where A.Area_Parent_Nid = " & CInt(search) & " "
        End If
        _SQLString = _SQLString & " ORDER BY Area_Name "

        Return _SQLString
    End Function
    ''' <summary>
    ''' Matches the parent by exact name. If several areas share that name, the children of all of
    ''' them are returned.
    ''' </summary>
    Function DxXLSGetChildArea(ByVal ParentName As String) As String
        _SQLString = "Select A.*  From " & TablePrefix & "Area" & mlngTbl_Suffix & " A where A.Area_Parent_Nid in (Select A.Area_Nid From " _
            & TablePrefix & "Area" & mlngTbl_Suffix & " A" & " where A.Area_Name='" & SqlText(ParentName) & "')" _
            & "  ORDER BY Area_Name"

        Return _SQLString
    End Function

    ''' <summary>
    ''' The DxXLSDelete methods each empty a whole table with no WHERE clause, except
    ''' DxXLSDeleteSource. Only tables whose names are built with mlngTbl_Suffix are limited to one
    ''' language.
    ''' </summary>
    Function DxXLSDeleteFromDatatable() As String
        _SQLString = "Delete  from " & TablePrefix & "Data"

        Return _SQLString
    End Function

    Function DxXLSDeleteFromNotesDataTable() As String
        _SQLString = "Delete  from " & TablePrefix & "Notes_Data"

        Return _SQLString
    End Function

    Function DxXLSDeleteFromNotes() As String
        _SQLString = "Delete  from " & TablePrefix & "Notes" & mlngTbl_Suffix

        Return _SQLString
    End Function

    Function DxXLSDeleteFromNotesProfile() As String
        _SQLString = "Delete  from " & TablePrefix & "Notes_profile"

        Return _SQLString
    End Function

    Function DxXLSDeleteFromNotesClassification() As String
        _SQLString = "Delete  from " & TablePrefix & "Notes_Classification" & mlngTbl_Suffix

        Return _SQLString
    End Function

    Function DxXLSDeleteFromFootNotes() As String
        _SQLString = "Delete  from " & TablePrefix & "FootNote" & mlngTbl_Suffix

        Return _SQLString
    End Function

    Function DxXLSDeleteSource() As String
        ' Only classification rows with IC_type 'SR' are removed, so other classification types
        ' stay.
        _SQLString = "Delete  from " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & "  where IC_type='SR'"
        Return _SQLString
    End Function

    Function DxXLSDeleteFromTimeperiod() As String
        _SQLString = "Delete  from " & TablePrefix & "TimePeriod"

        Return _SQLString

    End Function
    Function DxXLSGetLangauges() As String
        _SQLString = "Select * FROM " & TablePrefix & "Language"

        Return _SQLString
    End Function

    Function DxXLSGetAreaID(ByVal AreaID As String) As String
        _SQLString = "Select Area_nid from " & TablePrefix & "Area" & mlngTbl_Suffix & " where  Area_ID = '" & SqlText(AreaID) & "'"
        Return _SQLString
    End Function

    ''' <summary>
    ''' Resolves one IUSNId from the three GIDs. It returns no row unless the indicator, unit and
    ''' subgroup are all linked through the same IUS row.
    ''' </summary>
    Function DxXLSGetIUSNId(ByVal indicatorGID As String, ByVal unitGID As String, ByVal SGGID As String) As String
        _SQLString = "Select  IUS.IUSNId FROM " & TablePrefix & "Subgroup_Vals" & mlngTbl_Suffix & " AS SG INNER JOIN ( " _
                & TablePrefix & "Unit" & mlngTbl_Suffix & " AS U INNER JOIN (" & TablePrefix & "Indicator" & mlngTbl_Suffix & " AS I INNER JOIN " & TablePrefix & "Indicator_Unit_Subgroup AS IUS ON I.Indicator_NId = IUS.Indicator_NId) ON U.Unit_NId = IUS.Unit_NId) ON SG.Subgroup_Val_NId = IUS.Subgroup_Val_NId where  "
        _SQLString = _SQLString & " I.Indicator_GId= '" & SqlText(indicatorGID) & "' and U.Unit_GID='" & SqlText(unitGID) & "' and SG.Subgroup_Val_GId='" & SqlText(SGGID) & "'"
        Return _SQLString
    End Function

    ''' <summary>
    ''' The parameters arrive as parent, gid, name, type, but the columns are listed as parent,
    ''' name, type, gid. The Values list follows the column order. IC_Parent_Nid is written as
    ''' quoted text.
    ''' </summary>
    Function DxXLSInsertSource(ByVal parentNID As String, ByVal gid As String, ByVal sourceName As String, ByVal sourceType As String) As String
        _SQLString = "INSERT INTO " & TablePrefix & "Indicator_classifications" & mlngTbl_Suffix & "(IC_Parent_Nid,IC_Name,IC_Type,IC_GId)"
        _SQLString = _SQLString & " Values( '" & SqlText(parentNID) & "' , '" & SqlText(sourceName) & "' , '" & SqlText(sourceType) & "' , '" & SqlText(gid) & "' )"
        Return _SQLString
    End Function

    ''' <summary>
    ''' tabletype is matched case-insensitively against "indicator", "unit" and "subgroup". An
    ''' unknown type returns an empty string. The count includes only rows where both the GID and
    ''' the name match exactly.
    ''' </summary>
    Function DxXLSCheckExistenceWithGID(ByVal tabletype As String, ByVal GID As String, ByVal name As String) As String
        Dim sqlrtn As String = String.Empty
        Select Case tabletype.ToLower
            Case "indicator"
                sqlrtn = "Select count(*)  from " & TablePrefix & "Indicator" & mlngTbl_Suffix & " Where Indicator_GID='" & SqlText(GID) & "' and Indicator_Name='" & SqlText(name) & "'"
            Case "unit"
                sqlrtn = "Select count(*) from " & TablePrefix & "Unit" & mlngTbl_Suffix & " Where Unit_GID='" & SqlText(GID) & "' and UNit_Name='" & SqlText(name) & "'"
            Case "subgroup"
                sqlrtn = "Select  count(*) from " & TablePrefix & "Subgroup_vals" & mlngTbl_Suffix & " Where Subgroup_Val_GID='" & SqlText(GID) & "' and Subgroup_Val='" & SqlText(name) & "'"
        End Select
        Return sqlrtn
    End Function
#End Region
#End Region

#End Region

#End Region


End Class
