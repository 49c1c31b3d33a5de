' Stand-in for the DevExpress WinForms control library (XtraEditors part), written from the
' callers in DFMcore, GarraRio and GarviTo. It is not the DevExpress library: only the members those callers
' use, built on a plain Windows Forms ComboBox.

Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    ''' <summary>
    ''' Raised for each entry drawn in the drop-down list. The handler may change Appearance, and
    ''' the entry is then drawn with it.
    ''' </summary>
    Public Class ListBoxDrawItemEventArgs
        Inherits EventArgs

        Private oItem As Object
        Private oAppearance As AppearanceObject

        Public Sub New(ByVal oItem As Object, ByVal oAppearance As AppearanceObject)
            Me.oItem = oItem
            Me.oAppearance = oAppearance
        End Sub

        Public ReadOnly Property Item() As Object
            Get
                Return oItem
            End Get
        End Property

        Public ReadOnly Property Appearance() As AppearanceObject
            Get
                Return oAppearance
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A drop-down list of ImageComboBoxItem entries, each drawn with its image from
    ''' Properties.SmallImages and its description. EditValue is the Value of the chosen entry; a
    ''' value matching no entry is kept as it is and nothing is chosen. The closed box draws its
    ''' text in the control's ForeColor.
    ''' </summary>
    Public Class ImageComboBoxEdit
        Inherits Control

        Private WithEvents cboList As New ComboBox()
        Private WithEvents oProperties As New RepositoryItemImageComboBox()
        Private oEditValue As Object = Nothing
        Private bSyncing As Boolean = False

        Public Event SelectedIndexChanged As EventHandler
        Public Event DrawItem(ByVal sender As Object, ByVal e As ListBoxDrawItemEventArgs)

        Public Sub New()
            cboList.DropDownStyle = ComboBoxStyle.DropDownList
            cboList.DrawMode = DrawMode.OwnerDrawFixed
            cboList.ItemHeight = Math.Max(16, Me.Font.Height) + 2
            cboList.Dock = DockStyle.Top
            Me.Controls.Add(cboList)
            Me.Height = cboList.Height
        End Sub

        Public ReadOnly Property Properties() As RepositoryItemImageComboBox
            Get
                Return oProperties
            End Get
        End Property

        Public Property SelectedIndex() As Integer
            Get
                Return cboList.SelectedIndex
            End Get
            Set(ByVal Value As Integer)
                SyncItems()
                If Value < 0 Then oEditValue = Nothing
                cboList.SelectedIndex = Value
            End Set
        End Property

        Public Property SelectedItem() As Object
            Get
                Return cboList.SelectedItem
            End Get
            Set(ByVal Value As Object)
                Me.SelectedIndex = oProperties.Items.IndexOf(TryCast(Value, ImageComboBoxItem))
            End Set
        End Property

        Public Property EditValue() As Object
            Get
                If cboList.SelectedIndex >= 0 Then Return CType(cboList.SelectedItem, ImageComboBoxItem).Value
                Return oEditValue
            End Get
            Set(ByVal Value As Object)
                Dim i As Integer
                SyncItems()
                For i = 0 To oProperties.Items.Count - 1
                    If Object.Equals(oProperties.Items(i).Value, Value) Then Exit For
                Next
                If i < oProperties.Items.Count Then
                    cboList.SelectedIndex = i
                Else
                    oEditValue = Value
                    cboList.SelectedIndex = -1
                    cboList.Invalidate()
                End If
            End Set
        End Property

        Public Overrides Property Text() As String
            Get
                If cboList.SelectedIndex >= 0 Then Return CType(cboList.SelectedItem, ImageComboBoxItem).Description
                If oEditValue Is Nothing Then Return ""
                Return oEditValue.ToString()
            End Get
            Set(ByVal Value As String)
                MyBase.Text = Value
            End Set
        End Property

        Protected Overrides Sub OnFontChanged(ByVal e As EventArgs)
            MyBase.OnFontChanged(e)
            cboList.ItemHeight = Math.Max(16, Me.Font.Height) + 2
        End Sub

        Protected Overrides Sub OnForeColorChanged(ByVal e As EventArgs)
            MyBase.OnForeColorChanged(e)
            cboList.Invalidate()
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            cboList.Focus()
        End Sub

        Private Sub cboList_SizeChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboList.SizeChanged
            If Me.Height <> cboList.Height Then Me.Height = cboList.Height
        End Sub

        Protected Overrides Sub OnSizeChanged(ByVal e As EventArgs)
            MyBase.OnSizeChanged(e)
            If Me.Height <> cboList.Height Then Me.Height = cboList.Height
        End Sub

        Private Sub cboList_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboList.SelectedIndexChanged
            If bSyncing Then Exit Sub
            If cboList.SelectedIndex >= 0 Then oEditValue = Nothing
            RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Copies Properties.Items into the list, keeping the chosen entry when it is still
        ''' there. Clearing the items chooses nothing without raising SelectedIndexChanged.
        ''' </summary>
        Private Sub oProperties_ItemsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles oProperties.ItemsChanged
            oProperties.ItemsPending = False
            Dim oSelected As Object = cboList.SelectedItem
            bSyncing = True
            Try
                cboList.BeginUpdate()
                cboList.Items.Clear()
                For Each oItem As ImageComboBoxItem In oProperties.Items
                    cboList.Items.Add(oItem)
                Next
                cboList.EndUpdate()
                If Not oSelected Is Nothing Then cboList.SelectedIndex = cboList.Items.IndexOf(oSelected)
            Finally
                bSyncing = False
            End Try
            cboList.Invalidate()
        End Sub

        ''' <summary>
        ''' Brings entries added inside a still-open update into the list before choosing by index.
        ''' </summary>
        Private Sub SyncItems()
            If oProperties.ItemsPending Then oProperties_ItemsChanged(oProperties, EventArgs.Empty)
        End Sub

        Private Sub oProperties_ItemAdded(ByVal sender As Object, ByVal oItem As ImageComboBoxItem) Handles oProperties.ItemAdded
            cboList.Items.Add(oItem)
        End Sub

        Private Sub cboList_DrawItem(ByVal sender As Object, ByVal e As DrawItemEventArgs) Handles cboList.DrawItem
            Dim oItem As ImageComboBoxItem = Nothing
            Dim sText As String = ""
            Dim oAppearance As New AppearanceObject()
            Dim bEdit As Boolean = (e.State And DrawItemState.ComboBoxEdit) = DrawItemState.ComboBoxEdit
            Dim bHighlight As Boolean = Not bEdit AndAlso (e.State And DrawItemState.Selected) = DrawItemState.Selected

            If e.Index >= 0 AndAlso e.Index < cboList.Items.Count Then
                oItem = CType(cboList.Items(e.Index), ImageComboBoxItem)
                sText = oItem.Description
            ElseIf bEdit OrElse e.Index < 0 Then
                sText = Me.Text
            End If

            oAppearance.BackColor = If(bHighlight, Color.FromArgb(198, 214, 244), SystemColors.Window)
            oAppearance.ForeColor = Me.ForeColor
            oAppearance.Font = Me.Font
            ' The closed box shows the chosen entry in the control's own colours; each entry in the
            ' open list goes through DrawItem first.
            If Not bEdit AndAlso Not oItem Is Nothing Then RaiseEvent DrawItem(Me, New ListBoxDrawItemEventArgs(oItem, oAppearance))

            Using oBack As New SolidBrush(oAppearance.BackColor)
                e.Graphics.FillRectangle(oBack, e.Bounds)
            End Using
            Dim iTextLeft As Integer = e.Bounds.Left + 2
            Dim oImages As ImageList = oProperties.SmallImages
            If Not oItem Is Nothing AndAlso Not oImages Is Nothing Then
                If oItem.ImageIndex >= 0 AndAlso oItem.ImageIndex < oImages.Images.Count Then
                    e.Graphics.DrawImage(oImages.Images(oItem.ImageIndex), iTextLeft, e.Bounds.Top + (e.Bounds.Height - oImages.ImageSize.Height) \ 2, oImages.ImageSize.Width, oImages.ImageSize.Height)
                End If
                iTextLeft += oImages.ImageSize.Width + 3
            End If
            Dim oTextRect As New Rectangle(iTextLeft, e.Bounds.Top, Math.Max(0, e.Bounds.Right - iTextLeft), e.Bounds.Height)
            TextRenderer.DrawText(e.Graphics, sText, If(oAppearance.Font, Me.Font), oTextRect, oAppearance.ForeColor, TextFormatFlags.Left Or TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
        End Sub

    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    Public Enum ButtonPredefines
        Combo = 0
    End Enum

    Public Enum TextEditStyles
        Standard = 0
        HideTextEditor = 1
    End Enum

    Public Class ComboBoxItem
        Private oValue As Object

        Public Sub New(ByVal oValue As Object)
            Me.oValue = oValue
        End Sub

        Public Property Value() As Object
            Get
                Return oValue
            End Get
            Set(ByVal Value As Object)
                oValue = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' One entry of an ImageComboBoxEdit: the text shown, the value it stands for, and the index
    ''' of its image in the editor's SmallImages (-1 for none).
    ''' </summary>
    Public Class ImageComboBoxItem
        Inherits ComboBoxItem

        Private sDescription As String
        Private iImageIndex As Integer

        Public Sub New(ByVal sDescription As String, ByVal oValue As Object)
            Me.New(sDescription, oValue, -1)
        End Sub

        Public Sub New(ByVal sDescription As String, ByVal oValue As Object, ByVal iImageIndex As Integer)
            MyBase.New(oValue)
            Me.sDescription = sDescription
            Me.iImageIndex = iImageIndex
        End Sub

        Public Property Description() As String
            Get
                Return sDescription
            End Get
            Set(ByVal Value As String)
                sDescription = Value
            End Set
        End Property

        Public Property ImageIndex() As Integer
            Get
                Return iImageIndex
            End Get
            Set(ByVal Value As Integer)
                iImageIndex = Value
            End Set
        End Property

        Public Overrides Function ToString() As String
            Return sDescription
        End Function
    End Class

    ''' <summary>
    ''' The entries of an ImageComboBoxEdit. BeginUpdate/EndUpdate share the update count of the
    ''' owning properties, so a BeginUpdate here may be closed by Properties.EndUpdate.
    ''' </summary>
    Public Class ImageComboBoxItemCollection
        Implements IEnumerable

        Private oItems As New List(Of ImageComboBoxItem)
        Private oOwner As RepositoryItemImageComboBox

        Friend Sub New(ByVal oOwner As RepositoryItemImageComboBox)
            Me.oOwner = oOwner
        End Sub

        Public ReadOnly Property Count() As Integer
            Get
                Return oItems.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal iIndex As Integer) As ImageComboBoxItem
            Get
                Return oItems(iIndex)
            End Get
        End Property

        Public Function Add(ByVal oItem As ImageComboBoxItem) As Integer
            oItems.Add(oItem)
            oOwner.OnItemAdded(oItem)
            Return oItems.Count - 1
        End Function

        Public Function IndexOf(ByVal oItem As ImageComboBoxItem) As Integer
            Return oItems.IndexOf(oItem)
        End Function

        Public Sub Clear()
            oItems.Clear()
            oOwner.OnItemsChanged()
        End Sub

        Public Sub BeginUpdate()
            oOwner.BeginUpdate()
        End Sub

        Public Sub EndUpdate()
            oOwner.EndUpdate()
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return oItems.GetEnumerator()
        End Function
    End Class

    Public Class EditorButton
        Public Sub New(ByVal eKind As ButtonPredefines)
        End Sub
    End Class

    ''' <summary>
    ''' The combo draws its own drop-down button; the buttons added here are not kept.
    ''' </summary>
    Public Class EditorButtonCollection
        Public Sub AddRange(ByVal aButtons() As EditorButton)
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>
    ''' Base of the editor settings that a tree list column can use through ColumnEdit.
    ''' </summary>
    Public Class RepositoryItem
        Implements System.ComponentModel.ISupportInitialize

        Private sName As String = ""

        Public Property Name() As String
            Get
                Return sName
            End Get
            Set(ByVal Value As String)
                sName = Value
            End Set
        End Property

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' Shows an Image cell value as a picture. A CustomHeight above 0 is the row height it asks
    ''' for; 0 asks for the picture's own height.
    ''' </summary>
    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem

        Private iCustomHeight As Integer = 0

        Public Property CustomHeight() As Integer
            Get
                Return iCustomHeight
            End Get
            Set(ByVal Value As Integer)
                iCustomHeight = Value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Shows a cell's text on as many lines as it holds, wrapped to the column width.
    ''' </summary>
    Public Class RepositoryItemMemoEdit
        Inherits RepositoryItem
    End Class

    Public Class RepositoryItemCollection
        Public Sub AddRange(ByVal aItems() As RepositoryItem)
        End Sub
    End Class

    ''' <summary>
    ''' The Properties of an ImageComboBoxEdit: its entries, their images and its settings.
    ''' While an update is open (BeginUpdate on these properties or on Items), changes to the
    ''' entries reach the list only at the last EndUpdate.
    ''' </summary>
    Public Class RepositoryItemImageComboBox
        Inherits RepositoryItem

        Private oItems As ImageComboBoxItemCollection
        Private oButtons As New EditorButtonCollection()
        Private eTextEditStyle As TextEditStyles = TextEditStyles.Standard
        Private ilSmallImages As ImageList
        Private ilLargeImages As ImageList
        Private bAutoComplete As Boolean = True
        Private bPopupSizeable As Boolean = False
        Private iUpdateCount As Integer = 0
        Private bItemsDirty As Boolean = False

        Friend Event ItemsChanged As EventHandler
        Friend Event ItemAdded(ByVal sender As Object, ByVal oItem As ImageComboBoxItem)

        Public Sub New()
            oItems = New ImageComboBoxItemCollection(Me)
        End Sub

        Public ReadOnly Property Items() As ImageComboBoxItemCollection
            Get
                Return oItems
            End Get
        End Property

        Public ReadOnly Property Buttons() As EditorButtonCollection
            Get
                Return oButtons
            End Get
        End Property

        Public Property TextEditStyle() As TextEditStyles
            Get
                Return eTextEditStyle
            End Get
            Set(ByVal Value As TextEditStyles)
                eTextEditStyle = Value
            End Set
        End Property

        Public Property SmallImages() As ImageList
            Get
                Return ilSmallImages
            End Get
            Set(ByVal Value As ImageList)
                ilSmallImages = Value
            End Set
        End Property

        Public Property LargeImages() As ImageList
            Get
                Return ilLargeImages
            End Get
            Set(ByVal Value As ImageList)
                ilLargeImages = Value
            End Set
        End Property

        Public Property AutoComplete() As Boolean
            Get
                Return bAutoComplete
            End Get
            Set(ByVal Value As Boolean)
                bAutoComplete = Value
            End Set
        End Property

        Public Property PopupSizeable() As Boolean
            Get
                Return bPopupSizeable
            End Get
            Set(ByVal Value As Boolean)
                bPopupSizeable = Value
            End Set
        End Property

        Public Sub BeginUpdate()
            iUpdateCount += 1
        End Sub

        Public Sub EndUpdate()
            If iUpdateCount > 0 Then iUpdateCount -= 1
            If iUpdateCount = 0 AndAlso bItemsDirty Then
                bItemsDirty = False
                RaiseEvent ItemsChanged(Me, EventArgs.Empty)
            End If
        End Sub

        Friend Property ItemsPending() As Boolean
            Get
                Return bItemsDirty
            End Get
            Set(ByVal Value As Boolean)
                bItemsDirty = Value
            End Set
        End Property

        Friend Sub OnItemAdded(ByVal oItem As ImageComboBoxItem)
            If iUpdateCount > 0 OrElse bItemsDirty Then
                bItemsDirty = True
                If iUpdateCount = 0 Then EndUpdate()
            Else
                RaiseEvent ItemAdded(Me, oItem)
            End If
        End Sub

        Friend Sub OnItemsChanged()
            bItemsDirty = True
            If iUpdateCount = 0 Then EndUpdate()
        End Sub
    End Class

End Namespace
