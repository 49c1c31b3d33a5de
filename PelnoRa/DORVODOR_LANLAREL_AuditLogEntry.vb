' Stores audit records, each naming the object and entity concerned with their display names, plus
' a timestamp, numeric action and sub-action codes with their display texts, and a message.
' DORVODOR_LANLAREL_AuditLogCollection keeps entries in insertion order; its Row reads by
' one-based position and Item finds an entry by ID ignoring case. Each entry saves its fields as
' named keys through ISerializable: GetObjectData writes them, and the protected constructor reads
' back whichever keys a stream holds. A version number is stored with each entry, so one read from
' a stream without that key reports 0.
Option Explicit On 
Option Strict On

''' <summary>
''' ReadOnlyCollectionBase hides the inner list from callers, so the members below are the only way
''' to change its contents; Count and For Each come from the base class.
''' </summary>
<Serializable()> Public Class DORVODOR_LANLAREL_AuditLogCollection
    Inherits System.Collections.ReadOnlyCollectionBase
    
    ''' <summary>
    ''' Appends without checking for Nothing or repeated IDs, so entries keep the order they were
    ''' added in and a duplicate ID makes Item return the earlier entry.
    ''' </summary>
    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_AuditLogEntry)
        MyBase.InnerList.Add(oRow)
    End Sub
    ''' <summary>
    ''' Removes the first entry equal to oRow; the entry class keeps the default Equals, so the
    ''' match is by reference, and an entry not in the list is ignored.
    ''' </summary>
    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_AuditLogEntry)
        MyBase.InnerList.Remove(oRow)
    End Sub
    ''' <summary>
    ''' Zero-based, unlike Row: Remove(0) drops the entry Row(1) returns, and an index outside 0 to
    ''' Count-1 throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Integer)
        MyBase.InnerList.RemoveAt(iIndex)
    End Sub
    Public Default ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_AuditLogEntry
        Get
            ' Shifts the index down by one: Row(1) returns the first entry added, Row(Count) the
            ' last, and Row(0) throws ArgumentOutOfRangeException.
            Row = CType(MyBase.InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_AuditLogEntry)
        End Get
    End Property
    Public ReadOnly Property Item(ByVal sID As String) As DORVODOR_LANLAREL_AuditLogEntry
        Get
            For Each sAuditLogEntry As DORVODOR_LANLAREL_AuditLogEntry In MyBase.InnerList
                ' Upper-cases both IDs so the lookup ignores case; sID must not be Nothing,
                ' because ToUpper is called on it, and the first entry that matches is returned.
                If sAuditLogEntry.ID.ToUpper = sID.ToUpper Then
                    Return sAuditLogEntry
                End If
            Next
            ' With no match, hands back a new empty entry that is not in the list, so the caller
            ' sees an empty ID instead of Nothing.
            Return New DORVODOR_LANLAREL_AuditLogEntry
        End Get
    End Property
    ''' <summary>
    ''' Drops every reference the list holds; entry objects that are still referenced elsewhere are
    ''' unaffected.
    ''' </summary>
    Public Sub ClearAll()
        MyBase.InnerList.Clear()
    End Sub

End Class

    ''' <summary>
    ''' Each numeric code is kept beside a display text (ObjectType with ObjectType_DisplayName,
    ''' AuditAction with AuditAction_DisplayName, AuditSubAction with AuditSubAction_DisplayName);
    ''' nothing here derives one from the other, so code that fills an entry must set both.
    ''' </summary>
    <Serializable()> Public Class DORVODOR_LANLAREL_AuditLogEntry
        Implements System.Runtime.Serialization.ISerializable      'implements I.Serialize and serialization constructor

#Region " Serialization "

        'note can use OptionalField attribute in .net 2.0 for new fields
        'and use (si) SerializationInfo.AddValue("FieldName", v, GetType(Type)) overload

        Private iObjectVersion As Integer = 1
        ''' <summary>
        ''' Called only at the end of the deserialization constructor, after all recognised keys
        ''' have been loaded into fields.
        ''' </summary>
        Private Sub NewHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext)
        End Sub
        ''' <summary>
        ''' Called only at the end of GetObjectData, after every standard key is written, so it can
        ''' add keys to the same SerializationInfo.
        ''' </summary>
        Private Sub GetObjectDataHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext)
        End Sub

        'need default new to use with non-serializable base class
        Public Sub New()
        End Sub
        'serialization New 
        Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, _
            ByVal ctx As System.Runtime.Serialization.StreamingContext)
            ' Replaces the initializer's 1 so an entry from a stream without an iObjectVersion key
            ' reports 0; a stored version overwrites this inside the loop.
            Me.iObjectVersion = 0
            Dim fields As System.Runtime.Serialization.SerializationInfoEnumerator = _
                        si.GetEnumerator
            ' Reads only the keys present: a missing key leaves its field at the default (empty
            ' string, 0, or Nothing for the date), and an unrecognised key is skipped.
            Do While fields.MoveNext()
                ' These strings must be identical to the keys written in GetObjectData; a key
                ' changed on one side only loses that field on every round trip, with no error.
                Select Case fields.Name
                    'note: missing field will be ignored (would need try/catch to handle properly)
                    Case "iObjectVersion"
                        Me.iObjectVersion = si.GetInt32("iObjectVersion")
                    Case "sID"
                        Me.sID = si.GetString("sID")
                    Case "sObjectID"
                        Me.sObjectID = si.GetString("sObjectID")
                    Case "iObjectType"
                        Me.iObjectType = si.GetInt32("iObjectType")
                    Case "sObjectType_DisplayName"
                        Me.sObjectType_DisplayName = si.GetString("sObjectType_DisplayName")
                    Case "sObjectDisplayName"
                        Me.sObjectDisplayName = si.GetString("sObjectDisplayName")
                    Case "sEntityID"
                        Me.sEntityID = si.GetString("sEntityID")
                    Case "sEntityDisplayName"
                        Me.sEntityDisplayName = si.GetString("sEntityDisplayName")
                    Case "dAuditDateTime"
                        ' Restores the timestamp as a DateTime directly, without going through the
                        ' AuditDateTime property setter.
                        Me.dAuditDateTime = si.GetDateTime("dAuditDateTime")
                    Case "iAuditAction"
                        Me.iAuditAction = si.GetInt32("iAuditAction")
                    Case "sAuditAction_DisplayName"
                        Me.sAuditAction_DisplayName = si.GetString("sAuditAction_DisplayName")
                    Case "iAuditSubAction"
                        Me.iAuditSubAction = si.GetInt32("iAuditSubAction")
                    Case "sAuditSubAction_DisplayName"
                        Me.sAuditSubAction_DisplayName = si.GetString("sAuditSubAction_DisplayName")
                    Case "sMessage"
                        Me.sMessage = si.GetString("sMessage")
                End Select
            Loop
            Call Me.NewHelper(si, ctx)
        End Sub
        'serialize
        Public Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, _
            ByVal ctx As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
            ' Writes all fields, including defaults, so a deserialized entry equals the original;
            ' any new field needs both a key here and a matching Case in the constructor.
            With si
                .AddValue("iObjectVersion", Me.iObjectVersion)
                .AddValue("sID", Me.sID)
                .AddValue("sObjectID", Me.sObjectID)
                .AddValue("iObjectType", Me.iObjectType)
                .AddValue("sObjectType_DisplayName", Me.sObjectType_DisplayName)
                .AddValue("sObjectDisplayName", Me.sObjectDisplayName)
                .AddValue("sEntityID", Me.sEntityID)
                .AddValue("sEntityDisplayName", Me.sEntityDisplayName)
                .AddValue("dAuditDateTime", Me.dAuditDateTime)
                .AddValue("iAuditAction", Me.iAuditAction)
                .AddValue("sAuditAction_DisplayName", Me.sAuditAction_DisplayName)
                .AddValue("iAuditSubAction", Me.iAuditSubAction)
                .AddValue("sAuditSubAction_DisplayName", Me.sAuditSubAction_DisplayName)
                .AddValue("sMessage", Me.sMessage)
            End With
            Call Me.GetObjectDataHelper(si, ctx)
        End Sub
#End Region

#Region " Class Properties "
        Private sID As String = ""
        Public Property ID() As String
            Get
                Return sID
            End Get
            Set(ByVal Value As String)
                sID = Value
            End Set
        End Property
        Private sObjectID As String = ""
        Public Property ObjectID() As String
            Get
                Return sObjectID
            End Get
            Set(ByVal Value As String)
                sObjectID = Value
            End Set
        End Property
        Private iObjectType As Integer = 0
        Public Property ObjectType() As Integer
            Get
                Return iObjectType
            End Get
            Set(ByVal Value As Integer)
                iObjectType = Value
            End Set
        End Property
        Private sObjectType_DisplayName As String = ""
        Public Property ObjectType_DisplayName() As String
            Get
                Return sObjectType_DisplayName
            End Get
            Set(ByVal Value As String)
                sObjectType_DisplayName = Value
            End Set
        End Property
        Private sObjectDisplayName As String = ""
        Public Property ObjectDisplayName() As String
            Get
                Return sObjectDisplayName
            End Get
            Set(ByVal Value As String)
                sObjectDisplayName = Value
            End Set
        End Property
        Private sEntityID As String = ""
        Public Property EntityID() As String
            Get
                Return sEntityID
            End Get
            Set(ByVal Value As String)
                sEntityID = Value
            End Set
        End Property
        Private sEntityDisplayName As String = ""
        Public Property EntityDisplayName() As String
            Get
                Return sEntityDisplayName
            End Get
            Set(ByVal Value As String)
                sEntityDisplayName = Value
            End Set
        End Property
        ''' <summary>
        ''' Nothing for a Date is Date.MinValue, so an entry whose time was never set reports that
        ''' value rather than an empty one.
        ''' </summary>
        Private dAuditDateTime As Date = Nothing
        Public Property AuditDateTime() As Date
            Get
                Return Me.dAuditDateTime
            End Get
            Set(ByVal Value As Date)
                If IsDate(Value) Then
                    Me.dAuditDateTime = Value
                End If
            End Set
        End Property
        Private iAuditAction As Integer = 0
        Public Property AuditAction() As Integer
            Get
                Return iAuditAction
            End Get
            Set(ByVal Value As Integer)
                iAuditAction = Value
            End Set
        End Property
        Private sAuditAction_DisplayName As String = ""
        Public Property AuditAction_DisplayName() As String
            Get
                Return sAuditAction_DisplayName
            End Get
            Set(ByVal Value As String)
                sAuditAction_DisplayName = Value
            End Set
        End Property
        Private iAuditSubAction As Integer = 0
        Public Property AuditSubAction() As Integer
            Get
                Return iAuditSubAction
            End Get
            Set(ByVal Value As Integer)
                iAuditSubAction = Value
            End Set
        End Property
        Private sAuditSubAction_DisplayName As String = ""
        Public Property AuditSubAction_DisplayName() As String
            Get
                Return sAuditSubAction_DisplayName
            End Get
            Set(ByVal Value As String)
                sAuditSubAction_DisplayName = Value
            End Set
        End Property
        Private sMessage As String = ""
        Public Property Message() As String
            Get
                Return sMessage
            End Get
            Set(ByVal Value As String)
                sMessage = Value
            End Set
        End Property
        ''' <summary>
        ''' No setter: 1 after New(), otherwise the stored version, or 0 when the stream had none.
        ''' </summary>
        Public ReadOnly Property ObjectVersion() As Integer
            Get
                Return iObjectVersion
            End Get
        End Property
#End Region

        ''' <summary>
        ''' Returns only Message, so an entry with an empty message prints as an empty string even
        ''' when its other fields are set.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Me.Message
        End Function

    End Class
