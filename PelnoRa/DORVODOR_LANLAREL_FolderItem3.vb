' Extends DORVODOR_LANLAREL_FolderItem2 with a version string and three flags and carries them
' through custom serialization. In each direction the base class handles its own data first,
' receiving the name DORVODOR_LANLAREL_FolderItem2. One shared worker then reads or writes this
' class's five entries. Every key is built from sSerializationPrefix, so a further derived class
' can nest this layout under its own name.
Option Strict On
Option Explicit On 

''' <summary>
''' Adds a version string and discussion, link and markup flags to DORVODOR_LANLAREL_FolderItem2. They
''' are written after the base fields, under an optional key prefix.
''' </summary>
<Serializable()> Public Class DORVODOR_LANLAREL_FolderItem3
Inherits DORVODOR_LANLAREL_FolderItem2

#Region "Serialization"
    ''' <summary>
    ''' Starts at 1 for objects built in code. NewWorker resets it to 0 before reading, so data
    ''' without this entry reads back as 0.
    ''' </summary>
    Private iObjectVersionDerived3 As Integer = 1
    ''' <summary>
    ''' Empty by default, which gives plain keys such as bHasLinks. Once it is set to a name plus
    ''' "+", for example "Outer+", the same entry becomes "Outer+bHasLinks". The value stays on the
    ''' instance, so a later two-argument GetObjectData keeps using it.
    ''' </summary>
    Private sSerializationPrefix As String = ""
    Private Sub NewHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                          ByVal ctx As System.Runtime.Serialization.StreamingContext)
    End Sub
    Private Sub GetObjectDataHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                    ByVal ctx As System.Runtime.Serialization.StreamingContext)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub
    Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                      ByVal ctx As System.Runtime.Serialization.StreamingContext)
        MyBase.New(si, ctx, "DORVODOR_LANLAREL_FolderItem2") ' datatype version handled at base data types.
        NewWorker(si, ctx)
    End Sub
    ''' <summary>
    ''' The prefix must be set after the base call and before NewWorker. VB runs the field
    ''' initializer that empties it only once the base constructor returns, and NewWorker builds
    ''' every key it looks for from the prefix.
    ''' </summary>
    Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                      ByVal ctx As System.Runtime.Serialization.StreamingContext, _
                      ByVal sBaseTypeName As String)
        MyBase.New(si, ctx, "DORVODOR_LANLAREL_FolderItem2") ' datatype version handled at base data types.
        sSerializationPrefix = sBaseTypeName & "+"
        NewWorker(si, ctx)
    End Sub

    Private Sub NewWorker(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                          ByVal ctx As System.Runtime.Serialization.StreamingContext)
        iObjectVersionDerived3 = 0 ' datatype version handled at base data types.
        ' Only the entries actually present are visited, so nothing is requested that is not
        ' there. A missing entry leaves its field at the declared default ("" or False) rather
        ' than throwing. Entries belonging to the base class, and any others, fall through the
        ' Select and are ignored.
        Dim se As System.Runtime.Serialization.SerializationInfoEnumerator = si.GetEnumerator
        While se.MoveNext
            Select Case se.Name
                Case sSerializationPrefix & "iObjectVersionDerived3"
                    iObjectVersionDerived3 = si.GetInt32(sSerializationPrefix & "iObjectVersionDerived3")
                Case sSerializationPrefix & "sDfmObjectVersion"
                    sDfmObjectVersion = si.GetString(sSerializationPrefix & "sDfmObjectVersion")
                Case sSerializationPrefix & "bHasDiscussions"
                    bHasDiscussions = si.GetBoolean(sSerializationPrefix & "bHasDiscussions")
                Case sSerializationPrefix & "bHasLinks"
                    bHasLinks = si.GetBoolean(sSerializationPrefix & "bHasLinks")
                Case sSerializationPrefix & "bHasMarkup"
                    bHasMarkup = si.GetBoolean(sSerializationPrefix & "bHasMarkup")
            End Select
        End While
        NewHelper(si, ctx)
    End Sub

    ''' <summary>
    ''' This is the formatter's entry point. It writes under whatever prefix the instance already
    ''' holds.
    ''' </summary>
    <Security.Permissions.SecurityPermissionAttribute(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                       ByVal ctx As System.Runtime.Serialization.StreamingContext)
        GetObjectDataWorker(si, ctx)
    End Sub
    ''' <summary>
    ''' Sets the prefix before writing, so the keys match those the three-argument constructor reads
    ''' back for the same name.
    ''' </summary>
    Public Overrides Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                       ByVal ctx As System.Runtime.Serialization.StreamingContext, _
                                       ByVal sBaseTypeName As String)
        sSerializationPrefix = sBaseTypeName & "+"
        GetObjectDataWorker(si, ctx)
    End Sub

    ''' <summary>
    ''' The base writes first, then this level adds its five entries to the same SerializationInfo.
    ''' These key names must match the cases in NewWorker exactly, or the values are silently
    ''' skipped on reading.
    ''' </summary>
    Private Sub GetObjectDataWorker(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                    ByVal ctx As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(si, ctx, "DORVODOR_LANLAREL_FolderItem2") ' datatype version handled in base data types.
        With si
            .AddValue(sSerializationPrefix & "iObjectVersionDerived3", iObjectVersionDerived3)

            .AddValue(sSerializationPrefix & "sDfmObjectVersion", sDfmObjectVersion)
            .AddValue(sSerializationPrefix & "bHasDiscussions", bHasDiscussions)
            .AddValue(sSerializationPrefix & "bHasLinks", bHasLinks)
            .AddValue(sSerializationPrefix & "bHasMarkup", bHasMarkup)
        End With
        GetObjectDataHelper(si, ctx)
    End Sub
#End Region

    Private sDfmObjectVersion As String = ""
    Property DfmObjectVersion() As String
        Get
            Return (sDfmObjectVersion)
        End Get
        Set(ByVal Value As String)
            sDfmObjectVersion = Value
        End Set
    End Property

    Private bHasDiscussions As Boolean = False
    Property HasDiscussions() As Boolean
        Get
            Return bHasDiscussions
        End Get
        Set(ByVal Value As Boolean)
            bHasDiscussions = Value
        End Set
    End Property

    Private bHasLinks As Boolean = False
    Property HasLinks() As Boolean
        Get
            Return bHasLinks
        End Get
        Set(ByVal Value As Boolean)
            bHasLinks = Value
        End Set
    End Property

    Private bHasMarkup As Boolean = False
    Property HasMarkup() As Boolean
        Get
            Return bHasMarkup
        End Get
        Set(ByVal Value As Boolean)
            bHasMarkup = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads 1 for an instance made in code. After deserialization it holds the stored value, or 0
    ''' when the data had no such entry.
    ''' </summary>
    ReadOnly Property ObjectVersionDerived3() As Integer
        Get
            Return iObjectVersionDerived3
        End Get
    End Property

End Class
