' Holds one link record as a set of strings (IDs, object and link types, relationship, extended
' information) and saves and restores it through custom serialization. GetObjectData writes each
' field under its own name along with a version number. The protected constructor reads back only
' the names present in the stream, so a field missing from an older stream keeps its initializer
' value. Both paths end by calling a helper with an empty body. ToString builds a readable label
' from RelationShip, ObjectType and the part of ExtendedInformation before the first "||".
Imports System.Runtime.Serialization
''' <summary>
''' Every string field starts as an empty string, so ID lookups in DORVODOR_LANLAREL_LinkList and
''' ToString work on a new instance.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_LinkInfo : Implements ISerializable

    ''' <summary>
    ''' New instances report version 1; the deserializing constructor first resets this to 0, so a
    ''' stream with no "iObjectVersion" entry reports 0 through ObjectVersion.
    ''' </summary>
    Private iObjectVersion As Integer = 1
    '<version 1>
    Private sID As String = ""
    Private sObjectId As String = ""
    Private sObjectType As String = ""
    Private sLinkType As String = ""
    Private sLoadingObjectID As String = ""
    Private sRelationShip As String = ""
    Private sExtendedInformation As String = ""
    ''' <summary>
    ''' No property exposes sReturn. ToString writes its label here, and GetObjectData serializes
    ''' it, so the last label built is saved with the object.
    ''' </summary>
    Private sReturn As String = ""
    ''' <summary>
    ''' Has an empty body. It runs last in the deserializing constructor, so code added here would
    ''' see every restored field.
    ''' </summary>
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
    ''' The serialization runtime calls this constructor when it rebuilds the object; field
    ''' initializers have already run when the loop starts.
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'Assume the object's Version is 0
        Me.iObjectVersion = 0

        ' Scanning the stream's entries, rather than asking for each name, means an absent name
        ' never throws and an unknown name is skipped.
        Dim sEntry As SerializationEntry
        For Each sEntry In si
            Select Case sEntry.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sID"
                    sID = si.GetString("sID")
                Case "sObjectId"
                    sObjectId = si.GetString("sObjectId")
                Case "sObjectType"
                    sObjectType = si.GetString("sObjectType")
                Case "sLinkType"
                    sLinkType = si.GetString("sLinkType")
                Case "sLoadingObjectID"
                    sLoadingObjectID = si.GetString("sLoadingObjectID")
                Case "sRelationShip"
                    sRelationShip = si.GetString("sRelationShip")
                Case "sExtendedInformation"
                    sExtendedInformation = si.GetString("sExtendedInformation")
                Case "sReturn"
                    sReturn = si.GetString("sReturn")

            End Select
        Next
        '~Method call below NOT generated, value is from AddNewHelper()
        NewHelper(si, ctx)
    End Sub
    ''' <summary>
    ''' Writes nine entries whose names must match the constructor's Case labels exactly; if one
    ''' side is renamed, that field quietly stays at its default after a round trip.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        With si
            .AddValue("iObjectVersion", Me.iObjectVersion)
            .AddValue("sID", sID)
            .AddValue("sObjectId", sObjectId)
            .AddValue("sObjectType", sObjectType)
            .AddValue("sLinkType", sLinkType)
            .AddValue("sLoadingObjectID", sLoadingObjectID)
            .AddValue("sRelationShip", sRelationShip)
            .AddValue("sExtendedInformation", sExtendedInformation)
            .AddValue("sReturn", sReturn)
        End With
        '~Method call below NOT generated, value is from AddNewHelper()
        GetObjectDataHelper(si, ctx)
    End Sub

    Public Property ID() As String
        Get
            ID = sID
        End Get
        Set(ByVal Value As String)
            sID = Value
        End Set
    End Property

    Public Property ObjectId() As String
        Get
            ObjectId = sObjectId
        End Get
        Set(ByVal Value As String)
            sObjectId = Value
        End Set
    End Property

    Public Property ObjectType() As String
        Get
            ObjectType = sObjectType
        End Get
        Set(ByVal Value As String)
            sObjectType = Value
        End Set
    End Property
    Public Property LinkType() As String
        Get
            LinkType = sLinkType
        End Get
        Set(ByVal Value As String)
            sLinkType = Value
        End Set
    End Property
    Public Property LoadingObjectID() As String
        Get
            LoadingObjectID = sLoadingObjectID
        End Get
        Set(ByVal Value As String)
            sLoadingObjectID = Value
        End Set
    End Property
    Public Property RelationShip() As String
        Get
            RelationShip = sRelationShip
        End Get
        Set(ByVal Value As String)
            sRelationShip = Value
        End Set
    End Property
    Public Property ExtendedInformation() As String
        Get
            ExtendedInformation = sExtendedInformation
        End Get
        Set(ByVal Value As String)
            sExtendedInformation = Value
        End Set
    End Property
    ''' <summary>
    ''' Read-only: 1 for an instance built with New, otherwise the stored value, or 0 when the
    ''' stream had none.
    ''' </summary>
    Public ReadOnly Property ObjectVersion() As Integer
        Get
            ObjectVersion = iObjectVersion
        End Get
    End Property

    ''' <summary>
    ''' Returns "" when RelationShip and ObjectType are both empty or only spaces. With RelationShip
    ''' "Parent", ObjectType "Task" and ExtendedInformation "Main||42", the result is "Parent Task
    ''' Link (Main)". With only ObjectType "Task" set, the result is " Task Link", with a leading
    ''' space.
    ''' </summary>
    Public Overrides Function ToString() As String
        If Not Trim(RelationShip & ObjectType) = "" Then
            sReturn = RelationShip & " " & ObjectType & " Link"
            ' The Contains check keeps IndexOf from returning -1, which would make Substring
            ' throw. When the text starts with "||", the label ends in "()".
            If ExtendedInformation.Contains("||") Then
                sReturn = sReturn & " (" & ExtendedInformation.Substring(0, ExtendedInformation.IndexOf("||")) & ")"
            End If
            ' The empty branch below leaves sReturn holding whatever label an earlier call stored.
            Return sReturn
        Else
            Return ""
        End If
    End Function

End Class
