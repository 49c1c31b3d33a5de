Imports System
Imports System.Runtime.Serialization

''' ****************************************************************************
''' <summary>
''' class used to represent DORVODOR_LANLAREL_entity_role 
''' </summary>
''' <remarks>
''' </remarks>
''' ****************************************************************************
<Serializable()> Public Class DORVODOR_LANLAREL_EntityRole
  Implements ISerializable

#Region "Implementation of ISerializable interface..."
  '/* -----------------------------------------------------
  '/* New()
  '/* 
  '/* Purpose: deserializing constructor
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ----------------------------------------------------- */
  Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)

    '/* set the object version number when created (deserialized)
    iObjectVersion = 0

    '/* load the values that were serialized from the collection into the object
    Dim enumSerializationInfo As SerializationInfoEnumerator
    ' Enumerating the present names lets a stream that lacks some keys load. An absent key leaves
    ' its field at its default, where GetString would throw SerializationException. The version
    ' was just set to 0, so it stays 0 unless the stream holds "iObjectVersion".
    enumSerializationInfo = si.GetEnumerator()
    Do While enumSerializationInfo.MoveNext()
      Select Case enumSerializationInfo.Name
        Case "iObjectVersion" : iObjectVersion = si.GetInt32("iObjectVersion")
        Case "sCompanyName" : sCompanyName = si.GetString("sCompanyName")
        Case "sCompanyID" : sCompanyID = si.GetString("sCompanyID")
        Case "sDisplayName" : sDisplayName = si.GetString("sDisplayName")
        Case "sEntityRoleId" : sEntityRoleId = si.GetString("sEntityRoleId")
      End Select
    Loop

      '/* custom deserialization processing */
      NewHelper(si, ctx)
  End Sub

  '/* -----------------------------------------------------
  '/* GetObjectData()
  '/* 
  '/* Purpose: serialization method
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ----------------------------------------------------- */
  Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements ISerializable.GetObjectData
    '/* add values for serialization */
    With si
      ' Keys have no prefix and must match the Case labels in the deserializing constructor
      ' exactly. A renamed key is dropped on reading without error. Every call writes
      ' iObjectVersion, which is 1 for a role built in code.
      .AddValue("iObjectVersion", iObjectVersion)
      .AddValue("sCompanyName", sCompanyName)
      .AddValue("sCompanyID", sCompanyID)
      .AddValue("sDisplayName", sDisplayName)
      .AddValue("sEntityRoleId", sEntityRoleId)
    End With

    '/* custom serialization processing */
    GetObjectDataHelper(si, ctx)

  End Sub

  '/* -----------------------------------------------------
  '/* NewHelper()
  '/* 
  '/* Purpose: hook for custom deserialization actions
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ----------------------------------------------------- */
  Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub

  '/* -----------------------------------------------------
  '/* GetObjectDataHelper()
  '/* 
  '/* Purpose: hook for custom serialization actions
  '/* 
  '/* Arguments:
  '/* info       IN    serialization information collection
  '/* context    IN    source of serialization stream
  '/* ----------------------------------------------------- */
  Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
  End Sub
#End Region

#Region " Object property declarations "

  Public Sub New()
  End Sub

	Private sCompanyName As String = ""
  Public Property CompanyName() As String
    Get
      Return sCompanyName
    End Get
    Set(ByVal Value As String)
      sCompanyName = Value
    End Set
  End Property

	Private sCompanyID As String = ""
  Public Property CompanyID() As String
    Get
      Return sCompanyID
    End Get
    Set(ByVal Value As String)
      sCompanyID = Value
    End Set
  End Property

	Private sDisplayName As String = ""
  Public Property DisplayName() As String
    Get
      Return sDisplayName
    End Get
    Set(ByVal Value As String)
      sDisplayName = Value
    End Set
  End Property

	Private sEntityRoleId As String = ""
  Public Property EntityRoleId() As String
    Get
      Return sEntityRoleId
    End Get
    Set(ByVal Value As String)
      sEntityRoleId = Value
    End Set
  End Property

  ''' <summary>
  ''' 1 for a role built in code; 0 after deserializing a stream that has no version key.
  ''' </summary>
  Private iObjectVersion As Integer = 1
  Public ReadOnly Property ObjectVersion() As Integer
    Get
      Return iObjectVersion
    End Get
  End Property

#End Region

	Public Overrides Function ToString() As String
		Return Me.DisplayName
	End Function
End Class
