Option Strict On
Option Explicit On

Namespace My.Resources

    ''' <summary>The part's resources: the texts and images its forms read.</summary>
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then resourceMan = New Global.System.Resources.ResourceManager("IPROExport.Resources", GetType(Resources).Assembly)
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Add_List() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Add_List"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Cancel1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Cancel1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Chrono() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Chrono"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Clear_List() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Clear_List"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Export_3D() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Export_3D"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Fav() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Fav"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FavErr() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FavErr"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Folder() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Folder"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FolderChrono() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FolderChrono"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FolderErr() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FolderErr"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FolderFav() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FolderFav"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property FolderOpen() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("FolderOpen"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property HD() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HD"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Home() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Home"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ICD() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ICD"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ICS() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ICS"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ICS1() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ICS1"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Info() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Info"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property IpMech_06() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("IpMech_06"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NETHD() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NETHD"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property NETHDErr() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("NETHDErr"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Remove_List() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Remove_List"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property cancel_16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("cancel_16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property o_s_001() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("o_s_001"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property o_s_002() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("o_s_002"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property o_s_003() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("o_s_003"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property o_s_004() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("o_s_004"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property o_s_017() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("o_s_017"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property SN_FILENAME() As String
            Get
                Return ResourceManager.GetString("SN_FILENAME")
            End Get
        End Property

        Friend ReadOnly Property SN_FILESIZE() As String
            Get
                Return ResourceManager.GetString("SN_FILESIZE")
            End Get
        End Property

        Friend ReadOnly Property SN_FILETYPE() As String
            Get
                Return ResourceManager.GetString("SN_FILETYPE")
            End Get
        End Property

        Friend ReadOnly Property SN_LASTDATE() As String
            Get
                Return ResourceManager.GetString("SN_LASTDATE")
            End Get
        End Property

        Friend ReadOnly Property SN_FOLDER() As String
            Get
                Return ResourceManager.GetString("SN_FOLDER")
            End Get
        End Property

        Friend ReadOnly Property SN_STOPSEARCH() As String
            Get
                Return ResourceManager.GetString("SN_STOPSEARCH")
            End Get
        End Property

        Friend ReadOnly Property SN_ALL() As String
            Get
                Return ResourceManager.GetString("SN_ALL")
            End Get
        End Property

        Friend ReadOnly Property SN_UNSUPPORTED() As String
            Get
                Return ResourceManager.GetString("SN_UNSUPPORTED")
            End Get
        End Property

        Friend ReadOnly Property SN_EXPORTFOLDER() As String
            Get
                Return ResourceManager.GetString("SN_EXPORTFOLDER")
            End Get
        End Property

        Friend ReadOnly Property ID_Chronology() As String
            Get
                Return ResourceManager.GetString("ID_Chronology")
            End Get
        End Property

        Friend ReadOnly Property ID_Favourites() As String
            Get
                Return ResourceManager.GetString("ID_Favourites")
            End Get
        End Property

        Friend ReadOnly Property ID_FolderName() As String
            Get
                Return ResourceManager.GetString("ID_FolderName")
            End Get
        End Property

        Friend ReadOnly Property ID_ICWorkingDir() As String
            Get
                Return ResourceManager.GetString("ID_ICWorkingDir")
            End Get
        End Property

        Friend ReadOnly Property ID_RecentryOpenedFiles() As String
            Get
                Return ResourceManager.GetString("ID_RecentryOpenedFiles")
            End Get
        End Property

    End Module
End Namespace
