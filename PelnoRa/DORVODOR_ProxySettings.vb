''' <summary>
''' Holds a proxy URL, port, user name and password with a dirty flag, and serializes them through
''' ISerializable as named entries. The string setters trim their input, and every setter compares
''' before storing, so IsDirty turns True only when a stored value changes and stays True until
''' something sets it back. The deserialization constructor reads entries by name and GetObjectData
''' writes the same six names, so the two lists must be kept in step. ClearAll resets every value
''' through the setters and then clears the flag.
''' </summary>
<Serializable()> Public Class DORVODOR_ProxySettings
    Implements Runtime.Serialization.ISerializable

#Region "Member Variables"

    Private iObjectVersion As Integer = 1
    Private sPassword As String = ""
    Private iPort As Integer = 0
    Private sURL As String = ""
    Private sUserName As String = ""
    ''' <summary>
    ''' Serialized with the other fields, so a deserialized object keeps the dirty state it had when
    ''' it was written.
    ''' </summary>
    Private bIsDirty As Boolean = False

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

    Public Sub New()
        ''// Blank on purpose
    End Sub

    Protected Sub New(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                        ByVal ctx As System.Runtime.Serialization.StreamingContext)

        ' Set to 0 before reading, overriding the field initializer's 1, so a stream that lacks an
        ' iObjectVersion entry reads back as version 0.
        iObjectVersion = 0

        ' Entries are matched by name, so their order in the stream does not matter; names missing
        ' from the stream keep their initializer defaults and unknown names are skipped.
        For Each entry As Runtime.Serialization.SerializationEntry In si
            Select Case entry.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32(entry.Name)
                Case "sPassword"
                    sPassword = si.GetString(entry.Name)
                Case "iPort"
                    iPort = si.GetInt32(entry.Name)
                Case "sURL"
                    sURL = si.GetString(entry.Name)
                Case "sUserName"
                    sUserName = si.GetString(entry.Name)
                Case "bIsDirty"
                    bIsDirty = si.GetBoolean(entry.Name)
            End Select
        Next

        NewHelper(si, ctx)

    End Sub

    ''' <summary>
    ''' Each key here must match a Case in the deserialization constructor; a key renamed on only
    ''' one side is skipped on read and the field stays at its default.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, _
                                         ByVal ctx As System.Runtime.Serialization.StreamingContext) _
                                         Implements System.Runtime.Serialization.ISerializable.GetObjectData

        'Always add itemVerion as first item
        With si
            .AddValue("iObjectVersion", iObjectVersion)
            .AddValue("sPassword", sPassword)
            .AddValue("iPort", iPort)
            .AddValue("sURL", sURL)
            .AddValue("sUserName", sUserName)
            .AddValue("bIsDirty", bIsDirty)
        End With

        GetObjectDataHelper(si, ctx)

    End Sub

#End Region


#Region "Public Properties"

    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property

    Public Property Password() As String
        Set(ByVal value As String)
            ' The value must not be Nothing, since Trim is called on it. Assigning "pass " when
            ' "pass" is stored compares equal after trimming, so IsDirty is left as it was.
            If sPassword = value.Trim Then
                'don't set dirty flag
            Else
                sPassword = value.Trim
                Me.IsDirty = True
            End If
        End Set
        Get
            Return sPassword
        End Get
    End Property

    Public Property Port() As Integer
        Set(ByVal value As Integer)
            ' Assigning the current port again leaves IsDirty unchanged, and that includes leaving
            ' it True from an earlier change.
            If iPort = value Then
                'don't set dirty flag
            Else
                iPort = value
                Me.IsDirty = True
            End If
        End Set
        Get
            Return iPort
        End Get
    End Property

    Public Property URL() As String
        Set(ByVal value As String)
            If sURL = value.Trim Then
                'don't set dirty flag
            Else
                sURL = value.Trim
                Me.IsDirty = True
            End If
        End Set
        Get
            Return sURL
        End Get
    End Property

    Public Property UserName() As String
        Set(ByVal value As String)
            If sUserName = value.Trim Then
                'don't set dirty flag
            Else
                sUserName = value.Trim
                Me.IsDirty = True
            End If
        End Set
        Get
            Return sUserName
        End Get
    End Property

    ''' <summary>
    ''' Get or set the IsDirty flag. 
    ''' True means the data has changed and needs to be saved to the 
    ''' database.  False means the data has been saved or has not yet changed.
    ''' </summary>
    Public Property IsDirty() As Boolean
        Set(ByVal value As Boolean)
            bIsDirty = value
        End Set
        Get
            Return bIsDirty
        End Get
    End Property

    ''' <summary>
    ''' Determines validity of proxy settings based on whether URL is defined.  URL is required.
    ''' </summary>
    Public ReadOnly Property ValidProxySettings() As Boolean
        Get
            ' Only URL is checked: with URL empty and Port 8080 this returns False, and with any
            ' non-blank URL it returns True whatever the port and credentials hold.
            If Me.URL.Trim = "" Then Return False
            Return True
        End Get
    End Property

#End Region

#Region "Public Methods"

    ''' <summary>
    ''' The setters raise IsDirty when they change a value during the reset, so IsDirty is cleared
    ''' last; clearing it first would be undone by the first setter that changed something.
    ''' </summary>
    Public Sub ClearAll()
        Password = ""
        Port = 0
        URL = ""
        UserName = ""
        IsDirty = False
    End Sub

#End Region

End Class
