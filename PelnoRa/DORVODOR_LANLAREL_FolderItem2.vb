' Serializes in layers, with the base always first. On writing, GetObjectDataWorker has the folder
' item write its entries, then adds this class's nine entries under the prefix held in
' sSerializationPrefix. On reading, the base constructor reads its entries, and then NewWorker
' scans all entries for this class's keys. The prefix must be the same on both sides, or entries
' are written under one name and looked for under another.
Option Strict On

Imports System
Imports System.Data
Imports System.Runtime.Serialization
Imports System.Security.Permissions

''' <summary>
''' Adds format references, name and number on top of the folder item. Its own keys use its own
''' prefix, while the folder item's keys use "DORVODOR_LANLAREL_FolderItem+".
''' </summary>
<Serializable()> _
Public Class DORVODOR_LANLAREL_FolderItem2
    Inherits DORVODOR_LANLAREL_FolderItem
    ' Contructors/destructors region
#Region "Constructors/destructors"


    ''' <summary>
    ''' Runs at the end of NewWorker, after all of this class's fields are read, and does nothing.
    ''' </summary>
    Private Sub NewHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    End Sub

    ''' <summary>
    ''' Runs last in GetObjectDataWorker and writes nothing.
    ''' </summary>
    Private Sub GetObjectDataHelper(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
    End Sub

    ' Default constructor.
    Public Sub New()
        MyBase.New()
    End Sub

    ' Constructor used for de-serialization.
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        ' This fixed name becomes the base class's key prefix. It must equal the string
        ' GetObjectDataWorker passes to MyBase.GetObjectData, or the base finds none of its
        ' entries.
        MyBase.New(si, ctx, "DORVODOR_LANLAREL_FolderItem")

        ' The prefix is still "" here, so keys such as "sName" are read unprefixed, matching what
        ' the two-argument GetObjectData writes while the prefix is "".
        NewWorker(si, ctx)
    End Sub

    ' Overload to be used by derived classes, pass along supplied type name
    Protected Sub New(ByVal si As SerializationInfo, ByVal ctx As StreamingContext, ByVal sBaseTypeName As String)
        ' Call base class's constructor
        MyBase.New(si, ctx, "DORVODOR_LANLAREL_FolderItem")

        ' Set after the base constructor returns and before NewWorker, which builds every key from
        ' it; a type name T gives keys such as "T+sNumber".
        sSerializationPrefix = sBaseTypeName + "+"

        ' Enumerate through the items serialized to data store, inspecting each one
        NewWorker(si, ctx)
    End Sub

    Private Sub NewWorker(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)
        ' Starting at 0 lets a stream without this entry read as version 0, distinct from the 1 of
        ' objects made in code.
        iObjectVersionDerived2 = 0
        Dim siE As SerializationInfoEnumerator = si.GetEnumerator


        ' Every entry is visited, including those written by the base classes; only this class's
        ' prefixed names match, and a missing entry leaves its field at "".
        While (siE.MoveNext)
            Dim sEntryName As String = siE.Name
            Select Case sEntryName
                ' Case values are computed at run time from the prefix, which is why the prefix
                ' must be assigned before this loop.
                Case sSerializationPrefix + "iObjectVersionDerived2"
                    iObjectVersionDerived2 = si.GetInt32(sSerializationPrefix + "iObjectVersionDerived2")

                Case sSerializationPrefix + "sDefaultDesignFormatID"
                    sDefaultDesignFormatID = si.GetString(sSerializationPrefix + "sDefaultDesignFormatID")

                Case sSerializationPrefix + "sDefaultElectronicFormatID"
                    sDefaultElectronicFormatID = si.GetString(sSerializationPrefix + "sDefaultElectronicFormatID")

                Case sSerializationPrefix + "sDefaultHalfSizeFormatID"
                    sDefaultHalfSizeFormatID = si.GetString(sSerializationPrefix + "sDefaultHalfSizeFormatID")

                Case sSerializationPrefix + "sDefaultMarkupFormatID"
                    sDefaultMarkupFormatID = si.GetString(sSerializationPrefix + "sDefaultMarkupFormatID")

                Case sSerializationPrefix + "sDefaultPrintableFormatID"
                    sDefaultPrintableFormatID = si.GetString(sSerializationPrefix + "sDefaultPrintableFormatID")

                Case sSerializationPrefix + "sDefaultViewableFormatID"
                    sDefaultViewableFormatID = si.GetString(sSerializationPrefix + "sDefaultViewableFormatID")

                Case sSerializationPrefix + "sDefaultThumbnailFileID"
                    sDefaultThumbnailFileID = si.GetString(sSerializationPrefix + "sDefaultThumbnailFileID")

                Case sSerializationPrefix + "sName"
                    sName = si.GetString(sSerializationPrefix + "sName")

                Case sSerializationPrefix + "sNumber"
                    sNumber = si.GetString(sSerializationPrefix + "sNumber")


            End Select
        End While

        ' May be more robust to bring si and ctx into this helper function and extract values directly,
        ' in lieu of a siE.Name test, and a series of If-Then statements.
        ' But, calling the helper through the constructor is an elegant way to reuse code. For now. 
        NewHelper(si, ctx)
    End Sub

    ''' <summary>
    ''' Under code access security, callers must hold the serialization-formatter permission before
    ''' anything is written.
    ''' </summary>
    <SecurityPermissionAttribute(SecurityAction.Demand, SerializationFormatter:=True)> _
    Public Overrides Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)                                                                        'highly customized, stores only what is needed/wanted
        ' Writes this class's keys with whatever prefix the instance holds, which is "" unless a
        ' three-argument call or a subclass constructor set it.
        GetObjectDataWorker(si, ctx)
    End Sub

    Public Overloads Overrides Sub GetObjectData(ByVal si As SerializationInfo, ByVal ctx As StreamingContext, ByVal sBaseTypeName As String)
        ' The prefix stays on the instance, so a later call through the two-argument overload
        ' writes with it too.
        sSerializationPrefix = sBaseTypeName + "+"
        GetObjectDataWorker(si, ctx)
    End Sub

    ''' <summary>
    ''' With an empty prefix, this class's names share the key space with the unprefixed
    ''' "ParentInfo" and "ParentFolders" written by the base, and AddValue throws on a repeated
    ''' name, so a new field must not reuse one.
    ''' </summary>
    Private Sub GetObjectDataWorker(ByVal si As SerializationInfo, ByVal ctx As StreamingContext)

        ' Call base class virtual member
        MyBase.GetObjectData(si, ctx, "DORVODOR_LANLAREL_FolderItem")

        ' PARAM1 is name of property
        ' PARAM3 is type of property

        With si
            ' Writes the current value, so an object read from a stream without this entry writes
            ' 0 back.
            .AddValue(sSerializationPrefix + "iObjectVersionDerived2", iObjectVersionDerived2)

            .AddValue(sSerializationPrefix + "sDefaultDesignFormatID", sDefaultDesignFormatID)
            .AddValue(sSerializationPrefix + "sDefaultElectronicFormatID", sDefaultElectronicFormatID)
            .AddValue(sSerializationPrefix + "sDefaultHalfSizeFormatID", sDefaultHalfSizeFormatID)
            .AddValue(sSerializationPrefix + "sDefaultMarkupFormatID", sDefaultMarkupFormatID)
            .AddValue(sSerializationPrefix + "sDefaultPrintableFormatID", sDefaultPrintableFormatID)
            .AddValue(sSerializationPrefix + "sDefaultViewableFormatID", sDefaultViewableFormatID)
            .AddValue(sSerializationPrefix + "sDefaultThumbnailFileID", sDefaultThumbnailFileID)
            .AddValue(sSerializationPrefix + "sName", sName)
            .AddValue(sSerializationPrefix + "sNumber", sNumber)

        End With

        ' Now, let's call our GetObjectData helper function
        GetObjectDataHelper(si, ctx)

    End Sub
#End Region


    ' derived object Properties (fields or instance variables)
    ' NOT wrapped by base object properties


    '
    ' ObjectVersion
    '
    Private iObjectVersionDerived2 As Integer = 1
    ' Current version of this object.
    Public ReadOnly Property ObjectVersionDerived2() As Integer
        Get
            Return iObjectVersionDerived2
        End Get
    End Property

    ''' <summary>
    ''' Private to this class and separate from the base class's field of the same name, so each
    ''' level keeps its own prefix.
    ''' </summary>
    Private sSerializationPrefix As String = ""

    Private sDefaultDesignFormatID As String = ""
    Public Property DefaultDesignFormatID() As String
        Get
            Return sDefaultDesignFormatID
        End Get
        Set(ByVal Value As String)
            sDefaultDesignFormatID = Value
        End Set
    End Property

    Private sDefaultElectronicFormatID As String = ""
    Public Property DefaultElectronicFormatID() As String
        Get
            Return sDefaultElectronicFormatID
        End Get
        Set(ByVal Value As String)
            sDefaultElectronicFormatID = Value
        End Set
    End Property

    Private sDefaultHalfSizeFormatID As String = ""
    Public Property DefaultHalfSizeFormatID() As String
        Get
            Return sDefaultHalfSizeFormatID
        End Get
        Set(ByVal Value As String)
            sDefaultHalfSizeFormatID = Value
        End Set
    End Property

    Private sDefaultMarkupFormatID As String = ""
    Public Property DefaultMarkupFormatID() As String
        Get
            Return sDefaultMarkupFormatID
        End Get
        Set(ByVal Value As String)
            sDefaultMarkupFormatID = Value
        End Set
    End Property

    Private sDefaultPrintableFormatID As String = ""
    Public Property DefaultPrintableFormatID() As String
        Get
            Return sDefaultPrintableFormatID
        End Get
        Set(ByVal Value As String)
            sDefaultPrintableFormatID = Value
        End Set
    End Property

    Private sDefaultViewableFormatID As String = ""
    Public Property DefaultViewableFormatID() As String
        Get
            Return sDefaultViewableFormatID
        End Get
        Set(ByVal Value As String)
            sDefaultViewableFormatID = Value
        End Set
    End Property

    Private sDefaultThumbnailFileID As String = ""
    Public Property DefaultThumbnailFileID() As String
        Get
            Return sDefaultThumbnailFileID
        End Get
        Set(ByVal Value As String)
            sDefaultThumbnailFileID = Value
        End Set
    End Property

    Private sName As String = ""
    Public Property Name() As String
        Get
            Return sName
        End Get
        Set(ByVal Value As String)
            sName = Value
        End Set
    End Property

    Private sNumber As String = ""
    Public Property Number() As String
        Get
            Return sNumber
        End Get
        Set(ByVal Value As String)
            sNumber = Value
        End Set
    End Property

End Class
