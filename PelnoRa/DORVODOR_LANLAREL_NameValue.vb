' Stores a name paired with a value, and provides a collection of such pairs keyed by name. Each
' pair saves a version number plus Name and Value under fixed entry names and restores only the
' names it finds, calling empty helpers after each pass. The collection's Add builds a pair from
' two strings. Contains, the default property, and Item compare names in upper case and stop at
' the first match. Row counts from 1, while Remove by index counts from 0.
Imports System.Runtime.Serialization
<Serializable()> _
Public Class DORVODOR_LANLAREL_NameValue : Implements ISerializable

    ''' <summary>
    ''' Starts at 1. The deserializing constructor sets it to 0 before reading, so a stream with no
    ''' version entry reports 0.
    ''' </summary>
    Private iObjectVersion As Integer = 1
    '<version 1>
    Private sName As String = ""
    Private sValue As String = ""
    '~Method below NOT generated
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
    ''' Entries are matched by name, so their order in the stream does not matter; missing ones
    ''' leave the field as "".
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'Assume the object's Version is 0
        Me.iObjectVersion = 0

        Dim sEntry As SerializationEntry
        For Each sEntry In si
            Select Case sEntry.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sName"
                    sName = si.GetString("sName")
                Case "sValue"
                    sValue = si.GetString("sValue")
            End Select
        Next
        '~Method call below NOT generated, value is from AddNewHelper()
        NewHelper(si, ctx)
    End Sub
    ''' <summary>
    ''' Writes three entries; renaming any of them here without renaming the matching Case label
    ''' loses that field on restore.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        With si
            .AddValue("iObjectVersion", Me.iObjectVersion)
            .AddValue("sName", sName)
            .AddValue("sValue", sValue)
        End With
        '~Method call below NOT generated, value is from AddNewHelper()
        GetObjectDataHelper(si, ctx)
    End Sub

    Public Property Name() As String
        Get
            Name = sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property

    ''' <summary>
    ''' Inside the setter, the parameter named Value hides the property, so the assignment below
    ''' stores the argument. In the getter, Value = sValue sets the return value.
    ''' </summary>
    Public Property Value() As String
        Get
            Value = sValue
        End Get
        Set(ByVal Value As String)
            sValue = Value
        End Set
    End Property

    Public ReadOnly Property ObjectVersion() As Integer
        Get
            ObjectVersion = iObjectVersion
        End Get
    End Property
    ''' <summary>
    ''' With Name "Color" and Value "Red" the result is "Color : Red".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return sName & " : " & sValue
    End Function

End Class
''' <summary>
''' Unlike the ID-keyed collections, every lookup here matches on Name.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_NameValueCollection : Inherits System.Collections.ReadOnlyCollectionBase

    ''' <summary>
    ''' Duplicate names are not checked. Both rows are kept, and Contains and Item only ever see the
    ''' one added first.
    ''' </summary>
    Public Sub Add(ByVal sName As String, ByVal sValue As String)
        Dim oNewRow As New DORVODOR_LANLAREL_NameValue
        oNewRow.Name = sName
        oNewRow.Value = sValue
        InnerList.Add(oNewRow)
    End Sub
    ''' <summary>
    ''' Default property: pairs("color") is True when a row is named "Color". The argument must not
    ''' be Nothing.
    ''' </summary>
    Default Public ReadOnly Property Contains(ByVal sName As String) As Boolean
        Get
            Dim Row As DORVODOR_LANLAREL_NameValue
            For Each Row In InnerList
                If Row.Name.ToUpper = sName.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    Public Overloads Sub Remove(ByVal oRow As DORVODOR_LANLAREL_NameValue)
        InnerList.Remove(oRow)
    End Sub
    Public Overloads Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub
    ''' <summary>
    ''' Row(1) returns InnerList(0) and Row(0) throws, while Remove(0) removes the first row.
    ''' </summary>
    Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_NameValue
        Get
            Return CType(InnerList(iIndex - 1), DORVODOR_LANLAREL_NameValue)
        End Get
    End Property


    ''' <summary>
    ''' A miss returns a new pair with Name and Value "", which is not added, so reading
    ''' Item(x).Value for an absent name gives "".
    ''' </summary>
    Public ReadOnly Property Item(ByVal sName As String) As DORVODOR_LANLAREL_NameValue
        Get
            Dim oReturnRow As DORVODOR_LANLAREL_NameValue
            Dim Row As DORVODOR_LANLAREL_NameValue
            For Each Row In InnerList
                If Row.Name.ToUpper = sName.ToUpper Then
                    oReturnRow = Row
                    Return oReturnRow
                End If
            Next
            Return New DORVODOR_LANLAREL_NameValue
        End Get
    End Property
    ''' <summary>
    ''' Empties InnerList. Rows already handed out through Row or Item remain valid objects.
    ''' </summary>
    Public Sub ClearAll()
        InnerList.Clear()
    End Sub

End Class
