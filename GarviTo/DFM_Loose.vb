' Sets up a DFM_Core subclass that owns its Tables, FileOps and Settings helpers and links each of
' them back to this instance when it is constructed. It also holds the company, owner, project and
' library caches, the status filter values and the Online flag, which other code reads and assigns
' through the public properties. AddFormat builds a per-design folder under the system temp path
' holding the manifest XML, a .DesignID file and a copy of the chosen file. It zips that folder,
' uploads the zip through Remote.FileUpload, then deletes the folder.
Imports System.IO
Imports DFMcore
Imports DFMcore.DFMex

Partial Public NotInheritable Class DFM_Loose
    Inherits DFM_Core

    Public Tables As New DFM_Tables
    Public FileOps As New DFM_FileOps
    Public Settings As New DFM_Settings

    ''' <summary>
    ''' Online starts True, and its setter only lets it become False when Best_Functionality is
    ''' True.
    ''' </summary>
    Private m_Online As Boolean = True
    Private m_Medium_Functionality As Boolean = False
    Private m_Best_Functionality As Boolean = False

    Private m_oDefaultCache As New Hashtable
    Private m_iTotalDefaultCalls As Integer = 0

    Private m_CompanyCache As PelnoRa.DORVODOR_LANLAREL_CompanyList = Nothing
    Private m_OwnerCache As PelnoRa.DORVODOR_LANLAREL_OwnerList = Nothing
    Private m_ProjectCache As PelnoRa.DORVODOR_LANLAREL_ProductList
    Private m_LibraryCache As LANLAREL_Libraries

    ''' <summary>
    ''' These status filter defaults are exposed through the StatusFilter properties, whose setters
    ''' store any integer without checking it.
    ''' </summary>
    Private m_iPortalStatusFilter As Integer = 3
    Private m_iProjectStatusFilter As Integer = 19
    Private m_iFolderStatusFilter As Integer = 19
    Private m_iItemStatusFilter As Integer = 3

    Private m_bObserveReleaseExpire As Boolean = True

    Private m_sLibraryWebAppPath As String = ""
    Private m_sApplicationName As String = "•GarraRio•" 'Not currently dynamic

    ''' <summary>
    ''' The core settings and file-ops references and the Parent links are assigned before the
    ''' library cache is created and before settings are loaded, so those steps run against an
    ''' instance that is already wired up.
    ''' </summary>
    Public Sub New()
        ParentSettingsCore = Settings.Core
        ParentFileOpsCore = FileOps
        Tables.Parent = Me
        FileOps.Parent = Me
        m_LibraryCache = New LANLAREL_Libraries(Me)
        ' The key must be set before LoadSettingsXML, because the load runs with whatever key
        ' FileOps holds at that moment.
        FileOps.Key = sDFMCoreDllHash
        FileOps.LoadSettingsXML()
        DFMex.LogPrefix = "DFM Loose " & Version
    End Sub

    Public ReadOnly Property ApplicationName() As String
        Get
            Return m_sApplicationName
        End Get
    End Property


    Public Property CompanyCache() As PelnoRa.DORVODOR_LANLAREL_CompanyList
        Get
            Return m_CompanyCache
        End Get
        Set(ByVal Value As PelnoRa.DORVODOR_LANLAREL_CompanyList)
            m_CompanyCache = Value
        End Set
    End Property

    Public ReadOnly Property LibraryCache() As LANLAREL_Libraries
        Get
            Return m_LibraryCache
        End Get
    End Property

    Public Property OwnerCache() As PelnoRa.DORVODOR_LANLAREL_OwnerList
        Get
            Return m_OwnerCache
        End Get
        Set(ByVal Value As PelnoRa.DORVODOR_LANLAREL_OwnerList)
            m_OwnerCache = Value
        End Set
    End Property

    Public Property ProjectCache() As PelnoRa.DORVODOR_LANLAREL_ProductList
        Get
            Return m_ProjectCache
        End Get
        Set(ByVal Value As PelnoRa.DORVODOR_LANLAREL_ProductList)
            m_ProjectCache = Value
        End Set
    End Property

    Public Property StatusFilterPortal() As Integer
        Get
            Return m_iPortalStatusFilter
        End Get
        Set(ByVal Value As Integer)
            m_iPortalStatusFilter = Value
        End Set
    End Property

    Public Property StatusFilterProject() As Integer
        Get
            Return m_iProjectStatusFilter
        End Get
        Set(ByVal Value As Integer)
            m_iProjectStatusFilter = Value
        End Set
    End Property

    Public Property StatusFilterFolder() As Integer
        Get
            Return m_iFolderStatusFilter
        End Get
        Set(ByVal Value As Integer)
            m_iFolderStatusFilter = Value
        End Set
    End Property

    Public Property StatusFilterItem() As Integer
        Get
            Return m_iItemStatusFilter
        End Get
        Set(ByVal Value As Integer)
            m_iItemStatusFilter = Value
        End Set
    End Property

    Public Property ObserveReleaseExpire() As Boolean
        Get
            Return m_bObserveReleaseExpire
        End Get
        Set(ByVal Value As Boolean)
            m_bObserveReleaseExpire = Value
        End Set
    End Property

    Public Property Online() As Boolean
        Get
            Return m_Online
        End Get
        Set(ByVal value As Boolean)
            ' With m_Best_Functionality at its default of False, assigning False to Online still
            ' stores True.
            If Best_Functionality Then
                m_Online = value
            Else
                m_Online = True
            End If
        End Set
    End Property

    Public Property LibraryWebAppPath() As String
        Get
            Return m_sLibraryWebAppPath
        End Get
        Set(ByVal value As String)
            m_sLibraryWebAppPath = value
        End Set
    End Property

    Public ReadOnly Property Medium_Functionality() As Boolean
        Get
            Return m_Medium_Functionality
        End Get
    End Property

    Public ReadOnly Property Best_Functionality() As Boolean
        Get
            Return m_Best_Functionality
        End Get
    End Property

    Public ReadOnly Property Version() As String
        Get
            Dim FileVersionInfo As System.Diagnostics.FileVersionInfo
            Dim Working_Version As String
            ' Reads the file version of the executing assembly on every call, so nothing is cached
            ' between reads.
            FileVersionInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly.Location)
            Working_Version = FileVersionInfo.FileVersion
            Return Working_Version
        End Get
    End Property

    ''' <summary>
    ''' Skips everything when FullPath does not exist. Otherwise it fills the manifest header and
    ''' sets the design source and the file name before saving, so the saved XML carries those
    ''' values.
    ''' </summary>
    Public Sub AddFormat(ByVal FullPath As String, ByVal oManifest As PelnoRa.DORVODOR_Manifest)
        Dim ROfileinfo As FileInfo
        Dim Repoint As StreamWriter
        Dim TempZipFile As String
        Dim TempDirectory As String
        Dim DesignIDFile As String

        ROfileinfo = New FileInfo(FullPath)
        If Not ROfileinfo.Exists Then Exit Sub
        Cursor.Current = Cursors.WaitCursor

        Remote.PopulateManifestHeaderBasicOnly(oManifest)
        oManifest.Design_Source = "Add Format"

        oManifest.AddFormat.FileName = ROfileinfo.Name

        ' Because the folder is keyed by Design_ID, a later call with the same design deletes and
        ' recreates it, so files from an earlier bundle are not zipped again.
        TempDirectory = IO.Path.Combine(IO.Path.GetTempPath(), "DFM Storage", "Temp", oManifest.Design_ID)
        If Directory.Exists(TempDirectory) Then
            Functions.DeleteDirectory(TempDirectory, True)
        End If
        Directory.CreateDirectory(TempDirectory)

        oManifest.SaveManifestXML(TempDirectory)

        ' An existing DesignID file would already have been removed with the folder, so this check
        ' only finds one when the directory delete left it in place.
        DesignIDFile = TempDirectory & "\" & oManifest.Design_ID & ".DesignID"
        If File.Exists(DesignIDFile) Then DeleteROFile(DesignIDFile)
        Repoint = New StreamWriter(DesignIDFile)
        Repoint.Write(oManifest.Design_ID)
        Repoint.Close()

        ROfileinfo.CopyTo(TempDirectory & "\" & ROfileinfo.Name)
        ROfileinfo = New FileInfo(TempDirectory & "\" & ROfileinfo.Name)
        ' Only the copy loses its read-only flag, leaving the source file's attributes as they
        ' were.
        ROfileinfo.Attributes = ROfileinfo.Attributes And Not FileAttributes.ReadOnly

        ' The OLE Automation date makes the zip name differ between calls; for example 45000.5
        ' gives Bundle_<id>_45000.5.zip.
        TempZipFile = TempDirectory & "\Bundle_" & oManifest.Design_ID & "_" & Now.ToOADate & ".zip"

        RaiseDFMmessage("Compressing Format")
        ZipDirectoryWithoutTemp(TempZipFile, TempDirectory, True, "", True)

        RaiseDFMmessage("Sending " & ROfileinfo.Name & " to the Design Server")
        Remote.FileUpload(TempZipFile, "Adding Format", ROfileinfo.Name, False, False, False)

        System.Threading.Thread.Sleep(100)

        RaiseDFMmessage("Deleting temporary files")
        ' The zip sits inside the temp folder, so this recursive delete removes the uploaded
        ' bundle together with the manifest and the file copy.
        Functions.DeleteDirectory(TempDirectory, True)

        RaiseDFMmessage("")
        Cursor.Current = Cursors.Default
    End Sub


End Class
