' Stand-in for the outside assembly IndicatorClassifications, which no package registry serves:
' only the members of its enum INFORMATION_TYPE that Queries.InformationAndAssistant.vb calls.
Namespace Global.IndicatorClassifications
    Public Enum INFORMATION_TYPE
        Indicator = 1
        AREA = 2
    End Enum
End Namespace
