' Declares option enums and builds SQL text for spreadsheet import checks; nothing here opens a
' connection or runs a query, so callers execute the returned strings themselves. Table names are
' formed from TablePrefix plus a base name, with mlngTbl_Suffix appended for Area and
' Indicator_Classifications but not for TimePeriod.
Option Strict Off

Imports System.Data.SqlClient
Imports System


Partial Public Class Queries

    Public Enum IDType
        NIDs = 1
        GIDs = 2
        SubgroupTypeNIds = 3
        NAMEs = 4
        NID_NOT_IN = 5
        SEARCH = 6
        PARENT = 7
        AREA_NID = 8
        LAYER_NID = 9
        FEATURE_NID = 10
        AREA_ID = 11
        PARENT_CHILD_NID = 12
    End Enum
    Public Enum QueryType
        Update = 1
        Insert = 2
    End Enum

    Public Enum LightHeavy
        Lite = 1
        Heavy = 2
    End Enum

    Public Enum TableType

        AREA_MAP = 1
        AREA_MAP_ALLAREAS = 2
        AREA_MAP_LAYER = 3
        AREA_MAP_FEAT = 4
        AREA_MAP_METADATA = 5
    End Enum

    ''' <summary>
    ''' Unlike the other enums here, numbering starts at 0.
    ''' </summary>
    Public Enum ClassificationType
        Sector = 0
        Goal = 1
        CF = 2
        Theme = 3
        Source = 4
        Institution = 5
        Convention = 6
    End Enum
    Public Enum LayerType
        All = 1
        Base = 2
        Feature = 3
    End Enum

    ''' <summary>
    ''' Returns a count query that matches both name and ID, so a count of zero means no area row
    ''' has that exact pair. Each single quote is doubled, so O'Brien becomes 'O''Brien' in the
    ''' literal.
    ''' </summary>
    Public Function DxXLSCheckArea(ByVal areaName As String, ByVal areaID As String) As String
        Dim strCheckAreaSQL As String = String.Empty
        strCheckAreaSQL = "Select  count(*) from " & TablePrefix & "Area" & mlngTbl_Suffix & " Where Area_Name='" & Replace(areaName, "'", "''") & "' and Area_ID='" & Replace(areaID, "'", "''") & "'"
        Return strCheckAreaSQL
    End Function

    Public Function DxXLSCheckTime(ByVal time As String) As String
        Dim strCheckTimeSQL As String = String.Empty
        strCheckTimeSQL = "Select  count(*) from " & TablePrefix & "TimePeriod Where Timeperiod='" & Replace(time, "'", "''") & "'"
        Return strCheckTimeSQL
    End Function

    ''' <summary>
    ''' Only rows with IC_Type 'SR' are counted, so a name used under another classification type
    ''' gives zero.
    ''' </summary>
    Public Function DxXLSCheckSource(ByVal sourceValue As String) As String
        Dim strCheckSourceSQL As String = String.Empty
        strCheckSourceSQL = "Select  count(*) from " & TablePrefix & "Indicator_Classifications" & mlngTbl_Suffix & " Where IC_Name ='" & Replace(sourceValue, "'", "''") & "' and IC_Type='SR'"
        Return strCheckSourceSQL
    End Function

    ''' <summary>
    ''' Returns every column of the matching rows rather than a count, with the same quote doubling
    ''' as the check queries.
    ''' </summary>
    Public Function DxXLSGetTimePeriod(ByVal timePeriod As String) As String
        Dim strTimePeriodSQL As String = String.Empty
        strTimePeriodSQL = "Select  * from " & TablePrefix & "TimePeriod Where Timeperiod='" & Replace(timePeriod, "'", "''") & "'"
        Return strTimePeriodSQL

    End Function

End Class
