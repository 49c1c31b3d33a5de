' One entry of a list: the data it carries, the text shown for it, the value to save for it, and
' whether it is the default. Serialization works by name. GetObjectData writes each field and a
' version number, and the protected constructor restores only the names it finds. Both end by
' calling an empty helper. SaveValue is the only string with no initializer, so it starts as
' Nothing, while the other strings start as "".
Imports System.Runtime.Serialization
''' <summary>
''' One selectable entry of a DORVODOR_LANLAREL_List. DisplayValue is what Item matches on and what
''' ToString shows.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_ListItem : Implements ISerializable
    ''' <summary>
    ''' 1 for a new instance. The deserializing constructor sets it to 0 before reading, so 0 means
    ''' the stream held no version entry.
    ''' </summary>
    Private iObjectVersion As Integer = 1
    '<version 1>
    Private sData As String = ""
    Private bDefaultItem As Boolean = False
    Private sDisplayValue As String = ""
    ''' <summary>
    ''' Nothing on a new instance, and also after deserializing a stream without "sSaveValue";
    ''' callers that call string methods on SaveValue must allow for that.
    ''' </summary>
    Private sSaveValue As String
    '~Method below NOT generated
    Private Sub NewHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                           ByVal ctx As System.Runtime.Serialization.StreamingContext)

    End Sub
    '~Method below NOT generated
    Private Sub GetObjectDataHelper( _
      ByVal si As System.Runtime.Serialization.SerializationInfo, _
      ByVal ctx As System.Runtime.Serialization.StreamingContext)

    End Sub

    Public Sub New()
    End Sub

    ''' <summary>
    ''' Called by the serialization runtime. Missing names keep their initializer values, and names
    ''' not listed in the Case labels are ignored.
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'Assume the object's Version is 0
        Me.iObjectVersion = 0

        Dim sEntry As SerializationEntry
        For Each sEntry In si
            Select Case sEntry.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sData"
                    sData = si.GetString("sData")
                Case "bDefaultItem"
                    ' Read back with GetBoolean because GetObjectData stores it with AddValue as a
                    ' Boolean.
                    bDefaultItem = si.GetBoolean("bDefaultItem")
                Case "sDisplayValue"
                    sDisplayValue = si.GetString("sDisplayValue")
                Case "sSaveValue"
                    sSaveValue = si.GetString("sSaveValue")
            End Select
        Next
        '~Method call below NOT generated, value is from AddNewHelper()
        NewHelper(si, ctx)
    End Sub
    ''' <summary>
    ''' Writes five entries whose names must match the Case labels in the constructor above;
    ''' sSaveValue is written even when it is Nothing.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        With si
            .AddValue("iObjectVersion", Me.iObjectVersion)
            .AddValue("sData", sData)
            .AddValue("bDefaultItem", bDefaultItem)
            .AddValue("sDisplayValue", sDisplayValue)
            .AddValue("sSaveValue", sSaveValue)
        End With
        '~Method call below NOT generated, value is from AddNewHelper()
        GetObjectDataHelper(si, ctx)
    End Sub

    Public Property Data() As String
        Get
            Data = sData
        End Get
        Set(ByVal Value As String)
            sData = Value
        End Set
    End Property

    ''' <summary>
    ''' Only stored. Nothing in the list classes reads it to choose an entry.
    ''' </summary>
    Public Property DefaultItem() As Boolean
        Get
            DefaultItem = bDefaultItem
        End Get
        Set(ByVal Value As Boolean)
            bDefaultItem = Value
        End Set
    End Property

    Public Property DisplayValue() As String
        Get
            DisplayValue = sDisplayValue
        End Get
        Set(ByVal Value As String)
            sDisplayValue = Value
        End Set
    End Property
    Public Property SaveValue() As String
        Get
            SaveValue = sSaveValue
        End Get
        Set(ByVal Value As String)
            sSaveValue = Value
        End Set
    End Property

    Public ReadOnly Property ObjectVersion() As Integer
        Get
            ObjectVersion = iObjectVersion
        End Get
    End Property
    ''' <summary>
    ''' Returns the same DisplayValue that List.Item matches on.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return sDisplayValue
    End Function
  

End Class
