' Jobs 22 and 23: notes and their import.
Public Class NotesTests

    <Fact>
    Public Sub CreatesTheNotesTableForEachServer()
        Dim oQueries As Queries = NewQueries()
        ' MySql gets AUTO_INCREMENT with a separate primary key. With True and no server type the
        ' key is Identity(1,1), and with False it is counter.
        Assert.Equal("CREATE TABLE UT_Notes_en (Notes_Nid int(4) NOT NULL AUTO_INCREMENT ,PRIMARY KEY (Notes_Nid),Profile_NId int(4), Classification_NId int(4),Notes LongText,Notes_DateTime DateTime,Notes_Approved TINYINT)",
                     oQueries.CreateNotes(True, "UT_", "en", DataAccessManager.DatabaseServerType.MySql))
        Assert.StartsWith("CREATE TABLE UT_Notes_en (Notes_Nid int Identity(1,1) primary key,", oQueries.CreateNotes(True, "UT_", "en"))
        Assert.StartsWith("CREATE TABLE UT_Notes_en (Notes_Nid counter primary key,", oQueries.CreateNotes(False, "UT_", "en"))
    End Sub

    <Fact>
    Public Sub RepointsNotesDataFromTheImportedToTheTargetData()
        ' Notes that pointed at imported data are moved to the target Data_Nid found through
        ' _Data.
        Assert.EndsWith(" ON N.Data_NId = [_Data].Data_NId SET N.Data_NId = DD.Data_Nid;", NewQueries().IMP_Update_UTNotesData("UT_"))
    End Sub

    <Fact>
    Public Sub InsertsTheUnmatchedImportedNotes()
        ' Only temp notes with Mapped = 0 are inserted, carrying their new profile and
        ' classification NIds.
        Assert.Equal(" Insert into UT_Notes_en ( Profile_Nid,Classification_Nid,Notes, Notes_DateTime,Notes_Approved )  SELECT TN.NEW_Profile_Nid, TN.NEW_Classification_Nid, TN.Notes, TN.Notes_DateTime ,TN.Notes_Approved  FROM  Temp_Notes TN  WHERE(TN.Mapped = 0) ",
                     NewQueries().IMP_InsertInNotes("UT_", "_en"))
    End Sub

End Class
