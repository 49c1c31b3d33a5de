' Holds a folder record's identity, dates, status, version links and flags, along with its parent
' information and folder structure, and carries them through .NET custom serialization.
' GetObjectData writes each field under a key named after the field, and the protected constructor
' reads the same keys back, so the two lists must stay in step. Fields start at their initializer
' values, so a key missing from a stored stream leaves that default in place. After reading,
' NewHelper upgrades records with no object version by deriving the type from whether a parent
' folder id is present.
Option Strict On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security.Permissions



<Serializable()> _
Public Class DORVODOR_LANLAREL_Folder
    Implements ISerializable


    ' Contructors/destructors region
#Region "Constructors/destructors"


    'expose all parents
    'BaseItems; folders,familys,layouts,drawings (all disk file based, or containing multiple disk files)
    Public ParentInfo As New DORVODOR_ParentInfo
    ''' <summary>
    ''' Both objects are created here so the deserialization constructor and GetObjectData can call
    ''' GetType on them; if either were set to Nothing, those calls would throw.
    ''' </summary>
    Public ParentFolders As New DORVODOR_FolderStructure

    ''' <summary>
    ''' Runs after every stored entry has been read, so it sees final values. A stream with no
    ''' "iObjectVersion" entry leaves the version at 0, which marks the record for this upgrade.
    ''' </summary>
    Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        ' upgrade
        If iObjectVersion = 0 Then
            ' -1 is the initializer value, so this branch runs only when the stream had no "iType"
            ' entry or stored -1; a type that was stored is never overwritten.
            If iType = -1 Then
                ' Example: a version-0 record with no type and sParentFolderId "" becomes type 1,
                ' "Root"; with any parent id it becomes type 0, "Document". iObjectVersion itself
                ' stays 0.
                If sParentFolderId = "" Then
                    iType = 1
                    sTypeDisplayName = "Root"
                Else
                    iType = 0
                    sTypeDisplayName = "Document"
                End If
            End If
        End If


    End Sub

    ''' <summary>
    ''' Called last from GetObjectData and adds nothing, so the written entries are exactly the 25
    ''' listed there.
    ''' </summary>
    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    End Sub

    ' Default constructor.
    Public Sub New()
        ' New objects keep every initializer value, so ObjectVersion reports 1 and Type reports
        ' -1.
        MyBase.New()
    End Sub

    ' Constructor used for de-serialization.
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        MyBase.New()

        ' Set to 0 before reading so that a stream without an "iObjectVersion" entry is seen by
        ' NewHelper as an old record, unlike new objects, which start at 1.
        iObjectVersion = 0
        ' Matching on each entry's name, rather than asking for every key, skips a missing key
        ' instead of throwing and ignores names it does not know.
        Dim siE As SerializationInfoEnumerator = si.GetEnumerator
        While (siE.MoveNext)
            Dim sName As String = siE.Name
            Select Case sName

                ' Each Case reads under the name it matched; a key spelled differently from
                ' GetObjectData never matches, and the field silently keeps its default.
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sContentChangeStyle"
                    sContentChangeStyle = si.GetString("sContentChangeStyle")
                Case "dCreateDate"
                    dCreateDate = si.GetDateTime("dCreateDate")
                Case "sDisplayName"
                    sDisplayName = si.GetString("sDisplayName")
                Case "dExpireDate"
                    dExpireDate = si.GetDateTime("dExpireDate")
                Case "sId"
                    sId = si.GetString("sId")
                Case "bIsDeleted"
                    bIsDeleted = si.GetBoolean("bIsDeleted")
                Case "bIsDirty"
                    bIsDirty = si.GetBoolean("bIsDirty")
                Case "bIsSaved"
                    bIsSaved = si.GetBoolean("bIsSaved")
                Case "bIsValid"
                    bIsValid = si.GetBoolean("bIsValid")
                Case "sNextVersionId"
                    sNextVersionId = si.GetString("sNextVersionId")
                Case "sOwnerId"
                    sOwnerId = si.GetString("sOwnerId")
                Case "sParentFolderId"
                    sParentFolderId = si.GetString("sParentFolderId")
                Case "sPreviousVersionId"
                    sPreviousVersionId = si.GetString("sPreviousVersionId")
                Case "dReleaseDate"
                    dReleaseDate = si.GetDateTime("dReleaseDate")
                Case "sRevision"
                    sRevision = si.GetString("sRevision")
                Case "sSourceFolderId"
                    sSourceFolderId = si.GetString("sSourceFolderId")
                Case "sStatus"
                    sStatus = si.GetString("sStatus")
                Case "sStatusDisplayName"
                    sStatusDisplayName = si.GetString("sStatusDisplayName")
                Case "iType"
                    iType = si.GetInt32("iType")
                Case "sTypeDisplayName"
                    sTypeDisplayName = si.GetString("sTypeDisplayName")

                Case "sVersion"
                    sVersion = si.GetString("sVersion")
                Case "sVersionControlType"
                    sVersionControlType = si.GetString("sVersionControlType")
                Case "ParentInfo"
                    ' The expected type comes from the placeholder built by the field initializer;
                    ' the stored object then replaces that placeholder.
                    ParentInfo = DirectCast(si.GetValue("ParentInfo", ParentInfo.GetType), DORVODOR_ParentInfo)
                Case "ParentFolders"
                    ParentFolders = DirectCast(si.GetValue("ParentFolders", ParentFolders.GetType), DORVODOR_FolderStructure)

            End Select
        End While

        ' May be more robust to bring si and ctx into this helper function and extract values directly,
        ' in lieu of a siE.Name test, and a series of If-Then statements.
        ' But, calling the helper through the constructor is an elegant way to reuse code. For now. 
        NewHelper(si, ctx)
    End Sub
#End Region

    ' GetObjectData - re-serialization region
#Region "GetObjectData - re-serialization"
    ''' <summary>
    ''' Writes the same 25 names the constructor reads. A new field needs an entry here and a
    ''' matching Case there. Dates are written as Date values, not through their string properties.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
        With si

            .AddValue("iObjectVersion", iObjectVersion)
            .AddValue("sContentChangeStyle", sContentChangeStyle)
            .AddValue("dCreateDate", dCreateDate)
            .AddValue("sDisplayName", sDisplayName)
            .AddValue("dExpireDate", dExpireDate)
            .AddValue("sId", sId)
            .AddValue("bIsDeleted", bIsDeleted)
            .AddValue("bIsDirty", bIsDirty)
            .AddValue("bIsSaved", bIsSaved)
            .AddValue("bIsValid", bIsValid)
            .AddValue("sNextVersionId", sNextVersionId)
            .AddValue("sOwnerId", sOwnerId)
            .AddValue("sParentFolderId", sParentFolderId)
            .AddValue("sPreviousVersionId", sPreviousVersionId)
            .AddValue("dReleaseDate", dReleaseDate)
            .AddValue("sRevision", sRevision)
            .AddValue("sSourceFolderId", sSourceFolderId)
            .AddValue("sStatus", sStatus)
            .AddValue("sStatusDisplayName", sStatusDisplayName)
            .AddValue("iType", iType)
            .AddValue("sTypeDisplayName", sTypeDisplayName)
            .AddValue("sVersion", sVersion)
            .AddValue("sVersionControlType", sVersionControlType)
            ' The runtime type of each object is passed along; the constructor asks for the same
            ' type when reading it back.
            .AddValue("ParentInfo", ParentInfo, ParentInfo.GetType)
            .AddValue("ParentFolders", ParentFolders, ParentFolders.GetType)
        End With

        ' Now, let's call our GetObjectData helper function
        GetObjectDataHelper(si, ctx)
    End Sub
#End Region


    ''' <summary>
    ''' 1 marks objects made in code; the deserialization constructor replaces it, and 0 means the
    ''' stream carried no version entry.
    ''' </summary>
    Private iObjectVersion As Integer = 1
    ' Current version of this object.
    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property


    '
    ' object properties, methods region
#Region "Object properties (fields or instance variables) of this data object class"

    Private sContentChangeStyle As String = ""
    Public Property ContentChangeStyle() As String
        Get
            Return sContentChangeStyle
        End Get
        Set(ByVal Value As String)
            sContentChangeStyle = Value
        End Set
    End Property

    ''' <summary>
    ''' The default Date, midnight on 1 January of year 1, stands for "no date". The getter returns
    ''' "" for it, and the setter stores it for any input that is not a date.
    ''' </summary>
    Private dCreateDate As Date = CType(Nothing, Date)
    Public Property CreateDate() As String
        Get
            ' Format "d" is the current culture's short date pattern, so the time of day is left
            ' out of the text but kept in the field.
            If (dCreateDate = CType(Nothing, Date)) Then Return ""
            Return dCreateDate.ToString("d")
        End Get
        Set(ByVal Value As String)
            ' IsDate and CType both parse with the current culture, so a string is accepted only
            ' if that culture reads it as a date; "", Nothing or "tomorrow" clear the field
            ' instead of raising an error.
            If (IsDate(Value) = True) Then
                dCreateDate = CType(Value, Date)
            Else
                dCreateDate = CType(Nothing, Date)
            End If
        End Set
    End Property
    'Note: A display name is the "name" of an object that is shown to the user of a user inferface, e.g. Folder name.
    'the actual internal name of an object, e.g file, ipart, layout will likely be called name not displayname

    Private sDisplayName As String = ""
    Public Property DisplayName() As String
        Get
            Return sDisplayName
        End Get
        Set(ByVal Value As String)
            sDisplayName = Value
        End Set
    End Property

    Private dExpireDate As Date = CType(Nothing, Date)
    ''' <summary>
    ''' Uses the same rules as CreateDate: short-date text out, culture-parsed text in, and
    ''' unparsable input stored as the default Date, which reads back as "".
    ''' </summary>
    Public Property ExpireDate() As String
        Get
            If (dExpireDate = CType(Nothing, Date)) Then Return ""
            Return dExpireDate.ToString("d")
        End Get
        Set(ByVal Value As String)
            If (IsDate(Value) = True) Then
                dExpireDate = CType(Value, Date)
            Else
                dExpireDate = CType(Nothing, Date)
            End If
        End Set
    End Property

    Private sId As String = ""
    Public Property ID() As String
        Get
            Return sId
        End Get
        Set(ByVal Value As String)
            sId = Value
        End Set
    End Property

    Private bIsDeleted As Boolean = False
    Public Property IsDeleted() As Boolean
        Get
            Return bIsDeleted
        End Get
        Set(ByVal Value As Boolean)
            bIsDeleted = Value
        End Set
    End Property

    Private bIsDirty As Boolean = False
    Public Property IsDirty() As Boolean
        Get
            Return bIsDirty
        End Get
        Set(ByVal Value As Boolean)
            bIsDirty = Value
        End Set
    End Property

    Private bIsSaved As Boolean = False
    Public Property IsSaved() As Boolean
        Get
            Return bIsSaved
        End Get
        Set(ByVal Value As Boolean)
            bIsSaved = Value
        End Set
    End Property

    Private bIsValid As Boolean = False
    Public Property IsValid() As Boolean
        Get
            Return bIsValid
        End Get
        Set(ByVal Value As Boolean)
            bIsValid = Value
        End Set
    End Property

    Private sNextVersionId As String = ""
    Public Property NextVersionId() As String
        Get
            Return sNextVersionId
        End Get
        Set(ByVal Value As String)
            sNextVersionId = Value
        End Set
    End Property

    Private sOwnerId As String = ""
    Public Property OwnerId() As String
        Get
            Return sOwnerId
        End Get
        Set(ByVal Value As String)
            sOwnerId = Value
        End Set
    End Property

    ''' <summary>
    ''' When a record without a version is upgraded, NewHelper treats an empty parent id here as
    ''' meaning a root folder.
    ''' </summary>
    Private sParentFolderId As String = ""
    Public Property ParentFolderId() As String
        Get
            Return sParentFolderId
        End Get
        Set(ByVal Value As String)
            sParentFolderId = Value
        End Set
    End Property

    Private sPreviousVersionId As String = ""
    Public Property PreviousVersionId() As String
        Get
            Return sPreviousVersionId
        End Get
        Set(ByVal Value As String)
            sPreviousVersionId = Value
        End Set
    End Property

    Private dReleaseDate As Date = CType(Nothing, Date)
    Public Property ReleaseDate() As String
        Get
            If (dReleaseDate = CType(Nothing, Date)) Then Return ""
            Return dReleaseDate.ToString("d")
        End Get
        Set(ByVal Value As String)
            If (IsDate(Value) = True) Then
                dReleaseDate = CType(Value, Date)
            Else
                dReleaseDate = CType(Nothing, Date)
            End If
        End Set
    End Property

    Private sRevision As String = ""
    Public Property Revision() As String
        Get
            Return sRevision
        End Get
        Set(ByVal Value As String)
            sRevision = Value
        End Set
    End Property

    Private sSourceFolderId As String = ""
    Public Property SourceFolderId() As String
        Get
            Return sSourceFolderId
        End Get
        Set(ByVal Value As String)
            sSourceFolderId = Value
        End Set
    End Property

    Private sStatus As String = ""
    Public Property Status() As String
        Get
            Return sStatus
        End Get
        Set(ByVal Value As String)
            sStatus = Value
        End Set
    End Property

    Private sStatusDisplayName As String = ""
    Public Property StatusDisplayName() As String
        Get
            Return sStatusDisplayName
        End Get
        Set(ByVal Value As String)
            sStatusDisplayName = Value
        End Set
    End Property

    ''' <summary>
    ''' -1 means not yet classified. NewHelper replaces it only for records read without a version
    ''' entry, so objects made in code keep -1 until Type is set.
    ''' </summary>
    Private iType As Integer = -1
    Public Property Type() As Integer
        Get
            Return iType
        End Get
        Set(ByVal Value As Integer)
            iType = Value
        End Set
    End Property

    ''' <summary>
    ''' NewHelper fills this with "Root" or "Document" when it assigns the type; nothing else keeps
    ''' the label matched to iType.
    ''' </summary>
    Private sTypeDisplayName As String = ""            'Due for removal all decode should be performed by html layer and not business logic layer
    Public Property TypeDisplayName() As String                               'Due for destruction
        Get
            Return sTypeDisplayName
        End Get
        Set(ByVal Value As String)
            sTypeDisplayName = Value
        End Set
    End Property

    Private sVersion As String = ""
    Public Property Version() As String
        Get
            Return sVersion
        End Get
        Set(ByVal Value As String)
            sVersion = Value
        End Set
    End Property

    Private sVersionControlType As String = ""
    Public Property VersionControlType() As String
        Get
            Return sVersionControlType
        End Get
        Set(ByVal Value As String)
            sVersionControlType = Value
        End Set
    End Property


    ''' <summary>
    ''' Formatting the object as text gives its display name, which is "" until set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return sDisplayName
    End Function

#End Region

End Class
