' Holds one format record (identifiers, display text, status, SKU and an orderable flag) plus
' three owned lists, and carries it through .NET custom serialization. GetObjectData writes each
' field under its own field name, and the protected constructor reads those same names back, so
' the two must be edited together. Reading matches entries by name rather than position. A stream
' missing an entry leaves that field at its initializer default, and unknown entries are skipped.
' The two empty helper methods run last in each direction as hooks for extra work.
Option Explicit On 

Imports System
Imports System.Runtime.Serialization
Imports System.Security.Permissions

<Serializable()> _
Public Class DORVODOR_LANLAREL_Format
    Implements ISerializable


    ''' <summary>
    ''' Objects built in code carry 1 here. The deserialization constructor first resets it to 0, so
    ''' data saved without this entry reports version 0 through ObjectVersion.
    ''' </summary>
    Dim iObjectVersion As Integer = 1
	''' <summary>
	''' The lists are created up front so a new object never exposes Nothing here. The
	''' deserialization constructor also relies on these instances to supply the target type passed
	''' to GetValue.
	''' </summary>
	Public Attributes As New DORVODOR_LANLAREL_AttributeList
	Public Components As New DORVODOR_LANLAREL_ComponentList
	Public xRefComponents As New DORVODOR_LANLAREL_xRefComponentList

	Private sCategoryID As String = ""
	Private sDescription As String = ""
	Private sDisplayName As String = ""
	Private sFormatTypeID As String = ""
	Private sFormatTypeName As String = ""
	Private sID As String = ""
	Private bOrderable As Boolean = False
	Private sSKU As String = ""
	Private sStatus As String = ""

	Private sStatusDisplayName As String = ""

	' -----[ SERIALIZATION CODE: EDIT WITH CAUTION ]-----------

#Region "[ CODE GENERATED SERIALIZATION - DO NOT MODIFY BELOW THIS LINE ]"

	''' <summary>
	''' Empty hook called after every entry has been read, so code placed here sees fully restored
	''' fields.
	''' </summary>
	Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
	End Sub

	''' <summary>
	''' Empty hook called after all standard entries have been added, so anything it adds follows
	''' them.
	''' </summary>
	Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
	End Sub

	' New object.
	Public Sub New()
		MyBase.New()
	End Sub

	' Deserialization ctor.
	Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
		' In VB, field initializers run right after MyBase.New, so by the loop below the lists
		' already hold instances and their GetType calls succeed.
		MyBase.New()
		iObjectVersion = 0 ' Default to 0 - 'this' class added a version member in v1
		Dim sei As SerializationInfoEnumerator = si.GetEnumerator()
		' Walking the entries and switching on each name makes entry order irrelevant and
		' tolerates absent entries; each matched name is then fetched again by key.
		While (sei.MoveNext())
			Select Case sei.Name
				Case "iObjectVersion"
					iObjectVersion = si.GetInt32("iObjectVersion")
				Case "Attributes"
					' The stored list replaces the default one created by the initializer, and
					' CType throws if the stored object is not of the declared list type.
					Attributes = CType(si.GetValue("Attributes", Attributes.GetType()), DORVODOR_LANLAREL_AttributeList)
				Case "Components"
					Components = CType(si.GetValue("Components", Components.GetType()), DORVODOR_LANLAREL_ComponentList)
				Case "xRefComponents"
					xRefComponents = CType(si.GetValue("xRefComponents", xRefComponents.GetType()), DORVODOR_LANLAREL_xRefComponentList)
				Case "sCategoryID"
					sCategoryID = si.GetString("sCategoryID")
				Case "sDescription"
					sDescription = si.GetString("sDescription")
				Case "sDisplayName"
					sDisplayName = si.GetString("sDisplayName")
				Case "sFormatTypeID"
					sFormatTypeID = si.GetString("sFormatTypeID")
				Case "sFormatTypeName"
					sFormatTypeName = si.GetString("sFormatTypeName")
				Case "sID"
					sID = si.GetString("sID")
				Case "bOrderable"
					bOrderable = si.GetBoolean("bOrderable")
				Case "sSKU"
					sSKU = si.GetString("sSKU")
				Case "sStatus"
					sStatus = si.GetString("sStatus")
				Case "sStatusDisplayName"
					sStatusDisplayName = si.GetString("sStatusDisplayName")
			End Select
		End While
		NewHelper(si, ctx)
	End Sub

	' Serialization method.
	Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
		With si
			.AddValue("iObjectVersion", iObjectVersion)
			' Lists are written with their runtime type, so a subclass instance is recorded as
			' that subclass.
			.AddValue("Attributes", Attributes, Attributes.GetType())
			.AddValue("Components", Components, Components.GetType())
			.AddValue("xRefComponents", xRefComponents, xRefComponents.GetType())
			.AddValue("sCategoryID", sCategoryID)
			.AddValue("sDescription", sDescription)
			.AddValue("sDisplayName", sDisplayName)
			.AddValue("sFormatTypeID", sFormatTypeID)
			.AddValue("sFormatTypeName", sFormatTypeName)
			.AddValue("sID", sID)
			.AddValue("bOrderable", bOrderable)
			.AddValue("sSKU", sSKU)
			.AddValue("sStatus", sStatus)
			.AddValue("sStatusDisplayName", sStatusDisplayName)
		End With
		GetObjectDataHelper(si, ctx)
	End Sub

#End Region


	Public Property CategoryID() As String
		Get
			Return sCategoryID
		End Get
		Set(ByVal Value As String)
			sCategoryID = Value
		End Set
	End Property

	Public Property Description() As String
		Get
			Return sDescription
		End Get
		Set(ByVal Value As String)
			sDescription = Value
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

	Public Property FormatTypeID() As String
		Get
			Return sFormatTypeID
		End Get
		Set(ByVal Value As String)
			sFormatTypeID = Value
		End Set
	End Property

	Public Property FormatTypeName() As String
		Get
			Return sFormatTypeName
		End Get
		Set(ByVal Value As String)
			sFormatTypeName = Value
		End Set
	End Property

	Public Property ID() As String
		Get
			Return sID
		End Get
		Set(ByVal Value As String)
			sID = Value
		End Set
	End Property

	Public Property Orderable() As Boolean
		Get
			Return bOrderable
		End Get
		Set(ByVal Value As Boolean)
			bOrderable = Value
		End Set
	End Property

	Public Property SKU() As String
		Get
			Return sSKU
		End Get
		Set(ByVal Value As String)
			sSKU = Value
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

    Public ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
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

	''' <summary>
	''' String conversion of the object yields its display name, which is empty until set or read
	''' from a stream.
	''' </summary>
	Public Overrides Function ToString() As String
		Return Me.DisplayName
	End Function

End Class
