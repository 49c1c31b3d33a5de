' Holds a set of string, integer and flag settings behind plain get/set properties and saves them
' as named entries through custom ISerializable support, so the stored form depends on key names
' rather than field layout. GetObjectData writes every field under a key, and the protected
' constructor reads back whichever keys a stream holds, so the two key lists must stay in step. A
' version number travels with the data so a reader can tell streams apart.
' DORVODOR_LANLAREL_AttributeDefList keeps these records in order, reads them by one-based
' position and finds them by ID without regard to case.
Option Explicit On 
Option Strict On

<Serializable()> Public Class DORVODOR_LANLAREL_AttributeDef
    Implements System.Runtime.Serialization.ISerializable      'implements I.Serialize and serialization constructor

#Region " Serialization "

    'note can use OptionalField attribute in .net 2.0 for new fields
    'and use (si) SerializationInfo.AddValue("FieldName", v, GetType(Type)) overload

    Private iObjectVersion As Integer = 1
    ''' <summary>
    ''' Called last in the deserialization constructor, after every recognised entry has been copied
    ''' into its field, so any extra restore work placed here sees the loaded values.
    ''' </summary>
    Private Sub NewHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext)
    End Sub
    ''' <summary>
    ''' Called after all keys are added in GetObjectData, so anything written here goes into the
    ''' same SerializationInfo after the standard entries.
    ''' </summary>
    Private Sub GetObjectDataHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext)
    End Sub

    'need default new to use with non-serializable base class
    Public Sub New()
    End Sub
    'serialization New 
    Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, _
        ByVal ctx As System.Runtime.Serialization.StreamingContext)
        ' Set to 0 before reading so a stream with no iObjectVersion entry reports version 0
        ' through ObjectVersion; the field initializer has already put 1 here, and a stored entry
        ' overwrites the 0.
        Me.iObjectVersion = 0
        Dim fields As System.Runtime.Serialization.SerializationInfoEnumerator = _
                    si.GetEnumerator
        ' Walks only the entries the stream actually holds, so an absent key leaves its field at
        ' the initializer default (empty string, 0 or False), and an unknown key falls through the
        ' Select with no effect.
        Do While fields.MoveNext()
            ' Each Case string must match the key written in GetObjectData exactly; renaming a key
            ' on one side only makes that field stop surviving a round trip, with no error raised.
            Select Case fields.Name
                'note: missing field will be ignored (would need try/catch to handle properly)
                Case "iObjectVersion"
                    Me.iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sClass"
                    Me.sClass = si.GetString("sClass")
                Case "sDescription"
                    Me.sDescription = si.GetString("sDescription")
                Case "sDisplayName"
                    Me.sDisplayName = si.GetString("sDisplayName")
                Case "sID"
                    Me.sID = si.GetString("sID")
                Case "sListID"
                    Me.sListID = si.GetString("sListID")
                Case "iMaxLength"
                    Me.iMaxLength = si.GetInt32("iMaxLength")
                Case "bMultiValue"
                    Me.bMultiValue = si.GetBoolean("bMultiValue")
                Case "bRequired"
                    Me.bRequired = si.GetBoolean("bRequired")
                Case "sType"
                    Me.sType = si.GetString("sType")
                Case "sObjectID"
                    Me.sObjectID = si.GetString("sObjectID")
                Case "sScope"
                    Me.sScope = si.GetString("sScope")
                Case "sTypeDisplayName"
                    Me.sTypeDisplayName = si.GetString("sTypeDisplayName")
            End Select
        Loop
        Call Me.NewHelper(si, ctx)
    End Sub
    'serialize
    Public Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, _
        ByVal ctx As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Writes every field, even empty strings, zeros and False, so deserializing restores the
        ' same values instead of falling back to defaults; every key added here needs a matching
        ' Case in the constructor.
        With si
            .AddValue("iObjectVersion", Me.iObjectVersion)
            .AddValue("sClass", Me.sClass)
            .AddValue("sDescription", Me.sDescription)
            .AddValue("sDisplayName", Me.sDisplayName)
            .AddValue("sID", Me.sID)
            .AddValue("sListID", Me.sListID)
            .AddValue("iMaxLength", Me.iMaxLength)
            .AddValue("bMultiValue", Me.bMultiValue)
            .AddValue("bRequired", Me.bRequired)
            .AddValue("sType", Me.sType)
            .AddValue("sObjectID", Me.sObjectID)
            .AddValue("sScope", Me.sScope)
            .AddValue("sTypeDisplayName", Me.sTypeDisplayName)
        End With
        Call Me.GetObjectDataHelper(si, ctx)
    End Sub
#End Region

#Region " Class Properties "
    Private sClass As String = ""
    Public Property [Class]() As String
        Get
            Return sClass
        End Get
        Set(ByVal Value As String)
            sClass = Value
        End Set
    End Property
    Private sDescription As String = ""
    Public Property Description() As String
        Get
            Return sDescription
        End Get
        Set(ByVal Value As String)
            sDescription = Value
        End Set
    End Property
    Private sDisplayName As String = ""
    Public Property DisplayName() As String
        Get
            Return sDisplayName
        End Get
        Set(ByVal Value As String)
            sDisplayName = Value
        End Set
    End Property
    Private sID As String = ""
    Public Property ID() As String
        Get
            Return sID
        End Get
        Set(ByVal Value As String)
            sID = Value
        End Set
    End Property
    Private sListID As String = ""
    Public Property ListID() As String
        Get
            Return sListID
        End Get
        Set(ByVal Value As String)
            sListID = Value
        End Set
    End Property
    Private iMaxLength As Integer = 0
    Public Property MaxLength() As Integer
        Get
            Return iMaxLength
        End Get
        Set(ByVal Value As Integer)
            iMaxLength = Value
        End Set
    End Property
    Private bMultiValue As Boolean = False
    Public Property MultiValue() As Boolean
        Get
            Return bMultiValue
        End Get
        Set(ByVal Value As Boolean)
            bMultiValue = Value
        End Set
    End Property
    Private bRequired As Boolean = False
    Public Property Required() As Boolean
        Get
            Return bRequired
        End Get
        Set(ByVal Value As Boolean)
            bRequired = Value
        End Set
    End Property
    Private sType As String = ""
    Public Property Type() As String
        Get
            Return sType
        End Get
        Set(ByVal Value As String)
            sType = Value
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
    Private sScope As String = ""
    Public Property Scope() As String
        Get
            Return sScope
        End Get
        Set(ByVal Value As String)
            sScope = Value
        End Set
    End Property
    ''' <summary>
    ''' Has no setter: it is 1 for an object made with New(), and after deserialization it is either
    ''' the stored version or 0 when the stream had none.
    ''' </summary>
    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property
    Private sTypeDisplayName As String = ""
    Public Property TypeDisplayName() As String
        Get
            Return sTypeDisplayName
        End Get
        Set(ByVal Value As String)
            sTypeDisplayName = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Returns DisplayName alone, so a definition with no display name prints as an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.DisplayName
    End Function

End Class

''' <summary>
''' ReadOnlyCollectionBase exposes no public add or remove, so the members below are the only way to
''' change the list; Count and For Each enumeration come from the base class.
''' </summary>
<Serializable()> Public Class DORVODOR_LANLAREL_AttributeDefList
    Inherits System.Collections.ReadOnlyCollectionBase

    ''' <summary>
    ''' Appends to the end without checking for Nothing or for a repeated ID, so two entries can
    ''' share an ID and Item then returns the earlier one.
    ''' </summary>
    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_AttributeDef)
        MyBase.InnerList.Add(oRow)
    End Sub
    ''' <summary>
    ''' Removes the first entry equal to oRow; the definition class does not override Equals, so the
    ''' match is by reference, and an object that is not in the list is ignored.
    ''' </summary>
    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_AttributeDef)
        MyBase.InnerList.Remove(oRow)
    End Sub
    ''' <summary>
    ''' Takes a zero-based index, unlike Row: Remove(0) drops the entry that Row(1) returns. An
    ''' index outside 0 to Count-1 throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Integer)
        MyBase.InnerList.RemoveAt(iIndex)
    End Sub
    Public Default ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_AttributeDef
        Get
            ' Subtracts one so positions are one-based: Row(1) reads InnerList item 0 and
            ' Row(Count) the last item, while Row(0) asks for item -1 and throws
            ' ArgumentOutOfRangeException.
            Row = CType(MyBase.InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_AttributeDef)
        End Get
    End Property
    Public ReadOnly Property Item(ByVal sAttributeID As String) As DORVODOR_LANLAREL_AttributeDef
        Get
            For Each sAttributeDef As DORVODOR_LANLAREL_AttributeDef In MyBase.InnerList
                ' Upper-cases both sides so "abc" matches "ABC"; sAttributeID must not be Nothing
                ' because ToUpper is called on it, and the loop stops at the first match.
                If sAttributeDef.ID.ToUpper = sAttributeID.ToUpper Then
                    Return sAttributeDef
                End If
            Next
            ' When nothing matches, returns a new definition with an empty ID that is not added to
            ' the list, so callers check the returned ID rather than testing for Nothing.
            Return New DORVODOR_LANLAREL_AttributeDef
        End Get
    End Property
    Public Sub ClearAll()
        MyBase.InnerList.Clear()
    End Sub
End Class
