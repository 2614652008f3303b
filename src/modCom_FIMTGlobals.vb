' Central store of the fixed names the add-in looks up by string: geodatabase datasets, feature
' classes, tables, fields, domains, layer keys, template folders and style items. Nothing here
' runs or holds state; every member is a compile-time constant. Names come in parallel groups, so
' a change to one usually needs a matching change in its partners. Current feature classes pair
' with Hist_ ones, domains with the fields they constrain, and the zone, branch, division and
' sector hierarchy runs through fields, domains and layer keys.
Option Compare Text

Imports System.IO

''' <summary>
''' Public Module members can be used anywhere in the project without qualifying them by the module
''' name, so renaming a constant touches every caller.
''' </summary>
Public Module modCom_FIMTGlobals

#Region "Constants"

    Public Const EXTENSION_NAME As String = "Fire Incident Mapping Tool(.net)"

    Public Const cExtensionPROGID As String = "Extension"

    ''' <summary>
    ''' An absolute path fixed at the root of drive C, so it does not move with the install folder.
    ''' </summary>
    Public Const cDEBUGFLAGFILE As String = "C:\XXFIMTDebugFlagFile.txt"

    ''' <summary>
    ''' The source and log names are kept as a pair because a Windows event source is registered to
    ''' one log; changing only one can leave the source tied to the old log.
    ''' </summary>
    Public Const cExtensionWinLogSrc As String = "FIMTExtensionNET_EventSource"
    Public Const cExtensionWinLogName As String = "FIMTExtensionNET_EventLog"

    ''' <summary>
    ''' A bare file name with no folder; callers supply the directory.
    ''' </summary>
    Public Const TEMPLATE_MDB_NAME As String = "FIMT_Template.mdb"

    'FeatureDataset Names.
    Public Const INCIDENT_FDATASET_NAME As String = "incident"
    ''' <summary>
    ''' The incident dataset pairs with the FC_ names below, and the history dataset with the
    ''' FC_HIST_ names.
    ''' </summary>
    Public Const HISTORY_FDATASET_NAME As String = "history"

    Public Const POINT_COORD_TABLE_NAME = "FirePointCoordTable"

    'Basename of file that contains the Picture Marker for North Arrow.
    Public Const NORTH_ARROW_PICT_NAME As String = "compass_rose.emf"
    Public Const NORTH_ARROW_SYM_NUM As Integer = 24
    Public Const NORTH_ARROW_SIZE As Integer = 65

    'Arcmap Style Names 
    Public Const CLR_STYLE_FILE As String = "FIMT Fire Mapping.style"
    ''' <summary>
    ''' CLR_STYLE_FILE holds the same text as FIMT_STYLE_FILE further down, so keep both in step.
    ''' </summary>
    Public Const BW_STYLE_FILE As String = "FIMT Fire Mapping BW.style"

    'Feature Class Names
    Public Const FC_PERIMETER As String = "FirePolygon"  '"Final_FirePerimeter"
    ''' <summary>
    ''' The trailing comments record alternative names; only the quoted values before them are used.
    ''' </summary>
    Public Const FC_PERIMASSIGNMENT As String = "PerimeterSector" '"Final_PerimeterAssignment"
    Public Const FC_ASSIGNMENTBREAK As String = "AssignmentBreak" '"Final_AssignmentBreak"
    Public Const FC_FIRELINE As String = "Fireline" 'FireLine (veg classified)
    Public Const FC_FIREPOINT As String = "Firepoint" '"Fire_Point"
    ''' <summary>
    ''' Each history class name is the matching current name with "Hist_" in front, e.g. FirePolygon
    ''' becomes Hist_FirePolygon.
    ''' </summary>
    Public Const FC_HIST_PERIMETER As String = "Hist_FirePolygon"
    Public Const FC_HIST_PERIMASSIGNMENT As String = "Hist_PerimeterSector"
    Public Const FC_HIST_ASSIGNMENTBREAK As String = "Hist_AssignmentBreak"
    Public Const FC_HIST_FIRELINE As String = "Hist_Fireline"
    Public Const FC_HIST_FIREPOINT As String = "Hist_Firepoint"

    'Folder where the template files reside, relative to CommonTemplates.
    Public Const SHAPE_TEMPLATE_FOLDER As String = "ShapeTemplates\"
    ''' <summary>
    ''' Each folder ends in a backslash so a file name can be appended directly, e.g. STYLE_FOLDER
    ''' &amp; CLR_STYLE_FILE gives "Styles\FIMT Fire Mapping.style".
    ''' </summary>
    Public Const TEMPLATE_FOLDER As String = "Templates\"
    Public Const LAYER_FOLDER As String = "Layers\"
    Public Const STYLE_FOLDER As String = "Styles\"

    'Names of tables in FIMT_TEMPLATE.MDB
    Public Const TABLE_INCIDENT_INFO As String = "FIMT_IncidentInfo"
    ''' <summary>
    ''' FIMTFieldNames_TABLE_NAME below repeats this value, so keep both in step.
    ''' </summary>
    Public Const TABLE_FIELD_NAMES As String = "FIMT_FieldNames"
    Public Const TABLE_DECLINATION_SITES As String = "FIMT_DeclinationSites"
    Public Const TABLE_POINT_INPUT As String = "FIMT_PointInput"
    Public Const TABLE_LAYER_INFO As String = "FIMT_LayerInfo"

    'Fieldnames in IncidentInfo Table.
    Public Const FIELD_PROPVALUE As String = "Prop_Value"
    ''' <summary>
    ''' These are the column names for a property name and its value in the incident info table.
    ''' </summary>
    Public Const FIELD_PROPNAME As String = "Property"

    'Domain Names defined in FIMT_Template.MDB.
    Public Const DOMAIN_ZONE As String = "FIMTZones"
    Public Const DOMAIN_BRANCH As String = "FIMTBranches"
    Public Const DOMAIN_DIVISION As String = "FIMTDivisions"
    Public Const DOMAIN_SECTOR As String = "FIMTSectors"
    ''' <summary>
    ''' Every domain name starts with "FIMT", and most pair with a FIELD_ constant of the same
    ''' theme, e.g. DOMAIN_ZONE with FIELD_ZONE.
    ''' </summary>
    Public Const DOMAIN_FIRECLASS As String = "FIMTFireClass"
    Public Const DOMAIN_BURNCLASS As String = "FIMTBurnClass"
    Public Const DOMAIN_BURNCODE As String = "FIMTBurnCode"
    Public Const DOMAIN_GPSTYPE As String = "FIMTGPSType"
    Public Const DOMAIN_SOURCEUNITS As String = "FIMTSourceUnits"
    Public Const DOMAIN_GPSTRAVELMETHOD As String = "FIMTGPSTravelMethod"
    Public Const DOMAIN_SOURCEDATUM As String = "FIMTSourceDatum"
    Public Const DOMAIN_SOURCEPROJECTION As String = "FIMTSourceProjection"
    Public Const DOMAIN_SOURCEMAPSCALE As String = "FIMTSourceMapScale"
    Public Const DOMAIN_DIGITIZEDSOURCE As String = "FIMTDigitizedSource"
    Public Const DOMAIN_GPSDIFFCORRECTION As String = "FIMTGPSCorrection"
    Public Const DOMAIN_IMAGETYPE As String = "FIMTImageType"
    Public Const DOMAIN_ASSIGNMENTBREAK As String = "FIMTAssignmentBreakTypes"
    Public Const DOMAIN_FIREPOINTTYPE As String = "FIMTFirepointType"

    'Field Names
    'Custom Field Names (not defined in FIMT_FIELD_NAMES table).
    Public Const FIELD_LABEL As String = "Label"
    ''' <summary>
    ''' FIELD_UNIT_ID ("Unit_ID") is a different field from FIELD_UNITID ("UnitID") further down;
    ''' the underscore matters.
    ''' </summary>
    Public Const FIELD_FIRENUMBER As String = "Fire_Num"
    Public Const FIELD_FIRENAME As String = "Fire_Name"
    Public Const FIELD_UNIT_ID As String = "Unit_ID"
    Public Const FIELD_AGENCY As String = "Agency"
    Public Const FIELD_CONTACT As String = "Contact"
    Public Const FIELD_PHONE As String = "Phone"
    Public Const FIELD_EMAIL As String = "Email"
    Public Const FIELD_COMMENTS As String = "Comments"
    Public Const FIELD_ANGLE As String = "Angle"
    'Add-in defined Field Names used in Analysis, not defined in Field Names table 
    Public Const FIELD_HIST_DATE As String = "SnapshotDate"
    ''' <summary>
    ''' Date and time fields with the Snapshot prefix, kept apart from the Capture and Point date
    ''' and time fields.
    ''' </summary>
    Public Const FIELD_HIST_TIME As String = "SnapshotTime"
    ''' <summary>
    ''' The Auto fields come in unit pairs: feet and meters for length, acres and hectares for area,
    ''' latitude and longitude, and X and Y coordinates.
    ''' </summary>
    Public Const FIELD_AUTOFEET As String = "AutoFeet"
    Public Const FIELD_AUTOMETERS As String = "AutoMeters"
    Public Const FIELD_AUTOACRES As String = "AutoAcres"
    Public Const FIELD_AUTOHECTARES As String = "AutoHectares"
    Public Const FIELD_AUTOLATITUDE As String = "AutoLatitude"
    Public Const FIELD_AUTOLONGITUDE As String = "AutoLongitude"
    Public Const FIELD_AUTOXCOORD As String = "AutoXCoord"
    Public Const FIELD_AUTOYCOORD As String = "AutoYCoord"

    'Field Names defined in FIMT_Fieldnames Table.
    Public Const FIELD_CAPTUREDATE As String = "CaptureDate"
    Public Const FIELD_CAPTURETIME As String = "CaptureTime"
    Public Const FIELD_SOURCE As String = "Source"
    Public Const FIELD_SOURCEMAPSCALE As String = "MapScale"
    Public Const FIELD_SOURCEPROJECTION As String = "Projection"
    Public Const FIELD_SOURCEUNITS As String = "Units"
    Public Const FIELD_SOURCEDATUM As String = "Datum"
    Public Const FIELD_GPSTYPE As String = "GPSType"
    Public Const FIELD_GPSTRAVELMETHOD As String = "TravelMethod"
    Public Const FIELD_GPSDIFFCORRECTION As String = "DiffCorrection"
    Public Const FIELD_ACCURACY As String = "Accuracy"
    Public Const FIELD_IMAGETYPE As String = "ImageType"
    ''' <summary>
    ''' Zone, branch, division and sector IDs are each backed by a domain above and have a Perimeter
    ''' layer key below.
    ''' </summary>
    Public Const FIELD_ZONE As String = "ZoneID"
    Public Const FIELD_BRANCH As String = "BranchID"
    Public Const FIELD_DIVISION As String = "DivisionID"
    Public Const FIELD_SECTOR As String = "SectorID"
    Public Const FIELD_BREAKTYPE As String = "BreakType"
    Public Const FIELD_PERIMETERID As String = "PerimeterID"
    Public Const FIELD_UNITID As String = "UnitID"
    Public Const FIELD_FIRECLASS As String = "FireClass"
    Public Const FIELD_BURNCLASS As String = "BurnClass"
    Public Const FIELD_BURNCODE As String = "BurnCode"
    Public Const FIELD_LINEWIDTH As String = "LineWidth"
    ''' <summary>
    ''' LineWidth holds a number that only has meaning together with LineWidthUnits.
    ''' </summary>
    Public Const FIELD_LINEWIDTH_UNITS As String = "LineWidthUnits"
    Public Const FIELD_FIRELINE_TYPE As String = "FLType"
    Public Const FIELD_POINTTYPE As String = "PTType"
    Public Const FIELD_POINTNAME As String = "PointName"
    Public Const FIELD_POINTDATE As String = "PointDate"
    Public Const FIELD_POINTTIME As String = "PointTime"
    Public Const FIELD_POINTANGLE As String = "PointAngle"
    Public Const FIELD_POINTSPEED As String = "PointSpeed"

    'Layer Keys or group layer names.
    Public Const LKEY_FIRELINE As String = "FireLine"
    ''' <summary>
    ''' "FireLine" and "FirePoint" differ from FC_FIRELINE and FC_FIREPOINT only in letter case;
    ''' they are separate constants and are not interchangeable.
    ''' </summary>
    Public Const LKEY_FIREPOINT As String = "FirePoint"
    Public Const LKEY_ANNOPOINTS As String = "AnnoPoints"
    Public Const LKEY_FIREPERIMETER As String = "FirePerimeter"
    Public Const LKEY_ASSIGNMENTBREAK As String = "AssignmentBreak"
    Public Const LKEY_ANNOBREAKS As String = "AnnoBreaks"
    Public Const LKEY_PERIMETERBRANCH As String = "PerimeterBranch"
    Public Const LKEY_PERIMETERDIVISION As String = "PerimeterDivision"
    Public Const LKEY_PERIMETERSECTOR As String = "PerimeterSector"
    Public Const LKEY_PERIMETERZONE As String = "PerimeterZone"

    'Common Field Names for FIMT Tables (used by custom listview control).
    Public Const GDBFieldName_FLD_NAME As String = "GDBFieldName"
    ''' <summary>
    ''' These column names are shared by the FIMT field-name tables and are read by the custom list
    ''' view.
    ''' </summary>
    Public Const ShapeFieldName_FLD_NAME As String = "ShapeFieldName"
    Public Const CodeFieldName_FLD_NAME As String = "CodeFieldName"
    Public Const DomainName_FLD_NAME As String = "DomainName"
    '-----------------------------------------------------------'

    'Table Names for FIMT Field Name Tables (used by custom listview control).
    Public Const FIMTFieldNames_TABLE_NAME As String = "FIMT_FieldNames"

    'Style names
    Public Const FIMT_STYLE_FILE = "FIMT Fire Mapping.style"
    ''' <summary>
    ''' Class, category and name together pick out one item inside FIMT_STYLE_FILE, so all four must
    ''' match what the style file contains.
    ''' </summary>
    Public Const FIMT_STYLE_CLASS = "Color Ramps"
    Public Const FIMT_STYLE_CAT = "Fire"
    Public Const FIMT_STYLE_NAME = "Fire Progression 2"

#End Region

End Module
