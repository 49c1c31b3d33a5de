Option Strict On

Imports System.Runtime.Serialization 'Added to Implement Serialization
Imports System.Security.Permissions

''' <summary>
''' Light item record: the base fields plus a type ID, saved with the same name-tolerant scheme as
''' the heavy record.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_ItemInfo
    Inherits DORVODOR_LANLAREL_Item_Base
    Private iObjectVersionDerived As Integer = 1

    Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)

    End Sub

    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)

    End Sub

    Public Sub New()
        'This is the constructur for this Class, this initilizes the Data as needed
    End Sub

    ''' <summary>
    ''' The base is given the same string as in GetObjectData, so change both together.
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'This is called when a ItemInfo is de-Serialized
        MyBase.New(si, ctx, "DORVODOR_LANLAREL_Item_Base")

        ' Reset so a stream without a version reports 0 rather than 1.
        iObjectVersionDerived = 0
        Dim se As SerializationInfoEnumerator = si.GetEnumerator
        While se.MoveNext
            Select Case se.Name
                Case "iObjectVersionDerived"
                    iObjectVersionDerived = si.GetInt32("iObjectVersionDerived")
                Case "sTypeID"
                    sTypeID = si.GetString("sTypeID")
            End Select
        End While

        NewHelper(si, ctx)
        'Here is where custom code to handle another Class version can go.
        'ex: if we have an v2 Column to a database it can be collected here.
        'Also we can dump out deprecated pieces if we no longer need them.

    End Sub

    <SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter:=True)> _
    Overrides Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'This is called when a ItemInfo is Serialized
        MyBase.GetObjectData(si, ctx, "DORVODOR_LANLAREL_Item_Base")
        With si
            .AddValue("iObjectVersionDerived", iObjectVersionDerived)
            .AddValue("sTypeID", sTypeID)
        End With

        GetObjectDataHelper(si, ctx)

    End Sub


    Private sTypeID As String = ""
    Public Property TypeID() As String
        Get
            Return sTypeID
        End Get
        Set(ByVal Value As String)
            sTypeID = Value
        End Set
    End Property


    Public ReadOnly Property ObjectVersionDerived() As Integer
        Get
            Return iObjectVersionDerived
        End Get
    End Property
End Class
