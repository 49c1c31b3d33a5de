''' <summary>
''' Groups a design index and a design row, and passes the assigned parent to the design row as its
''' Root.
''' </summary>
Public Class DFM_Tables
    Public DesignIndex As New DFMcore.DFM_TablesDesignIndex
    Public Design As New DFM_FileSharingDesignRow
    Private oParent As DFM_Loose
    Public Sub New()

    End Sub

    Friend Property Parent() As DFM_Loose
        Get
            Return oParent
        End Get
        Set(ByVal Value As DFM_Loose)
            oParent = Value
            Design.Root = Value
        End Set
    End Property
End Class
