''' <summary>
''' Extends the inherited design row with string slots for a design's file locations (full path,
''' zip, printable, viewable, markup and small printable), a hash string paired with five of them,
''' an edit GUID and an optional DFM_Loose owner. DesignPath builds the design's location from
''' Design_ID and RelativeDesignPath. With an owner set, the location is rooted at the owner's
''' FileOps.DesignSpacePath; without one, it starts with the literal ":DFMDesignSpace:" prefix.
''' ClearAll resets the inherited and local fields so one instance can be reused for another design.
''' </summary>
Public Class DFM_FileSharingDesignRow
    Inherits DFMcore.DFM_CoreTablesDesignsRow

    ''' <summary>
    ''' Owner used by DesignPath to find the design-space root; Nothing is allowed and selects the
    ''' ":DFMDesignSpace:" prefix instead.
    ''' </summary>
    Dim oRoot As DFM_Loose
    Dim sDesignFormatFullPath As String
    Dim sDesignFormatFullPathHASH As String
    ''' <summary>
    ''' Only the two zip fields start as "", and the other string fields start as Nothing until they
    ''' are set or ClearAll runs.
    ''' </summary>
    Dim sDesignFormatZip As String = ""
    Dim sDesignFormatZipHASH As String = ""
    Dim sPrintableFormat As String
    Dim sPrintableFormatHASH As String
    Dim sViewableFormat As String
    Dim sViewableFormatHASH As String
    Dim sMarkupFormat As String
    Dim sMarkupFormatHASH As String
    Dim sPrintableSmall As String
    Dim sEditGUID As String

    Friend Property Root() As DFM_Loose
        Get
            Return oRoot
        End Get
        Set(ByVal Value As DFM_Loose)
            oRoot = Value
        End Set
    End Property

    Public Property DesignFormatFullPath() As String
        Get
            Return sDesignFormatFullPath
        End Get
        Set(ByVal Value As String)
            sDesignFormatFullPath = Value
        End Set
    End Property

    Public Property DesignFormatFullPathHASH() As String
        Get
            Return sDesignFormatFullPathHASH
        End Get
        Set(ByVal Value As String)
            sDesignFormatFullPathHASH = Value
        End Set
    End Property

    Public Property DesignFormatZip() As String
        Get
            Return sDesignFormatZip
        End Get
        Set(ByVal Value As String)
            sDesignFormatZip = Value
        End Set
    End Property

    Public Property DesignFormatZipHASH() As String
        Get
            Return sDesignFormatZipHASH
        End Get
        Set(ByVal Value As String)
            sDesignFormatZipHASH = Value
        End Set
    End Property

    Public Property PrintableFormat() As String
        Get
            Return sPrintableFormat
        End Get
        Set(ByVal Value As String)
            sPrintableFormat = Value
        End Set
    End Property

    Public Property PrintableFormatHASH() As String
        Get
            Return sPrintableFormatHASH
        End Get
        Set(ByVal Value As String)
            sPrintableFormatHASH = Value
        End Set
    End Property

    Public Property ViewableFormat() As String
        Get
            Return sViewableFormat
        End Get
        Set(ByVal Value As String)
            sViewableFormat = Value
        End Set
    End Property

    Public Property ViewableFormatHASH() As String
        Get
            Return sViewableFormatHASH
        End Get
        Set(ByVal Value As String)
            sViewableFormatHASH = Value
        End Set
    End Property

    Public Property MarkupFormat() As String
        Get
            Return sMarkupFormat
        End Get
        Set(ByVal Value As String)
            sMarkupFormat = Value
        End Set
    End Property

    Public Property MarkupFormatHASH() As String
        Get
            Return sMarkupFormatHASH
        End Get
        Set(ByVal Value As String)
            sMarkupFormatHASH = Value
        End Set
    End Property

    Public Property PrintableSmall() As String
        Get
            Return sPrintableSmall
        End Get
        Set(ByVal Value As String)
            sPrintableSmall = Value
        End Set
    End Property

    Public Property EditGUID() As String
        Get
            Return sEditGUID
        End Get
        Set(ByVal Value As String)
            sEditGUID = Value
        End Set
    End Property


    Public ReadOnly Property DesignPath() As String
        Get
            ' VB's = treats Nothing as equal to "", so a Design_ID that is unset or empty gives ""
            ' instead of a path.
            If Me.Design_ID = "" Then Return ""
            If IsNothing(Me.Root) = True Then
                ' Without an owner, no real folder is used: the result is ":DFMDesignSpace:"
                ' followed directly by the relative design path.
                Return ":DFMDesignSpace:" & DFMcore.DFM_Core.Functions.RelativeDesignPath(Me.Design_ID)
            Else
                ' The two parts are joined with no separator added here, so any backslash between
                ' them must come from DesignSpacePath or RelativeDesignPath.
                Return Me.Root.FileOps.DesignSpacePath & DFMcore.DFM_Core.Functions.RelativeDesignPath(Me.Design_ID)
            End If

        End Get
    End Property


    ''' <summary>
    ''' Root is not cleared, so a reset row keeps its owner and DesignPath still resolves against
    ''' the same design space once a new Design_ID is set.
    ''' </summary>
    Public Sub ClearAll()
        Dim bFalse As Boolean = False
        Me.Design_ID = ""
        Me.Design_Name = ""
        Me.Design_Number = ""
        Me.Design_Revision = ""
        Me.Design_Version = ""
        Me.Design_Status = ""
        Me.Design_Type = ""
        Me.Previous_Version_Name = ""
        Me.Previous_Version_ID = ""
        Me.Next_Version_ID = ""
        Me.Source_Item_ID = ""
        Me.Revised_By = ""
        ' dDate is never assigned, so the three date fields get Date's default value of 1/1/0001
        ' 00:00:00 rather than a null.
        Dim dDate As Date
        Me.Revised_Date = dDate
        Me.Approved_By = ""
        Me.Approved_Date = dDate
        Me.Design_Contact = ""
        Me.Design_Comments = ""
        Me.Application_Name = ""
        Me.Application_Version = ""
        Me.Application_Comments = ""
        Me.Estimated_Completion_Date = dDate
        Me.ParentInfo = Nothing
        ' After the reset, ParentInfo holds a newly constructed instance rather than Nothing, so
        ' callers can read its members without a null check.
        Me.ParentInfo = New PelnoRa.DORVODOR_ParentInfo
        Me.Thumbnail_FileName = ""
        Me.UnderChangeStatus = ""

        ' Local format fields are set to "" rather than Nothing, so after ClearAll they compare
        ' equal to "" and concatenate without error.
        Me.DesignFormatFullPath = ""
        Me.DesignFormatFullPathHASH = ""
        Me.DesignFormatZip = ""
        Me.DesignFormatZipHASH = ""
        Me.PrintableFormat = ""
        Me.PrintableFormatHASH = ""
        Me.ViewableFormat = ""
        Me.ViewableFormatHASH = ""
        Me.MarkupFormat = ""
        Me.MarkupFormatHASH = ""
        Me.PrintableSmall = ""
        Me.EditGUID = ""
    End Sub

End Class
