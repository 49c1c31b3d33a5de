' Describes files waiting in a queue for a vault. Each file carries a local path, its original
' name, the name used in the vault, a hash string and a byte size. The collection builds entries
' from the hash, size and both names, and answers lookups and membership tests by vault name
' compared case-insensitively. Each file saves itself as a version number plus named entries, and
' on load it reads whichever of those names are present.
Option Explicit On
Imports System
Imports System.Runtime.Serialization

<System.Serializable()> _
Public Class DORVODOR_LANLAREL_QueueFile
    Implements ISerializable

#Region "Variables"
    ''' <summary>
    ''' Objects created in code write version 2, while loaded objects report the version that was
    ''' stored with them.
    ''' </summary>
    Private iObjectVersion As Integer = 2

    Private sFilePath As String = ""
    Private sOriginalFileName As String = ""
    Private sVaultFileName As String = ""		'the filename being used in the vault
    Private sFileHash As String = ""

    ''' <summary>
    ''' This is written as a Long and read back with GetInt64, so both sides must keep the 64-bit
    ''' type.
    ''' </summary>
    Private lFileSize As Long = 0

#End Region
#Region "Serialization"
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
    ''' Entries are matched by name, so data saved without one of these keys leaves that field at ""
    ''' or 0 instead of throwing.
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'initialize version 0 variables
        Me.iObjectVersion = 0

        'get the next item in the serialization info 
        Dim Myenum As SerializationInfoEnumerator = si.GetEnumerator
        While Myenum.MoveNext()
            Select Case Myenum.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sFilePath"
                    Me.sFilePath = si.GetString("sFilePath")
                Case "sOriginalFileName"
                    sOriginalFileName = si.GetString("sOriginalFileName")
                Case "sVaultFileName"
                    sVaultFileName = si.GetString("sVaultFileName")
                Case "sFileHash"
                    sFileHash = si.GetString("sFileHash")
                Case "lFileSize"
                    lFileSize = si.GetInt64("lFileSize")
            End Select
        End While

        ' allow new object vesrion variables to be defined and set
        NewHelper(si, ctx)
    End Sub

    ''' <summary>
    ''' Keys must match the constructor's Case labels character for character, since a changed key
    ''' would be silently skipped when reading.
    ''' </summary>
    Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        With si
            .AddValue("iObjectVersion", iObjectVersion)

            .AddValue("sFilePath", sFilePath)
            .AddValue("sOriginalFileName", sOriginalFileName)
            .AddValue("sVaultFileName", sVaultFileName)
            .AddValue("sFileHash", sFileHash)
            .AddValue("lFileSize", lFileSize)
        End With

        ' This runs after the base entries are added, so data for later versions goes after them.
        GetObjectDataHelper(si, ctx)
    End Sub
#End Region

#Region "Properties"

    Public Property FilePath() As String
        Set(ByVal Value As String)
            sFilePath = Value
        End Set
        Get
            Return sFilePath
        End Get
    End Property

    Public Property OriginalFileName() As String
        Set(ByVal Value As String)
            sOriginalFileName = Value
        End Set
        Get
            Return sOriginalFileName
        End Get
    End Property

    Public Property VaultFileName() As String
        Set(ByVal Value As String)
            sVaultFileName = Value
        End Set
        Get
            Return sVaultFileName
        End Get
    End Property

    Public Property FileHash() As String
        Set(ByVal Value As String)
            sFileHash = Value
        End Set
        Get
            Return sFileHash
        End Get
    End Property

    Public Property FileSize() As Int64
        Set(ByVal Value As Int64)
            lFileSize = Value
        End Set
        Get
            Return lFileSize
        End Get
    End Property

    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property

    ''' <summary>
    ''' List controls and string conversions show the original file name, which is empty for a blank
    ''' entry.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.OriginalFileName
    End Function

#End Region


End Class

<System.Serializable()> _
Public Class DORVODOR_LANLAREL_QueueFileCollection
    Inherits System.Collections.ReadOnlyCollectionBase
    Public Sub New()
        MyBase.new()
    End Sub
    ''' <summary>
    ''' FilePath is not set here and stays "". Nothing checks for a duplicate vault name.
    ''' </summary>
    Public Sub Add(ByVal sFileHash As String, ByVal lFileSize As Long, ByVal sOriginalFileName As String, ByVal sVaultFileName As String)
        Dim o As New DORVODOR_LANLAREL_QueueFile
        o.FileHash = sFileHash
        o.FileSize = lFileSize
        o.OriginalFileName = sOriginalFileName
        o.VaultFileName = sVaultFileName
        Me.InnerList.Add(o)
    End Sub

    ''' <summary>
    ''' Because the default property returns a Boolean, coll("x") tests membership instead of
    ''' returning a file, so fetching a file needs Item by name. A Nothing argument throws
    ''' NullReferenceException.
    ''' </summary>
    Default Public ReadOnly Property Contains(ByVal sVaultFileName As String) As Boolean
        Get
            Dim oRow As DORVODOR_LANLAREL_QueueFile

            For Each oRow In Me.InnerList
                If oRow.VaultFileName.ToUpper = sVaultFileName.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_QueueFile)
        Me.InnerList.Remove(oRow)
    End Sub
    ''' <summary>
    ''' This is zero-based, while Row is one-based.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Integer)
        Me.InnerList.RemoveAt(iIndex)
    End Sub
    Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_QueueFile
        Get
            ' Row(1) reads InnerList(0), and an index outside 1 to Count throws
            ' ArgumentOutOfRangeException.
            Return CType(Me.InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_QueueFile)
        End Get
    End Property

    Public ReadOnly Property Item(ByVal sVaultFileName As String) As DORVODOR_LANLAREL_QueueFile
        Get
            Dim oTmpRow As DORVODOR_LANLAREL_QueueFile

            For Each oTmpRow In Me.InnerList
                If oTmpRow.VaultFileName.ToUpper = sVaultFileName.ToUpper Then
                    Return oTmpRow
                End If
            Next
            ' When no vault name matches, a new unlisted entry is returned whose VaultFileName is
            ' "", so callers should test Contains first or check that field.
            Return New DORVODOR_LANLAREL_QueueFile
        End Get
    End Property

    Sub ClearAll()
        Me.InnerList.Clear()
    End Sub


End Class
