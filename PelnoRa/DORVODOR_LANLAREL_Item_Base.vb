' Abstract base for versioned items that stores identity, owner, status, dates, version links and
' source details, and serializes them through .NET custom serialization. Each entry name can carry
' a prefix of a type name plus "+". A derived class supplies it through the three-argument
' constructor and GetObjectData overload, which keeps the base entries distinct from its own in
' the same SerializationInfo. Both directions funnel into one worker each, and the two workers
' must use identical names. The three dates are held as Date but exposed as short-date strings.
Option Explicit On 

Imports System
Imports System.Runtime.Serialization
Imports System.Security.Permissions

<Serializable()> _
Public MustInherit Class DORVODOR_LANLAREL_Item_Base
	Implements ISerializable


	''' <summary>
	''' Objects built in code carry 1 here. NewWorker sets it to 0 before reading, so data without
	''' this entry reads as version 0.
	''' </summary>
	Dim iObjectVersionBase As Integer = 1
	''' <summary>
	''' When empty, keys are the bare field names; once set to "Name+", every key becomes, for
	''' example, "Name+sId". The prefix itself is never written, so reader and writer must pass the
	''' same type name.
	''' </summary>
	Dim sSerializationPrefix As String = ""

	''' <summary>
	''' Nothing for a Date is its default value, which the date properties treat as no date and show
	''' as an empty string.
	''' </summary>
	Private dCreateDate As Date = Nothing
	Private sDisplayName As String = ""
	Private dExpireDate As Date = Nothing
	Private sId As String = ""
	Private bIsCurrentVersion As Boolean = False
	Private bIsSet As Boolean = False
	Private sNextVersionId As String = ""
	Private sOwnerId As String = ""
	Private sPreviousVersionId As String = ""
	Private dReleaseDate As Date = Nothing
	Private sRevision As String = ""
	Private sSourceItemId As String = ""
	Private sSourceApplication As String = ""
	Private sSourceType As String = ""
	Private sStatus As String = ""
	Private sUnderChangeEntityId As String = ""
	Private sUnderChangeStatus As String = ""
	Private sVersion As String = ""
	Private sVersionControlType As String = ""

	Private sStatusDisplayName As String = ""
	Private sUnderChangeStatusDisplayName As String = ""

	' -----[ SERIALIZATION CODE: EDIT WITH CAUTION ]-----------

#Region "[ CODE GENERATED SERIALIZATION - DO NOT MODIFY BELOW THIS LINE ]"

	''' <summary>
	''' Empty hook run after all entries have been read.
	''' </summary>
	Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
	End Sub

	''' <summary>
	''' Empty hook run after all entries have been added.
	''' </summary>
	Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
	End Sub

	' New object.
	Public Sub New()
		MyBase.New()
	End Sub

	' Deserialization ctor.
	Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		MyBase.New()
		' With no type name the prefix stays empty, so this constructor reads entries written
		' without a prefix.
		NewWorker(si, ctx)
	End Sub

	Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext, ByVal sBaseTypeName As String)
		MyBase.New()
		' The prefix must be set before NewWorker runs, because every Case label there is built
		' from it.
		sSerializationPrefix = sBaseTypeName & "+"
		NewWorker(si, ctx)
	End Sub

	Private Sub NewWorker(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		iObjectVersionBase = 0 ' Default to 0 - 'this' class added a version member in v1
		Dim sei As SerializationInfoEnumerator = si.GetEnumerator()
		While (sei.MoveNext())
			' Case labels are computed at run time from the prefix, so entries saved under a
			' different prefix match none of them and the fields keep their defaults.
			Select Case sei.Name
				Case sSerializationPrefix & "iObjectVersionBase"
					iObjectVersionBase = si.GetInt32(sSerializationPrefix & "iObjectVersionBase")
				Case sSerializationPrefix & "dCreateDate"
					dCreateDate = si.GetDateTime(sSerializationPrefix & "dCreateDate")
				Case sSerializationPrefix & "sDisplayName"
					sDisplayName = si.GetString(sSerializationPrefix & "sDisplayName")
				Case sSerializationPrefix & "dExpireDate"
					dExpireDate = si.GetDateTime(sSerializationPrefix & "dExpireDate")
				Case sSerializationPrefix & "sId"
					sId = si.GetString(sSerializationPrefix & "sId")
				Case sSerializationPrefix & "bIsCurrentVersion"
					bIsCurrentVersion = si.GetBoolean(sSerializationPrefix & "bIsCurrentVersion")
				Case sSerializationPrefix & "bIsSet"
					bIsSet = si.GetBoolean(sSerializationPrefix & "bIsSet")
				Case sSerializationPrefix & "sNextVersionId"
					sNextVersionId = si.GetString(sSerializationPrefix & "sNextVersionId")
				Case sSerializationPrefix & "sOwnerId"
					sOwnerId = si.GetString(sSerializationPrefix & "sOwnerId")
				Case sSerializationPrefix & "sPreviousVersionId"
					sPreviousVersionId = si.GetString(sSerializationPrefix & "sPreviousVersionId")
				Case sSerializationPrefix & "dReleaseDate"
					dReleaseDate = si.GetDateTime(sSerializationPrefix & "dReleaseDate")
				Case sSerializationPrefix & "sRevision"
					sRevision = si.GetString(sSerializationPrefix & "sRevision")
				Case sSerializationPrefix & "sSourceItemId"
					sSourceItemId = si.GetString(sSerializationPrefix & "sSourceItemId")
				Case sSerializationPrefix & "sSourceApplication"
					sSourceApplication = si.GetString(sSerializationPrefix & "sSourceApplication")
				Case sSerializationPrefix & "sSourceType"
					sSourceType = si.GetString(sSerializationPrefix & "sSourceType")
				Case sSerializationPrefix & "sStatus"
					sStatus = si.GetString(sSerializationPrefix & "sStatus")
				Case sSerializationPrefix & "sUnderChangeEntityId"
					sUnderChangeEntityId = si.GetString(sSerializationPrefix & "sUnderChangeEntityId")
				Case sSerializationPrefix & "sUnderChangeStatus"
					sUnderChangeStatus = si.GetString(sSerializationPrefix & "sUnderChangeStatus")
				Case sSerializationPrefix & "sVersion"
					sVersion = si.GetString(sSerializationPrefix & "sVersion")
				Case sSerializationPrefix & "sVersionControlType"
					sVersionControlType = si.GetString(sSerializationPrefix & "sVersionControlType")
				Case sSerializationPrefix & "sStatusDisplayName"
					sStatusDisplayName = si.GetString(sSerializationPrefix & "sStatusDisplayName")
				Case sSerializationPrefix & "sUnderChangeStatusDisplayName"
					sUnderChangeStatusDisplayName = si.GetString(sSerializationPrefix & "sUnderChangeStatusDisplayName")
			End Select
		End While
		NewHelper(si, ctx)
	End Sub

	' Serialization method.
	<SecurityPermission(SecurityAction.Demand, SerializationFormatter:=True)> _
	Public Overridable Overloads Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
		' Uses whatever prefix the field holds now, which is empty unless the three-argument
		' overload or constructor set it earlier on this instance.
		GetObjectDataWorker(si, ctx)
	End Sub

	Public Overridable Overloads Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext, ByVal sBaseTypeName As String)
		' The prefix is stored on the instance rather than used only for this call, so later calls
		' to the two-argument overload keep using it.
		sSerializationPrefix = sBaseTypeName & "+"
		GetObjectDataWorker(si, ctx)
	End Sub

	Private Sub GetObjectDataWorker(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		With si
			.AddValue(sSerializationPrefix & "iObjectVersionBase", iObjectVersionBase)
			' Dates are written as DateTime; an unset date goes out as the default value and comes
			' back unchanged, so it still shows as empty.
			.AddValue(sSerializationPrefix & "dCreateDate", dCreateDate)
			.AddValue(sSerializationPrefix & "sDisplayName", sDisplayName)
			.AddValue(sSerializationPrefix & "dExpireDate", dExpireDate)
			.AddValue(sSerializationPrefix & "sId", sId)
			.AddValue(sSerializationPrefix & "bIsCurrentVersion", bIsCurrentVersion)
			.AddValue(sSerializationPrefix & "bIsSet", bIsSet)
			.AddValue(sSerializationPrefix & "sNextVersionId", sNextVersionId)
			.AddValue(sSerializationPrefix & "sOwnerId", sOwnerId)
			.AddValue(sSerializationPrefix & "sPreviousVersionId", sPreviousVersionId)
			.AddValue(sSerializationPrefix & "dReleaseDate", dReleaseDate)
			.AddValue(sSerializationPrefix & "sRevision", sRevision)
			.AddValue(sSerializationPrefix & "sSourceItemId", sSourceItemId)
			.AddValue(sSerializationPrefix & "sSourceApplication", sSourceApplication)
			.AddValue(sSerializationPrefix & "sSourceType", sSourceType)
			.AddValue(sSerializationPrefix & "sStatus", sStatus)
			.AddValue(sSerializationPrefix & "sUnderChangeEntityId", sUnderChangeEntityId)
			.AddValue(sSerializationPrefix & "sUnderChangeStatus", sUnderChangeStatus)
			.AddValue(sSerializationPrefix & "sVersion", sVersion)
			.AddValue(sSerializationPrefix & "sVersionControlType", sVersionControlType)
			.AddValue(sSerializationPrefix & "sStatusDisplayName", sStatusDisplayName)
			.AddValue(sSerializationPrefix & "sUnderChangeStatusDisplayName", sUnderChangeStatusDisplayName)
		End With

		GetObjectDataHelper(si, ctx)
	End Sub

#End Region


	Public Property CreateDate() As String
		Get
			' Comparing with Nothing tests for Date's default value, which stands for not set.
			If dCreateDate = Nothing Then
				Return ""
			End If
			' Format "d" is the current culture's short-date pattern, so the text varies by
			' culture and any time of day held in the field is not shown.
			Return dCreateDate.ToString("d")
		End Get
		Set(ByVal Value As String)
			' IsDate accepts any string convertible to a date, and the implicit assignment then
			' converts it using the current culture. Any other input, including an empty string,
			' clears the date, so setting "" and reading back gives "".
			If IsDate(Value) Then
				dCreateDate = Value
			Else
				dCreateDate = Nothing
			End If
		End Set
	End Property

	Public Property DisplayName() As String
		Get
			Return sDisplayName
		End Get
		Set(ByVal Value As String)
			sDisplayName = Value
		End Set
	End Property

	Public Property ExpireDate() As String
		Get
			' Same rule as CreateDate: the default Date reads as an empty string.
			If dExpireDate = Nothing Then
				Return ""
			End If
			Return dExpireDate.ToString("d")
		End Get
		Set(ByVal Value As String)
			' Same rule as CreateDate: text that is not a date clears the field instead of raising
			' an error.
			If IsDate(Value) Then
				dExpireDate = Value
			Else
				dExpireDate = Nothing
			End If
		End Set
	End Property

	Public Property ID() As String
		Get
			Return sId
		End Get
		Set(ByVal Value As String)
			sId = Value
		End Set
	End Property

	Public Property IsCurrentVersion() As Boolean
		Get
			Return bIsCurrentVersion
		End Get
		Set(ByVal Value As Boolean)
			bIsCurrentVersion = Value
		End Set
	End Property

	Public Property IsSet() As Boolean
		Get
			Return bIsSet
		End Get
		Set(ByVal Value As Boolean)
			bIsSet = Value
		End Set
	End Property

	Public Property NextVersionId() As String
		Get
			Return sNextVersionId
		End Get
		Set(ByVal Value As String)
			sNextVersionId = Value
		End Set
	End Property

	Public Property OwnerId() As String
		Get
			Return sOwnerId
		End Get
		Set(ByVal Value As String)
			sOwnerId = Value
		End Set
	End Property

	Public Property PreviousVersionId() As String
		Get
			Return sPreviousVersionId
		End Get
		Set(ByVal Value As String)
			sPreviousVersionId = Value
		End Set
	End Property

	Public Property ReleaseDate() As String
		Get
			' Same rule as CreateDate: the default Date reads as an empty string.
			If dReleaseDate = Nothing Then
				Return ""
			End If
			Return dReleaseDate.ToString("d")
		End Get
		Set(ByVal Value As String)
			' Same rule as CreateDate: text that is not a date clears the field.
			If IsDate(Value) Then
				dReleaseDate = Value
			Else
				dReleaseDate = Nothing
			End If
		End Set
	End Property

	Public Property Revision() As String
		Get
			Return sRevision
		End Get
		Set(ByVal Value As String)
			sRevision = Value
		End Set
	End Property

	Public Property SourceItemId() As String
		Get
			Return sSourceItemId
		End Get
		Set(ByVal Value As String)
			sSourceItemId = Value
		End Set
	End Property

	Public Property SourceApplication() As String
		Get
			Return sSourceApplication
		End Get
		Set(ByVal Value As String)
			sSourceApplication = Value
		End Set
	End Property

	Public Property SourceType() As String
		Get
			Return sSourceType
		End Get
		Set(ByVal Value As String)
			sSourceType = Value
		End Set
	End Property

	Public Property Status() As String
		Get
			Return sStatus
		End Get
		Set(ByVal Value As String)
			sStatus = Value
		End Set
	End Property

	Public Property UnderChangeEntityId() As String
		Get
			Return sUnderChangeEntityId
		End Get
		Set(ByVal Value As String)
			sUnderChangeEntityId = Value
		End Set
	End Property

	Public Property UnderChangeStatus() As String
		Get
			Return sUnderChangeStatus
		End Get
		Set(ByVal Value As String)
			sUnderChangeStatus = Value
		End Set
	End Property

	Public Property Version() As String
		Get
			Return sVersion
		End Get
		Set(ByVal Value As String)
			sVersion = Value
		End Set
	End Property

	Public Property VersionControlType() As String
		Get
			Return sVersionControlType
		End Get
		Set(ByVal Value As String)
			sVersionControlType = Value
		End Set
	End Property

    ''' <summary>
    ''' Reports 0 for objects read from data that lacked the version entry, and 1 otherwise unless
    ''' the stream held another value.
    ''' </summary>
    Public ReadOnly Property ObjectVersionBase() As Integer
        Get
            Return iObjectVersionBase
        End Get
    End Property

	Public Property StatusDisplayName() As String
		Get
			Return sStatusDisplayName
		End Get
		Set(ByVal Value As String)
			sStatusDisplayName = Value
		End Set
	End Property

	Public Property UnderChangeStatusDisplayName() As String
		Get
			Return sUnderChangeStatusDisplayName
		End Get
		Set(ByVal Value As String)
			sUnderChangeStatusDisplayName = Value
		End Set
	End Property

	''' <summary>
	''' String conversion yields the display name, which is empty until set or read from a stream.
	''' </summary>
	Public Overrides Function ToString() As String
		Return Me.DisplayName
	End Function

End Class
