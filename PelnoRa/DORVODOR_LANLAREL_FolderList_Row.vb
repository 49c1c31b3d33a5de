' Holds one folder record of strings and three dates and serializes it by hand under plain
' field-named keys. The dates are kept as Date values but exposed as strings: an unset date reads
' as "", and text that is not a date clears the value. Reading walks only the entries present, so
' data missing any key still loads with defaults.
Option Strict On
Option Explicit On 

Imports System.Runtime.Serialization

<Serializable()> Public Class DORVODOR_LANLAREL_FolderList_Row
    Implements System.Runtime.Serialization.ISerializable

#Region "Serialization"

    Private Sub NewHelper(ByVal si As SerializationInfo, _
                          ByVal ctx As StreamingContext)
    End Sub
    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, _
                                    ByVal ctx As StreamingContext)
    End Sub

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' The formatter calls this constructor through ISerializable. It visits the stored entries
    ''' instead of requesting each key, because requesting an absent key throws; absent fields keep
    ''' their declared defaults and unknown entries are skipped.
    ''' </summary>
    Protected Sub New(ByVal si As SerializationInfo, _
                      ByVal ctx As StreamingContext)
        ' Objects built in code start at 1. Resetting to 0 here means data written without this
        ' entry reads back as 0, which ObjectVersion exposes.
        iObjectVersion = 0
        Dim se As SerializationInfoEnumerator = si.GetEnumerator
        While se.MoveNext
            Select Case se.Name
                Case "iObjectVersion"
                    iObjectVersion = si.GetInt32("iObjectVersion")
                Case "sID"
                    sID = si.GetString("sID")
                Case "sStatus"
                    sStatus = si.GetString("sStatus")
                Case "sDisplay_Name"
                    sDisplay_Name = si.GetString("sDisplay_Name")
                Case "dCreate_Date"
                    dCreate_Date = si.GetDateTime("dCreate_Date")
                Case "dRelease_Date"
                    dRelease_Date = si.GetDateTime("dRelease_Date")
                Case "dExpire_Date"
                    dExpire_Date = si.GetDateTime("dExpire_Date")
                Case "sVersion_Control_Type"
                    sVersion_Control_Type = si.GetString("sVersion_Control_Type")
                Case "sContent_Change_Style"
                    sContent_Change_Style = si.GetString("sContent_Change_Style")
                Case "sPrevious_Version"
                    sPrevious_Version = si.GetString("sPrevious_Version")
                Case "sNext_Version"
                    sNext_Version = si.GetString("sNext_Version")
                Case "sVersion"
                    sVersion = si.GetString("sVersion")
                Case "sRevision"
                    sRevision = si.GetString("sRevision")
                Case "sProduct_ID"
                    sProduct_ID = si.GetString("sProduct_ID")
                Case "sDisplay_Order"
                    sDisplay_Order = si.GetString("sDisplay_Order")
                Case "sItem_ID"
                    sItem_ID = si.GetString("sItem_ID")
            End Select
        End While
        NewHelper(si, ctx)
    End Sub

    ''' <summary>
    ''' Overridable so a subclass can add its own entries. Every key here must match a case in the
    ''' constructor above, or that value is dropped silently on reading.
    ''' </summary>
    Public Overridable Sub GetObjectData(ByVal si As SerializationInfo, _
                                         ByVal ctx As StreamingContext) _
                                   Implements ISerializable.GetObjectData

        With si
            .AddValue("iObjectVersion", iObjectVersion)

            .AddValue("sID", sID)
            .AddValue("sStatus", sStatus)
            .AddValue("sDisplay_Name", sDisplay_Name)
            ' All three dates are written even when unset, as Date's default value, which reads
            ' back as unset.
            .AddValue("dCreate_Date", dCreate_Date)
            .AddValue("dRelease_Date", dRelease_Date)
            .AddValue("dExpire_Date", dExpire_Date)
            .AddValue("sVersion_Control_Type", sVersion_Control_Type)
            .AddValue("sContent_Change_Style", sContent_Change_Style)
            .AddValue("sPrevious_Version", sPrevious_Version)
            .AddValue("sNext_Version", sNext_Version)
            .AddValue("sVersion", sVersion)
            .AddValue("sRevision", sRevision)
            .AddValue("sProduct_ID", sProduct_ID)
            .AddValue("sDisplay_Order", sDisplay_Order)
            .AddValue("sItem_ID", sItem_ID)

        End With
        GetObjectDataHelper(si, ctx)
    End Sub

#End Region

    Private iObjectVersion As Integer = 1
    Private sID As String = ""
    Private sStatus As String = ""
    Private sDisplay_Name As String = ""
    ''' <summary>
    ''' Nothing for a Date is its default value, midnight on 1 January of year 1. The date
    ''' properties treat that value as "no date".
    ''' </summary>
    Private dCreate_Date As Date = Nothing
    Private dRelease_Date As Date = Nothing
    Private dExpire_Date As Date = Nothing
    Private sVersion_Control_Type As String = ""
    Private sContent_Change_Style As String = ""
    Private sPrevious_Version As String = ""
    Private sNext_Version As String = ""
    Private sVersion As String = ""
    Private sRevision As String = ""
    Private sProduct_ID As String = ""
    Private sDisplay_Order As String = ""
    Private sItem_ID As String = ""

    Property ID() As String
        Get
            Return (sID)
        End Get
        Set(ByVal Value As String)
            sID = Value
        End Set
    End Property
    Property Status() As String
        Get
            Return (sStatus)
        End Get
        Set(ByVal Value As String)
            sStatus = Value
        End Set
    End Property
    Property Display_Name() As String
        Get
            Return (sDisplay_Name)
        End Get
        Set(ByVal Value As String)
            sDisplay_Name = Value
        End Set
    End Property
    ''' <summary>
    ''' Returns "" for the default date; otherwise the short date pattern of the current culture.
    ''' Any time of day is left out of the string but kept in the field and in serialized data.
    ''' </summary>
    Property Create_Date() As String
        Get
            If dCreate_Date = Nothing Then
                Return ""
            End If
            Return dCreate_Date.ToString("d")
        End Get
        Set(ByVal Value As String)
            ' IsDate and CDate follow the current culture, so the same text may parse to different
            ' dates on different machines. Empty or unparseable text stores the default date,
            ' which the getter then reports as "".
            If IsDate(Value) Then
                dCreate_Date = CDate(Value)
            Else
                dCreate_Date = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same unset and parsing rules as Create_Date.
    ''' </summary>
    Property Release_Date() As String
        Get
            If dRelease_Date = Nothing Then
                Return ""
            End If
            Return dRelease_Date.ToString("d")
        End Get
        Set(ByVal Value As String)
            If IsDate(Value) Then
                dRelease_Date = CDate(Value)
            Else
                dRelease_Date = Nothing
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same unset and parsing rules as Create_Date.
    ''' </summary>
    Property Expire_Date() As String
        Get
            If dExpire_Date = Nothing Then
                Return ""
            End If
            Return dExpire_Date.ToString("d")
        End Get
        Set(ByVal Value As String)
            If IsDate(Value) Then
                dExpire_Date = CDate(Value)
            Else
                dExpire_Date = Nothing
            End If
        End Set
    End Property
    Property Version_Control_Type() As String
        Get
            Return (sVersion_Control_Type)
        End Get
        Set(ByVal Value As String)
            sVersion_Control_Type = Value
        End Set
    End Property
    Property Content_Change_Style() As String
        Get
            Return (sContent_Change_Style)
        End Get
        Set(ByVal Value As String)
            sContent_Change_Style = Value
        End Set
    End Property
    Property Previous_Version() As String
        Get
            Return (sPrevious_Version)
        End Get
        Set(ByVal Value As String)
            sPrevious_Version = Value
        End Set
    End Property
    Property Next_Version() As String
        Get
            Return (sNext_Version)
        End Get
        Set(ByVal Value As String)
            sNext_Version = Value
        End Set
    End Property
    Property Version() As String
        Get
            Return (sVersion)
        End Get
        Set(ByVal Value As String)
            sVersion = Value
        End Set
    End Property
    Property Revision() As String
        Get
            Return (sRevision)
        End Get
        Set(ByVal Value As String)
            sRevision = Value
        End Set
    End Property
    Property Product_ID() As String
        Get
            Return (sProduct_ID)
        End Get
        Set(ByVal Value As String)
            sProduct_ID = Value
        End Set
    End Property
    Property Display_Order() As String
        Get
            Return (sDisplay_Order)
        End Get
        Set(ByVal Value As String)
            sDisplay_Order = Value
        End Set
    End Property
    Property Item_ID() As String
        Get
            Return (sItem_ID)
        End Get
        Set(ByVal Value As String)
            sItem_ID = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads 1 for a new instance. After deserialization it holds the stored value, or 0 when no
    ''' such entry was present.
    ''' </summary>
    ReadOnly Property ObjectVersion() As Integer
        Get
            Return iObjectVersion
        End Get
    End Property

End Class
