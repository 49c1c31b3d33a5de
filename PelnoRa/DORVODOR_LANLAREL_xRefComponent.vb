Imports System
Imports System.Runtime.Serialization
Imports System.Xml.Serialization

''' <summary>
''' Cross-reference component that adds a file ID and file type to DORVODOR_LANLAREL_Component. Its
''' version is kept apart from the base class's under its own key.
''' </summary>
<System.Serializable()> _
Public Class DORVODOR_LANLAREL_xRefComponent
    Inherits DORVODOR_LANLAREL_Component

#Region "Variables"
    ''' <summary>
    ''' Raise this when adding a field to this class; fields of the base class are versioned there.
    ''' </summary>
    Private iObjectVersionDerived As Integer = 1

    Private sFileID As String
    Private sFileType As String
#End Region

    'Changes will only be needed here for each new version of the object
#Region "Serialization"
    Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'put new variable deserialization code for each new version in here
        'each time iObjectVersion changes, you'll need to add the new version code here...
    End Sub

    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'you'll need to put the serialization code for anything in new versions here
        'each time iObjectVersion changes, you'll need to add the new version code here...
    End Sub
    Public Sub New()

        MyBase.New()
    End Sub

    ''' <summary>
    ''' The base reads its share of the stream first. This loop still sees every entry, base ones
    ''' included, and skips names it does not know. Version starts at 0 for streams without
    ''' iObjectVersionDerived; FileID and FileType have no defaults and stay Nothing when absent.
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        MyBase.New(si, ctx, "DORVODOR_LANLAREL_Component")

        'initialize version 0 variables
        iObjectVersionDerived = 0

        'get the next item in the serialization info 
        Dim Myenum As SerializationInfoEnumerator = si.GetEnumerator
        While Myenum.MoveNext()
            Select Case Myenum.Name
                Case "iObjectVersionDerived"
                    iObjectVersionDerived = si.GetInt32("iObjectVersionDerived")
                Case "sFileID"
                    sFileID = si.GetString("sFileID")
                Case "sFileType"
                    sFileType = si.GetString("sFileType")

            End Select
        End While

        ' allow new object vesrion variables to be defined and set
        NewHelper(si, ctx)
    End Sub
    ''' <summary>
    ''' Callers need SerializationFormatter permission. Base values are added first, and the keys
    ''' added here must not clash with the base's names.
    ''' </summary>
    <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.Demand, SerializationFormatter:=True)> _
    Overrides Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext)
        MyBase.GetObjectData(si, ctx, "DORVODOR_LANLAREL_Component")

        With si
            .AddValue("iObjectVersionDerived", iObjectVersionDerived)
            .AddValue("sFileID", sFileID)
            .AddValue("sFileType", sFileType)
        End With

        GetObjectDataHelper(si, ctx)
    End Sub
#End Region

#Region "Properties"
    Public Property FileID() As String
        Set(ByVal Value As String)
            sFileID = Value
        End Set
        Get
            Return sFileID
        End Get
    End Property
    Public Property FileType() As String
        Set(ByVal Value As String)
            sFileType = Value
        End Set
        Get
            Return sFileType
        End Get
    End Property
    Public ReadOnly Property ObjectVersionDerived() As Integer
        Get
            Return iObjectVersionDerived
        End Get
    End Property

#End Region

End Class

<System.Serializable()> _
Public Class DORVODOR_LANLAREL_xRefComponentList
    Inherits System.Collections.ReadOnlyCollectionBase

    Public Sub New()
        MyBase.new()
    End Sub
    ''' <summary>
    ''' Accepts the base type, but Row and Item cast to DORVODOR_LANLAREL_xRefComponent, so only that
    ''' type should be added or they throw InvalidCastException.
    ''' </summary>
    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_Component)
        Me.InnerList.Add(oRow)
    End Sub
    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_xRefComponent)
        Me.InnerList.Remove(oRow)
    End Sub
    Public Sub Remove(ByVal iIndex As Integer)
        Me.InnerList.RemoveAt(iIndex)
    End Sub

    ''' <summary>
    ''' One-based, while Remove(Integer) is zero-based.
    ''' </summary>
    Default Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_xRefComponent
        Get
            Return CType(Me.InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_xRefComponent)
        End Get
    End Property

    ''' <summary>
    ''' Case-insensitive match on ID. Returns a new empty component rather than Nothing when no ID
    ''' matches.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sID As String) As DORVODOR_LANLAREL_xRefComponent
        Get
            Dim oTmp As DORVODOR_LANLAREL_xRefComponent

            For Each oTmp In Me.InnerList
                If oTmp.ID.ToUpper = sID.ToUpper Then
                    Return oTmp
                End If
            Next
            Return New DORVODOR_LANLAREL_xRefComponent
        End Get
    End Property
    Sub ClearAll()
        Me.InnerList.Clear()
    End Sub

End Class
