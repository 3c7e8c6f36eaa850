Imports System.IO
Imports Microsoft
Imports System.Security.AccessControl
Imports System.Runtime.InteropServices

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FS_Installer
    Inherits System.Windows.Forms.Form

    Private Const INSTALLER_VERSION As String = "2.00"

    Private Const SPACING_RB As Integer = 25
    Private Const SPACING_CHK As Integer = 30

    Private Const TOPFOLDER_VICPLUS As String = "VicPlus Higher Priority"
    ''' <summary>
    ''' Relative, with no leading or trailing backslash, so a separator is needed when joining it to
    ''' a base folder.
    ''' </summary>
    Private Const SUBPATH_VICPLUS As String = "FSAddon\VictoriaPlus"

    Private Const VER_FS9 As String = "FS9"
    Private Const VER_FSX As String = "FSX"
    ''' <summary>
    ''' Pv1 and Pv2 are written in mixed case, unlike FS9 and FSX, and match the folder names listed
    ''' for sPath_VicPlus.
    ''' </summary>
    Private Const VER_PV1 As String = "Pv1"
    Private Const VER_Pv2 As String = "Pv2"

    '================== Sim & Version Selection & Name==================
    Friend AIRPORT As String = "" ' Airport code
    ''' <summary>
    ''' Friend rather than Private, so other code in the same assembly can set these on the form.
    ''' </summary>
    Friend VERSION As String = "" ' E.g. "FS9 P3D"
    Friend RELEASE As String = "" ' E.g. "2018 08 19"
    Friend SERVER As String = ""  ' What server folder has the .rar
    Friend REPORT_TO As String = ""

    '================== Items to Install ==================
    Private AIRCRAFT As Boolean = False
    Private CUSTOM_LIGHTS As Boolean = False

    Private HTAI_CESSNAS As String = ""

    Private STATIC_AC_0 As String = "" ' (New) Aircraft
    '------------------ Addons
    Private STATIC_AC_1 As String = ""
    Private STATIC_AC_2 As String = ""
    Private STATIC_AC_3 As String = ""
    Private STATIC_AC_4 As String = ""
    Private STATIC_AC_5 As String = ""
    Private STATIC_AC_6 As String = ""

    '================== Paths ==================
    '------------------ Sceneries
    Private SCENERY_1 As String = ""
    Private SCENERY_2 As String = ""
    Private SCENERY_3 As String = ""
    Private SCENERY_4 As String = ""
    Private SCENERY_5 As String = ""
    Private SCENERY_6 As String = ""

    Private SCENERY_7 As String = ""
    Private SCENERY_8 As String = ""

    '------------------ AI
    Private CUSTOM_AI_1 As String = ""
    Private CUSTOM_AI_2 As String = ""
    Private CUSTOM_AI_3 As String = ""
    Private CUSTOM_AI_4 As String = ""
    Private CUSTOM_AI_5 As String = ""
    Private CUSTOM_AI_6 As String = ""
    '------------------ Duplicated AI
    Private AI_DUP As String = ""

    '------------------ Texures
    Private ELEV_ADJUST As Boolean = False

    '====Zip Library requires a key to open up . a zip file (here, WinRar actually)
    ' The readme.txt file inside the official zip lists this key.
    Private KEYFILE As String = ""
    Private TOPFOLDER As String = "" ' "Victoria Plus Higher Priority"

    '================== Base name of install ==================
    Private ADDON_NAME As String = ""

    '==================Progress Bar
    'This needs to be revised every time .....
    Private PB_COUNT_BASE As Integer = 29

    ' Asked among others by sub CheckVicPlus_Version_Installed  
    ' Gets set in subs sub CheckVicPlus_Version_Installed & sub UpDate_Path_Install
    Dim bCYYJ As Boolean = False
    Dim bVanPlus As Boolean = False

    '=================================================================
    '==================Flags: Detected Addon Installed
    '=================================================================
    ' VicPlus
    Private bVicPlus As Boolean = False
    Private bBCRoads As Boolean = False
    Private bEVI As Boolean = False

    ' 2016 06 30 - (sub CheckVanPlus_Versions_Installed) Consolidate
    Private bInstalled_UT_FS9 As Boolean = False
    Private bInstalled_UT_FSX As Boolean = False
    Private bInstalled_ORBX_PNW As Boolean = False
    Private bInstalled_VanPlus As Boolean = False

    ' 2016 07 19 - (sub CheckVicPlus_Versions_Installed) Consolidate
    Private bInstalled_VicPlus_FS9 As Boolean = False
    Private bInstalled_VicPlus_V7 As Boolean = False
    Private bInstalled_VicPlus_V8 As Boolean = False

    Private bInstalled_EVI As Boolean = False
    Private bInstalled_BCRoads As Boolean = False

    ''' <summary>
    ''' Instance fields, so each new form starts with no warning marked as issued.
    ''' </summary>
    Private bVicPlus_Warning_Issued As Boolean = False


    'Active primary version: FS9, Pv2 (Prepar3D), ...
    Private sVer As String = ""
    Private sVer_Name As String = ""
    ''' <summary>
    ''' Starts as "0" rather than empty, so a test for an empty string does not treat it as unset.
    ''' </summary>
    Private sVer_Install As String = "0"

    ' '' Flags on Install Mode & ORBX (Primary) Version
    Private bNew_FS9 As Boolean = False
    Private bNew_FSX As Boolean = False
    Private bNew_Pv1 As Boolean = False
    Private bNew_Pv2 As Boolean = False

    Private bUpdate_FS9 As Boolean = False
    Private bUpdate_FSX As Boolean = False
    Private bUpdate_Pv1 As Boolean = False
    Private bUpdate_Pv2 As Boolean = False

    Private sPath_FS9 As String = ""
    Private sPath_FSX As String = ""
    Private sPath_Pv1 As String = ""
    Private sPath_Pv2 As String = ""

    'Vic Plus Change: Now have different folders: "FS9", "FSX", "Pv1", "Pv2"
    Private sPath_VicPlus As String = ""

    Private sPath_AC_FS9 As String = ""
    Private sPath_AC_FSX As String = ""
    Private sPath_AC_Pv1 As String = ""
    Private sPath_AC_Pv2 As String = ""

    Private sPath_Install_FS9 As String = ""
    Private sPath_Install_FSX As String = ""
    Private sPath_Install_Pv1 As String = ""
    Private sPath_Install_Pv2 As String = ""

    Private sPath_Installed_VicPlus_V7 As String = ""

    '2017 05 23: New
    Private bStartup As Boolean = True
    Private bACInstalledMsgIssued As Boolean = False
    Private bOKToOverwriteAC As Boolean = False

    'Too annoying to warn user everytime they hit the "Copy" button
    'when the warning is issued that AC are already installed.
    'So, only issue ONE warning when user hits the Copy button. 
    'Let user overwrite them for every folder,
    'Show use the above ONLY once.
    'sVer is: FS9", "FSX", "Pv1" & Pv2"
    Private sHTAICessnas_Warning_Issued As String = ""


    ' 2018 05 17: Add button "Create \Texture\Archive\" for ORBX versions that have it,
    '                        but are missing it 
    Private tmrStartUp As New Timer()

    ' Disable "Create Archive\ button if each path entered is Found,
    '   and the \Texture\Archive\ folder exists
    Private sPath_FS As String
    ''' <summary>
    ''' These have no initializer, so they start as Nothing, not "". VB's = treats Nothing as equal
    ''' to "", but calling a String method on one throws until it is assigned.
    ''' </summary>
    Private sFolder_Unique As String
    Private sFolder_Install As String
    Private sFolder_Main As String
    Private sFolder_bak As String
    Private sTopFolder As String

    Private sFolder_Main_Scenery As String
    Private sFolder_Archive As String

    Private sFolder_Main_Texture As String

    Private sFolder_Landclass As String

    Private sFolder_Compatibility As String
    Private sFolder_OptionalScenery As String
    Private sFolder_AC As String

    Private sFolder_FS As String
    Private sFolder_SWS As String

    'Progress Bar
    Private pbMax As Integer ' Progress bar value
    Private bFirst As Boolean = True

    ' 2019 01 12
    ' Margin either side, and above the Copyright Warning Message 
    Private nMARGIN As Integer = Me.FontHeight + Me.FontHeight

    ' The FS_Installer that gets loaded by the startup loader
    ' loads Chk Sernery 4 SL when u click  rbPNW . This "CheckSL" opens a modal
    ' & upon exit from it, lands right in mid dle of this Handler -rbPNW_CheckedChanged
    Private bMsgIssued_SL As Boolean = False

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses attach to these controls. Assigning a new control to one of
    ''' these fields moves its handlers from the old control to the new one.
    ''' </summary>
    Friend WithEvents gbCompatibility As System.Windows.Forms.GroupBox
    Friend WithEvents rbCompatibility_Single As System.Windows.Forms.RadioButton
    Friend WithEvents rbCompatibility_Multiple As System.Windows.Forms.RadioButton
    Friend WithEvents gbCompatibility_Addons As System.Windows.Forms.GroupBox
    Friend WithEvents rbVanPlus As System.Windows.Forms.RadioButton
    Friend WithEvents rbDefault As System.Windows.Forms.RadioButton
    Friend WithEvents rbUT As System.Windows.Forms.RadioButton
    Friend WithEvents rbPNW As System.Windows.Forms.RadioButton
    Friend WithEvents chkSL_Backup As System.Windows.Forms.CheckBox
    Friend WithEvents lblSL_Name As System.Windows.Forms.Label
    Friend WithEvents tbSL_Name As System.Windows.Forms.TextBox
    Friend WithEvents chkSL_Update As System.Windows.Forms.CheckBox
    Friend WithEvents lblAirport As System.Windows.Forms.Label
    Friend WithEvents chkDelTemp As System.Windows.Forms.CheckBox
    Friend WithEvents gbMode As System.Windows.Forms.GroupBox
    Friend WithEvents rbUpdate As System.Windows.Forms.RadioButton
    Friend WithEvents rbNew As System.Windows.Forms.RadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents gbFlightSim As System.Windows.Forms.GroupBox
    Friend WithEvents rbFSX As System.Windows.Forms.RadioButton
    Friend WithEvents rbFS9 As System.Windows.Forms.RadioButton
    Friend WithEvents lblFlightSim As System.Windows.Forms.Label
    Friend WithEvents lblCompatibility As System.Windows.Forms.Label
    Friend WithEvents btnPath_Install As System.Windows.Forms.Button
    Friend WithEvents btnPath_FS As System.Windows.Forms.Button
    Friend WithEvents tbPath_Install As System.Windows.Forms.TextBox
    Friend WithEvents tbPath_FS As System.Windows.Forms.TextBox
    Friend WithEvents btnInstall As System.Windows.Forms.Button
    Friend WithEvents lblPath_Install As System.Windows.Forms.Label
    Friend WithEvents lblPath_FS As System.Windows.Forms.Label
    Friend WithEvents chkPNW As System.Windows.Forms.CheckBox
    Friend WithEvents chkVanPlus As System.Windows.Forms.CheckBox
    Friend WithEvents chkUT As System.Windows.Forms.CheckBox
    Friend WithEvents lblOptionalScenery As System.Windows.Forms.Label
    Friend WithEvents rbEVI As System.Windows.Forms.RadioButton
    Friend WithEvents rbBCRoads As System.Windows.Forms.RadioButton
    Friend WithEvents rbBCRoads_and_EVI As System.Windows.Forms.RadioButton
    Friend WithEvents rbVicPlus As System.Windows.Forms.RadioButton
    Friend WithEvents chkVicPlus As System.Windows.Forms.CheckBox
    Friend WithEvents chkEVI As System.Windows.Forms.CheckBox
    Friend WithEvents chkBCRoads As System.Windows.Forms.CheckBox
    Friend WithEvents chkInstallACs As System.Windows.Forms.CheckBox
    Friend WithEvents chkVIVA As System.Windows.Forms.CheckBox
    Friend WithEvents lblVIVA_Version As System.Windows.Forms.Label
    Friend WithEvents lblVIVA As System.Windows.Forms.Label
    Friend WithEvents chkCustomAI_3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomAI_2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomAI_1 As System.Windows.Forms.CheckBox
    Friend WithEvents lblAI As System.Windows.Forms.Label
    Friend WithEvents btnPath_VIVA As System.Windows.Forms.Button
    Friend WithEvents tbPath_VIVA As System.Windows.Forms.TextBox
    Friend WithEvents btnPath_AC As System.Windows.Forms.Button
    Friend WithEvents tbPath_AC As System.Windows.Forms.TextBox
    Friend WithEvents gbVIVA_Version As System.Windows.Forms.GroupBox
    Friend WithEvents rbViva_Org As System.Windows.Forms.RadioButton
    Friend WithEvents rbViva_PS As System.Windows.Forms.RadioButton
    Friend WithEvents lblLights As System.Windows.Forms.Label
    Friend WithEvents chkStaticAC_3 As System.Windows.Forms.CheckBox
    Friend WithEvents gbLights As System.Windows.Forms.GroupBox
    Friend WithEvents rbLights_Custom As System.Windows.Forms.RadioButton
    Friend WithEvents rbLights_Stock As System.Windows.Forms.RadioButton
    Friend WithEvents chkOptionalScenery_4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkStaticAC_4 As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptionalScenery_2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptionalScenery_3 As System.Windows.Forms.CheckBox
    Friend WithEvents chkStaticAC_2 As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptionalScenery_1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkStaticAC_1 As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptionalScenery_6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptionalScenery_5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkStaticAC_5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkSaveAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkStaticAC_6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomAI_6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomAI_5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomAI_4 As System.Windows.Forms.CheckBox
    Friend WithEvents rbPv2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbPv1 As System.Windows.Forms.RadioButton
    Friend WithEvents chkOptionalScenery_7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptionalScenery_8 As System.Windows.Forms.CheckBox
    Friend WithEvents lblStaticAC As System.Windows.Forms.Label

    ''' <summary>
    ''' Field initializers run before InitializeComponent, so nMARGIN takes the form's font height
    ''' before the designer sets Font. With a height of 13 it is 26. tmrStartUp is likewise created
    ''' before any control exists.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes MyBase.Dispose run even if disposing the components throws, so the form's
        ' own resources are still released.
        Try
            ' Components are disposed only on an explicit Dispose call. On the finalizer path
            ' disposing is False and other managed objects must not be touched. components stays
            ' Nothing when the designer added none.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
