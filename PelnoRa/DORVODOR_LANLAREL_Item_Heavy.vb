' Carries the full record of an item: descriptive text, default format and component IDs, presence
' and orderable flags, entry and last-edit times, type details, change notes, and attribute and
' format lists. It serializes through DORVODOR_LANLAREL_Item_Base: both the constructor and
' GetObjectData first hand the stream to the base class, then read or write this class's own keys
' in the same SerializationInfo. Reading walks the keys present and keeps defaults for absent
' ones, while writing emits every field. The two times are kept as Date values but exposed as
' culture-formatted strings.
Option Strict On

Imports System.Runtime.Serialization 'Added to Implement Serialization
Imports System.Security.Permissions

<Serializable()> _
Public Class DORVODOR_LANLAREL_Item_Heavy
    Inherits DORVODOR_LANLAREL_Item_Base
    ''' <summary>
    ''' Version of this class's own part of the stream, written under its own key; new objects start
    ''' at 3.
    ''' </summary>
    Private iObjectVersionDerived As Integer = 3
    ''' <summary>
    ''' Public and replaceable; deserialization assigns new list objects to this field and to
    ''' Formats rather than filling them.
    ''' </summary>
    Public Attributes As New DORVODOR_LANLAREL_AttributeList
    Public Formats As New DORVODOR_LANLAREL_FormatList

    ''' <summary>
    ''' Empty hook run at the end of deserialization, after every field is set.
    ''' </summary>
    Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)

    End Sub

    ''' <summary>
    ''' Empty hook run after this class has written its keys.
    ''' </summary>
    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)

    End Sub

    Public Sub New()
        'This is the constructur for this Class, this initilizes the Data as needed
    End Sub

    ''' <summary>
    ''' The base constructor runs first with the same stream and a fixed name string, and only then
    ''' does this body read the derived keys. Field initializers run before the body, so any key
    ''' missing from the stream keeps its default.
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'This is called when a Item_Heavy is de-Serialized
        MyBase.New(si, ctx, "DORVODOR_LANLAREL_Item_Base")

        ' Reset to 0 so a stream without "iObjectVersionDerived" reads as version 0, not the 3 a
        ' new object gets.
        iObjectVersionDerived = 0
        ' Every key in the stream is visited, including any the base class wrote; keys not listed
        ' below are skipped here.
        Dim se As SerializationInfoEnumerator = si.GetEnumerator
        While se.MoveNext
            Select Case se.Name
                Case "iObjectVersionDerived"
                    iObjectVersionDerived = si.GetInt32("iObjectVersionDerived")
                Case "Attributes"
                    ' The target types come from the default lists made by the field initializers,
                    ' so the stored values must be readable as those list types.
                    Attributes = DirectCast(si.GetValue("Attributes", Attributes.GetType), DORVODOR_LANLAREL_AttributeList)
                Case "Formats"
                    Formats = DirectCast(si.GetValue("Formats", Formats.GetType), DORVODOR_LANLAREL_FormatList)
                Case "sDescription"
                    sDescription = si.GetString("sDescription")
                ' Each default ID is plain text; nothing here checks that it names an entry in
                ' Formats.
                Case "sDefaultDesignFormatId"
                    sDefaultDesignFormatId = si.GetString("sDefaultDesignFormatId")
                Case "sDefaultElectronicFormatId"
                    sDefaultElectronicFormatId = si.GetString("sDefaultElectronicFormatId")
                Case "sDefaultHalfSizeFormatId"
                    sDefaultHalfSizeFormatId = si.GetString("sDefaultHalfSizeFormatId")
                Case "sDefaultMarkupFormatId"
                    sDefaultMarkupFormatId = si.GetString("sDefaultMarkupFormatId")
                Case "sDefaultPrintableFormatId"
                    sDefaultPrintableFormatId = si.GetString("sDefaultPrintableFormatId")
                Case "sDefaultTakeOffFormatId"
                    sDefaultTakeOffFormatId = si.GetString("sDefaultTakeOffFormatId")
                Case "sDefaultThumbnailComponentId"
                    sDefaultThumbnailComponentId = si.GetString("sDefaultThumbnailComponentId")
                Case "sDefaultViewableFormatId"
                    sDefaultViewableFormatId = si.GetString("sDefaultViewableFormatId")
                ' Times come back as Date values, not through the culture-formatted string
                ' properties.
                Case "dEnterDateTime"
                    dEnterDateTime = si.GetDateTime("dEnterDateTime")
                Case "bHasDiscussions"
                    bHasDiscussions = si.GetBoolean("bHasDiscussions")
                Case "bHasLinks"
                    bHasLinks = si.GetBoolean("bHasLinks")
                Case "bHasMarkup"
                    bHasMarkup = si.GetBoolean("bHasMarkup")
                Case "bIsDefaultDesignFormatOrderable"
                    bIsDefaultDesignFormatOrderable = si.GetBoolean("bIsDefaultDesignFormatOrderable")
                Case "bIsDefaultElectronicFormatOrderable"
                    bIsDefaultElectronicFormatOrderable = si.GetBoolean("bIsDefaultElectronicFormatOrderable")
                Case "bIsDefaultHalfSizeFormatOrderable"
                    bIsDefaultHalfSizeFormatOrderable = si.GetBoolean("bIsDefaultHalfSizeFormatOrderable")
                Case "bIsDefaultViewableFormatOrderable"
                    bIsDefaultViewableFormatOrderable = si.GetBoolean("bIsDefaultViewableFormatOrderable")
                Case "bIsDefaultPrintableFormatOrderable"
                    bIsDefaultPrintableFormatOrderable = si.GetBoolean("bIsDefaultPrintableFormatOrderable")
                Case "bIsInstantPrintable"
                    bIsInstantPrintable = si.GetBoolean("bIsInstantPrintable")
                Case "sItemTypeName"
                    sItemTypeName = si.GetString("sItemTypeName")
                Case "dLastEditDateTime"
                    dLastEditDateTime = si.GetDateTime("dLastEditDateTime")
                Case "bOrderable"
                    bOrderable = si.GetBoolean("bOrderable")
                Case "sTypeID"
                    sTypeID = si.GetString("sTypeID")
                Case "sUnderChangeComment"
                    sUnderChangeComment = si.GetString("sUnderChangeComment")
                Case "sUnderChangeEntityName"
                    sUnderChangeEntityName = si.GetString("sUnderChangeEntityName")
            End Select
        End While

        ' Runs after every recognized key is read, so a hook can adjust any of these fields.
        NewHelper(si, ctx)
        'Here is where custom code to handle another Class version can go.
        'ex: if we have an v2 Column to a database it can be collected here.
        'Also we can dump out deprecated pieces if we no longer need them.

    End Sub

    ''' <summary>
    ''' The attribute makes callers need the SerializationFormatter permission. The base writes its
    ''' part first into the same SerializationInfo, and AddValue throws on a name already added, so
    ''' no key here may repeat one the base uses.
    ''' </summary>
    <SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter:=True)> _
    Overrides Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'This is called when a Item_Heavy is Serialized
        MyBase.GetObjectData(si, ctx, "DORVODOR_LANLAREL_Item_Base")
        ' Writes one key per field, with the same names the constructor matches; a key renamed on
        ' one side only leaves that field at its default after reading.
        With si
            .AddValue("iObjectVersionDerived", iObjectVersionDerived)
            ' Runtime types are passed so each list is stored as its actual type.
            .AddValue("Attributes", Attributes, Attributes.GetType)
            .AddValue("Formats", Formats, Formats.GetType)
            .AddValue("sDescription", sDescription)
            .AddValue("sDefaultDesignFormatId", sDefaultDesignFormatId)
            .AddValue("sDefaultElectronicFormatId", sDefaultElectronicFormatId)
            .AddValue("sDefaultHalfSizeFormatId", sDefaultHalfSizeFormatId)
            .AddValue("sDefaultMarkupFormatId", sDefaultMarkupFormatId)
            .AddValue("sDefaultPrintableFormatId", sDefaultPrintableFormatId)
            .AddValue("sDefaultTakeOffFormatId", sDefaultTakeOffFormatId)
            .AddValue("sDefaultThumbnailComponentId", sDefaultThumbnailComponentId)
            .AddValue("sDefaultViewableFormatId", sDefaultViewableFormatId)
            .AddValue("dEnterDateTime", dEnterDateTime)
            .AddValue("bHasDiscussions", bHasDiscussions)
            .AddValue("bHasLinks", bHasLinks)
            .AddValue("bHasMarkup", bHasMarkup)
            .AddValue("bIsDefaultDesignFormatOrderable", bIsDefaultDesignFormatOrderable)
            .AddValue("bIsDefaultElectronicFormatOrderable", bIsDefaultElectronicFormatOrderable)
            .AddValue("bIsDefaultHalfSizeFormatOrderable", bIsDefaultHalfSizeFormatOrderable)
            .AddValue("bIsDefaultViewableFormatOrderable", bIsDefaultViewableFormatOrderable)
            .AddValue("bIsDefaultPrintableFormatOrderable", bIsDefaultPrintableFormatOrderable)
            .AddValue("bIsInstantPrintable", bIsInstantPrintable)
            .AddValue("sItemTypeName", sItemTypeName)
            .AddValue("dLastEditDateTime", dLastEditDateTime)
            .AddValue("bOrderable", bOrderable)
            .AddValue("sTypeID", sTypeID)
            .AddValue("sUnderChangeComment", sUnderChangeComment)
            .AddValue("sUnderChangeEntityName", sUnderChangeEntityName)
        End With

        ' Called last, after every standard key is written.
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

    Private sDefaultDesignFormatId As String = ""
    Public Property DefaultDesignFormatId() As String
        Get
            Return sDefaultDesignFormatId
        End Get
        Set(ByVal Value As String)
            sDefaultDesignFormatId = Value
        End Set
    End Property

    Private sDefaultElectronicFormatId As String = ""
    Public Property DefaultElectronicFormatId() As String
        Get
            Return sDefaultElectronicFormatId
        End Get
        Set(ByVal Value As String)
            sDefaultElectronicFormatId = Value
        End Set
    End Property

    Private sDefaultHalfSizeFormatId As String = ""
    Public Property DefaultHalfSizeFormatId() As String
        Get
            Return sDefaultHalfSizeFormatId
        End Get
        Set(ByVal Value As String)
            sDefaultHalfSizeFormatId = Value
        End Set
    End Property

    Private sDefaultMarkupFormatId As String = ""
    Public Property DefaultMarkupFormatId() As String
        Get
            Return sDefaultMarkupFormatId
        End Get
        Set(ByVal Value As String)
            sDefaultMarkupFormatId = Value
        End Set
    End Property

    Private sDefaultPrintableFormatId As String = ""
    Public Property DefaultPrintableFormatId() As String
        Get
            Return sDefaultPrintableFormatId
        End Get
        Set(ByVal Value As String)
            sDefaultPrintableFormatId = Value
        End Set
    End Property

    Private sDefaultTakeOffFormatId As String = ""
    Public Property DefaultTakeOffFormatId() As String
        Get
            Return sDefaultTakeOffFormatId
        End Get
        Set(ByVal Value As String)
            sDefaultTakeOffFormatId = Value
        End Set
    End Property

    Private sDefaultThumbnailComponentId As String = ""
    Public Property DefaultThumbnailComponentId() As String
        Get
            Return sDefaultThumbnailComponentId
        End Get
        Set(ByVal Value As String)
            sDefaultThumbnailComponentId = Value
        End Set
    End Property

    Private sDefaultViewableFormatId As String = ""
    Public Property DefaultViewableFormatId() As String
        Get
            Return sDefaultViewableFormatId
        End Get
        Set(ByVal Value As String)
            sDefaultViewableFormatId = Value
        End Set
    End Property

    ''' <summary>
    ''' Nothing for a Date is its minimum value, used here to mean "not set".
    ''' </summary>
    Private dEnterDateTime As Date = Nothing
    Public Property EnterDateTime() As String
        Get
            ' An unset time reads as ""; otherwise "G" gives the current culture's short date
            ' followed by long time.
            If dEnterDateTime = Nothing Then Return ""
            Return dEnterDateTime.ToString("G")
        End Get
        Set(ByVal Value As String)
            ' Text that IsDate accepts is converted with CDate under the current culture; anything
            ' else, including "", clears the value, so setting "" unsets it. Getter and setter
            ' both use the current culture, so text read from the getter can be set back under the
            ' same culture.
            If IsDate(Value) = True Then
                dEnterDateTime = CDate(Value)
            Else
                dEnterDateTime = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Presence flags are set by callers; nothing here works them out from other data.
    ''' </summary>
    Private bHasDiscussions As Boolean = False
    Public Property HasDiscussions() As Boolean
        Get
            Return bHasDiscussions
        End Get
        Set(ByVal Value As Boolean)
            bHasDiscussions = Value
        End Set
    End Property

    Private bHasLinks As Boolean = False
    Public Property HasLinks() As Boolean
        Get
            Return bHasLinks
        End Get
        Set(ByVal Value As Boolean)
            bHasLinks = Value
        End Set
    End Property

    Private bHasMarkup As Boolean = False
    Public Property HasMarkup() As Boolean
        Get
            Return bHasMarkup
        End Get
        Set(ByVal Value As Boolean)
            bHasMarkup = Value
        End Set
    End Property

    Private bIsDefaultDesignFormatOrderable As Boolean = False
    Public Property IsDefaultDesignFormatOrderable() As Boolean
        Get
            Return bIsDefaultDesignFormatOrderable
        End Get
        Set(ByVal Value As Boolean)
            bIsDefaultDesignFormatOrderable = Value
        End Set
    End Property

    Private bIsDefaultElectronicFormatOrderable As Boolean = False
    Public Property IsDefaultElectronicFormatOrderable() As Boolean
        Get
            Return bIsDefaultElectronicFormatOrderable
        End Get
        Set(ByVal Value As Boolean)
            bIsDefaultElectronicFormatOrderable = Value
        End Set
    End Property

    Private bIsDefaultHalfSizeFormatOrderable As Boolean = False
    Public Property IsDefaultHalfSizeFormatOrderable() As Boolean
        Get
            Return bIsDefaultHalfSizeFormatOrderable
        End Get
        Set(ByVal Value As Boolean)
            bIsDefaultHalfSizeFormatOrderable = Value
        End Set
    End Property

    Private bIsDefaultViewableFormatOrderable As Boolean = False
    Public Property IsDefaultViewableFormatOrderable() As Boolean
        Get
            Return bIsDefaultViewableFormatOrderable
        End Get
        Set(ByVal Value As Boolean)
            bIsDefaultViewableFormatOrderable = Value
        End Set
    End Property

    Private bIsDefaultPrintableFormatOrderable As Boolean = False
    Public Property IsDefaultPrintableFormatOrderable() As Boolean
        Get
            Return bIsDefaultPrintableFormatOrderable
        End Get
        Set(ByVal Value As Boolean)
            bIsDefaultPrintableFormatOrderable = Value
        End Set
    End Property

    Private bIsInstantPrintable As Boolean = False
    Public Property IsInstantPrintable() As Boolean
        Get
            Return bIsInstantPrintable
        End Get
        Set(ByVal Value As Boolean)
            bIsInstantPrintable = Value
        End Set
    End Property

	Private sItemTypeName As String = ""
	Public Property ItemTypeName() As String
		Get
			Return sItemTypeName
		End Get
		Set(ByVal Value As String)
			sItemTypeName = Value
		End Set
	End Property

    ''' <summary>
    ''' Works like EnterDateTime: "" when unset, culture "G" text when set, and unparsable input
    ''' clears it.
    ''' </summary>
    Private dLastEditDateTime As Date = Nothing
    Public Property LastEditDateTime() As String
        Get
            If dLastEditDateTime = Nothing Then Return ""
            Return dLastEditDateTime.ToString("G")
        End Get
        Set(ByVal Value As String)
            If IsDate(Value) = True Then
                dLastEditDateTime = CDate(Value)
            Else
                dLastEditDateTime = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Stored on its own; nothing here derives it from the per-format orderable flags.
    ''' </summary>
    Private bOrderable As Boolean = False
    Public Property Orderable() As Boolean
        Get
            Return bOrderable
        End Get
        Set(ByVal Value As Boolean)
            bOrderable = Value
        End Set
    End Property


    Private sTypeID As String = ""
    Public Property TypeID() As String
        Get
            Return sTypeID
        End Get
        Set(ByVal Value As String)
            sTypeID = Value
        End Set
    End Property

    ''' <summary>
    ''' Both change-note strings are free text passed straight through, with no check on their
    ''' contents.
    ''' </summary>
    Private sUnderChangeComment As String = ""
    Public Property UnderChangeComment() As String
        Get
            Return sUnderChangeComment
        End Get
        Set(ByVal Value As String)
            sUnderChangeComment = Value
        End Set
    End Property

    Private sUnderChangeEntityName As String = ""
    Public Property UnderChangeEntityName() As String
        Get
            Return sUnderChangeEntityName
        End Get
        Set(ByVal Value As String)
            sUnderChangeEntityName = Value
        End Set
    End Property

    ''' <summary>
    ''' Read-only, so after creation the version changes only through deserialization.
    ''' </summary>
    Public ReadOnly Property ObjectVersionDerived() As Integer
        Get
            Return iObjectVersionDerived
        End Get
    End Property

End Class
