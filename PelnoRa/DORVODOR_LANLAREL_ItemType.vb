' Describes an item type (its IDs, names, scope, status, a required-attributes flag and a list of
' attribute definitions) and writes itself to and reads itself from a serialization stream by
' hand. GetObjectData stores each field under a key, and the protected constructor walks the keys
' the stream holds and copies back the ones it recognizes, so key names must match exactly in both
' places. Each side ends by calling an empty helper hook, the place for version-specific handling.
Option Strict On

Imports System.Runtime.Serialization

<Serializable()> _
Public Class DORVODOR_LANLAREL_ItemType
    Implements ISerializable

    ''' <summary>
    ''' Format version written into the stream; new objects start at 1.
    ''' </summary>
    Private iObjectVersion As Integer = 1
    ''' <summary>
    ''' Public and replaceable: deserialization assigns a new list object to it rather than filling
    ''' this one.
    ''' </summary>
    Public Attributes As New DORVODOR_LANLAREL_AttributeDefList

    Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)

    End Sub

    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)

    End Sub

    Public Sub New()
        'This is the constructur for this Class, this initilizes the Data as needed
    End Sub

    ''' <summary>
    ''' Field initializers run before this body, so any key missing from the stream leaves its field
    ''' at its default, such as "" or False, and unknown keys are ignored.
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'This is called when a ItemType is de-Serialized

        iObjectVersion = 0
        ' The version was set to 0 just above, so a stream written without "iObjectVersion" reads
        ' as version 0, unlike the 1 a new object gets.
        Dim se As SerializationInfoEnumerator = si.GetEnumerator
        While se.MoveNext
            Select Case se.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "Attributes"
                    ' The type to read is taken from the default list made by the field
                    ' initializer, so the stored value must be readable as that list type.
                    Attributes = DirectCast(si.GetValue("Attributes", Attributes.GetType), DORVODOR_LANLAREL_AttributeDefList)
                Case "sDescription"
                    sDescription = si.GetString("sDescription")
                Case "sDisplayName"
                    sDisplayName = si.GetString("sDisplayName")
                Case "sID"
                    sID = si.GetString("sID")
                Case "sObjectID"
                    sObjectID = si.GetString("sObjectID")
                Case "sScope"
                    sScope = si.GetString("sScope")
                Case "sStatus"
                    sStatus = si.GetString("sStatus")
                Case "sStatusDisplayName"
                    sStatusDisplayName = si.GetString("sStatusDisplayName")
                Case "bHasRequiredAttributes"
                    bHasRequiredAttributes = si.GetBoolean("bHasRequiredAttributes")
            End Select
        End While

        ' Runs after every recognized key has been read, so a hook can read or adjust any field.
        NewHelper(si, ctx)
        'Here is where custom code to handle another Class version can go.
        'ex: if we have an v2 Column to a database it can be collected here.
        'Also we can dump out deprecated pieces if we no longer need them.

    End Sub

    ''' <summary>
    ''' Overridable so a subclass can add its own keys; each key written here must match a Case in
    ''' the constructor or that value is lost on reading.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As _
       StreamingContext) Implements ISerializable.GetObjectData
        'This is called when a ItemType is Serialized
        With si
            .AddValue("iObjectVersion", iObjectVersion)
            ' The runtime type is passed so the list is stored as its actual type.
            .AddValue("Attributes", Attributes, Attributes.GetType)
            .AddValue("sDescription", sDescription)
            .AddValue("sDisplayName", sDisplayName)
            .AddValue("sID", sID)
            .AddValue("sObjectID", sObjectID)
            .AddValue("sScope", sScope)
            .AddValue("sStatus", sStatus)
            .AddValue("sStatusDisplayName", sStatusDisplayName)
            .AddValue("bHasRequiredAttributes", bHasRequiredAttributes)
        End With

        GetObjectDataHelper(si, ctx)

    End Sub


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

    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property

    Private bHasRequiredAttributes As Boolean = False
    Public Property HasRequiredAttributes() As Boolean
        Get
            Return bHasRequiredAttributes
        End Get
        Set(ByVal Value As Boolean)
            bHasRequiredAttributes = Value
        End Set
    End Property

    Public Property StatusDisplayName() As String
        Get
            Return sStatusDisplayName
        End Get
        Set(ByVal Value As String)
            sStatusDisplayName = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns DisplayName, so anything that shows the object as text shows its display name, or ""
    ''' when none is set.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return DisplayName
    End Function

End Class
