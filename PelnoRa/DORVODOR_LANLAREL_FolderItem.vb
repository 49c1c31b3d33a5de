Option Strict On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security.Permissions

''' <summary>
''' Folder item record whose own entries can carry a name prefix. A subclass passes its type name
''' through the three-argument constructor and GetObjectData overloads so these keys stay apart from
''' the subclass's keys.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_FolderItem
    Inherits DORVODOR_LANLAREL_Item_Base

    'BaseItems; folders,familys,layouts,drawings (all disk file based, or containing multiple disk files)
    Public ParentInfo As New DORVODOR_ParentInfo
    Public ParentFolders As New DORVODOR_FolderStructure

    Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    End Sub

    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub


    ' Constructor used for de-serialization.
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        ' Passes "DORVODOR_LANLAREL_Item_Base" to the base. The base GetObjectData call in
        ' GetObjectDataWorker must pass the same name, or the base entries written and read will
        ' not line up.
        MyBase.New(si, ctx, "DORVODOR_LANLAREL_Item_Base")

        NewWorker(si, ctx)
    End Sub

    ' Overload to be used by derived classes, pass along supplied type name
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext, ByVal sBaseTypeName As String)
        ' Call base class's constructor
        MyBase.New(si, ctx, "DORVODOR_LANLAREL_Item_Base")

        ' Must be set before NewWorker runs, because every Case label is built from it. For
        ' example, "DORVODOR_LANLAREL_FolderItem" gives keys like
        ' "DORVODOR_LANLAREL_FolderItem+sDescription". Called directly, the prefix stays "".
        sSerializationPrefix = sBaseTypeName + "+"

        ' Enumerate through the items serialized to data store, inspecting each one
        NewWorker(si, ctx)
    End Sub

    Private Sub NewWorker(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        ' 0 when the data has no version entry; objects built in code start at 1.
        iObjectVersionDerived = 0
        Dim siE As SerializationInfoEnumerator = si.GetEnumerator
        While (siE.MoveNext)
            Dim sName As String = siE.Name
            Select Case sName
                Case sSerializationPrefix + "iObjectVersionDerived"
                    iObjectVersionDerived = si.GetInt32(sSerializationPrefix + "iObjectVersionDerived")

                Case sSerializationPrefix + "sDescription"
                    sDescription = si.GetString(sSerializationPrefix + "sDescription")

                Case sSerializationPrefix + "bIsDeleted"
                    bIsDeleted = si.GetBoolean(sSerializationPrefix + "bIsDeleted")

                Case sSerializationPrefix + "bIsDirty"
                    bIsDirty = si.GetBoolean(sSerializationPrefix + "bIsDirty")

                Case sSerializationPrefix + "bIsSaved"
                    bIsSaved = si.GetBoolean(sSerializationPrefix + "bIsSaved")

                Case sSerializationPrefix + "bIsValid"
                    bIsValid = si.GetBoolean(sSerializationPrefix + "bIsValid")

                Case sSerializationPrefix + "iSequence"
                    iSequence = si.GetInt32(sSerializationPrefix + "iSequence")

                Case sSerializationPrefix + "iSequence_New"
                    iSequence_New = si.GetInt32(sSerializationPrefix + "iSequence_New")

                ' These two keys never take the prefix, so they read the same whether this class
                ' is loaded directly or as part of a subclass.
                Case "ParentInfo"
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

    ''' <summary>
    ''' Callers need the SerializationFormatter permission, since this is the entry point the
    ''' formatter calls.
    ''' </summary>
    <SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)                                                                        'highly customized, stores only what is needed/wanted
        GetObjectDataWorker(si, ctx)
    End Sub

    ''' <summary>
    ''' Used by subclasses. The prefix stays set on the instance, so any later plain GetObjectData
    ''' call writes with the same prefix.
    ''' </summary>
    Public Overloads Overrides Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext, ByVal sBaseTypeName As String)
        sSerializationPrefix = sBaseTypeName + "+"
        GetObjectDataWorker(si, ctx)
    End Sub

    ''' <summary>
    ''' Base entries go in first, then this level's entries with the current prefix. The keys must
    ''' mirror the Case labels in NewWorker.
    ''' </summary>
    Private Sub GetObjectDataWorker(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)

        ' Call base class virtual member
        MyBase.GetObjectData(si, ctx, "DORVODOR_LANLAREL_Item_Base")

        ' PARAM1 is name of property
        ' PARAM3 is type of property
        With si
            .AddValue(sSerializationPrefix + "iObjectVersionDerived", iObjectVersionDerived)
            .AddValue(sSerializationPrefix + "sDescription", sDescription)
            .AddValue(sSerializationPrefix + "bIsDeleted", bIsDeleted)
            .AddValue(sSerializationPrefix + "bIsDirty", bIsDirty)
            .AddValue(sSerializationPrefix + "bIsSaved", bIsSaved)
            .AddValue(sSerializationPrefix + "bIsValid", bIsValid)
            .AddValue(sSerializationPrefix + "iSequence", iSequence)
            .AddValue(sSerializationPrefix + "iSequence_New", iSequence_New)

            .AddValue("ParentInfo", ParentInfo, ParentInfo.GetType)
            .AddValue("ParentFolders", ParentFolders, ParentFolders.GetType)

        End With

        ' Now, let's call our GetObjectData helper function
        GetObjectDataHelper(si, ctx)

    End Sub

    ' derived object Properties (fields or instance variables)
    ' NOT wrapped by base object properties

    '
    ' ObjectVersion
    '
    Private iObjectVersionDerived As Integer = 1
    ' Current version of this object.
    Public ReadOnly Property ObjectVersionDerived() As Integer
        Get
            Return iObjectVersionDerived
        End Get
    End Property

    ''' <summary>
    ''' Private to this level, so a subclass's own prefix field does not overwrite it. It holds ""
    ''' or "&lt;type name&gt;+".
    ''' </summary>
    Private sSerializationPrefix As String = ""

    Private sDescription As String = ""
    Public Property Description() As String
        Get
            Return sDescription
        End Get
        Set(ByVal Value As String)
            sDescription = Value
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

    ''' <summary>
    ''' -1 means no sequence assigned, and is also the value when the entry is absent from saved
    ''' data.
    ''' </summary>
    Private iSequence As Integer = -1
    Public Property Sequence() As Integer
        Get
            Return iSequence
        End Get
        Set(ByVal Value As Integer)
            iSequence = Value
        End Set
    End Property

    Private iSequence_New As Integer = -1
    Public Property Sequence_New() As Integer
        Get
            Return iSequence_New
        End Get
        Set(ByVal Value As Integer)
            iSequence_New = Value
        End Set
    End Property

End Class
