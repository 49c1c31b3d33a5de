''' <summary>
''' Holds a named, typed attribute record (class, description, display name, ID, list ID, maximum
''' length, multi-value and required flags, type and value) and controls its own binary
''' serialization. GetObjectData writes eleven named entries. The protected constructor walks
''' whatever entries the stream holds and copies each one it recognises, so an absent entry leaves
''' that field at its initializer and unknown names are ignored. TypeDisplayName is not written, so
''' a deserialized copy keeps the field's initializer. The two helper methods run at the end of each
''' direction, after all fields are handled.
''' </summary>
<Serializable()> Public Class DORVODOR_LANLAREL_Attribute
    Implements System.Runtime.Serialization.ISerializable

    ''' <summary>
    ''' Newly constructed objects report version 1. The deserialization constructor resets this to 0
    ''' first, so a stream with no version entry reads as 0.
    ''' </summary>
    Private iObjectVersion As Integer = 1
    Private sClass As String = ""
    Private sDescription As String = ""
    Private sDisplayName As String = ""
    Private sID As String = ""
    Private sListID As String = ""
    Private iMaxLength As Integer = 0
    Private bMultiValue As Boolean = False
    Private bRequired As Boolean = False
    Private sType As String = ""
    Private sValue As String = ""
    Private sTypeDisplayName As String = ""

    'Serialization Methods Follow
    Private Sub NewHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext)
        'Special handling after the object has been deserialized.

    End Sub

    ''' <summary>
    ''' Runs after every entry has been added in GetObjectData, so it can add further entries or
    ''' adjust the SerializationInfo.
    ''' </summary>
    Private Sub GetObjectDataHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext)
        'Special handling for the serialize process.
    End Sub

    Public Sub New()
        MyBase.New()

    End Sub

    'DO NOT REMOVE THIS CONSTRUCTOR
    Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext)
        MyBase.New()
        ' Field initializers have already run by this point and set the version to 1. Overwriting
        ' it with 0 lets data saved without an iObjectVersion entry be told apart from current
        ' objects.
        iObjectVersion = 0

        'Attempt to deserialize class properties
        '   Determine version of the serialized object.
        Dim enumerator As System.Runtime.Serialization.SerializationInfoEnumerator = si.GetEnumerator
        Dim sEntry As String
        ' Enumerating the stored entries means only names that are actually present are read. This
        ' avoids an exception from asking SerializationInfo for a missing key.
        While enumerator.MoveNext
            sEntry = enumerator.Name
            Select Case sEntry
                Case "iObjectVersion"
                    ' Each Case label must match the key passed to AddValue in GetObjectData
                    ' exactly. A renamed key on one side makes that field silently keep its
                    ' default.
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sClass"
                    sClass = si.GetString("sClass")
                Case "sDescription"
                    sDescription = si.GetString("sDescription")
                Case "sDisplayName"
                    sDisplayName = si.GetString("sDisplayName")
                Case "sID"
                    sID = si.GetString("sID")
                Case "sListID"
                    sListID = si.GetString("sListID")
                Case "iMaxLength"
                    iMaxLength = si.GetInt32("iMaxLength")
                Case "bMultiValue"
                    bMultiValue = si.GetBoolean("bMultiValue")
                Case "bRequired"
                    bRequired = si.GetBoolean("bRequired")
                Case "sType"
                    sType = si.GetString("sType")
                Case "sValue"
                    sValue = si.GetString("sValue")
            End Select
        End While

        ' Called last so the helper sees every field already restored.
        NewHelper(si, ctx)
    End Sub

    ''' <summary>
    ''' Adding a field here needs a matching Case in the deserialization constructor, or the value
    ''' is written but never read back.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        'Declare what values should be serialized (don't deserialize any value not in this list.
        With si
            .AddValue("iObjectVersion", iObjectVersion)
            .AddValue("sClass", sClass)
            .AddValue("sDescription", sDescription)
            .AddValue("sDisplayName", sDisplayName)
            .AddValue("sID", sID)
            .AddValue("sListID", sListID)
            .AddValue("iMaxLength", iMaxLength)
            .AddValue("bMultiValue", bMultiValue)
            .AddValue("bRequired", bRequired)
            .AddValue("sType", sType)
            .AddValue("sValue", sValue)
        End With
        GetObjectDataHelper(si, ctx)
    End Sub


    Public Property [Class]() As String
        Get
            Return sClass
        End Get
        Set(ByVal Value As String)
            sClass = Value
        End Set
    End Property

    Public Property Description() As String
        Get
            Return sDescription
        End Get
        Set(ByVal Value As String)
            sDescription = Value
        End Set
    End Property

    Public Property DisplayName() As String
        Get
            Return sDisplayName
        End Get
        Set(ByVal Value As String)
            sDisplayName = Value
        End Set
    End Property

    Public Property ID() As String
        Get
            Return sID
        End Get
        Set(ByVal Value As String)
            sID = Value
        End Set
    End Property

    Public Property ListID() As String
        Get
            Return sListID
        End Get
        Set(ByVal Value As String)
            sListID = Value
        End Set
    End Property

    ''' <summary>
    ''' The value is stored as given, with no range check; 0 is the initial value.
    ''' </summary>
    Public Property MaxLength() As Integer
        Get
            Return iMaxLength
        End Get
        Set(ByVal Value As Integer)
            iMaxLength = Value
        End Set
    End Property

    Public Property MultiValue() As Boolean
        Get
            Return bMultiValue
        End Get
        Set(ByVal Value As Boolean)
            bMultiValue = Value
        End Set
    End Property

    Public Property Required() As Boolean
        Get
            Return bRequired
        End Get
        Set(ByVal Value As Boolean)
            bRequired = Value
        End Set
    End Property

    Public Property Type() As String
        Get
            Return sType
        End Get
        Set(ByVal Value As String)
            sType = Value
        End Set
    End Property

    Public Property Value() As String
        Get
            Return sValue
        End Get
        Set(ByVal Value As String)
            sValue = Value
        End Set
    End Property

    ''' <summary>
    ''' This is 1 for objects built with New. For deserialized objects it is the stored version, or
    ''' 0 when the stream has no version entry.
    ''' </summary>
    Public ReadOnly Property ObjectVersion() As Integer
        'Can be used to discriminate between older versions of objects when needed. 
        Get
            Return iObjectVersion
        End Get
    End Property

    Public Property TypeDisplayName() As String
        Get
            Return sTypeDisplayName
        End Get
        Set(ByVal Value As String)
            sTypeDisplayName = Value
        End Set
    End Property

    Public Overrides Function ToString() As String
        ' The text is the display name and value joined by " : ". For example, DisplayName "Color"
        ' and Value "Red" give "Color : Red". If both are unset, the result is " : ".
        Return DisplayName & " : " & Value
    End Function


End Class
