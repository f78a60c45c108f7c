Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts and (blank) images LorraRia shows.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("LorraRia.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property SNGLOBAL() As String
            Get
                Return ResourceManager.GetString("SNGLOBAL")
            End Get
        End Property

        Friend ReadOnly Property SNLOCAL() As String
            Get
                Return ResourceManager.GetString("SNLOCAL")
            End Get
        End Property

        Friend ReadOnly Property SNPATHNAME() As String
            Get
                Return ResourceManager.GetString("SNPATHNAME")
            End Get
        End Property

        Friend ReadOnly Property SNICVERSIONNOTVALID() As String
            Get
                Return ResourceManager.GetString("SNICVERSIONNOTVALID")
            End Get
        End Property

        Friend ReadOnly Property SNPARTUPDATED() As String
            Get
                Return ResourceManager.GetString("SNPARTUPDATED")
            End Get
        End Property

        Friend ReadOnly Property SNVISIBILITYNAME() As String
            Get
                Return ResourceManager.GetString("SNVISIBILITYNAME")
            End Get
        End Property

        Friend ReadOnly Property SN_ADDONREMOVED() As String
            Get
                Return ResourceManager.GetString("SN_ADDONREMOVED")
            End Get
        End Property

        Friend ReadOnly Property SN_AND() As String
            Get
                Return ResourceManager.GetString("SN_AND")
            End Get
        End Property

        Friend ReadOnly Property SN_CONFIG_NAME_EMPTY() As String
            Get
                Return ResourceManager.GetString("SN_CONFIG_NAME_EMPTY")
            End Get
        End Property

        Friend ReadOnly Property SN_COUNTPART() As String
            Get
                Return ResourceManager.GetString("SN_COUNTPART")
            End Get
        End Property

        Friend ReadOnly Property SN_ELEMENTSNOTFOUND() As String
            Get
                Return ResourceManager.GetString("SN_ELEMENTSNOTFOUND")
            End Get
        End Property

        Friend ReadOnly Property SN_EMPTYFIELD() As String
            Get
                Return ResourceManager.GetString("SN_EMPTYFIELD")
            End Get
        End Property

        Friend ReadOnly Property SN_EMPTY_VALUE_FOR_CUSTOM() As String
            Get
                Return ResourceManager.GetString("SN_EMPTY_VALUE_FOR_CUSTOM")
            End Get
        End Property

        Friend ReadOnly Property SN_HIDESTATUS() As String
            Get
                Return ResourceManager.GetString("SN_HIDESTATUS")
            End Get
        End Property

        Friend ReadOnly Property SN_IPROACTIVEPARTREMOVED() As String
            Get
                Return ResourceManager.GetString("SN_IPROACTIVEPARTREMOVED")
            End Get
        End Property

        Friend ReadOnly Property SN_IPROCODEGENREMOVED() As String
            Get
                Return ResourceManager.GetString("SN_IPROCODEGENREMOVED")
            End Get
        End Property

        Friend ReadOnly Property SN_NAME() As String
            Get
                Return ResourceManager.GetString("SN_NAME")
            End Get
        End Property

        Friend ReadOnly Property SN_NEWCUSTOM() As String
            Get
                Return ResourceManager.GetString("SN_NEWCUSTOM")
            End Get
        End Property

        Friend ReadOnly Property SN_NOVALIDSELECTION_ALONGWIRE() As String
            Get
                Return ResourceManager.GetString("SN_NOVALIDSELECTION_ALONGWIRE")
            End Get
        End Property

        Friend ReadOnly Property SN_NO_SUPPRESSION_FOUND() As String
            Get
                Return ResourceManager.GetString("SN_NO_SUPPRESSION_FOUND")
            End Get
        End Property

        Friend ReadOnly Property SN_RESETSBOX() As String
            Get
                Return ResourceManager.GetString("SN_RESETSBOX")
            End Get
        End Property

        Friend ReadOnly Property SN_SELECTED() As String
            Get
                Return ResourceManager.GetString("SN_SELECTED")
            End Get
        End Property

        Friend ReadOnly Property SN_SMOOTHNEES() As String
            Get
                Return ResourceManager.GetString("SN_SMOOTHNEES")
            End Get
        End Property

        Friend ReadOnly Property SN_SUPPRESSED_ELMS() As String
            Get
                Return ResourceManager.GetString("SN_SUPPRESSED_ELMS")
            End Get
        End Property

        Friend ReadOnly Property SN_VALUE() As String
            Get
                Return ResourceManager.GetString("SN_VALUE")
            End Get
        End Property

        Friend ReadOnly Property SN_VISIBILITY_STATE() As String
            Get
                Return ResourceManager.GetString("SN_VISIBILITY_STATE")
            End Get
        End Property

        Friend ReadOnly Property SN_WOULDYOUSAVECHANGES() As String
            Get
                Return ResourceManager.GetString("SN_WOULDYOUSAVECHANGES")
            End Get
        End Property

        Friend ReadOnly Property SN_SETINCLUDEDINBOM() As String
            Get
                Return ResourceManager.GetString("SN_SETINCLUDEDINBOM")
            End Get
        End Property

        Friend ReadOnly Property SN_SETEXCLUDEDINBOM() As String
            Get
                Return ResourceManager.GetString("SN_SETEXCLUDEDINBOM")
            End Get
        End Property

        Friend ReadOnly Property ClearSearch() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ClearSearch"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ConfDel() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ConfDel"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DXF() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DXF"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteAllState() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteAllState"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteState() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteState"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DeleteSupp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("DeleteSupp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Hide() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Hide"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HideSel() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HideSel"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IpMech_03() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_03"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IpMech_04() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_04"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IpMech_05() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_05"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IpMech_06() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_06"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SaveVisibility() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("SaveVisibility"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Selecy() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Selecy"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Show() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Show"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Supp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Supp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UnSupp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UnSupp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property UpdateVisibiity() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("UpdateVisibiity"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _002_mostra_freccia() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_002_mostra_freccia"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _003_triade_Locale() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_003_triade_Locale"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _004_triade_Globale() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_004_triade_Globale"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property excel() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("excel"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property layer_export() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("layer_export"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property layer_import() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("layer_import"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rotationX() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("rotationX"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property rotationZ() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("rotationZ"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IsolateState() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IsolateState"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TreeAss() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TreeAss"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TreeAssSupp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TreeAssSupp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TreeCurve3D() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TreeCurve3D"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TreeCurve3DSupp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TreeCurve3DSupp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TreeFacetPart() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TreeFacetPart"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TreeFacetPartSupp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TreeFacetPartSupp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TreePart() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TreePart"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TreePartSupp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TreePartSupp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TreeSM() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TreeSM"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TreeSMSupp() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TreeSMSupp"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TreeScene() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TreeScene"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
