''' <summary>
''' String constants for a library name, a tool category, a no-branch label and four level names,
''' plus the WriteOutLevel enumeration with five members starting at X.
''' </summary>
Module modReportingGlobals
    Friend Const LIBRARY_NAME As String = "Fimt.Reporting"
    Friend Const TOOL_CATEGORY As String = "FIMT Reporting NET"
    Friend Const NO_BRANCH As String = "No Branch"
    Friend Const ZONE_LEVEL As String = "Zone"
    Friend Const BRANCH_LEVEL As String = "Branch"
    Friend Const DIVISION_LEVEL As String = "Division"
    Friend Const SECTOR_LEVEL As String = "Sector"

    Friend Enum WriteOutLevel
        [X]
        [SECTOR]
        [DIV]
        [BRANCH]
        [ZONE]
    End Enum

End Module
