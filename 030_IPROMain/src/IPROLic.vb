' STAND-IN: this file stands in for the suite's licence check (IPROMain.IPROLic). It ALWAYS
' REFUSES: no licence exists and none is made. VerifyIronCADAddInLicense returns 0, a result no
' call site accepts (they accept 1 and 4, the values of all the LicenseAddinType names below),
' and verifyLicense returns 0 with 0 as its second value, so that their difference is never the
' number the callers require. No key, file, setting, date or option changes this.

''' <summary>The suite's licence check (stand-in that always refuses) and its about box.</summary>
Public Class IPROLic

    ''' <summary>
    ''' The licence types a check can return. Every name the parts accept has the value 1 or 4 (the
    ''' literals "Case 1, 4" the numeric call sites accept); the check never returns either.
    ''' </summary>
    Public Enum LicenseAddinType
        ' 003_SelreZo Placement.vb
        IP_ADDIN_OK = 1
        IP_ADDIN_OK_TEMPORARY = 4
        ' 004_LorraRia IPROSceneCoordinates.vb
        NormalAllShapes = 1
        FastenersAndSteels = 4
        ' 004_LorraRia IPROSetVisibility.vb
        IPRO_ADDIN_PROFESIONAL = 1
        IPRO_ADDIN_MECHANICAL_DESIGN = 4
        ' 004_LorraRia ShapeUtils.2.vb
        IPROAddinLicense = 1
        IPROStandaloneLicense = 4
        ' 004_LorraRia ShapeUtils.3.vb
        LT_HYDRO_CVT = 1
        LT_HYDRO_AUSAF_CNS = 4
        ' 004_LorraRia ShapeUtils.5.vb
        ADDIN_LICENSED_VALID = 1
        ADDIN_LICENSED_LIMITED_DRAFT = 4
        ' 004_LorraRia ShapeUtils.7.vb
        License_Found = 1
        License_WrongAddin = 4
        ' 004_LorraRia ShapeUtils.vb
        UserLicense = 1
        Trial = 4
        ' 004_LorraRia ShapeUtilsEye.vb
        VB_ADDIN = 1
        VB_ADDIN_FULL = 4
        ' 005_NorveNix IPROActivePart.vb
        AddinTypeVerified = 1
        AddinTypeVerifiedNoRegistry = 4
        ' 007_SelraTro IPROCaptureScene.vb
        LIC_FULL = 1
        LIC_DBB_LIMITED_TIME = 4
        ' 008_IPROExport IPROExport.vb
        IPRO_TRIAL = 1
        IPRO_PREMIUM = 4
        ' 010_Ixtavan Placement.vb
        eLicAddinIsFree = 1
        eLicAddinIsFull = 4
        ' 011_interop IPROTabsAndSlots.vb
        LIC_ADDIN_IRONPROXT = 1
        LIC_ADDIN_FREE = 4
        ' 014_IPROInsert IPROInsert.vb
        LicenseAddin_IronPRO = 1
        LicenseAddin_FreeVersion = 4
        ' 015_BossThread PShape.2.vb
        iIroncadLiteLicense = 1
        iIroncadProLicense = 4
        ' 015_BossThread PShape.vb
        PRB_ADDIN_NFR = 1
        PRB_ADDIN_TRIAL = 4
        ' 016_AnelliTenuta AnTenuta.vb
        IPRO_BaseVersion_Permanent = 1
        IPRO_BaseVersion_Time = 4
        IPRO_FullVersion_Permanent = 4
        IPRO_FullVersion_Time = 4
        ' 017_Cuscinetti Class_IP_Thrust_Bearing.vb
        LIC_PREMIUM = 1
        LIC_STANDARD = 4
        ' 017_Cuscinetti IPBallBearing.vb
        IPROAddinTrial = 1
        IPROAddinDongle = 4
        ' 017_Cuscinetti IPRollerBearing.vb
        IBF_NFRLic = 1
        IBF_RentLic = 4
        ' 018_DalneRia IPROSetCameras.vb
        SW_LIC_Authorized_Addin_Advanced = 1
        SW_LIC_Authorized_Addin_Pro = 4
        ' 019_IPRODrill IPRODrill.vb
        IPROFLOOR = 1
        IPRODRAFTINGLITE = 4
        ' 021_Fasteners Bolt.2.vb
        IsDemo = 1
        IsFullVersion = 4
        ' 021_Fasteners Bolt.vb
        AddinEration = 1
        AddinTrial = 4
        ' 021_Fasteners Placement.vb
        LAT_ELITE_VERSION = 1
        LAT_PROFESSIONAL_VERSION = 4
        ' 021_Fasteners Screw.vb
        PowerPLus = 1
        ProPro = 4
        ' 021_Fasteners ScrewNoHead.vb
        License_IstantiateAPPLICATION = 1
        License_OK = 4
        ' 021_Fasteners Washer.vb
        IPA_STD_TRIAL = 1
        IPA_PRO_TRIAL = 4
        ' 022_PROGears BeltPulley.vb
        ADDIN_SPECIFIC_MODULEONLY = 1
        ADDIN_ALLMASTER_ENABLED = 4
        ' 022_PROGears Placement.vb
        Of_Pro_Lic = 1
        Of_Pro_XT_Lic = 4
        ' 022_PROGears Pulley.vb
        enumPRO = 1
        enumCPRO3D = 4
        ' 022_PROGears Rack.vb
        FULL_LICENSE = 1
        TRIAL_LICENSE = 4
        ' 022_PROGears Sprocket.vb
        IronPRO_Licensed = 1
        IronPRO_Trial = 4
        ' 023_LanteVo Grooves.vb
        LicenseAddinOK = 1
        LicenseAddinTrialMode = 4
        ' 024_Holes HoleCBore.vb
        adNOLicense = 1
        adBETALicense = 4
        adExpired = 4
        ' 024_Holes HoleCDrill.vb
        LicenseValid = 1
        LicenseTrial = 4
        ' 024_Holes HoleCSink.vb
        icCommercialLicense = 1
        icEducationalLicense = 4
        ' 024_Holes HoleNPT.vb
        STAND_ALONE_LICENSED = 1
        ENTERPRISE_LICENSED = 4
        ' 024_Holes HoleSimple.vb
        EXPIRED_ADDIN_LICENSE_FILE_FOUND = 1
        UPDATED_ADDIN_LICENSE_FILE_FOUND = 4
        ' 024_Holes Holes.vb
        LT_ADDIN_VERSION = 1
        LT_FULL_VERSION = 4
        ' 025_MelneTo MelneToActions.vb
        LIC_EVAL = 1
        LIC_NO = 4
        ' 027_IPRORevisionMgr IPRORevisionMgr.vb
        FULLVERSION = 1
        IRONFAMILYVERSION = 4
        ' 028_IPROSplinedShaft IPROSplinedShaft.vb
        PROXT = 1
        PRODBX = 4
        ' 005 GARSAVIKAddExcelParams.vb
        LicPROXT = 1
        LicOEM = 4
    End Enum

    Private m_bSilentMode As Boolean

    Public Sub New()
    End Sub

    ''' <summary>objApplication: the IronCAD application the tool runs in.</summary>
    Public Sub New(ByVal objApplication As Object)
    End Sub

    ''' <summary>
    ''' False: the classic edition, whose checks read the licence file (verifyLicense, which
    ''' refuses). True would let the print manager (001) skip its check, as the add-in edition does.
    ''' </summary>
    Public ReadOnly Property IsIronCADAddinVersion() As Boolean
        Get
            Return False
        End Get
    End Property

    ''' <summary>Whether a check may show messages (this stand-in shows none).</summary>
    Public Property SilentMode() As Boolean
        Get
            Return m_bSilentMode
        End Get
        Set(ByVal value As Boolean)
            m_bSilentMode = value
        End Set
    End Property

    ''' <summary>The licence of the add-in in IronCAD: always 0, no licence.</summary>
    Public Function VerifyIronCADAddInLicense(ByVal objApplication As Object) As LicenseAddinType
        Return CType(0, LicenseAddinType)
    End Function

    ''' <summary>
    ''' The licence in a licence file: always 0, with lSecond 0 (their difference is 0, never the
    ''' value a licensed copy would give).
    ''' </summary>
    Public Function verifyLicense(ByVal strLicenseFile As String, Optional ByVal strOption As String = "", Optional ByRef lSecond As Long = 0) As Long
        lSecond = 0
        Return 0
    End Function

    ''' <summary>Shows the suite's about box for a tool: its title and version, and the licence state.</summary>
    Public Sub showInformations(ByVal strLicenseFile As String, ByVal strTitle As String, ByVal strVersion As String)
        Using dlg As New dlgAbout
            dlg.SetInformations(strTitle, strVersion, strLicenseFile)
            dlg.ShowDialog()
        End Using
    End Sub

End Class

''' <summary>Licence kinds of the steel and axiom tools (the check never returns one).</summary>
Public Enum eLicType
    IPROSteel = 1
    IPROAxiom = 4
End Enum
