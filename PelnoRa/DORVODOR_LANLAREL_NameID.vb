' Stores a name paired with an ID, and provides a collection of such pairs. Each pair saves and
' restores itself by name: a version number plus ID and Name, with empty helpers called after each
' pass. The collection's Add builds a pair from two strings. Its lookups compare IDs in upper case
' and return the first match, and the default property is a Boolean Contains. Row counts from 1,
' while Remove by index counts from 0.
Imports System.Runtime.Serialization
<Serializable()> _
Public Class DORVODOR_LANLAREL_NameID : Implements ISerializable

    ''' <summary>
    ''' 1 for a new instance, or 0 after deserializing a stream that has no version entry.
    ''' </summary>
    Private iObjectVersion As Integer = 1
    '<version 1>
    Private sID As String = ""
    Private sName As String = ""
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
    ''' Reads only the entries present; an absent "sID" or "sName" leaves that field as "".
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        'Assume the object's Version is 0
        Me.iObjectVersion = 0

        Dim sEntry As SerializationEntry
        For Each sEntry In si
            Select Case sEntry.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sID"
                    sID = si.GetString("sID")
                Case "sName"
                    sName = si.GetString("sName")
            End Select
        Next
        '~Method call below NOT generated, value is from AddNewHelper()
        NewHelper(si, ctx)
    End Sub
    ''' <summary>
    ''' The entry names written here must match the Case labels in the constructor above for a round
    ''' trip to restore them.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext) Implements System.Runtime.Serialization.ISerializable.GetObjectData
        With si
            .AddValue("iObjectVersion", Me.iObjectVersion)
            .AddValue("sID", sID)
            .AddValue("sName", sName)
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

    Public Property Name() As String
        Get
            Name = sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property
    Public ReadOnly Property ObjectVersion() As Integer
        Get
            ObjectVersion = iObjectVersion
        End Get
    End Property


    ''' <summary>
    ''' With Name "North" and ID "7" the result is "North : 7"; with both empty it is " : ".
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Name & " : " & ID
    End Function

End Class

''' <summary>
''' Each row is created inside Add, so callers never construct a NameID themselves to fill it.
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_NameIdCollection : Inherits System.Collections.ReadOnlyCollectionBase

    ''' <summary>
    ''' Takes the name first and the ID second. Duplicate IDs are not checked, so both rows are kept
    ''' and the ID lookups below only ever find the earlier one.
    ''' </summary>
    Public Sub Add(ByVal sName As String, ByVal sID As String)
        Dim oNewRow As New DORVODOR_LANLAREL_NameID
        oNewRow.Name = sName
        oNewRow.ID = sID
        InnerList.Add(oNewRow)
    End Sub
    ''' <summary>
    ''' Default property: names("7") returns True when any row's ID equals "7" ignoring case. The
    ''' argument must not be Nothing.
    ''' </summary>
    Default Public ReadOnly Property Contains(ByVal sID As String) As Boolean
        Get
            Dim Row As DORVODOR_LANLAREL_NameID
            For Each Row In InnerList
                If Row.ID.ToUpper = sID.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property
    Public Overloads Sub Remove(ByVal oRow As DORVODOR_LANLAREL_NameID)
        InnerList.Remove(oRow)
    End Sub
    Public Overloads Sub Remove(ByVal iIndex As Integer)
        InnerList.RemoveAt(iIndex)
    End Sub
    ''' <summary>
    ''' Row(1) returns InnerList(0); Remove(0) removes that same row.
    ''' </summary>
    Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_NameID
        Get
            Return CType(InnerList(iIndex - 1), DORVODOR_LANLAREL_NameID)
        End Get
    End Property

    ''' <summary>
    ''' When no ID matches, this returns a new NameID whose Name and ID are both "", and does not
    ''' add it to the collection.
    ''' </summary>
    Public ReadOnly Property Item(ByVal sID As String) As DORVODOR_LANLAREL_NameID
        Get
            Dim oReturnRow As DORVODOR_LANLAREL_NameID
            Dim Row As DORVODOR_LANLAREL_NameID
            For Each Row In InnerList
                If Row.ID.ToUpper = sID.ToUpper Then
                    oReturnRow = Row
                    Return oReturnRow
                End If
            Next
            Return New DORVODOR_LANLAREL_NameID
        End Get
    End Property
    Public Sub ClearAll()
        InnerList.Clear()
    End Sub

End Class
