' Keeps folder rows, each pairing a folder with its parent and child folder IDs and display names,
' in a list that callers fill through Add and read back either by one-based position or by folder
' ID compared case-insensitively. Each row saves itself through ISerializable as a version number
' plus one named string entry per field. On load, the row matches entries by name, so a field
' absent from older saved data keeps its empty-string default. The version reads 0 when no version
' entry was saved.
Imports System
Imports System.Runtime.Serialization

<System.Serializable()> _
Public Class DORVODOR_FolderStructure
    Inherits System.Collections.ReadOnlyCollectionBase
    Public Sub New()
        MyBase.new()
    End Sub
    ''' <summary>
    ''' There is no duplicate check, so two rows may share a FolderID; Item then returns the first
    ''' one added.
    ''' </summary>
    Public Sub Add(ByVal oRow As DORVODOR_FolderStructure_Row)
        Me.InnerList.Add(oRow)

    End Sub
    ''' <summary>
    ''' ArrayList.Remove matches with Equals, which the row class does not override, so only the
    ''' same instance is removed; a row that is not in the list is ignored.
    ''' </summary>
    Public Sub Remove(ByVal oRow As DORVODOR_FolderStructure_Row)
        Me.InnerList.Remove(oRow)
    End Sub
    ''' <summary>
    ''' The index here is zero-based, unlike Row: Remove(1) drops the row that Row(2) returns.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Integer)
        Me.InnerList.RemoveAt(iIndex)
    End Sub
    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_FolderStructure_Row
        Get
            ' Row is one-based: Row(1) reads InnerList(0), and Row(0) or Row(Count + 1) throws
            ' ArgumentOutOfRangeException.
            Return CType(Me.InnerList.Item(iIndex - 1), DORVODOR_FolderStructure_Row)
        End Get
    End Property
    Public ReadOnly Property Item(ByVal sFolderID As String) As DORVODOR_FolderStructure_Row
        Get
            Dim oTmpRow As DORVODOR_FolderStructure_Row

            ' This is a linear scan that upper-cases both sides, so "abc" finds a row whose
            ' FolderID is "ABC". A Nothing argument throws NullReferenceException.
            For Each oTmpRow In Me.InnerList
                If oTmpRow.FolderID.ToUpper = sFolderID.ToUpper Then
                    Return oTmpRow
                End If
            Next
            ' A miss returns a new blank row, not Nothing, and that row is not added to the list;
            ' callers can spot a miss by its empty FolderID.
            Return New DORVODOR_FolderStructure_Row
        End Get
    End Property
    Sub ClearAll()
        Me.InnerList.Clear()
    End Sub
End Class

<Serializable()> Public Class DORVODOR_FolderStructure_Row
    Implements ISerializable
#Region "Variables"
    ''' <summary>
    ''' New rows write 1. The deserialization constructor first resets this to 0 and then overwrites
    ''' it only if a version entry was saved.
    ''' </summary>
    Private iObjectVersion As Integer = 1

    Private sChildFolderDisplayName As String = ""
    Private sChildFolderID As String = ""
    Private sFolderDisplayName As String = ""
    Private sFolderID As String = ""
    Private sParentFolderDisplayName As String = ""
    Private sParentFolderId As String = ""
#End Region

    'Changes will only be needed here for each new version of the object
#Region "Serialization"
    ''' <summary>
    ''' The deserialization constructor calls this last, after all known entries are read, so
    ''' later-version fields can be filled here.
    ''' </summary>
    Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'put new variable deserialization code for each new version in here
        'each time iObjectVersion changes, you'll need to add the new version code here...
    End Sub

    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'you'll need to put the serialization code for anything in new versions here
        'each time iObjectVersion changes, you'll need to add the new version code here...
    End Sub
    Public Sub New()
    End Sub

    ''' <summary>
    ''' The constructor walks the saved entries instead of asking for each name directly, so a name
    ''' missing from older data raises no SerializationException and unknown names are skipped.
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)

        'initialize version zero variables
        Me.iObjectVersion = 0

        'get the next item in the serialization info 
        Dim Myenum As SerializationInfoEnumerator = si.GetEnumerator
        While Myenum.MoveNext()
            Select Case Myenum.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sChildFolderDisplayName"
                    sChildFolderDisplayName = si.GetString("sChildFolderDisplayName")
                Case "sChildFolderID"
                    sChildFolderID = si.GetString("sChildFolderID")
                Case "sFolderDisplayName"
                    sFolderDisplayName = si.GetString("sFolderDisplayName")
                Case "sFolderID"
                    sFolderID = si.GetString("sFolderID")
                Case "sParentFolderDisplayName"
                    sParentFolderDisplayName = si.GetString("sParentFolderDisplayName")
                Case "sParentFolderId"
                    sParentFolderId = si.GetString("sParentFolderId")
            End Select
        End While

        ' allow new object vesrion variables to be defined and set
        NewHelper(si, ctx)
    End Sub

    ''' <summary>
    ''' Each key written here must match a Case label in the constructor exactly, including the
    ''' lower-case "d" in "sParentFolderId", or that value is silently lost on load.
    ''' </summary>
    Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        With si
            .AddValue("iObjectVersion", iObjectVersion)

            .AddValue("sChildFolderDisplayName", sChildFolderDisplayName)
            .AddValue("sChildFolderID", sChildFolderID)
            .AddValue("sFolderDisplayName", sFolderDisplayName)
            .AddValue("sFolderID", sFolderID)
            .AddValue("sParentFolderDisplayName", sParentFolderDisplayName)
            .AddValue("sParentFolderId", sParentFolderId)
        End With

        GetObjectDataHelper(si, ctx)
    End Sub
#End Region

#Region "Properties"

    Public Property ChildFolderDisplayName() As String
        Set(ByVal Value As String)
            sChildFolderDisplayName = Value
        End Set
        Get
            Return sChildFolderDisplayName
        End Get
    End Property

    Public Property ChildFolderID() As String
        Set(ByVal Value As String)
            sChildFolderID = Value
        End Set
        Get
            Return sChildFolderID
        End Get
    End Property

    Public Property FolderDisplayName() As String
        Set(ByVal Value As String)
            sFolderDisplayName = Value
        End Set
        Get
            Return sFolderDisplayName
        End Get
    End Property
    Public Property FolderID() As String
        Set(ByVal Value As String)
            sFolderID = Value
        End Set
        Get
            Return sFolderID
        End Get
    End Property
    Public Property ParentFolderDisplayName() As String
        Set(ByVal Value As String)
            sParentFolderDisplayName = Value
        End Set
        Get
            Return sParentFolderDisplayName
        End Get
    End Property
    Public Property ParentFolderId() As String
        Set(ByVal Value As String)
            sParentFolderId = Value
        End Set
        Get
            Return sParentFolderId
        End Get
    End Property

    ''' <summary>
    ''' This returns 1 for a row built in code, the saved number for a loaded row, or 0 when the
    ''' saved data had no version entry.
    ''' </summary>
    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property

#End Region

End Class
