' Shared editing state and constants: the application reference, the spot fire subtype name with
' default angles kept as strings, FIMT workspace and editing flags, and two enums.
Option Compare Text
Option Explicit On

Imports ESRI.ArcGIS.Framework

Module modEditingGlobals

    Public g_App As IApplication
    Public Const SPOT_FIRE_SUBTYPE_NAME As String = "Spot Fire"
    Public Const SPOT_FIRE_DEFAULT_ANGLE As String = "45"
    Public Const POINT_FEAT_DEFAULT_ANGLE As String = "0"
    Public g_HasFimtWorkSpace As Boolean
    Public g_IsEditing As Boolean

    Enum FIMTINFOMODE
        FIMTINFOMODE_NEW
        FIMTINFOMODE_OPEN
        FIMTINFOMODE_READONLY
    End Enum

    Enum Firepoint_Attribute_Type
        ''' <summary>
        ''' FPT_None is -1 so that it lies outside the zero-based Name, Date and Angle values.
        ''' </summary>
        FPT_None = -1
        FPT_Name = 0
        FPT_Date
        FPT_Angle
    End Enum


End Module
