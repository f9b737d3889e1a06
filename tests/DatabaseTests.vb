' Jobs 17, 18 and 26: available databases and the registry, trimming a database, validation.
Public Class DatabaseTests

    <Fact>
    Public Sub RegistersAnAvailableDatabase()
        Assert.Equal("Insert into DB_Available_Databases(AvlDB_Name,AvlDB_Prefix)  Values('World','WD')",
                     NewQueries().UpdateDB_Insert_newDBName("World", "WD"))
    End Sub

    <Fact>
    Public Sub ReadsTheLanguagesOfTheGivenPrefix()
        ' The prefix is used as given, so "XX_" keeps its underscore, and no language suffix is
        ' added.
        Assert.Equal("SELECT Language_Code FROM XX_Language ", NewQueries().Get_RegistryLanguages("XX_"))
    End Sub

    <Fact>
    Public Sub TrimsClassificationsOutsideTheSelection()
        ' A row is deleted only when neither its own NId nor its parent's is in 1,2. Rows of type
        ' 'SR' are kept regardless.
        Assert.Equal("DELETE FROM UT_Indicator_Classifications_en where IC_NID not in (1,2) and  IC_Parent_NId not in (1,2) and IC_Type <> 'SR' ",
                     CStr(NewQueries().SPT_Delete_IC_NId("1,2", False)))
    End Sub

    <Fact>
    Public Sub ValidationNamesEveryTableWithTheGivenPrefix()
        Dim sSQL As String = NewQueries().validate_displayRecMatchTOTempdata("XX_", "_fr")
        ' Prefix "XX_" and suffix "_fr" replace the defaults in every table name, so no UT_ name
        ' is left.
        Assert.Contains(" FROM ((( XX_Unit_fr U INNER JOIN (((tempDATA INNER JOIN XX_Area_fr A ", sSQL)
        Assert.DoesNotContain("UT_", sSQL)
    End Sub

    <Fact>
    Public Sub ReportsSourcesWithNoUnderscoreAsInvalid()
        Assert.Contains(" where (instr(ic_name,'_') = 0  or ic_name is null )  and ic_type ='SR' ", NewQueries().validate_NotValidSource("UT_", "_en"))
    End Sub

End Class
