''' <summary>
''' Credentials passed with every IDFS, IFileDownload and IFileUpload call. Unlike
''' DORVODOR_ProxySettings, setters store values untrimmed and there is no dirty tracking.
''' </summary>
<Serializable()> Public Class DORVODOR_UserInfo
    Implements Runtime.Serialization.ISerializable

#Region "Member Variables"

    ''' <summary>
    ''' Starts at 1 for objects built with New; the deserialization constructor replaces it.
    ''' </summary>
    Private iObjectVersion As Integer = 1
    ''' <summary>
    ''' None of the string fields has an initializer, so each is Nothing on a new object until its
    ''' property is set.
    ''' </summary>
    Private sAuthorizationHash As String
    Private sMachineName As String
    Private sNetworkUserName As String
    Private sUserName As String
    Private sUserPassword As String

#End Region

#Region "Serialization"

    Private Sub NewHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                        ByVal ctx As System.Runtime.Serialization.StreamingContext)
        ''// Blank on purpose
    End Sub


    Private Sub GetObjectDataHelper(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                    ByVal ctx As System.Runtime.Serialization.StreamingContext)
        ''// Blank on purpose
    End Sub

    ''' <summary>
    ''' Fills in nothing from the machine or the current user; callers must set each property
    ''' themselves.
    ''' </summary>
    Public Sub New()
        ''// Blank on purpose
    End Sub

    Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                        ByVal ctx As System.Runtime.Serialization.StreamingContext)

        ' As in DORVODOR_ProxySettings, a stream without iObjectVersion reads back as version 0,
        ' not 1.
        iObjectVersion = 0

        ' Lookup is by entry name, so order in the stream is irrelevant; a name missing from the
        ' stream leaves its field Nothing, and extra names are ignored.
        For Each entry As Runtime.Serialization.SerializationEntry In si
            Select Case entry.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32(entry.Name)
                Case "sAuthorizationHash"
                    sAuthorizationHash = si.GetString(entry.Name)
                Case "sMachineName"
                    sMachineName = si.GetString(entry.Name)
                Case "sNetworkUserName"
                    sNetworkUserName = si.GetString(entry.Name)
                Case "sUserName"
                    sUserName = si.GetString(entry.Name)
                Case "sUserPassword"
                    sUserPassword = si.GetString(entry.Name)
            End Select
        Next

        NewHelper(si, ctx)

    End Sub

    ''' <summary>
    ''' Writes all six fields under the names the deserialization constructor matches, sUserPassword
    ''' included as stored. A key renamed here without the matching Case being changed would lose
    ''' that field on read.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                         ByVal ctx As System.Runtime.Serialization.StreamingContext) _
                                         Implements System.Runtime.Serialization.ISerializable.GetObjectData

        'Always add itemVerion as first item
        With si
            .AddValue("iObjectVersion", iObjectVersion)
            ' A field that is still Nothing is written as a null entry, and GetString in the
            ' constructor reads it back as Nothing.
            .AddValue("sAuthorizationHash", sAuthorizationHash)
            .AddValue("sMachineName", sMachineName)
            .AddValue("sNetworkUserName", sNetworkUserName)
            .AddValue("sUserName", sUserName)
            .AddValue("sUserPassword", sUserPassword)
        End With

        GetObjectDataHelper(si, ctx)

    End Sub

#End Region

#Region "Public Properties"

    ''' <summary>
    ''' Plain pass-through to sAuthorizationHash; nothing here computes or checks the hash.
    ''' </summary>
    Public Property AuthorizationHash() As String
        Set(ByVal value As String)
            sAuthorizationHash = value
        End Set
        Get
            Return sAuthorizationHash
        End Get
    End Property

    Public Property MachineName() As String
        Set(ByVal value As String)
            sMachineName = value
        End Set
        Get
            Return sMachineName
        End Get
    End Property

    Public Property NetworkUserName() As String
        Set(ByVal value As String)
            sNetworkUserName = value
        End Set
        Get
            Return sNetworkUserName
        End Get
    End Property

    Public Property UserName() As String
        Set(ByVal value As String)
            sUserName = value
        End Set
        Get
            Return sUserName
        End Get
    End Property

    Public Property UserPassword() As String
        Set(ByVal value As String)
            sUserPassword = value
        End Set
        Get
            Return sUserPassword
        End Get
    End Property

    ''' <summary>
    ''' Reports 1 for objects made with New, and the value read from the stream for deserialized
    ''' ones.
    ''' </summary>
    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property

#End Region

End Class
