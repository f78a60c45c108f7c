Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The texts and (blank) images NorveNix shows.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("NorveNix.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_NAME() As String
            Get
                Return ResourceManager.GetString("CUSTOM_NAME")
            End Get
        End Property

        Friend ReadOnly Property CUSTOM_VALUE() As String
            Get
                Return ResourceManager.GetString("CUSTOM_VALUE")
            End Get
        End Property

        Friend ReadOnly Property MSG_NOTVALIDPARAMNAMES() As String
            Get
                Return ResourceManager.GetString("MSG_NOTVALIDPARAMNAMES")
            End Get
        End Property

        Friend ReadOnly Property MSG_RECORDNOTFOUND() As String
            Get
                Return ResourceManager.GetString("MSG_RECORDNOTFOUND")
            End Get
        End Property

        Friend ReadOnly Property SN_CELL() As String
            Get
                Return ResourceManager.GetString("SN_CELL")
            End Get
        End Property

        Friend ReadOnly Property SN_DATAEXPORTED() As String
            Get
                Return ResourceManager.GetString("SN_DATAEXPORTED")
            End Get
        End Property

        Friend ReadOnly Property SN_DESCRIPTION() As String
            Get
                Return ResourceManager.GetString("SN_DESCRIPTION")
            End Get
        End Property

        Friend ReadOnly Property SN_EXPORTFOLDER() As String
            Get
                Return ResourceManager.GetString("SN_EXPORTFOLDER")
            End Get
        End Property

        Friend ReadOnly Property SN_EXPORT_CSV() As String
            Get
                Return ResourceManager.GetString("SN_EXPORT_CSV")
            End Get
        End Property

        Friend ReadOnly Property SN_EXPORT_XLS() As String
            Get
                Return ResourceManager.GetString("SN_EXPORT_XLS")
            End Get
        End Property

        Friend ReadOnly Property SN_FIELDNAME() As String
            Get
                Return ResourceManager.GetString("SN_FIELDNAME")
            End Get
        End Property

        Friend ReadOnly Property SN_FILE() As String
            Get
                Return ResourceManager.GetString("SN_FILE")
            End Get
        End Property

        Friend ReadOnly Property SN_FOLDER() As String
            Get
                Return ResourceManager.GetString("SN_FOLDER")
            End Get
        End Property

        Friend ReadOnly Property SN_FORMAT() As String
            Get
                Return ResourceManager.GetString("SN_FORMAT")
            End Get
        End Property

        Friend ReadOnly Property SN_IMPORT_XLS() As String
            Get
                Return ResourceManager.GetString("SN_IMPORT_XLS")
            End Get
        End Property

        Friend ReadOnly Property SN_INHERIT_FROM_CHILDREN() As String
            Get
                Return ResourceManager.GetString("SN_INHERIT_FROM_CHILDREN")
            End Get
        End Property

        Friend ReadOnly Property SN_LIMITVALUES() As String
            Get
                Return ResourceManager.GetString("SN_LIMITVALUES")
            End Get
        End Property

        Friend ReadOnly Property SN_OPENDLGEXCELPARAMETERS() As String
            Get
                Return ResourceManager.GetString("SN_OPENDLGEXCELPARAMETERS")
            End Get
        End Property

        Friend ReadOnly Property SN_OPENEXCELPARAMFILE() As String
            Get
                Return ResourceManager.GetString("SN_OPENEXCELPARAMFILE")
            End Get
        End Property

        Friend ReadOnly Property SN_PARAMETER() As String
            Get
                Return ResourceManager.GetString("SN_PARAMETER")
            End Get
        End Property

        Friend ReadOnly Property SN_PARTNUMBER() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER")
            End Get
        End Property

        Friend ReadOnly Property SN_PARTNUMBER_AUTO() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_AUTO")
            End Get
        End Property

        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM")
            End Get
        End Property

        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM1() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM1")
            End Get
        End Property

        Friend ReadOnly Property SN_PARTNUMBER_CUSTOM2() As String
            Get
                Return ResourceManager.GetString("SN_PARTNUMBER_CUSTOM2")
            End Get
        End Property

        Friend ReadOnly Property SN_PATH() As String
            Get
                Return ResourceManager.GetString("SN_PATH")
            End Get
        End Property

        Friend ReadOnly Property SN_SHEET() As String
            Get
                Return ResourceManager.GetString("SN_SHEET")
            End Get
        End Property

        Friend ReadOnly Property SN_STATUS() As String
            Get
                Return ResourceManager.GetString("SN_STATUS")
            End Get
        End Property

        Friend ReadOnly Property SN_STOPEXPORT() As String
            Get
                Return ResourceManager.GetString("SN_STOPEXPORT")
            End Get
        End Property

        Friend ReadOnly Property SN_UNITOFDATA() As String
            Get
                Return ResourceManager.GetString("SN_UNITOFDATA")
            End Get
        End Property

        Friend ReadOnly Property SN_UPDATEEXCELPARAMETERS() As String
            Get
                Return ResourceManager.GetString("SN_UPDATEEXCELPARAMETERS")
            End Get
        End Property

        Friend ReadOnly Property SN_VALUE() As String
            Get
                Return ResourceManager.GetString("SN_VALUE")
            End Get
        End Property

        Friend ReadOnly Property SN_WRONGVALUE() As String
            Get
                Return ResourceManager.GetString("SN_WRONGVALUE")
            End Get
        End Property

        Friend ReadOnly Property SN_WRONG_VALUE() As String
            Get
                Return ResourceManager.GetString("SN_WRONG_VALUE")
            End Get
        End Property

        Friend ReadOnly Property TAB_DATAPROACTIVE() As String
            Get
                Return ResourceManager.GetString("TAB_DATAPROACTIVE")
            End Get
        End Property

        Friend ReadOnly Property TAB_EXCELDRIVEDFIELDS() As String
            Get
                Return ResourceManager.GetString("TAB_EXCELDRIVEDFIELDS")
            End Get
        End Property

        Friend ReadOnly Property UOM_CENTIMETERS() As String
            Get
                Return ResourceManager.GetString("UOM_CENTIMETERS")
            End Get
        End Property

        Friend ReadOnly Property UOM_FEETS() As String
            Get
                Return ResourceManager.GetString("UOM_FEETS")
            End Get
        End Property

        Friend ReadOnly Property UOM_INCHES() As String
            Get
                Return ResourceManager.GetString("UOM_INCHES")
            End Get
        End Property

        Friend ReadOnly Property UOM_METERS() As String
            Get
                Return ResourceManager.GetString("UOM_METERS")
            End Get
        End Property

        Friend ReadOnly Property UOM_MILLIMETERS() As String
            Get
                Return ResourceManager.GetString("UOM_MILLIMETERS")
            End Get
        End Property

        Friend ReadOnly Property UOM_YARDS() As String
            Get
                Return ResourceManager.GetString("UOM_YARDS")
            End Get
        End Property

        Friend ReadOnly Property AddRow() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("AddRow"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Addcustom() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Addcustom"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Apply() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Apply"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BOMCustom() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BOMCustom"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property BOMData() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("BOMData"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Cancel() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cancel"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Conferma() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Conferma"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Conferma1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Conferma1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Export() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Export"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Export_2D() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Export_2D"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Gridedit() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Gridedit"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Info32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Info32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Param() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Param"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Rowdown() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Rowdown"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Rowup() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Rowup"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Settings() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Settings"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property TriBall() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("TriBall"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property addrow16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("addrow16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrow_redo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_redo"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property arrow_undo() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("arrow_undo"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property copy() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("copy"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cut() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cut"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cvs() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cvs"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property deletecustom() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("deletecustom"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property deletecustom16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("deletecustom16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property deleterow() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("deleterow"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property deleterow_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("deleterow_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property edititlecolumn() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edititlecolumn"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property edittitlecolumn16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edittitlecolumn16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property excel() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("excel"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property exclamation() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("exclamation"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property expand_side_DX() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("expand_side_DX"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property image_capture() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("image_capture"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property image_preview() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("image_preview"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property image_select() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("image_select"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property import() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("import"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property info() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("info"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property paste() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("paste"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property pdf() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("pdf"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property table_excel() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("table_excel"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property table_refresh() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("table_refresh"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property weight() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("weight"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module

End Namespace
