<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FS_Installer
    Inherits System.Windows.Forms.Form

    Private Const INSTALLER_VERSION As String = "2.00"

    ''' <summary>
    ''' Const values are fixed at compile time into every place that reads them, so changing one
    ''' needs a rebuild of everything that uses it.
    ''' </summary>
    Private Const SPACING_RB As Integer = 25
    ''' <summary>
    ''' Five larger than SPACING_RB: 30 against 25.
    ''' </summary>
    Private Const SPACING_CHK As Integer = 30

    ''' <summary>
    ''' The text has spaces, so a command line that receives a path built from it needs that path in
    ''' quotes.
    ''' </summary>
    Private Const TOPFOLDER_VICPLUS As String = "VicPlus Higher Priority"
    ''' <summary>
    ''' Relative, with no leading or trailing backslash, so a separator is needed when joining it to
    ''' a base folder.
    ''' </summary>
    Private Const SUBPATH_VICPLUS As String = "FSAddon\VictoriaPlus"

    ''' <summary>
    ''' Upper case, unlike VER_PV1 and VER_PV2. Under Option Compare Binary a string = is
    ''' case-sensitive, so "fs9" would not equal VER_FS9.
    ''' </summary>
    Private Const VER_FS9 As String = "FS9"
    Private Const VER_FSX As String = "FSX"
    ''' <summary>
    ''' Pv1 and Pv2 are written in mixed case, unlike FS9 and FSX, and match the folder names listed
    ''' for sPath_VicPlus.
    ''' </summary>
    Private Const VER_PV1 As String = "Pv1"
    Private Const VER_PV2 As String = "Pv2"

    '================== Sim & Version Selection & Name==================
    Friend AIRPORT As String = "" ' Airport code
    ''' <summary>
    ''' Friend rather than Private, so other code in the same assembly can set these on the form.
    ''' </summary>
    Friend VERSION As String = "" ' E.g. "FS9 P3D"
    ''' <summary>
    ''' Two such strings compare in date order as text only while the year comes first and every
    ''' part keeps its fixed width.
    ''' </summary>
    Friend RELEASE As String = "" ' E.g. "2018 08 19"
    Friend SERVER As String = ""  ' What server folder has the .rar
    Friend REPORT_TO As String = ""

    '================== Items to Install ==================
    Private AIRCRAFT As Boolean = False
    ''' <summary>
    ''' CUSTOM_LIGHTS starts False although the designer checks rbLights_Custom, so the field does
    ''' not follow the radio button until code assigns it.
    ''' </summary>
    Private CUSTOM_LIGHTS As Boolean = False

    ''' <summary>
    ''' The string fields from here on start as "", so String methods can be called on them at once,
    ''' unlike the fields near sFolder_Unique that start as Nothing.
    ''' </summary>
    Private HTAI_CESSNAS As String = ""

    Private STATIC_AC_0 As String = "" ' (New) Aircraft
    '------------------ Addons
    Private STATIC_AC_1 As String = ""
    ''' <summary>
    ''' With STATIC_AC_1 above, these make six add-on fields, the same count as the chkStaticAC
    ''' check boxes; STATIC_AC_0 sits outside that numbering.
    ''' </summary>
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

    ''' <summary>
    ''' These two bring the scenery fields to eight, the same count as the chkOptionalScenery check
    ''' boxes.
    ''' </summary>
    Private SCENERY_7 As String = ""
    Private SCENERY_8 As String = ""

    '------------------ AI
    Private CUSTOM_AI_1 As String = ""
    ''' <summary>
    ''' Six fields here and six chkCustomAI check boxes.
    ''' </summary>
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
    ''' <summary>
    ''' Empty until assigned, unlike sTopFolder, which starts as Nothing; the two are separate
    ''' fields.
    ''' </summary>
    Private TOPFOLDER As String = "" ' "Victoria Plus Higher Priority"

    '================== Base name of install ==================
    Private ADDON_NAME As String = ""

    '==================Progress Bar
    'This needs to be revised every time .....
    Private PB_COUNT_BASE As Integer = 29

    ' Asked among others by btnInstall_Click
    ' Set by Form_Load from AIRPORT
    Dim bCYYJ As Boolean = False
    ''' <summary>
    ''' Dim at class level declares a Private field, so these two have the same access as the
    ''' Private flags around them.
    ''' </summary>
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
    ''' <summary>
    ''' Three VicPlus flags, for FS9, V7 and V8, each set on its own.
    ''' </summary>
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
    ''' <summary>
    ''' Each simulator has one bNew and one bUpdate flag; nothing in their declarations keeps both
    ''' from being True at once.
    ''' </summary>
    Private bNew_FSX As Boolean = False
    Private bNew_Pv1 As Boolean = False
    Private bNew_Pv2 As Boolean = False

    Private bUpdate_FS9 As Boolean = False
    Private bUpdate_FSX As Boolean = False
    Private bUpdate_Pv1 As Boolean = False
    Private bUpdate_Pv2 As Boolean = False

    ''' <summary>
    ''' One base path per simulator, named with the same four suffixes as the VER_ constants.
    ''' </summary>
    Private sPath_FS9 As String = ""
    Private sPath_FSX As String = ""
    Private sPath_Pv1 As String = ""
    Private sPath_Pv2 As String = ""

    'Vic Plus Change: Now have different folders: "FS9", "FSX", "Pv1", "Pv2"
    Private sPath_VicPlus As String = ""

    ''' <summary>
    ''' The sPath_AC_ fields use the same four suffixes as sPath_ and sPath_Install_, so each
    ''' simulator has one field in each set.
    ''' </summary>
    Private sPath_AC_FS9 As String = ""
    Private sPath_AC_FSX As String = ""
    Private sPath_AC_Pv1 As String = ""
    Private sPath_AC_Pv2 As String = ""

    Private sPath_Install_FS9 As String = ""
    Private sPath_Install_FSX As String = ""
    Private sPath_Install_Pv1 As String = ""
    Private sPath_Install_Pv2 As String = ""

    ''' <summary>
    ''' Only V7 has its own installed-path field; the FS9 and V8 VicPlus flags have no matching path
    ''' here.
    ''' </summary>
    Private sPath_Installed_VicPlus_V7 As String = ""

    '2017 05 23: New
    Private bStartup As Boolean = True
    ''' <summary>
    ''' Both start False, while bStartup above starts True.
    ''' </summary>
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
    ''' <summary>
    ''' VB names are case-insensitive, but sTopFolder and TOPFOLDER still differ by the leading s
    ''' and are separate fields.
    ''' </summary>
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
    ''' <summary>
    ''' Starts True, while pbMax, an Integer with no initializer, starts at 0 rather than Nothing.
    ''' </summary>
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
    ''' <summary>
    ''' Both sit in gbCompatibility, so checking one clears the other. The designer checks
    ''' rbCompatibility_Single, so it is the starting choice.
    ''' </summary>
    Friend WithEvents rbCompatibility_Single As System.Windows.Forms.RadioButton
    Friend WithEvents rbCompatibility_Multiple As System.Windows.Forms.RadioButton
    Friend WithEvents gbCompatibility_Addons As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' rbVanPlus and rbUT get no Text in InitializeComponent, so they show no caption until code
    ''' sets one; chkUT and chkVanPlus are the same.
    ''' </summary>
    Friend WithEvents rbVanPlus As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' rbDefault starts checked. The check boxes that share gbCompatibility_Addons are not part of
    ''' the radio group and keep their own state.
    ''' </summary>
    Friend WithEvents rbDefault As System.Windows.Forms.RadioButton
    Friend WithEvents rbUT As System.Windows.Forms.RadioButton
    Friend WithEvents rbPNW As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' chkSL_Backup, chkSL_Update and chkDelTemp all start checked.
    ''' </summary>
    Friend WithEvents chkSL_Backup As System.Windows.Forms.CheckBox
    Friend WithEvents lblSL_Name As System.Windows.Forms.Label
    Friend WithEvents tbSL_Name As System.Windows.Forms.TextBox
    Friend WithEvents chkSL_Update As System.Windows.Forms.CheckBox
    Friend WithEvents lblAirport As System.Windows.Forms.Label
    Friend WithEvents chkDelTemp As System.Windows.Forms.CheckBox
    Friend WithEvents gbMode As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' Neither rbNew nor rbUpdate is checked in the designer, so the form opens with no mode
    ''' chosen.
    ''' </summary>
    Friend WithEvents rbUpdate As System.Windows.Forms.RadioButton
    Friend WithEvents rbNew As System.Windows.Forms.RadioButton
    Friend WithEvents lblInstructions As System.Windows.Forms.Label
    Friend WithEvents gbFlightSim As System.Windows.Forms.GroupBox
    ''' <summary>
    ''' No flight-sim button starts checked. The designer captions "P3Dv1" and "P3Dv2" differ from
    ''' VER_PV1 and VER_PV2, so a button's Text as set there does not equal those constants.
    ''' </summary>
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
    ''' <summary>
    ''' Starts hidden but still belongs to the radio group in gbCompatibility_Addons, so once shown
    ''' it is one more one-of choice beside rbBCRoads and rbEVI.
    ''' </summary>
    Friend WithEvents rbBCRoads_and_EVI As System.Windows.Forms.RadioButton
    Friend WithEvents rbVicPlus As System.Windows.Forms.RadioButton
    Friend WithEvents chkVicPlus As System.Windows.Forms.CheckBox
    Friend WithEvents chkEVI As System.Windows.Forms.CheckBox
    Friend WithEvents chkBCRoads As System.Windows.Forms.CheckBox
    Friend WithEvents chkInstallACs As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Every VIVA control starts hidden, and neither rbViva_Org nor rbViva_PS starts checked.
    ''' </summary>
    Friend WithEvents chkVIVA As System.Windows.Forms.CheckBox
    Friend WithEvents lblVIVA_Version As System.Windows.Forms.Label
    Friend WithEvents lblVIVA As System.Windows.Forms.Label
    ''' <summary>
    ''' The chkCustomAI, chkStaticAC and chkOptionalScenery boxes get no Text or Location in
    ''' InitializeComponent, so they are blank and at (0, 0) until code sets both.
    ''' </summary>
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
    ''' <summary>
    ''' rbLights_Custom starts checked, so rbLights_Stock starts cleared.
    ''' </summary>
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
    ''' <summary>
    ''' chkSaveAll has a caption but no Location, like most controls added after gbCompatibility.
    ''' </summary>
    Friend WithEvents chkSaveAll As System.Windows.Forms.CheckBox
    Friend WithEvents chkStaticAC_6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomAI_6 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomAI_5 As System.Windows.Forms.CheckBox
    Friend WithEvents chkCustomAI_4 As System.Windows.Forms.CheckBox
    Friend WithEvents rbPv2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbPv1 As System.Windows.Forms.RadioButton
    Friend WithEvents chkOptionalScenery_7 As System.Windows.Forms.CheckBox
    Friend WithEvents chkOptionalScenery_8 As System.Windows.Forms.CheckBox
    ''' <summary>
    ''' Controls with no Location sit at (0, 0) in their parent. gbCompatibility_Addons also has no
    ''' Size, so it keeps the GroupBox default until code sizes it.
    ''' </summary>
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
            ' Runs for both values of disposing; the Form base class decides what to release in
            ' each case.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblInstructions = New System.Windows.Forms.Label()
        Me.lblFlightSim = New System.Windows.Forms.Label()
        Me.gbFlightSim = New System.Windows.Forms.GroupBox()
        Me.rbFS9 = New System.Windows.Forms.RadioButton()
        Me.rbFSX = New System.Windows.Forms.RadioButton()
        Me.rbPv1 = New System.Windows.Forms.RadioButton()
        Me.rbPv2 = New System.Windows.Forms.RadioButton()
        Me.lblPath_FS = New System.Windows.Forms.Label()
        Me.tbPath_FS = New System.Windows.Forms.TextBox()
        Me.btnPath_FS = New System.Windows.Forms.Button()
        Me.lblAirport = New System.Windows.Forms.Label()
        Me.gbMode = New System.Windows.Forms.GroupBox()
        Me.rbNew = New System.Windows.Forms.RadioButton()
        Me.rbUpdate = New System.Windows.Forms.RadioButton()
        Me.lblPath_Install = New System.Windows.Forms.Label()
        Me.tbPath_Install = New System.Windows.Forms.TextBox()
        Me.btnPath_Install = New System.Windows.Forms.Button()
        Me.lblCompatibility = New System.Windows.Forms.Label()
        Me.gbCompatibility = New System.Windows.Forms.GroupBox()
        Me.rbCompatibility_Single = New System.Windows.Forms.RadioButton()
        Me.rbCompatibility_Multiple = New System.Windows.Forms.RadioButton()
        Me.gbCompatibility_Addons = New System.Windows.Forms.GroupBox()
        Me.rbDefault = New System.Windows.Forms.RadioButton()
        Me.rbUT = New System.Windows.Forms.RadioButton()
        Me.rbPNW = New System.Windows.Forms.RadioButton()
        Me.rbVanPlus = New System.Windows.Forms.RadioButton()
        Me.rbVicPlus = New System.Windows.Forms.RadioButton()
        Me.rbBCRoads = New System.Windows.Forms.RadioButton()
        Me.rbEVI = New System.Windows.Forms.RadioButton()
        Me.rbBCRoads_and_EVI = New System.Windows.Forms.RadioButton()
        Me.chkUT = New System.Windows.Forms.CheckBox()
        Me.chkPNW = New System.Windows.Forms.CheckBox()
        Me.chkVanPlus = New System.Windows.Forms.CheckBox()
        Me.chkVicPlus = New System.Windows.Forms.CheckBox()
        Me.chkBCRoads = New System.Windows.Forms.CheckBox()
        Me.chkEVI = New System.Windows.Forms.CheckBox()
        Me.lblOptionalScenery = New System.Windows.Forms.Label()
        Me.chkSaveAll = New System.Windows.Forms.CheckBox()
        Me.chkOptionalScenery_1 = New System.Windows.Forms.CheckBox()
        Me.chkOptionalScenery_2 = New System.Windows.Forms.CheckBox()
        Me.chkOptionalScenery_3 = New System.Windows.Forms.CheckBox()
        Me.chkOptionalScenery_4 = New System.Windows.Forms.CheckBox()
        Me.chkOptionalScenery_5 = New System.Windows.Forms.CheckBox()
        Me.chkOptionalScenery_6 = New System.Windows.Forms.CheckBox()
        Me.chkOptionalScenery_7 = New System.Windows.Forms.CheckBox()
        Me.chkOptionalScenery_8 = New System.Windows.Forms.CheckBox()
        Me.lblStaticAC = New System.Windows.Forms.Label()
        Me.chkStaticAC_1 = New System.Windows.Forms.CheckBox()
        Me.chkStaticAC_2 = New System.Windows.Forms.CheckBox()
        Me.chkStaticAC_3 = New System.Windows.Forms.CheckBox()
        Me.chkStaticAC_4 = New System.Windows.Forms.CheckBox()
        Me.chkStaticAC_5 = New System.Windows.Forms.CheckBox()
        Me.chkStaticAC_6 = New System.Windows.Forms.CheckBox()
        Me.lblLights = New System.Windows.Forms.Label()
        Me.gbLights = New System.Windows.Forms.GroupBox()
        Me.rbLights_Custom = New System.Windows.Forms.RadioButton()
        Me.rbLights_Stock = New System.Windows.Forms.RadioButton()
        Me.lblAI = New System.Windows.Forms.Label()
        Me.chkCustomAI_1 = New System.Windows.Forms.CheckBox()
        Me.chkCustomAI_2 = New System.Windows.Forms.CheckBox()
        Me.chkCustomAI_3 = New System.Windows.Forms.CheckBox()
        Me.chkCustomAI_4 = New System.Windows.Forms.CheckBox()
        Me.chkCustomAI_5 = New System.Windows.Forms.CheckBox()
        Me.chkCustomAI_6 = New System.Windows.Forms.CheckBox()
        Me.chkInstallACs = New System.Windows.Forms.CheckBox()
        Me.tbPath_AC = New System.Windows.Forms.TextBox()
        Me.btnPath_AC = New System.Windows.Forms.Button()
        Me.lblVIVA = New System.Windows.Forms.Label()
        Me.chkVIVA = New System.Windows.Forms.CheckBox()
        Me.tbPath_VIVA = New System.Windows.Forms.TextBox()
        Me.btnPath_VIVA = New System.Windows.Forms.Button()
        Me.lblVIVA_Version = New System.Windows.Forms.Label()
        Me.gbVIVA_Version = New System.Windows.Forms.GroupBox()
        Me.rbViva_Org = New System.Windows.Forms.RadioButton()
        Me.rbViva_PS = New System.Windows.Forms.RadioButton()
        Me.lblSL_Name = New System.Windows.Forms.Label()
        Me.tbSL_Name = New System.Windows.Forms.TextBox()
        Me.chkSL_Update = New System.Windows.Forms.CheckBox()
        Me.chkSL_Backup = New System.Windows.Forms.CheckBox()
        Me.chkDelTemp = New System.Windows.Forms.CheckBox()
        Me.btnInstall = New System.Windows.Forms.Button()
        Me.gbFlightSim.SuspendLayout()
        Me.gbMode.SuspendLayout()
        Me.gbCompatibility.SuspendLayout()
        Me.gbCompatibility_Addons.SuspendLayout()
        Me.gbLights.SuspendLayout()
        Me.gbVIVA_Version.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblInstructions
        '
        Me.lblInstructions.AutoSize = True
        Me.lblInstructions.Location = New System.Drawing.Point(12, 9)
        Me.lblInstructions.Name = "lblInstructions"
        Me.lblInstructions.Text = "Choose your flight simulator, then a new installation or an update."
        '
        'lblFlightSim
        '
        Me.lblFlightSim.AutoSize = True
        Me.lblFlightSim.Location = New System.Drawing.Point(12, 46)
        Me.lblFlightSim.Name = "lblFlightSim"
        Me.lblFlightSim.Text = "Flight Simulator:"
        '
        'gbFlightSim
        '
        Me.gbFlightSim.Controls.Add(Me.rbPv2)
        Me.gbFlightSim.Controls.Add(Me.rbPv1)
        Me.gbFlightSim.Controls.Add(Me.rbFSX)
        Me.gbFlightSim.Controls.Add(Me.rbFS9)
        Me.gbFlightSim.Location = New System.Drawing.Point(130, 30)
        Me.gbFlightSim.Name = "gbFlightSim"
        Me.gbFlightSim.Size = New System.Drawing.Size(400, 44)
        '
        'rbFS9
        '
        Me.rbFS9.AutoSize = True
        Me.rbFS9.Location = New System.Drawing.Point(10, 16)
        Me.rbFS9.Name = "rbFS9"
        Me.rbFS9.Text = "FS9"
        '
        'rbFSX
        '
        Me.rbFSX.AutoSize = True
        Me.rbFSX.Location = New System.Drawing.Point(100, 16)
        Me.rbFSX.Name = "rbFSX"
        Me.rbFSX.Text = "FSX"
        '
        'rbPv1
        '
        Me.rbPv1.AutoSize = True
        Me.rbPv1.Location = New System.Drawing.Point(190, 16)
        Me.rbPv1.Name = "rbPv1"
        Me.rbPv1.Text = "P3Dv1"
        '
        'rbPv2
        '
        Me.rbPv2.AutoSize = True
        Me.rbPv2.Location = New System.Drawing.Point(290, 16)
        Me.rbPv2.Name = "rbPv2"
        Me.rbPv2.Text = "P3Dv2"
        '
        'lblPath_FS
        '
        Me.lblPath_FS.AutoSize = True
        Me.lblPath_FS.Location = New System.Drawing.Point(12, 88)
        Me.lblPath_FS.Name = "lblPath_FS"
        Me.lblPath_FS.Text = "Simulator folder:"
        '
        'tbPath_FS
        '
        Me.tbPath_FS.Location = New System.Drawing.Point(130, 85)
        Me.tbPath_FS.Name = "tbPath_FS"
        Me.tbPath_FS.Size = New System.Drawing.Size(400, 20)
        '
        'btnPath_FS
        '
        Me.btnPath_FS.Location = New System.Drawing.Point(540, 83)
        Me.btnPath_FS.Name = "btnPath_FS"
        Me.btnPath_FS.Size = New System.Drawing.Size(88, 24)
        Me.btnPath_FS.Text = "Browse..."
        '
        'lblAirport
        '
        Me.lblAirport.AutoSize = True
        Me.lblAirport.Location = New System.Drawing.Point(12, 134)
        Me.lblAirport.Name = "lblAirport"
        Me.lblAirport.Text = "Install as:"
        '
        'gbMode
        '
        Me.gbMode.Controls.Add(Me.rbNew)
        Me.gbMode.Controls.Add(Me.rbUpdate)
        Me.gbMode.Location = New System.Drawing.Point(130, 118)
        Me.gbMode.Name = "gbMode"
        Me.gbMode.Size = New System.Drawing.Size(400, 44)
        '
        'rbNew
        '
        Me.rbNew.AutoSize = True
        Me.rbNew.Location = New System.Drawing.Point(10, 16)
        Me.rbNew.Name = "rbNew"
        Me.rbNew.Text = "New installation"
        '
        'rbUpdate
        '
        Me.rbUpdate.AutoSize = True
        Me.rbUpdate.Location = New System.Drawing.Point(190, 16)
        Me.rbUpdate.Name = "rbUpdate"
        Me.rbUpdate.Text = "Update"
        '
        'lblPath_Install
        '
        Me.lblPath_Install.AutoSize = True
        Me.lblPath_Install.Location = New System.Drawing.Point(12, 176)
        Me.lblPath_Install.Name = "lblPath_Install"
        Me.lblPath_Install.Text = "Install folder:"
        '
        'tbPath_Install
        '
        Me.tbPath_Install.Location = New System.Drawing.Point(130, 173)
        Me.tbPath_Install.Name = "tbPath_Install"
        Me.tbPath_Install.Size = New System.Drawing.Size(400, 20)
        '
        'btnPath_Install
        '
        Me.btnPath_Install.Location = New System.Drawing.Point(540, 171)
        Me.btnPath_Install.Name = "btnPath_Install"
        Me.btnPath_Install.Size = New System.Drawing.Size(88, 24)
        Me.btnPath_Install.Text = "Browse..."
        '
        'lblCompatibility
        '
        Me.lblCompatibility.AutoSize = True
        Me.lblCompatibility.Location = New System.Drawing.Point(12, 226)
        Me.lblCompatibility.Name = "lblCompatibility"
        Me.lblCompatibility.Text = "Compatible with:"
        '
        'gbCompatibility
        '
        Me.gbCompatibility.Controls.Add(Me.rbCompatibility_Single)
        Me.gbCompatibility.Controls.Add(Me.rbCompatibility_Multiple)
        Me.gbCompatibility.Location = New System.Drawing.Point(130, 210)
        Me.gbCompatibility.Name = "gbCompatibility"
        Me.gbCompatibility.Size = New System.Drawing.Size(300, 44)
        '
        'rbCompatibility_Single
        '
        Me.rbCompatibility_Single.AutoSize = True
        Me.rbCompatibility_Single.Checked = True
        Me.rbCompatibility_Single.Location = New System.Drawing.Point(10, 16)
        Me.rbCompatibility_Single.Name = "rbCompatibility_Single"
        Me.rbCompatibility_Single.Text = "One add-on"
        '
        'rbCompatibility_Multiple
        '
        Me.rbCompatibility_Multiple.AutoSize = True
        Me.rbCompatibility_Multiple.Location = New System.Drawing.Point(150, 16)
        Me.rbCompatibility_Multiple.Name = "rbCompatibility_Multiple"
        Me.rbCompatibility_Multiple.Text = "Several add-ons"
        '
        'gbCompatibility_Addons
        '
        Me.gbCompatibility_Addons.Controls.Add(Me.rbDefault)
        Me.gbCompatibility_Addons.Controls.Add(Me.rbUT)
        Me.gbCompatibility_Addons.Controls.Add(Me.rbPNW)
        Me.gbCompatibility_Addons.Controls.Add(Me.rbVanPlus)
        Me.gbCompatibility_Addons.Controls.Add(Me.rbVicPlus)
        Me.gbCompatibility_Addons.Controls.Add(Me.rbBCRoads)
        Me.gbCompatibility_Addons.Controls.Add(Me.rbEVI)
        Me.gbCompatibility_Addons.Controls.Add(Me.rbBCRoads_and_EVI)
        Me.gbCompatibility_Addons.Controls.Add(Me.chkUT)
        Me.gbCompatibility_Addons.Controls.Add(Me.chkPNW)
        Me.gbCompatibility_Addons.Controls.Add(Me.chkVanPlus)
        Me.gbCompatibility_Addons.Controls.Add(Me.chkVicPlus)
        Me.gbCompatibility_Addons.Controls.Add(Me.chkBCRoads)
        Me.gbCompatibility_Addons.Controls.Add(Me.chkEVI)
        Me.gbCompatibility_Addons.Name = "gbCompatibility_Addons"
        '
        'rbDefault
        '
        Me.rbDefault.AutoSize = True
        Me.rbDefault.Checked = True
        Me.rbDefault.Name = "rbDefault"
        Me.rbDefault.Text = "Default"
        '
        'rbUT
        '
        Me.rbUT.AutoSize = True
        Me.rbUT.Name = "rbUT"
        '
        'rbPNW
        '
        Me.rbPNW.AutoSize = True
        Me.rbPNW.Name = "rbPNW"
        Me.rbPNW.Text = "ORBX PNW"
        '
        'rbVanPlus
        '
        Me.rbVanPlus.AutoSize = True
        Me.rbVanPlus.Name = "rbVanPlus"
        '
        'rbVicPlus
        '
        Me.rbVicPlus.AutoSize = True
        Me.rbVicPlus.Name = "rbVicPlus"
        Me.rbVicPlus.Text = "Victoria+"
        '
        'rbBCRoads
        '
        Me.rbBCRoads.AutoSize = True
        Me.rbBCRoads.Name = "rbBCRoads"
        Me.rbBCRoads.Text = "BC Roads"
        '
        'rbEVI
        '
        Me.rbEVI.AutoSize = True
        Me.rbEVI.Name = "rbEVI"
        Me.rbEVI.Text = "EVI Shorelines"
        '
        'rbBCRoads_and_EVI
        '
        Me.rbBCRoads_and_EVI.AutoSize = True
        Me.rbBCRoads_and_EVI.Name = "rbBCRoads_and_EVI"
        Me.rbBCRoads_and_EVI.Text = "BC Roads and EVI Shorelines"
        Me.rbBCRoads_and_EVI.Visible = False
        '
        'chkUT
        '
        Me.chkUT.AutoSize = True
        Me.chkUT.Name = "chkUT"
        '
        'chkPNW
        '
        Me.chkPNW.AutoSize = True
        Me.chkPNW.Name = "chkPNW"
        Me.chkPNW.Text = "ORBX PNW"
        '
        'chkVanPlus
        '
        Me.chkVanPlus.AutoSize = True
        Me.chkVanPlus.Name = "chkVanPlus"
        '
        'chkVicPlus
        '
        Me.chkVicPlus.AutoSize = True
        Me.chkVicPlus.Name = "chkVicPlus"
        Me.chkVicPlus.Text = "Victoria+"
        '
        'chkBCRoads
        '
        Me.chkBCRoads.AutoSize = True
        Me.chkBCRoads.Name = "chkBCRoads"
        Me.chkBCRoads.Text = "BC Roads"
        '
        'chkEVI
        '
        Me.chkEVI.AutoSize = True
        Me.chkEVI.Name = "chkEVI"
        Me.chkEVI.Text = "EVI Shorelines"
        '
        'lblOptionalScenery
        '
        Me.lblOptionalScenery.AutoSize = True
        Me.lblOptionalScenery.Name = "lblOptionalScenery"
        Me.lblOptionalScenery.Text = "Optional Scenery"
        '
        'chkSaveAll
        '
        Me.chkSaveAll.AutoSize = True
        Me.chkSaveAll.Name = "chkSaveAll"
        Me.chkSaveAll.Text = "Save all"
        '
        'chkOptionalScenery_1 ... _8
        '
        Me.chkOptionalScenery_1.AutoSize = True
        Me.chkOptionalScenery_1.Name = "chkOptionalScenery_1"
        Me.chkOptionalScenery_2.AutoSize = True
        Me.chkOptionalScenery_2.Name = "chkOptionalScenery_2"
        Me.chkOptionalScenery_3.AutoSize = True
        Me.chkOptionalScenery_3.Name = "chkOptionalScenery_3"
        Me.chkOptionalScenery_4.AutoSize = True
        Me.chkOptionalScenery_4.Name = "chkOptionalScenery_4"
        Me.chkOptionalScenery_5.AutoSize = True
        Me.chkOptionalScenery_5.Name = "chkOptionalScenery_5"
        Me.chkOptionalScenery_6.AutoSize = True
        Me.chkOptionalScenery_6.Name = "chkOptionalScenery_6"
        Me.chkOptionalScenery_7.AutoSize = True
        Me.chkOptionalScenery_7.Name = "chkOptionalScenery_7"
        Me.chkOptionalScenery_8.AutoSize = True
        Me.chkOptionalScenery_8.Name = "chkOptionalScenery_8"
        '
        'lblStaticAC
        '
        Me.lblStaticAC.AutoSize = True
        Me.lblStaticAC.Name = "lblStaticAC"
        Me.lblStaticAC.Text = "Static Aircraft"
        '
        'chkStaticAC_1 ... _6
        '
        Me.chkStaticAC_1.AutoSize = True
        Me.chkStaticAC_1.Name = "chkStaticAC_1"
        Me.chkStaticAC_2.AutoSize = True
        Me.chkStaticAC_2.Name = "chkStaticAC_2"
        Me.chkStaticAC_3.AutoSize = True
        Me.chkStaticAC_3.Name = "chkStaticAC_3"
        Me.chkStaticAC_4.AutoSize = True
        Me.chkStaticAC_4.Name = "chkStaticAC_4"
        Me.chkStaticAC_5.AutoSize = True
        Me.chkStaticAC_5.Name = "chkStaticAC_5"
        Me.chkStaticAC_6.AutoSize = True
        Me.chkStaticAC_6.Name = "chkStaticAC_6"
        '
        'lblLights
        '
        Me.lblLights.AutoSize = True
        Me.lblLights.Name = "lblLights"
        Me.lblLights.Text = "Runway and approach lights:"
        '
        'gbLights
        '
        Me.gbLights.Controls.Add(Me.rbLights_Custom)
        Me.gbLights.Controls.Add(Me.rbLights_Stock)
        Me.gbLights.Name = "gbLights"
        '
        'rbLights_Custom
        '
        Me.rbLights_Custom.AutoSize = True
        Me.rbLights_Custom.Checked = True
        Me.rbLights_Custom.Name = "rbLights_Custom"
        Me.rbLights_Custom.Text = "Custom"
        '
        'rbLights_Stock
        '
        Me.rbLights_Stock.AutoSize = True
        Me.rbLights_Stock.Name = "rbLights_Stock"
        Me.rbLights_Stock.Text = "Stock"
        '
        'lblAI
        '
        Me.lblAI.AutoSize = True
        Me.lblAI.Name = "lblAI"
        Me.lblAI.Text = "AI Traffic"
        '
        'chkCustomAI_1 ... _6
        '
        Me.chkCustomAI_1.AutoSize = True
        Me.chkCustomAI_1.Name = "chkCustomAI_1"
        Me.chkCustomAI_2.AutoSize = True
        Me.chkCustomAI_2.Name = "chkCustomAI_2"
        Me.chkCustomAI_3.AutoSize = True
        Me.chkCustomAI_3.Name = "chkCustomAI_3"
        Me.chkCustomAI_4.AutoSize = True
        Me.chkCustomAI_4.Name = "chkCustomAI_4"
        Me.chkCustomAI_5.AutoSize = True
        Me.chkCustomAI_5.Name = "chkCustomAI_5"
        Me.chkCustomAI_6.AutoSize = True
        Me.chkCustomAI_6.Name = "chkCustomAI_6"
        '
        'chkInstallACs
        '
        Me.chkInstallACs.AutoSize = True
        Me.chkInstallACs.Name = "chkInstallACs"
        Me.chkInstallACs.Text = "Install AI aircraft in:"
        '
        'tbPath_AC
        '
        Me.tbPath_AC.Name = "tbPath_AC"
        Me.tbPath_AC.Size = New System.Drawing.Size(300, 20)
        '
        'btnPath_AC
        '
        Me.btnPath_AC.Name = "btnPath_AC"
        Me.btnPath_AC.Size = New System.Drawing.Size(88, 24)
        Me.btnPath_AC.Text = "Browse..."
        '
        'lblVIVA, chkVIVA, tbPath_VIVA, btnPath_VIVA, lblVIVA_Version, gbVIVA_Version
        '
        Me.lblVIVA.AutoSize = True
        Me.lblVIVA.Name = "lblVIVA"
        Me.lblVIVA.Text = "VIVA"
        Me.lblVIVA.Visible = False
        Me.chkVIVA.AutoSize = True
        Me.chkVIVA.Name = "chkVIVA"
        Me.chkVIVA.Text = "Install VIVA in:"
        Me.chkVIVA.Visible = False
        Me.tbPath_VIVA.Name = "tbPath_VIVA"
        Me.tbPath_VIVA.Visible = False
        Me.btnPath_VIVA.Name = "btnPath_VIVA"
        Me.btnPath_VIVA.Text = "Browse..."
        Me.btnPath_VIVA.Visible = False
        Me.lblVIVA_Version.AutoSize = True
        Me.lblVIVA_Version.Name = "lblVIVA_Version"
        Me.lblVIVA_Version.Text = "VIVA version:"
        Me.lblVIVA_Version.Visible = False
        Me.gbVIVA_Version.Controls.Add(Me.rbViva_Org)
        Me.gbVIVA_Version.Controls.Add(Me.rbViva_PS)
        Me.gbVIVA_Version.Name = "gbVIVA_Version"
        Me.gbVIVA_Version.Visible = False
        Me.rbViva_Org.AutoSize = True
        Me.rbViva_Org.Location = New System.Drawing.Point(10, 16)
        Me.rbViva_Org.Name = "rbViva_Org"
        Me.rbViva_Org.Text = "Original"
        Me.rbViva_PS.AutoSize = True
        Me.rbViva_PS.Location = New System.Drawing.Point(100, 16)
        Me.rbViva_PS.Name = "rbViva_PS"
        Me.rbViva_PS.Text = "PS"
        '
        'lblSL_Name
        '
        Me.lblSL_Name.AutoSize = True
        Me.lblSL_Name.Name = "lblSL_Name"
        Me.lblSL_Name.Text = "Scenery Library title:"
        '
        'tbSL_Name
        '
        Me.tbSL_Name.Name = "tbSL_Name"
        Me.tbSL_Name.Size = New System.Drawing.Size(300, 20)
        '
        'chkSL_Update
        '
        Me.chkSL_Update.AutoSize = True
        Me.chkSL_Update.Checked = True
        Me.chkSL_Update.Name = "chkSL_Update"
        Me.chkSL_Update.Text = "Add to the Scenery Library"
        '
        'chkSL_Backup
        '
        Me.chkSL_Backup.AutoSize = True
        Me.chkSL_Backup.Checked = True
        Me.chkSL_Backup.Name = "chkSL_Backup"
        Me.chkSL_Backup.Text = "Back up the Scenery Library"
        '
        'chkDelTemp
        '
        Me.chkDelTemp.AutoSize = True
        Me.chkDelTemp.Checked = True
        Me.chkDelTemp.Name = "chkDelTemp"
        Me.chkDelTemp.Text = "Delete temporary files on exit"
        '
        'btnInstall
        '
        Me.btnInstall.Name = "btnInstall"
        Me.btnInstall.Size = New System.Drawing.Size(100, 28)
        Me.btnInstall.Text = "Install"
        '
        'FS_Installer
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(640, 560)
        Me.Controls.Add(Me.lblInstructions)
        Me.Controls.Add(Me.lblFlightSim)
        Me.Controls.Add(Me.gbFlightSim)
        Me.Controls.Add(Me.lblPath_FS)
        Me.Controls.Add(Me.tbPath_FS)
        Me.Controls.Add(Me.btnPath_FS)
        Me.Controls.Add(Me.lblAirport)
        Me.Controls.Add(Me.gbMode)
        Me.Controls.Add(Me.lblPath_Install)
        Me.Controls.Add(Me.tbPath_Install)
        Me.Controls.Add(Me.btnPath_Install)
        Me.Controls.Add(Me.lblCompatibility)
        Me.Controls.Add(Me.gbCompatibility)
        Me.Controls.Add(Me.gbCompatibility_Addons)
        Me.Controls.Add(Me.lblOptionalScenery)
        Me.Controls.Add(Me.chkSaveAll)
        Me.Controls.Add(Me.chkOptionalScenery_1)
        Me.Controls.Add(Me.chkOptionalScenery_2)
        Me.Controls.Add(Me.chkOptionalScenery_3)
        Me.Controls.Add(Me.chkOptionalScenery_4)
        Me.Controls.Add(Me.chkOptionalScenery_5)
        Me.Controls.Add(Me.chkOptionalScenery_6)
        Me.Controls.Add(Me.chkOptionalScenery_7)
        Me.Controls.Add(Me.chkOptionalScenery_8)
        Me.Controls.Add(Me.lblStaticAC)
        Me.Controls.Add(Me.chkStaticAC_1)
        Me.Controls.Add(Me.chkStaticAC_2)
        Me.Controls.Add(Me.chkStaticAC_3)
        Me.Controls.Add(Me.chkStaticAC_4)
        Me.Controls.Add(Me.chkStaticAC_5)
        Me.Controls.Add(Me.chkStaticAC_6)
        Me.Controls.Add(Me.lblLights)
        Me.Controls.Add(Me.gbLights)
        Me.Controls.Add(Me.lblAI)
        Me.Controls.Add(Me.chkCustomAI_1)
        Me.Controls.Add(Me.chkCustomAI_2)
        Me.Controls.Add(Me.chkCustomAI_3)
        Me.Controls.Add(Me.chkCustomAI_4)
        Me.Controls.Add(Me.chkCustomAI_5)
        Me.Controls.Add(Me.chkCustomAI_6)
        Me.Controls.Add(Me.chkInstallACs)
        Me.Controls.Add(Me.tbPath_AC)
        Me.Controls.Add(Me.btnPath_AC)
        Me.Controls.Add(Me.lblVIVA)
        Me.Controls.Add(Me.chkVIVA)
        Me.Controls.Add(Me.tbPath_VIVA)
        Me.Controls.Add(Me.btnPath_VIVA)
        Me.Controls.Add(Me.lblVIVA_Version)
        Me.Controls.Add(Me.gbVIVA_Version)
        Me.Controls.Add(Me.lblSL_Name)
        Me.Controls.Add(Me.tbSL_Name)
        Me.Controls.Add(Me.chkSL_Update)
        Me.Controls.Add(Me.chkSL_Backup)
        Me.Controls.Add(Me.chkDelTemp)
        Me.Controls.Add(Me.btnInstall)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.Name = "FS_Installer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.gbFlightSim.ResumeLayout(False)
        Me.gbFlightSim.PerformLayout()
        Me.gbMode.ResumeLayout(False)
        Me.gbMode.PerformLayout()
        Me.gbCompatibility.ResumeLayout(False)
        Me.gbCompatibility.PerformLayout()
        Me.gbCompatibility_Addons.ResumeLayout(False)
        Me.gbCompatibility_Addons.PerformLayout()
        Me.gbLights.ResumeLayout(False)
        Me.gbLights.PerformLayout()
        Me.gbVIVA_Version.ResumeLayout(False)
        Me.gbVIVA_Version.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
