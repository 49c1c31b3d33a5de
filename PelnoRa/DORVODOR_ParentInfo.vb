' Values go in and come out through plain properties that do no checking or conversion. Saving
' writes a version number and then thirteen named string entries, one per field. Loading resets
' the version to 0 and fills each field whose name it finds. A field absent from the saved data
' keeps its empty-string default, so older data loads without error.
Imports System
Imports System.Runtime.Serialization

''' <summary>
''' Owning company, LANLAREL, folder, product, library, owner and type of a document. Each is held as an
''' ID, and all but the library also have a display name. It saves a version number so older saved
''' data can still be read.
''' </summary>
<System.Serializable()> _
Public Class DORVODOR_ParentInfo
    Implements ISerializable

#Region "Variables"
    ''' <summary>
    ''' New objects write 1, and loaded objects hold the stored number, or 0 when none was stored.
    ''' </summary>
    Private iObjectVersion As Integer = 1

    ''' <summary>
    ''' Every field starts as "", so getters return "" for anything never set or never saved, unless
    ''' a caller assigns Nothing through a setter.
    ''' </summary>
    Private sCompanyDisplayName As String = ""
    Private sCompanyID As String = ""
    Private sLANLAREL_DisplayName As String = ""
    Private sLANLAREL_ID As String = ""
    Private sFolderDisplayName As String = ""
    Private sFolderID As String = ""
    Private sProductDisplayName As String = ""
    Private sProductID As String = ""
    Private sLibraryID As String = ""
    Private sOwnerDisplayName As String = ""
    Private sOwnerID As String = ""
    Private sTypeDisplayName As String = ""
    Private sTypeID As String = ""

#End Region

#Region "Serialization"
    ''' <summary>
    ''' The constructor calls this after reading all known entries, which is where fields added in a
    ''' later version would be read.
    ''' </summary>
    Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'put new variable deserialization code for each new version in here
        'each time iObjectVersion changes, you'll need to add the new version code here...
    End Sub

    ''' <summary>
    ''' GetObjectData calls this after writing the version and all thirteen fields, so extra entries
    ''' for a new version belong here.
    ''' </summary>
    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'you'll need to put the serialization code for anything in new versions here
        'each time iObjectVersion changes, you'll need to add the new version code here...
    End Sub
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Example: if the saved data holds only sCompanyID, then Company_ID returns that value, the
    ''' other twelve properties return "" and ObjectVersion returns 0.
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'initialize version 0 variables
        Me.iObjectVersion = 0

        'get the next item in the serialization info 
        Dim Myenum As SerializationInfoEnumerator = si.GetEnumerator
        ' Walking the entries avoids SerializationException for names the data lacks, and Select
        ' Case ignores any names this class does not know.
        While Myenum.MoveNext()
            Select Case Myenum.Name
                ' The saved version overwrites the 0 set above, which is only kept when no version
                ' entry exists.
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sCompanyDisplayName"
                    sCompanyDisplayName = si.GetString("sCompanyDisplayName")
                Case "sCompanyID"
                    sCompanyID = si.GetString("sCompanyID")
                Case "sLANLAREL_DisplayName"
                    sLANLAREL_DisplayName = si.GetString("sLANLAREL_DisplayName")
                Case "sLANLAREL_ID"
                    sLANLAREL_ID = si.GetString("sLANLAREL_ID")
                Case "sFolderDisplayName"
                    sFolderDisplayName = si.GetString("sFolderDisplayName")
                Case "sFolderID"
                    sFolderID = si.GetString("sFolderID")
                Case "sProductDisplayName"
                    sProductDisplayName = si.GetString("sProductDisplayName")
                Case "sProductID"
                    sProductID = si.GetString("sProductID")
                Case "sLibraryID"
                    sLibraryID = si.GetString("sLibraryID")
                Case "sOwnerDisplayName"
                    sOwnerDisplayName = si.GetString("sOwnerDisplayName")
                Case "sOwnerID"
                    sOwnerID = si.GetString("sOwnerID")
                Case "sTypeDisplayName"
                    sTypeDisplayName = si.GetString("sTypeDisplayName")
                Case "sTypeID"
                    sTypeID = si.GetString("sTypeID")
            End Select
        End While

        ' allow new object vesrion variables to be defined and set
        NewHelper(si, ctx)
    End Sub

    ''' <summary>
    ''' The keys are the field names, not the property names (for example "sCompanyID" for
    ''' Company_ID), and each must match a Case label in the constructor exactly or the value is
    ''' dropped on load. Because the method is Overridable, a subclass can add its own entries.
    ''' </summary>
    Overridable Sub GetObjectData(ByVal si As System.Runtime.Serialization.SerializationInfo, ByVal ctx As System.Runtime.Serialization.StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        With si
            .AddValue("iObjectVersion", iObjectVersion)

            .AddValue("sCompanyDisplayName", sCompanyDisplayName)
            .AddValue("sCompanyID", sCompanyID)
            .AddValue("sLANLAREL_DisplayName", sLANLAREL_DisplayName)
            .AddValue("sLANLAREL_ID", sLANLAREL_ID)
            .AddValue("sFolderDisplayName", sFolderDisplayName)
            .AddValue("sFolderID", sFolderID)
            .AddValue("sProductDisplayName", sProductDisplayName)
            .AddValue("sProductID", sProductID)
            .AddValue("sLibraryID", sLibraryID)
            .AddValue("sOwnerDisplayName", sOwnerDisplayName)
            .AddValue("sOwnerID", sOwnerID)
            .AddValue("sTypeDisplayName", sTypeDisplayName)
            .AddValue("sTypeID", sTypeID)
        End With

        GetObjectDataHelper(si, ctx)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Property names use an underscore form that differs from the stored keys, so renaming a
    ''' property has no effect on saved data, but renaming a key does.
    ''' </summary>
    Public Property Company_DisplayName() As String
        Set(ByVal Value As String)
            sCompanyDisplayName = Value
        End Set
        Get
            Return sCompanyDisplayName
        End Get
    End Property
    Public Property Company_ID() As String
        Set(ByVal Value As String)
            sCompanyID = Value
        End Set
        Get
            Return sCompanyID
        End Get
    End Property
    Public Property LANLAREL_DisplayName() As String
        Set(ByVal Value As String)
            sLANLAREL_DisplayName = Value
        End Set
        Get
            Return sLANLAREL_DisplayName
        End Get
    End Property
    Public Property LANLAREL_ID() As String
        Set(ByVal Value As String)
            sLANLAREL_ID = Value
        End Set
        Get
            Return sLANLAREL_ID
        End Get
    End Property
    Public Property Folder_DisplayName() As String
        Set(ByVal Value As String)
            sFolderDisplayName = Value
        End Set
        Get
            Return sFolderDisplayName
        End Get
    End Property
    Public Property Folder_ID() As String
        Set(ByVal Value As String)
            sFolderID = Value
        End Set
        Get
            Return sFolderID
        End Get
    End Property
    Public Property Product_DisplayName() As String
        Set(ByVal Value As String)
            sProductDisplayName = Value
        End Set
        Get
            Return sProductDisplayName
        End Get
    End Property
    Public Property Product_ID() As String
        Set(ByVal Value As String)
            sProductID = Value
        End Set
        Get
            Return sProductID
        End Get
    End Property
    Public Property Library_ID() As String
        Set(ByVal Value As String)
            sLibraryID = Value
        End Set
        Get
            Return sLibraryID
        End Get
    End Property
    Public Property Owner_DisplayName() As String
        Set(ByVal Value As String)
            sOwnerDisplayName = Value
        End Set
        Get
            Return sOwnerDisplayName
        End Get
    End Property
    Public Property Owner_ID() As String
        Set(ByVal Value As String)
            sOwnerID = Value
        End Set
        Get
            Return sOwnerID
        End Get
    End Property
    Public Property Type_DisplayName() As String
        Set(ByVal Value As String)
            sTypeDisplayName = Value
        End Set
        Get
            Return sTypeDisplayName
        End Get
    End Property
    Public Property Type_ID() As String
        Set(ByVal Value As String)
            sTypeID = Value
        End Set
        Get
            Return sTypeID
        End Get
    End Property

    ''' <summary>
    ''' Reading this after a load shows which version wrote the data, with 0 meaning that data
    ''' carried no version entry at all.
    ''' </summary>
    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property

#End Region

End Class
