Imports System.Runtime.Serialization       'explicit to keep other enuym's from bleeding into namespace

<Serializable()> Public Class DORVODOR_LANLAREL_AttributeList_2
    Inherits System.Collections.ReadOnlyCollectionBase


    ''' <summary>
    ''' Add DORVODOR Attribute object to the collection 
    ''' </summary>
    ''' <param name="oRow">DORVODOR_LANLAREL_Attribute_2</param>
    ''' <remarks></remarks>
    Public Sub Add(ByVal oRow As DORVODOR_LANLAREL_Attribute_2)
        MyBase.InnerList.Add(oRow)
    End Sub

    ''' <summary>
    ''' Return True if List contains DORVODOR Attribute AttributeID
    ''' </summary>
    ''' <param name="sAttributeID">AttributeID</param>
    ''' <returns>True\False</returns>
    ''' <remarks></remarks>
    Public Default ReadOnly Property ContainsID(ByVal sAttributeID As String) As Boolean
        Get
            ' This is the default member, so list("x") returns a Boolean rather than an attribute;
            ' use Item to get the object. Both IDs are upper-cased, so neither may be Nothing.
            For Each sAttribute As DORVODOR_LANLAREL_Attribute_2 In MyBase.InnerList
                If sAttribute.ID.ToUpper = sAttributeID.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property

    ''' <summary>
    ''' Returns True is list contains Attribute by DisplayName
    ''' </summary>
    ''' <param name="sDisplayName">Display Name</param>
    ''' <returns>True\False</returns>
    ''' <remarks></remarks>
    Public ReadOnly Property ContainsDisplayName(ByVal sDisplayName As String) As Boolean
        Get
            For Each sAttribute As DORVODOR_LANLAREL_Attribute_2 In MyBase.InnerList
                ' Display names are compared the same way as IDs, ignoring case, and the first hit
                ' ends the search.
                If sAttribute.DisplayName.ToUpper = sDisplayName.ToUpper Then
                    Return True
                End If
            Next
            Return False
        End Get
    End Property


    ''' <summary>
    ''' Remove DORVODOR_LANLAREL_Attribute_2 from the list
    ''' </summary>
    ''' <param name="oRow">DORVODOR_LANLAREL_Attribute_2</param>
    ''' <remarks></remarks>
    Public Sub Remove(ByVal oRow As DORVODOR_LANLAREL_Attribute_2)
        MyBase.InnerList.Remove(oRow)
    End Sub

    ''' <summary>
    ''' Remove DORVODOR_LANLAREL_Attribute_2 from the list
    ''' </summary>
    ''' <param name="iIndex">index</param>
    ''' <remarks></remarks>
    Public Sub Remove(ByVal iIndex As Integer)
        ' Zero-based, unlike Row, so Remove(0) removes what Row(1) returns.
        MyBase.InnerList.RemoveAt(iIndex)
    End Sub

    ''' <summary>
    ''' Return DORVODOR_LANLAREL_Attribute_2 from the list
    ''' </summary>
    ''' <param name="iIndex">index</param>
    ''' <remarks></remarks>
    Public ReadOnly Property Row(ByVal iIndex As Integer) As DORVODOR_LANLAREL_Attribute_2
        Get
            ' One-based and not the default member here: Row(1) is the first item, and Row(0)
            ' throws.
            Row = CType(MyBase.InnerList.Item(iIndex - 1), DORVODOR_LANLAREL_Attribute_2)
        End Get
    End Property

    ''' <summary>
    ''' Return DORVODOR_LANLAREL_Attribute_2 from the list
    ''' </summary>
    ''' <param name="sAttributeID">Attribute ID</param>
    ''' <remarks></remarks>
    Public ReadOnly Property Item(ByVal sAttributeID As String) As DORVODOR_LANLAREL_Attribute_2
        Get
            For Each sAttribute As DORVODOR_LANLAREL_Attribute_2 In MyBase.InnerList
                If sAttribute.ID.ToUpper = sAttributeID.ToUpper Then
                    Return sAttribute
                End If
            Next
            ' A miss returns a new empty attribute that is not in the list. ContainsID tells a
            ' miss from a real entry.
            Return New DORVODOR_LANLAREL_Attribute_2
        End Get
    End Property

    ''' <summary>
    ''' Clear AttributeList
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub ClearAll()
        MyBase.InnerList.Clear()
    End Sub

End Class
