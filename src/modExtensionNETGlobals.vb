''' <summary>
''' Holds the shared logger instance m_pLog and the enumerations used across the extension.
''' FIMTLayers numbers sixteen layers from 0: eight current layers, then their eight _HIS
''' counterparts in the same order. FIMTCoordinateFormat numbers six display formats from 0.
''' </summary>
Public Module modExtensionNETGlobals

  Public m_pLog As clsFIMTLoggerNET

  Public Enum FIMTLayers
    FIMTLYR_PERIMETER = 0
    FIMTLYR_ZONE
    FIMTLYR_BRANCH
    FIMTLYR_DIVISION
    FIMTLYR_SECTOR
    FIMTLYR_ASSIGNMENTBREAK
    FIMTLYR_FIREPOINT
    FIMTLYR_FIRELINE
    FIMTLYR_PERIMETER_HIS
    FIMTLYR_ZONE_HIS
    FIMTLYR_BRANCH_HIS
    FIMTLYR_DIVISION_HIS
    FIMTLYR_SECTOR_HIS
    FIMTLYR_ASSIGNMENTBREAK_HIS
    FIMTLYR_FIREPOINT_HIS
    FIMTLYR_FIRELINE_HIS
  End Enum

  Public Enum FIMTCoordinateFormat
    FIMTDecimalDegrees = 0
    FIMTDegDecimalMinutes
    FIMTDegMinSec
    FIMTUsNatGrid
    FIMTMilGridRefSys
    FIMTUnivTransMercator
  End Enum

  ''' <summary>
  ''' The geometry type (esriGeometryType) that IsRightFeatureType compares for a FIMT layer.
  ''' </summary>
  Public Enum enumFimtIdLayer
    FireLine = 3
  End Enum

End Module
