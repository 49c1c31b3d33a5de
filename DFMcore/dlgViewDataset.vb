Option Strict On
Option Explicit On

Imports DFM_Core.DFM_String_Utilities
Imports System.Collections.Generic
Imports System.IO
Imports System.Windows.Forms

Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList

Imports DFM_Core.DFM_Structure
Imports DFM_Core.DFM_Constant


Public Class dlgViewDataset

#Region "Member Variables"

    ''' <summary>
    ''' LANLAREL_Exception enables fetching full details from the server on double-click; Standard only
    ''' shows the row's own columns.
    ''' </summary>
    Public Enum DatasetType
        Standard = 0
        LANLAREL_Exception
        ' The gateway logs have no server details to fetch.
        DORVODOR_Exception = Standard
    End Enum

    Private oSourceDataset As DataSet
    Private oSourceDatasetType As DatasetType
    Private oRemote As DFMcore.DFM_Remote = Nothing
    ''' <summary>
    ''' Hit info from the last mouse-down over the tree. The context-menu and double-click handlers
    ''' act on the cell it points to.
    ''' </summary>
    Private objHitInfo As TreeListHitInfo = Nothing
    Private sSearchField As String = ""
    Private sSearchValue As String = ""
    ''' <summary>
    ''' Filtered copy of the source table. The dialog owns it and disposes it before each new search
    ''' and on close.
    ''' </summary>
    Private oSearchResults As DataTable

#End Region ' Member Variables

#Region "Properties"

    Public WriteOnly Property RemoteObject() As DFM_Remote
        Set(ByVal value As DFM_Remote)
            oRemote = value
        End Set
    End Property

#End Region ' Properties

#Region "Write-Only Properties"

    ''' <summary>
    ''' The dataset must hold a table named "Table" and must be set before the form loads. The
    ''' dialog disposes it on close or when another file is loaded.
    ''' </summary>
    Public WriteOnly Property SourceDataset() As DataSet
        Set(ByVal Value As DataSet)
            oSourceDataset = Value
        End Set
    End Property

    Public WriteOnly Property SourceDatasetType() As DatasetType
        Set(ByVal Value As DatasetType)
            oSourceDatasetType = Value
        End Set
    End Property

#End Region ' Write-Only Properties

#Region "Menu Events"

    Private Sub cmnuClearSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuClearSearch.Click

        ' Clear Search always rebinds the full "Table" of the source dataset, discarding any
        ' filter results.
        If oSourceDataset IsNot Nothing Then
            'Bind the treelist to the source dataset
            ' rather than performing a datasource swap
            tvwDataset.DataSource = oSourceDataset.Tables("Table")
            tvwDataset.ExpandAll()

            'Format the UI
            FormatUI()
        Else
            FormatUI_Not_Supported()
        End If

    End Sub

    Private Sub cmnuCopyCell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuCopyCell.Click

        Dim sColumnName As String = ""
        Dim sValue As String = ""

        Try
            If objHitInfo.HitInfoType <> HitInfoType.Cell Then
                DFM_Core.Functions.ShowAlert("No column selected", "Can Not Search", "OK")

                Exit Sub
            End If

            ' Values are read by the column caption, so this works only while captions equal the
            ' bound field names.
            sColumnName = objHitInfo.Column.Caption

            ' A DBNull cell is not passed to CStr and copies as an empty string.
            If objHitInfo.Node.GetValue(sColumnName) IsNot DBNull.Value Then
                sValue = CStr(objHitInfo.Node.GetValue(sColumnName))
            End If

            My.Computer.Clipboard.SetText(sValue)

        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Unable to Search", "Unable to Search", ex.Message, ex.ToString)

        End Try

    End Sub

    Private Sub cmnuCopyRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuCopyRow.Click

        Dim i As Integer = 0
        Dim sColumnName As String = ""
        Dim sValue As String = ""

        Try
            If objHitInfo.HitInfoType <> HitInfoType.Cell Then
                DFM_Core.Functions.ShowAlert("No row selected", "Invalid Input", "OK")

                Exit Sub
            End If

            For i = 0 To tvwDataset.Columns.Count - 1
                sColumnName = tvwDataset.Columns(i).Caption

                If objHitInfo.Node.GetValue(sColumnName) IsNot DBNull.Value Then
                    ' Null cells are left out. Each value is written as "Name : value" followed by
                    ' a blank line, for example "ID : 7" then "Message : Timeout".
                    sValue &= sColumnName & " : " & CStr(objHitInfo.Node.GetValue(sColumnName)) & ControlChars.NewLine & ControlChars.NewLine
                End If
            Next

            My.Computer.Clipboard.SetText(sValue)

        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Error While Getting Data", "Invalid Row Data", ex.Message, ex.ToString)

        End Try

    End Sub

    Private Sub cmnuDisplayRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuDisplayRow.Click

        Dim i As Integer = 0
        Dim sColumnName As String = ""
        Dim sValue As String = ""

        Try
            If objHitInfo.HitInfoType <> HitInfoType.Cell Then
                DFM_Core.Functions.ShowAlert("No row selected", "Invalid Input", "OK")

                Exit Sub
            End If

            For i = 0 To tvwDataset.Columns.Count - 1
                sColumnName = tvwDataset.Columns(i).Caption

                If objHitInfo.Node.GetValue(sColumnName) IsNot DBNull.Value Then
                    sValue &= sColumnName & " : " & CStr(objHitInfo.Node.GetValue(sColumnName)) & ControlChars.NewLine & ControlChars.NewLine
                End If
            Next

            DFM_Core.Functions.ShowAlert(sValue, "Row Data", "OK")

        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Error While Getting Data", "Invalid Row Data", ex.Message, ex.ToString)

        End Try

    End Sub

    Private Sub cmnuFilterBySelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuFilterBySelection.Click

        Dim arrSub() As DataRow = Nothing
        Dim [oR] As DataRow = Nothing
        Dim sSearch As String = ""

        Try
            If objHitInfo.HitInfoType <> HitInfoType.Cell Then
                DFM_Core.Functions.ShowAlert("No column selected", "Can Not Search", "OK")

                Exit Sub
            End If

            'Get the column name
            sSearchField = objHitInfo.Column.Caption

            'Get the value to search for
            sSearchValue = Convert.ToString(objHitInfo.Node.GetValue(sSearchField))

            'Ensure a value was returned
            If sSearchValue.Trim = "" Then
                Exit Sub
            End If

            'Add support for DataTable.Select (replace all single quotes with double single quotes).
            '  This statement enables DataTable.Select to match on values with single quotes in them.
            '  For example, where a value of "Tom's Disk" is passed, DataTable.Select would expect
            '  '"Tom's Disk"', which is invalid, and would cause the Tom's Disk record not to be 
            '  returned.  By passing '"Tom''s Disk"' DataTable.Select will return the correct record
            '  for a value of "Tom's Disk".
            ' Builds a contains match for DataTable.Select. The brackets allow column names with
            ' spaces, and the asterisks match any text on both sides. For example, Message and
            ' Tom's give "[Message] like '*Tom''s*'".
            sSearch = "[" & sSearchField & "] like '*" & DFM_Functions.EscapeLikeValue(sSearchValue) & "*'"

            If oSourceDataset IsNot Nothing Then

                'Unbind data source to avoid list edit errors when updating
                ' the datasource property
                tvwDataset.DataSource = Nothing
                If oSearchResults IsNot Nothing Then
                    oSearchResults.Dispose()
                End If
                oSearchResults = Nothing

                ' Clone copies only the schema, so the results table starts empty with the same
                ' columns.
                oSearchResults = oSourceDataset.Tables("Table").Clone

                'Note: The following line may take time when called against a dataset
                '  with many rows.
                arrSub = oSourceDataset.Tables("Table").Select(sSearch, tvwDataset.Columns(0).Caption & " DESC")

                'clear all records
                oSearchResults.Rows.Clear()

                ' ImportRow copies each row, so the source table stays unchanged and Clear Search
                ' can restore it.
                For Each [oR] In arrSub
                    'add a copy of the row to the filtered results table
                    oSearchResults.ImportRow([oR])
                Next

                ' When nothing matches, the full table is shown instead of an empty grid.
                If oSearchResults.Rows.Count > 0 Then
                    tvwDataset.DataSource = oSearchResults
                Else
                    DFM_Core.Functions.ShowAlert("No matches.  Displaying all records.", "No Match Found", "OK")

                    tvwDataset.DataSource = oSourceDataset.Tables("Table")
                End If

                'Expand all nodes to show search results
                tvwDataset.ExpandAll()

                'Format the UI
                FormatUI()
            Else
                FormatUI_Not_Supported()
            End If

        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Unable to Search", "Unable to Search", ex.Message, ex.ToString)

        End Try

    End Sub

    Private Sub cmnuNewSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuNewSearch.Click

        Dim arrSub() As DataRow = Nothing
        Dim [oR] As DataRow = Nothing
        Dim sSearch As String = ""

        Try
            If objHitInfo.HitInfoType <> HitInfoType.Cell Then
                DFM_Core.Functions.ShowAlert("No column selected", "Can Not Search", "OK")

                Exit Sub
            End If

            'Get the column name
            sSearchField = objHitInfo.Column.Caption

            'Get the value to search for
            sSearchValue = DFM_Core.Functions.ShowInputBox("Enter the value to search within [" & sSearchField & "].", "Field Value", sSearchValue)

            'Ensure a value was entered
            If sSearchValue.Trim = "" Then
                ' A cancelled or blank input box ends the search and keeps the current view.
                Exit Sub
            End If

            'Add support for DataTable.Select (replace all single quotes with double single quotes).
            '  This statement enables DataTable.Select to match on values with single quotes in them.
            '  For example, where a value of "Tom's Disk" is passed, DataTable.Select would expect
            '  '"Tom's Disk"', which is invalid, and would cause the Tom's Disk record not to be 
            '  returned.  By passing '"Tom''s Disk"' DataTable.Select will return the correct record
            '  for a value of "Tom's Disk".
            ' Same contains expression as Filter by Selection, built from the typed value instead
            ' of the cell value.
            sSearch = "[" & sSearchField & "] like '*" & sSearchValue.Replace("'", "''") & "*'"

            If oSourceDataset IsNot Nothing Then

                'Unbind data source to avoid list edit errors when updating
                ' the datasource property
                tvwDataset.DataSource = Nothing
                If oSearchResults IsNot Nothing Then
                    oSearchResults.Dispose()
                End If
                oSearchResults = Nothing

                oSearchResults = oSourceDataset.Tables("Table").Clone

                'Note: The following line may take time when called against a dataset
                '  with many rows.
                arrSub = oSourceDataset.Tables("Table").Select(sSearch, tvwDataset.Columns(0).Caption & " DESC")

                'clear all records
                oSearchResults.Rows.Clear()

                For Each [oR] In arrSub
                    'add a copy of the row to the filtered results table
                    oSearchResults.ImportRow([oR])
                Next

                If oSearchResults.Rows.Count > 0 Then
                    tvwDataset.DataSource = oSearchResults
                Else
                    DFM_Core.Functions.ShowAlert("No matches.  Displaying all records.", "No Match Found", "OK")

                    tvwDataset.DataSource = oSourceDataset.Tables("Table")
                End If

                'Expand all nodes to show search results
                tvwDataset.ExpandAll()

                'Format the UI
                FormatUI()
            Else
                FormatUI_Not_Supported()
            End If

        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Unable to Search", "Unable to Search", ex.Message, ex.ToString)

        End Try

    End Sub

#End Region ' Menu Event

#Region "Form Events"

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ExitToolStripMenuItem.Click

        Me.Close()

    End Sub

    Private Sub LoadToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LoadToolStripMenuItem.Click

        Dim sPath As String = ""

        Try
            'allow the user to specify a file to load
            sPath = DFM_Core.Functions.GetFile(, "Load Search Results", "(*.xml)|*.xml")

            'validate the path was selected
            If Not File.Exists(sPath) Then
                ' A cancelled file dialog gives a path that does not exist, which ends the load
                ' here.
                Exit Sub
            End If

            'unbind data source to avoid list edit errors when updating
            ' the datasource property
            tvwDataset.DataSource = Nothing
            ' Columns are cleared so the tree builds them again from the schema of the loaded
            ' file.
            tvwDataset.Columns.Clear()

            If oSourceDataset IsNot Nothing Then
                oSourceDataset.Dispose()
            End If
            oSourceDataset = Nothing

            oSourceDataset = New DataSet

            'load the xml into the dataset
            oSourceDataset.ReadXml(sPath)

            If oSourceDataset IsNot Nothing Then
                'set the form text to the filename
                Me.Text = System.IO.Path.GetFileNameWithoutExtension(sPath)

                tvwDataset.DataSource = oSourceDataset.Tables("Table")

                'Expand all nodes to show search results
                tvwDataset.ExpandAll()

                'Format the UI
                FormatUI()
            Else
                FormatUI_Not_Supported()
            End If

        Catch ex As Exception
            DFM_Core.Functions.ShowMessage("Unable to Load Search", "Error while loading search.", ex.Message, ex.ToString)

        End Try

    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveToolStripMenuItem.Click

        Dim sDir As String = ""

        'nothing to save
        If oSourceDataset Is Nothing Then
            Exit Sub
        End If

        'ask the user where to save the search
        sDir = DFM_Core.Functions.GetDirectory("Select a Directory")

        'validate a directory was specified
        If Not Directory.Exists(sDir) Then
            Exit Sub
        End If

        ' Writes the whole source dataset, not the current filter results. The file name is the
        ' form caption plus ".xml", so after a Load it saves under the loaded file's name.
        oSourceDataset.WriteXml(Path.Combine(sDir, Me.Text & ".xml"))

        DFM_Core.Functions.ShowAlert("File Saved" & ControlChars.CrLf + Path.Combine(sDir, Me.Text & ".xml"), "LANLAREL Exception Log", "OK")

    End Sub

    Private Sub dlgViewDataset_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        ' The dataset passed through SourceDataset is disposed here too, so the caller must not
        ' use it after the dialog closes.
        If oSourceDataset IsNot Nothing Then
            oSourceDataset.Dispose()
            oSourceDataset = Nothing
        End If
        If oSearchResults IsNot Nothing Then
            oSearchResults.Dispose()
            oSearchResults = Nothing
        End If
        GC.Collect()

    End Sub

    Private Sub dlgViewDatasetw_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try
            Me.Cursor = Cursors.WaitCursor

            'Set the form's background image
            Me.BackgroundImage = DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")

            'initialize the TreeList
            InitializeTreeList(tvwDataset)

            'set the default tooltip appearance
            DevExpress.Utils.ToolTipController.DefaultController.Appearance.BackColor = System.Drawing.Color.WhiteSmoke
            ' DefaultController is shared, so these colours apply to all DevExpress tooltips in
            ' the application that use it.
            DevExpress.Utils.ToolTipController.DefaultController.Appearance.BackColor2 = System.Drawing.Color.Silver
            DevExpress.Utils.ToolTipController.DefaultController.Appearance.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical

            ' Without a source dataset, the grid shows a single placeholder message instead of
            ' data.
            If oSourceDataset IsNot Nothing Then
                'Bind the treelist to the source dataset
                tvwDataset.DataSource = oSourceDataset.Tables("Table")

                'Expand all nodes to show search results
                tvwDataset.ExpandAll()

                'Format the UI
                FormatUI()
            Else
                FormatUI_Not_Supported()
            End If

        Finally
            Me.Cursor = Cursors.Default

        End Try

    End Sub

    Private Sub InitializeTreeList(ByRef tvwTree As DevExpress.XtraTreeList.TreeList)

        With tvwTree.OptionsBehavior
            ' BeginUpdate and EndUpdate apply all the option changes in one pass.
            .BeginUpdate()

            ' With expand on double-click turned off, a double-click reaches the details handler
            ' instead of toggling the node.
            .AllowExpandOnDblClick = False
            .AutoChangeParent = True
            .AutoFocusNewNode = False
            .AutoMoveRowFocus = False
            .AutoNodeHeight = False
            .AutoSelectAllInEditor = True
            .CanCloneNodesOnDrop = False
            .CloseEditorOnLostFocus = True
            .DragNodes = False
            ' The grid is read-only, so clicks select cells rather than opening editors.
            .Editable = False
            .EnterMovesNextColumn = False
            .ExpandNodeOnDrag = True
            .KeepSelectedOnClick = True
            .MoveOnEdit = True
            .PopulateServiceColumns = False
            .ResizeNodes = True
            .ShowEditorOnMouseUp = False
            .ShowToolTips = True
            .SmartMouseHover = True
            .UseTabKey = False

            .EndUpdate()
        End With

        With tvwTree.OptionsView
            .BeginUpdate()

            .AutoCalcPreviewLineCount = True
            .AutoWidth = False
            .EnableAppearanceEvenRow = True
            .EnableAppearanceOddRow = True
            .ShowButtons = True
            .ShowColumns = True
            .ShowFocusedFrame = True
            .ShowHorzLines = False
            .ShowIndentAsRowStyle = False
            .ShowIndicator = True
            .ShowPreview = False
            .ShowRoot = False
            .ShowRowFooterSummary = False
            .ShowSummaryFooter = False
            .ShowVertLines = False

            .EndUpdate()
        End With

        With tvwTree
            .BestFitVisibleOnly = True
            .Appearance.EvenRow.BackColor = Color.White
            .Appearance.OddRow.BackColor = Color.FromArgb(237, 243, 254)
            .Appearance.Preview.ForeColor = Color.DimGray
            .Appearance.Preview.BackColor = Color.FromArgb(237, 243, 254)
            .Appearance.HeaderPanel.BackColor = System.Drawing.ColorTranslator.FromOle(&HE3DFE0)
            .OptionsMenu.EnableColumnMenu = True
            .OptionsMenu.EnableFooterMenu = False
            .OptionsSelection.EnableAppearanceFocusedCell = False
            .OptionsSelection.EnableAppearanceFocusedRow = False
            .Font = New Font("Arial", 8.25!, System.Drawing.FontStyle.Bold)
            .TreeLineStyle = LineStyle.None
        End With

    End Sub

#End Region ' Form Events

#Region "Methods"

    Private Sub FormatUI()

        ' Best-fit runs before the caps below, so wide columns are sized to their content first
        ' and then trimmed; reversing the order would undo the caps. For example, a Message column
        ' fitted to 600 px ends at 250. Any exception skips the remaining adjustments without a
        ' message.
        Try
            'set the date format
            If oSourceDataset.Tables("Table").Columns.Contains("Error_DateTime") Then
                tvwDataset.Columns("Error_DateTime").Format.FormatType = DevExpress.Utils.FormatType.DateTime
                tvwDataset.Columns("Error_DateTime").Format.FormatString = "G"
            End If

            'resize the columns to fit
            tvwDataset.BestFitColumns()

            'Adjust the column width according to its contents
            If oSourceDataset.Tables("Table").Columns.Contains("Message") AndAlso _
               tvwDataset.Columns("Message").Width > 250 Then
                tvwDataset.Columns("Message").Width = 250
            End If
            If oSourceDataset.Tables("Table").Columns.Contains("Comment") AndAlso _
               tvwDataset.Columns("Comment").Width > 150 Then
                tvwDataset.Columns("Comment").Width = 150
            End If
            If oSourceDataset.Tables("Table").Columns.Contains("Stack") AndAlso _
               tvwDataset.Columns("Stack").Width > 200 Then
                tvwDataset.Columns("Stack").Width = 200
            End If
            If oSourceDataset.Tables("Table").Columns.Contains("LANLAREL_ID") AndAlso _
               tvwDataset.Columns("LANLAREL_ID").Width > 50 Then
                tvwDataset.Columns("LANLAREL_ID").Width = 50
            End If
            If oSourceDataset.Tables("Table").Columns.Contains("ID") AndAlso _
               tvwDataset.Columns("Id").Width > 50 Then
                tvwDataset.Columns("Id").Width = 50
            End If
            'this dataset from the remote server uses both
            'id and entity_id and object_id (ENT_OBJ)
            If oSourceDataset.Tables("Table").Columns.Contains("Entity_Id") AndAlso _
               tvwDataset.Columns("Entity_Id").Width > 75 Then
                tvwDataset.Columns("Entity_Id").Width = 75
            End If
            If oSourceDataset.Tables("Table").Columns.Contains("Object_Id") AndAlso _
               tvwDataset.Columns("Object_Id").Width > 75 Then
                tvwDataset.Columns("Object_Id").Width = 75
            End If

        Catch ex As Exception
            'skip, column not present

        End Try

    End Sub

    ''' <summary>
    ''' Adds one Message column and one root node, using parent -1, holding the notice. Existing
    ''' columns are removed first.
    ''' </summary>
    Private Sub FormatUI_Not_Supported()

        tvwDataset.Columns.Clear()
        Dim oColumn As DevExpress.XtraTreeList.Columns.TreeListColumn = Nothing

        oColumn = tvwDataset.Columns.Add()

        'initialize the column
        DFM_Core.Functions.UI.InitializeTreeListColumn_Shared(oColumn, False)

        With oColumn
            .Caption = "Message"
            .VisibleIndex = 0
            .OptionsColumn.AllowSort = False
        End With

        tvwDataset.AppendNode(New Object() {"This Server does not support remote logs"}, -1)

        tvwDataset.BestFitColumns()

    End Sub

    Private Sub tvwDataset_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwDataset.DoubleClick

        Dim dsDetails As DataSet = Nothing
        Dim oHitInfo As TreeListHitInfo = Nothing
        Dim sDetails As String = ""

        'allow double-click to display the row
        If objHitInfo.HitInfoType <> HitInfoType.Cell Then
            Exit Sub
        End If
        Try
            ' More than one column rules out the single-column placeholder from
            ' FormatUI_Not_Supported. Without a remote object, an exception log falls through to
            ' the plain row display.
            If oSourceDatasetType = DatasetType.LANLAREL_Exception AndAlso _
               tvwDataset.Columns.Count > 1 AndAlso _
               oRemote IsNot Nothing Then

                'Get the cell data when not in edit mode.
                oHitInfo = tvwDataset.CalcHitInfo(tvwDataset.PointToClient(Control.MousePosition))
                If oHitInfo.Node IsNot Nothing Then

                    'Call the server to get complete data
                    sDetails = ""

                    ' The first column's value is the key sent to the server, and only the first
                    ' row of the first returned table is shown.
                    dsDetails = oRemote.GetLANLARELExceptionLogDetails(CStr(oHitInfo.Node.GetValue(0)))
                    For Each oC As DataColumn In dsDetails.Tables(0).Rows(0).Table.Columns
                        sDetails &= oC.ColumnName & " : " & DFM_Core.Functions.Database.GetStringFieldFromRow(dsDetails.Tables(0).Rows(0), oC.ColumnName) & ControlChars.NewLine & ControlChars.NewLine
                    Next

                    '  Display the details
                    DFM_Core.Functions.ShowAlert(sDetails, "LANLAREL Exception Details", "OK")

                    Exit Sub
                End If
            ElseIf tvwDataset.Columns.Count > 1 Then
                'Show all columns for the selected record
                cmnuDisplayRow_Click(Nothing, Nothing)
            End If

        Catch ex As Exception
            ' Only a generic alert is shown here; the exception details are not displayed.
            DFM_Core.Functions.ShowAlert("Error getting error details", "Error", "OK")

        Finally
            If dsDetails IsNot Nothing Then dsDetails.Dispose()
            dsDetails = Nothing

        End Try

    End Sub

    Private Sub tvwDataset_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwDataset.MouseDown

        Dim objTree As TreeList = DirectCast(sender, TreeList)

        'on mouse-down, check if the user right-clicked. If so, assign the 
        'context menu to the treelist with the items that apply to the clicked area
        objHitInfo = objTree.CalcHitInfo(New Point(e.X, e.Y))
        If e.Button = System.Windows.Forms.MouseButtons.Right Then

            ' Over a cell, every menu item is shown; elsewhere only Clear Search is shown, since
            ' the other items need a cell.
            If objHitInfo.HitInfoType = HitInfoType.Cell Then

                'enable all menu items when on a valid column
                Dim menuitem As ToolStripItem
                For Each menuitem In cmnuContext.Items
                    menuitem.Visible = True

                Next
                ' The menu is attached on mouse-down so it is in place before the tree shows it
                ' for the same right-click.
                Me.tvwDataset.ContextMenuStrip = Me.cmnuContext
            Else

                ' disable all menu items except clear search
                Dim menuitem As ToolStripItem
                For Each menuitem In cmnuContext.Items
                    menuitem.Visible = (menuitem Is cmnuClearSearch)
                Next
                Me.tvwDataset.ContextMenuStrip = Me.cmnuContext
            End If

        End If

    End Sub

#End Region ' Methods

End Class
