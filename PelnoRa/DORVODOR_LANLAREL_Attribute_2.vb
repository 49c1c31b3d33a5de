' Carries one attribute's settings together with its string value, exposed through plain get/set
' properties. Custom ISerializable support writes each field under a named key in GetObjectData,
' and the protected constructor reads back whichever keys a stream holds, so both sides must use
' the same key strings. The stored version number makes a deserialized object report 0 when its
' stream has no version entry. ToString joins the display name and the value into one line of
' text.
Option Explicit On 
Option Strict On

<Serializable()> Public Class DORVODOR_LANLAREL_Attribute_2
    Implements System.Runtime.Serialization.ISerializable      'implements I.Serialize and serialization constructor

#Region " Serialization "

    'note can use OptionalField attribute in .net 2.0 for new fields
    'and use (si) SerializationInfo.AddValue("FieldName", v, GetType(Type)) overload

    Private iObjectVersion As Integer = 1
    ''' <summary>
    ''' Runs after the constructor's loop has copied every recognised entry, so any additional
    ''' restore logic added here sees the loaded fields.
    ''' </summary>
    Private Sub NewHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext)
    End Sub
    ''' <summary>
    ''' Runs after the standard keys are written, so anything it adds is stored with them in the
    ''' same SerializationInfo.
    ''' </summary>
    Private Sub GetObjectDataHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext)
    End Sub

    'need default new to use with non-serializable base class
    Public Sub New()
    End Sub
    'serialization New 
    Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, _
        ByVal ctx As System.Runtime.Serialization.StreamingContext)
        ' Overrides the initializer's 1 with 0 so an object read from a stream that lacks
        ' iObjectVersion reports 0; a stored version replaces it inside the loop.
        Me.iObjectVersion = 0
        Dim fields As System.Runtime.Serialization.SerializationInfoEnumerator = _
                    si.GetEnumerator
        ' Iterates only the keys present in the stream: a missing key leaves its field at the
        ' initializer default (empty string, 0 or False), and a key with no Case here is skipped.
        Do While fields.MoveNext()
            ' Case strings must equal the keys used in GetObjectData character for character; a
            ' mismatch quietly loses that field on every round trip.
            Select Case fields.Name
                'note: missing field will be ignored (would need try/catch to handle properly)
                Case "iObjectVersion"
                    Me.iObjectVersion = si.GetInt32("iObjectVersion")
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
                Case "sValue"
                    Me.sValue = si.GetString("sValue")
                Case "sTypeDisplayName"
                    Me.sTypeDisplayName = si.GetString("sTypeDisplayName")
            End Select
        Loop
        Call Me.NewHelper(si, ctx)
    End Sub
    'serialize
    Public Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, _
        ByVal ctx As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        ' Every field is written, defaults included, so a deserialized copy matches the original;
        ' adding a field means adding both a key here and a Case in the constructor.
        With si
            .AddValue("iObjectVersion", Me.iObjectVersion)
            .AddValue("sDescription", Me.sDescription)
            .AddValue("sDisplayName", Me.sDisplayName)
            .AddValue("sID", Me.sID)
            .AddValue("sListID", Me.sListID)
            .AddValue("iMaxLength", Me.iMaxLength)
            .AddValue("bMultiValue", Me.bMultiValue)
            .AddValue("bRequired", Me.bRequired)
            .AddValue("sType", Me.sType)
            .AddValue("sValue", Me.sValue)
            .AddValue("sTypeDisplayName", Me.sTypeDisplayName)
        End With
        Call Me.GetObjectDataHelper(si, ctx)
    End Sub
#End Region

#Region " Class Properties "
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
    ''' <summary>
    ''' Inside the setter the parameter named Value hides the property, so the assignment stores the
    ''' incoming string and does not call the property again.
    ''' </summary>
    Private sValue As String = ""
    Public Property Value() As String
        Get
            Return sValue
        End Get
        Set(ByVal Value As String)
            sValue = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only: 1 for objects built with New(), otherwise the stored version, or 0 if the stream
    ''' held none.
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
    ''' Joins with " : ", so DisplayName "Color" and Value "Red" give "Color : Red", and a fresh
    ''' object gives just " : ".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Me.DisplayName & " : " & Me.Value
    End Function

End Class
