' Defines a full product record, a lighter product summary and a list of summaries. Both record
' classes implement ISerializable by hand: GetObjectData writes every private field under a key
' equal to the field name, and the protected constructor walks the stored entries and copies back
' each one whose key it recognises, so the two lists of keys must stay in step. Dates are kept as
' Date fields but exposed as short-date strings, with the default Date value meaning "no date" and
' shown as an empty string. The list keeps summaries in insertion order and offers a 1-based
' indexer plus a case-insensitive lookup by Id.
Option Explicit On

Imports System.Collections.ObjectModel
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.Serialization


#Region "LANLAREL Project - Stores project information"
#Region "LANLAREL Project - Data Object for Request"

''' <summary>
''' Every field has an initializer, so a default-constructed instance has empty strings, False
''' flags, unset dates and a fresh Attributes object rather than Nothing. The deserialization
''' constructor relies on these initializers for any key that is absent from the stream.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_Product
    Implements ISerializable

#Region "Class Members"
    ''' <summary>
    ''' A new instance reports 1, but the deserialization constructor first resets this to 0, so an
    ''' object read from a stream that has no "iObjectVersion" entry reports 0 instead.
    ''' </summary>
    Private iObjectVersion As Integer = 1
    ''' <summary>
    ''' This is a public field, so callers can replace it. GetObjectData calls Attributes.GetType,
    ''' so setting it to Nothing makes serialization throw a NullReferenceException.
    ''' </summary>
    Public Attributes As New DORVODOR_LANLAREL_AttributeList_2
    ''' <summary>
    ''' CDate(Nothing) is the default Date (midnight, 1 January of year 1). Every date property here
    ''' treats that exact value as "unset" and returns an empty string for it.
    ''' </summary>
    Private dCreateDate As Date = CDate(Nothing)
    Private sDescription As String = ""
    Private sDisplayName As String = ""
    Private dEnterDateTime As Date = CDate(Nothing)
    Private dExpireDate As Date = CDate(Nothing)
    Private sFolderId As String = ""
    Private bFolderNavigation As Boolean = False
    Private sId As String = ""
    Private bIsArchived As Boolean = False
    Private bIsCurrentVersion As Boolean = False
    Private bIsDeleted As Boolean = False
    Private bIsDirty As Boolean = False
    Private bIsSaved As Boolean = False
    Private bIsValid As Boolean = False
    Private sNextVersionId As String = ""
    Private sOwnerId As String = ""
    ''' <summary>
    ''' Password and PasswordToUpper are stored in separate fields, and nothing in this class
    ''' derives one from the other, so callers must set both.
    ''' </summary>
    Private sPassword As String = ""
    Private sPasswordToUpper As String = ""
    'New Members
    Private bPasswordProtect As Boolean = False
    Private sPreviousVersionId As String = ""
    Private sPrintLocationId As String = ""
    Private sProductTypeId As String = ""
    Private sProductTypeName As String = ""
    Private dReleaseDate As Date = CDate(Nothing)
    Private sSourceProductId As String = ""
    Private sStatus As String = ""
    Private sStatusDisplayName As String = ""
    Private sThumbnailFileId As String = ""
    Private sVersionControlType As String = ""
#End Region

#Region "Serialization"

    ''' <summary>
    ''' Called as the final step of the deserialization constructor and currently does nothing. Any
    ''' extra restore logic placed here runs only after every recognised entry has been copied into
    ''' its field.
    ''' </summary>
    Private Sub NewHelper(ByVal si As SerializationInfo, _
        ByVal ctx As StreamingContext)
        'Implement if required using keyword 'NotOverridable'
    End Sub

    ''' <summary>
    ''' Called as the final step of GetObjectData and currently does nothing. Anything added here is
    ''' written after all standard entries.
    ''' </summary>
    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, _
        ByVal ctx As StreamingContext)
        'Implement if required using keyword 'NotOverridable'
    End Sub

    ''' <summary>
    ''' Leaves every field at its initializer value, including ObjectVersion = 1.
    ''' </summary>
    Public Sub New()
        ' Nothing to do.
    End Sub

    ''' <summary>
    ''' Walks the entries in the stream instead of asking for each key by name, so a missing key
    ''' never throws. Its field simply keeps its initializer value; for example, a stream without
    ''' "bPasswordProtect" yields False. Keys this class does not know are skipped silently.
    ''' </summary>
    Protected Sub New( _
        ByVal si As SerializationInfo, _
        ByVal ctx As StreamingContext)
        ' Set to 0 before reading, so only a stream that actually carries the key can restore a
        ' non-zero version.
        iObjectVersion = 0
        'For each field, set the value on deserialization
        Dim fields As SerializationInfoEnumerator = si.GetEnumerator
        While fields.MoveNext
            ' Select Case compares strings with the project's Option Compare setting, which
            ' defaults to Binary (case-sensitive). Each Case label must therefore match its
            ' AddValue key exactly, or that field silently keeps its default.
            Select Case fields.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "Attributes"
                    ' Attributes.GetType here is the type of the freshly initialised field, so the
                    ' stored object must be convertible to that runtime type before CType casts it
                    ' back.
                    Attributes = CType(si.GetValue("Attributes", Attributes.GetType), DORVODOR_LANLAREL_AttributeList_2)
                Case "dCreateDate"
                    dCreateDate = si.GetDateTime("dCreateDate")
                Case "sDescription"
                    sDescription = si.GetString("sDescription")
                Case "sDisplayName"
                    sDisplayName = si.GetString("sDisplayName")
                Case "dEnterDateTime"
                    dEnterDateTime = si.GetDateTime("dEnterDateTime")
                Case "dExpireDate"
                    dExpireDate = si.GetDateTime("dExpireDate")
                Case "sFolderId"
                    sFolderId = si.GetString("sFolderId")
                Case "bFolderNavigation"
                    bFolderNavigation = si.GetBoolean("bFolderNavigation")
                Case "sId"
                    sId = si.GetString("sId")
                Case "bIsArchived"
                    bIsArchived = si.GetBoolean("bIsArchived")
                Case "bIsCurrentVersion"
                    bIsCurrentVersion = si.GetBoolean("bIsCurrentVersion")
                Case "bIsDeleted"
                    bIsDeleted = si.GetBoolean("bIsDeleted")
                Case "bIsDirty"
                    bIsDirty = si.GetBoolean("bIsDirty")
                Case "bIsSaved"
                    bIsSaved = si.GetBoolean("bIsSaved")
                Case "bIsValid"
                    bIsValid = si.GetBoolean("bIsValid")
                Case "sNextVersionId"
                    sNextVersionId = si.GetString("sNextVersionId")
                Case "sOwnerId"
                    sOwnerId = si.GetString("sOwnerId")
                Case "sPassword"
                    sPassword = si.GetString("sPassword")
                Case "sPasswordToUpper"
                    sPasswordToUpper = si.GetString("sPasswordToUpper")
                Case "bPasswordProtect"
                    bPasswordProtect = si.GetBoolean("bPasswordProtect")
                Case "sPreviousVersionId"
                    sPreviousVersionId = si.GetString("sPreviousVersionId")
                Case "sPrintLocationId"
                    sPrintLocationId = si.GetString("sPrintLocationId")
                Case "sProductTypeId"
                    sProductTypeId = si.GetString("sProductTypeId")
                Case "sProductTypeName"
                    sProductTypeName = si.GetString("sProductTypeName")
                Case "dReleaseDate"
                    dReleaseDate = si.GetDateTime("dReleaseDate")
                Case "sSourceProductId"
                    sSourceProductId = si.GetString("sSourceProductId")
                Case "sStatus"
                    sStatus = si.GetString("sStatus")
                Case "sStatusDisplayName"
                    sStatusDisplayName = si.GetString("sStatusDisplayName")
                Case "sThumbnailFileId"
                    sThumbnailFileId = si.GetString("sThumbnailFileId")
                Case "sVersionControlType"
                    sVersionControlType = si.GetString("sVersionControlType")
            End Select
        End While
        ' Runs after the loop, so the helper sees every field already restored.
        NewHelper(si, ctx)
    End Sub

    ''' <summary>
    ''' Overridable, so a derived class can append its own entries. It must call this base
    ''' implementation to keep these keys, and it needs its own deserialization constructor to read
    ''' them back.
    ''' </summary>
    Public Overridable Sub GetObjectData( _
       ByVal si As SerializationInfo, _
       ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
        With si
            .AddValue("iObjectVersion", iObjectVersion)
            ' The three-argument form records the value under the runtime type of Attributes,
            ' which matches the type the constructor passes to GetValue.
            .AddValue("Attributes", Attributes, Attributes.GetType)
            .AddValue("dCreateDate", dCreateDate)
            .AddValue("sDescription", sDescription)
            .AddValue("sDisplayName", sDisplayName)
            .AddValue("dEnterDateTime", dEnterDateTime)
            .AddValue("dExpireDate", dExpireDate)
            .AddValue("sFolderId", sFolderId)
            .AddValue("bFolderNavigation", bFolderNavigation)
            .AddValue("sId", sId)
            .AddValue("bIsArchived", bIsArchived)
            .AddValue("bIsCurrentVersion", bIsCurrentVersion)
            .AddValue("bIsDeleted", bIsDeleted)
            .AddValue("bIsDirty", bIsDirty)
            .AddValue("bIsSaved", bIsSaved)
            .AddValue("bIsValid", bIsValid)
            .AddValue("sNextVersionId", sNextVersionId)
            .AddValue("sOwnerId", sOwnerId)
            .AddValue("sPassword", sPassword)
            .AddValue("sPasswordToUpper", sPasswordToUpper)
            .AddValue("bPasswordProtect", bPasswordProtect)
            .AddValue("sPreviousVersionId", sPreviousVersionId)
            .AddValue("sPrintLocationId", sPrintLocationId)
            .AddValue("sProductTypeId", sProductTypeId)
            .AddValue("sProductTypeName", sProductTypeName)
            .AddValue("dReleaseDate", dReleaseDate)
            .AddValue("sSourceProductId", sSourceProductId)
            .AddValue("sStatus", sStatus)
            .AddValue("sStatusDisplayName", sStatusDisplayName)
            .AddValue("sThumbnailFileId", sThumbnailFileId)
            .AddValue("sVersionControlType", sVersionControlType)
        End With
        ' Runs after all AddValue calls, so anything the helper adds comes after the standard
        ' keys.
        GetObjectDataHelper(si, ctx)
    End Sub

#End Region


#Region "LANLAREL Project - Properties"

    '---------- properties

    Property CreateDate() As String
        Get
            ' An unset date becomes an empty string. Any other value is formatted with the "d"
            ' short-date pattern of the current culture, which drops the time of day.
            If dCreateDate = CDate(Nothing) Then
                Return ""
            Else
                Return dCreateDate.ToString("d")
            End If
        End Get

        Set(ByVal Value As String)
            ' IsDate and CDate both parse using the current culture. A string that does not parse,
            ' including an empty string, clears the date back to the unset value instead of
            ' throwing, so assigning "" is the way to remove a date.
            If IsDate(Value) Then
                dCreateDate = CDate(Value)
            Else
                dCreateDate = CDate(Nothing)
            End If
        End Set

    End Property

    Property Description() As String
        Get
            Return sDescription
        End Get

        Set(ByVal Value As String)
            sDescription = Value
        End Set

    End Property

    Property DisplayName() As String
        Get
            Return sDisplayName
        End Get

        Set(ByVal Value As String)
            sDisplayName = Value
        End Set

    End Property

    ''' <summary>
    ''' The getter uses the short-date pattern, so any time of day is not returned, even though the
    ''' field keeps it and serialization writes the full Date value.
    ''' </summary>
    Property EnterDateTime() As String
        Get
            If dEnterDateTime = CDate(Nothing) Then
                Return ""
            Else
                Return dEnterDateTime.ToString("d")
            End If
        End Get

        Set(ByVal Value As String)
            If IsDate(Value) Then
                dEnterDateTime = CDate(Value)
            Else
                dEnterDateTime = CDate(Nothing)
            End If
        End Set

    End Property

    ''' <summary>
    ''' Follows the same unset-value and parsing rules as CreateDate.
    ''' </summary>
    Property ExpireDate() As String
        Get
            If dExpireDate = CDate(Nothing) Then
                Return ""
            Else
                Return dExpireDate.ToString("d")
            End If
        End Get

        Set(ByVal Value As String)
            If IsDate(Value) Then
                dExpireDate = CDate(Value)
            Else
                dExpireDate = CDate(Nothing)
            End If
        End Set

    End Property

    Property FolderId() As String
        Get
            Return sFolderId
        End Get

        Set(ByVal Value As String)
            sFolderId = Value
        End Set

    End Property

    Property FolderNavigation() As Boolean
        Get
            Return bFolderNavigation
        End Get

        Set(ByVal Value As Boolean)
            bFolderNavigation = Value
        End Set

    End Property

    Property Id() As String
        Get
            Return sId
        End Get

        Set(ByVal Value As String)
            sId = Value
        End Set

    End Property

    Property IsArchived() As Boolean
        Get
            Return bIsArchived
        End Get

        Set(ByVal Value As Boolean)
            bIsArchived = Value
        End Set

    End Property

    Property IsCurrentVersion() As Boolean
        Get
            Return bIsCurrentVersion
        End Get

        Set(ByVal Value As Boolean)
            bIsCurrentVersion = Value
        End Set

    End Property

    Property IsDeleted() As Boolean
        Get
            Return bIsDeleted
        End Get

        Set(ByVal Value As Boolean)
            bIsDeleted = Value
        End Set

    End Property

    ''' <summary>
    ''' Plain flag. No setter in this class changes it, so callers must set it themselves when they
    ''' modify other properties.
    ''' </summary>
    Property IsDirty() As Boolean
        Get
            Return bIsDirty
        End Get

        Set(ByVal Value As Boolean)
            bIsDirty = Value
        End Set

    End Property

    Property IsSaved() As Boolean
        Get
            Return bIsSaved
        End Get

        Set(ByVal Value As Boolean)
            bIsSaved = Value
        End Set

    End Property

    Property IsValid() As Boolean
        Get
            Return bIsValid
        End Get

        Set(ByVal Value As Boolean)
            bIsValid = Value
        End Set

    End Property

    Property NextVersionId() As String
        Get
            Return sNextVersionId
        End Get

        Set(ByVal Value As String)
            sNextVersionId = Value
        End Set

    End Property

    Property OwnerId() As String
        Get
            Return sOwnerId
        End Get

        Set(ByVal Value As String)
            sOwnerId = Value
        End Set

    End Property

    ''' <summary>
    ''' Returns the stored string as set or deserialized. PasswordToUpper does not change when this
    ''' is set.
    ''' </summary>
    Property Password() As String
        Get
            Return sPassword
        End Get

        Set(ByVal Value As String)
            sPassword = Value
        End Set

    End Property

    Property PasswordProtect() As Boolean
        Get
            Return bPasswordProtect
        End Get

        Set(ByVal Value As Boolean)
            bPasswordProtect = Value
        End Set

    End Property

    Property PreviousVersionId() As String
        Get
            Return sPreviousVersionId
        End Get

        Set(ByVal Value As String)
            sPreviousVersionId = Value
        End Set

    End Property

    Property PrintLocationId() As String
        Get
            Return sPrintLocationId
        End Get

        Set(ByVal Value As String)
            sPrintLocationId = Value
        End Set

    End Property

    Property ProductTypeId() As String
        Get
            Return sProductTypeId
        End Get

        Set(ByVal Value As String)
            sProductTypeId = Value
        End Set

    End Property

    Property ProductTypeName() As String
        Get
            Return sProductTypeName
        End Get

        Set(ByVal Value As String)
            sProductTypeName = Value
        End Set

    End Property

    ''' <summary>
    ''' Follows the same unset-value and parsing rules as CreateDate.
    ''' </summary>
    Property ReleaseDate() As String
        Get
            If dReleaseDate = CDate(Nothing) Then
                Return ""
            Else
                Return dReleaseDate.ToString("d")
            End If
        End Get

        Set(ByVal Value As String)
            If IsDate(Value) Then
                dReleaseDate = CDate(Value)
            Else
                dReleaseDate = CDate(Nothing)
            End If
        End Set

    End Property

    Property SourceProductId() As String
        Get
            Return sSourceProductId
        End Get

        Set(ByVal Value As String)
            sSourceProductId = Value
        End Set

    End Property

    Property Status() As String
        Get
            Return sStatus
        End Get

        Set(ByVal Value As String)
            sStatus = Value
        End Set

    End Property

    Property StatusDisplayName() As String
        Get
            Return sStatusDisplayName
        End Get

        Set(ByVal Value As String)
            sStatusDisplayName = Value
        End Set

    End Property

    Property ThumbnailFileId() As String
        Get
            Return sThumbnailFileId
        End Get

        Set(ByVal Value As String)
            sThumbnailFileId = Value
        End Set

    End Property

    Property VersionControlType() As String
        Get
            Return sVersionControlType
        End Get

        Set(ByVal Value As String)
            sVersionControlType = Value
        End Set

    End Property



#End Region

#Region "LANLAREL Project - Read/Only Properties"

    ''' <summary>
    ''' Returns whatever was last assigned or deserialized into this field, not an uppercase copy of
    ''' Password. It is read-write despite the region it sits in.
    ''' </summary>
    Property PasswordToUpper() As String
        Get
            Return sPasswordToUpper
        End Get

        Set(ByVal Value As String)
            sPasswordToUpper = Value
        End Set

    End Property

    ''' <summary>
    ''' Returns 1 for an instance built with New(). After deserialization it returns the stored
    ''' value, or 0 if the stream had no version entry.
    ''' </summary>
    ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get

    End Property

#End Region

#Region "LANLAREL Project - Methods"

    ''' <summary>
    ''' Returns the display name, so controls and string conversions show that text. An object with
    ''' no display name shows as an empty string.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return sDisplayName
    End Function

#End Region
End Class
#End Region
#End Region

#Region "LANLAREL Product Info Admin - Data Object for the Admin PRODUCT LANLAREL RETURN Array"
''' <summary>
''' Lighter product summary with version, revision and parent information. It is serialized the
''' same way as DORVODOR_LANLAREL_Product and stored in DORVODOR_LANLAREL_ProductList.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_ProductInfo
    Implements ISerializable

#Region "Class Members"
    ''' <summary>
    ''' Follows the same rule as the product class: 1 when constructed, and 0 after deserializing a
    ''' stream that has no "iObjectVersion" entry.
    ''' </summary>
    Private iObjectVersion As Integer = 1

    'LANLAREL specific
    Private dCreateDate As Date = CDate(Nothing)
    Private sDisplayName As String = ""
    Private dExpireDate As Date = CDate(Nothing)
    Private sFolderId As String = ""
    Private sId As String = ""
    Private bIsCurrentVersion As Boolean = False
    Private sNextVersionId As String = ""
    Private sOwnerId As String = ""
    Private sPreviousVersionId As String = ""
    Private sProductTypeId As String = ""
    Private sProductTypeName As String = ""
    Private dReleaseDate As Date = CDate(Nothing)
    ''' <summary>
    ''' Kept as free text with no format check. It is serialized under "sRevision".
    ''' </summary>
    Private sRevision As String = ""
    Private sSourceProductId As String = ""
    Private sStatus As String = ""
    Private sStatusDisplayName As String = ""
    ''' <summary>
    ''' Kept as free text with no format check, separate from ObjectVersion, which tracks the
    ''' serialized layout of this class.
    ''' </summary>
    Private sVersion As String = ""
    Private sVersionControlType As String = ""
    ''' <summary>
    ''' A public field initialised to a new instance. GetObjectData calls ParentInfo.GetType, so it
    ''' must not be set to Nothing before serializing.
    ''' </summary>
    Public ParentInfo As New DORVODOR_ParentInfo
#End Region

#Region "Serialization"

    ''' <summary>
    ''' Empty hook called last by the deserialization constructor.
    ''' </summary>
    Private Sub NewHelper(ByVal si As SerializationInfo, _
        ByVal ctx As StreamingContext)
        'Implement if required using keyword 'NotOverridable'
    End Sub

    ''' <summary>
    ''' Empty hook called last by GetObjectData.
    ''' </summary>
    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, _
        ByVal ctx As StreamingContext)
        'Implement if required using keyword 'NotOverridable'
    End Sub

    ''' <summary>
    ''' Leaves all fields at their initializers, with ParentInfo already created.
    ''' </summary>
    Public Sub New()
        ' Nothing to do.
    End Sub

    ''' <summary>
    ''' Works like the product class: absent keys keep their initializer values and unknown keys are
    ''' ignored. A stream without "ParentInfo" therefore keeps the freshly created ParentInfo
    ''' object.
    ''' </summary>
    Protected Sub New( _
        ByVal si As SerializationInfo, _
        ByVal ctx As StreamingContext)
        ' Reset so that only a stream that carries the version key restores a non-zero value.
        iObjectVersion = 0
        'For each field, set the value on deserialization
        Dim fields As SerializationInfoEnumerator = si.GetEnumerator
        While fields.MoveNext
            ' Keys are matched exactly against the names used in GetObjectData below. Renaming one
            ' side alone makes that field read back as its default.
            Select Case fields.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "dCreateDate"
                    dCreateDate = si.GetDateTime("dCreateDate")
                Case "sDisplayName"
                    sDisplayName = si.GetString("sDisplayName")
                Case "dExpireDate"
                    dExpireDate = si.GetDateTime("dExpireDate")
                Case "sFolderId"
                    sFolderId = si.GetString("sFolderId")
                Case "sId"
                    sId = si.GetString("sId")
                Case "bIsCurrentVersion"
                    bIsCurrentVersion = si.GetBoolean("bIsCurrentVersion")
                Case "sNextVersionId"
                    sNextVersionId = si.GetString("sNextVersionId")
                Case "sOwnerId"
                    sOwnerId = si.GetString("sOwnerId")
                Case "sPreviousVersionId"
                    sPreviousVersionId = si.GetString("sPreviousVersionId")
                Case "sProductTypeId"
                    sProductTypeId = si.GetString("sProductTypeId")
                Case "sProductTypeName"
                    sProductTypeName = si.GetString("sProductTypeName")
                Case "dReleaseDate"
                    dReleaseDate = si.GetDateTime("dReleaseDate")
                Case "sRevision"
                    sRevision = si.GetString("sRevision")
                Case "sSourceProductId"
                    sSourceProductId = si.GetString("sSourceProductId")
                Case "sStatus"
                    sStatus = si.GetString("sStatus")
                Case "sStatusDisplayName"
                    sStatusDisplayName = si.GetString("sStatusDisplayName")
                Case "sVersion"
                    sVersion = si.GetString("sVersion")
                Case "sVersionControlType"
                    sVersionControlType = si.GetString("sVersionControlType")

                Case "ParentInfo"
                    ' Uses the runtime type of the initialised field as the expected type,
                    ' matching the three-argument AddValue in GetObjectData.
                    ParentInfo = CType(si.GetValue("ParentInfo", ParentInfo.GetType), DORVODOR_ParentInfo)
            End Select
        End While
        NewHelper(si, ctx)
    End Sub

    ''' <summary>
    ''' Writes one entry per field under the same keys the constructor reads. A derived override
    ''' must call this base implementation to keep them.
    ''' </summary>
    Public Overridable Sub GetObjectData( _
       ByVal si As SerializationInfo, _
       ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
        With si
            .AddValue("iObjectVersion", iObjectVersion)
            .AddValue("dCreateDate", dCreateDate)
            .AddValue("sDisplayName", sDisplayName)
            .AddValue("dExpireDate", dExpireDate)
            .AddValue("sFolderId", sFolderId)
            .AddValue("sId", sId)
            .AddValue("bIsCurrentVersion", bIsCurrentVersion)
            .AddValue("sNextVersionId", sNextVersionId)
            .AddValue("sOwnerId", sOwnerId)
            .AddValue("sPreviousVersionId", sPreviousVersionId)
            .AddValue("sProductTypeId", sProductTypeId)
            .AddValue("sProductTypeName", sProductTypeName)
            .AddValue("dReleaseDate", dReleaseDate)
            .AddValue("sRevision", sRevision)
            .AddValue("sSourceProductId", sSourceProductId)
            .AddValue("sStatus", sStatus)
            .AddValue("sStatusDisplayName", sStatusDisplayName)
            .AddValue("sVersion", sVersion)
            .AddValue("sVersionControlType", sVersionControlType)

            ' Written last, with its runtime type recorded so the constructor's GetValue can
            ' rebuild it.
            .AddValue("ParentInfo", ParentInfo, ParentInfo.GetType)
        End With
        ' Runs after every entry, including ParentInfo, has been added.
        GetObjectDataHelper(si, ctx)
    End Sub

#End Region

#Region "Properties"

    '---------- properties

    Property CreateDate() As String
        Get
            ' Same rule as the product class: an unset date gives an empty string, and any other
            ' date gives the current culture's short-date text.
            If dCreateDate = CDate(Nothing) Then
                Return ""
            Else
                Return dCreateDate.ToString("d")
            End If
        End Get

        Set(ByVal Value As String)
            ' An unparseable or empty string resets the date to the unset value instead of raising
            ' an error.
            If IsDate(Value) Then
                dCreateDate = CDate(Value)
            Else
                dCreateDate = CDate(Nothing)
            End If
        End Set

    End Property

    Property DisplayName() As String
        Get
            Return sDisplayName
        End Get

        Set(ByVal Value As String)
            sDisplayName = Value
        End Set

    End Property

    ''' <summary>
    ''' Follows the same unset-value and parsing rules as CreateDate.
    ''' </summary>
    Property ExpireDate() As String
        Get
            If dExpireDate = CDate(Nothing) Then
                Return ""
            Else
                Return dExpireDate.ToString("d")
            End If
        End Get

        Set(ByVal Value As String)
            If IsDate(Value) Then
                dExpireDate = CDate(Value)
            Else
                dExpireDate = CDate(Nothing)
            End If
        End Set

    End Property

    Property FolderId() As String
        Get
            Return sFolderId
        End Get

        Set(ByVal Value As String)
            sFolderId = Value
        End Set

    End Property

    Property Id() As String
        Get
            Return sId
        End Get

        Set(ByVal Value As String)
            sId = Value
        End Set

    End Property

    Property IsCurrentVersion() As Boolean
        Get
            Return bIsCurrentVersion
        End Get

        Set(ByVal Value As Boolean)
            bIsCurrentVersion = Value
        End Set

    End Property

    Property NextVersionId() As String
        Get
            Return sNextVersionId
        End Get

        Set(ByVal Value As String)
            sNextVersionId = Value
        End Set

    End Property

    Property OwnerId() As String
        Get
            Return sOwnerId
        End Get

        Set(ByVal Value As String)
            sOwnerId = Value
        End Set

    End Property

    Property PreviousVersionId() As String
        Get
            Return sPreviousVersionId
        End Get

        Set(ByVal Value As String)
            sPreviousVersionId = Value
        End Set

    End Property

    Property ProductTypeId() As String
        Get
            Return sProductTypeId
        End Get

        Set(ByVal Value As String)
            sProductTypeId = Value
        End Set

    End Property

    Property ProductTypeName() As String
        Get
            Return sProductTypeName
        End Get

        Set(ByVal Value As String)
            sProductTypeName = Value
        End Set

    End Property

    ''' <summary>
    ''' Follows the same unset-value and parsing rules as CreateDate.
    ''' </summary>
    Property ReleaseDate() As String
        Get
            If dReleaseDate = CDate(Nothing) Then
                Return ""
            Else
                Return dReleaseDate.ToString("d")
            End If
        End Get

        Set(ByVal Value As String)
            If IsDate(Value) Then
                dReleaseDate = CDate(Value)
            Else
                dReleaseDate = CDate(Nothing)
            End If
        End Set

    End Property

    Property Revision() As String
        Get
            Return sRevision
        End Get

        Set(ByVal Value As String)
            sRevision = Value
        End Set

    End Property

    Property SourceProductId() As String
        Get
            Return sSourceProductId
        End Get

        Set(ByVal Value As String)
            sSourceProductId = Value
        End Set

    End Property

    Property Status() As String
        Get
            Return sStatus
        End Get

        Set(ByVal Value As String)
            sStatus = Value
        End Set

    End Property

    Property StatusDisplayName() As String
        Get
            Return sStatusDisplayName
        End Get

        Set(ByVal Value As String)
            sStatusDisplayName = Value
        End Set

    End Property

    Property Version() As String
        Get
            Return sVersion
        End Get

        Set(ByVal Value As String)
            sVersion = Value
        End Set

    End Property

    Property VersionControlType() As String
        Get
            Return sVersionControlType
        End Get

        Set(ByVal Value As String)
            sVersionControlType = Value
        End Set

    End Property

#End Region

#Region "Read/Only Properties"

    ''' <summary>
    ''' Returns 1 for a new instance, or the stored value (or 0) after deserialization.
    ''' </summary>
    ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get

    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' Returns the display name, so the object shows by that text in lists and string conversions.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return sDisplayName
    End Function

#End Region
End Class

#End Region

#Region " Collection Classes "

'******************************************************************************************************8
'*********************************************************************************************************
'******* Collection class 
'*********************************************************************************************************
'******************************************************************************************************8
#Region "LANLAREL Product Collection Class - contains an array of DORVODOR_LANLAREL_ProductInfo objects"
''' <summary>
''' Holds DORVODOR_LANLAREL_ProductInfo items. Although it inherits ReadOnlyCollectionBase, Add,
''' Remove and ClearAll change the inner list directly.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_ProductList
    Inherits ReadOnlyCollectionBase
    ''' <summary>
    ''' Starts with an empty inner list.
    ''' </summary>
    Sub New()

    End Sub
    ''' <summary>
    ''' Appends at the end without checking for Nothing or for a repeated Id. If two items share an
    ''' Id, the lookup by Id returns the first one added.
    ''' </summary>
    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_ProductInfo)
        InnerList.Add(oRow)
    End Sub

    ''' <summary>
    ''' Removes the first element that Equals the argument. The summary class does not override
    ''' Equals, so this matches by reference. If the object is not in the list, nothing happens.
    ''' </summary>
    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_ProductInfo)
        InnerList.Remove(oRow)
    End Sub

    ''' <summary>
    ''' Uses a zero-based position, unlike the 1-based Row indexer. For example, Remove(0) deletes
    ''' the same item that Row(1) returns. An index outside 0 to Count-1 throws
    ''' ArgumentOutOfRangeException.
    ''' </summary>
    Public Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub

    'Row is readonly
    Default ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_ProductInfo
        Get
            ' Subtracts 1 to turn the 1-based argument into a zero-based position. With three
            ' items, Row(1) to Row(3) are valid, while Row(0) or Row(4) throw
            ' ArgumentOutOfRangeException.
            Return CType(InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_ProductInfo)
        End Get
    End Property
    ''' <summary>
    ''' Scans the list in order and compares Ids after ToUpper on both sides, so "ab12" finds an
    ''' item whose Id is "AB12". The first match wins. If sProductID is Nothing and the list is not
    ''' empty, the ToUpper call throws.
    ''' </summary>
    ReadOnly Property Item(ByVal sProductID As String) As DORVODOR_LANLAREL_ProductInfo
        Get
            Dim val As DORVODOR_LANLAREL_ProductInfo
            For Each val In InnerList
                If val.Id.ToUpper = sProductID.ToUpper Then
                    Return val
                End If
            Next val
            ' When no item matches, returns a new summary with default values instead of Nothing.
            ' That object is not added to the list, so changes made to it are not kept here.
            Return New DORVODOR_LANLAREL_ProductInfo
        End Get

    End Property
    ''' <summary>
    ''' Empties the inner list, after which Count is 0. The removed items are not otherwise changed.
    ''' </summary>
    Public Sub ClearAll()
        InnerList.Clear()
    End Sub

End Class

#End Region
#End Region
