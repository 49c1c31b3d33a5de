' Shows the rows of a DataSet's table in a DevExpress TreeList and lets the user narrow them three
' ways: prefix filters on up to five chosen fields, kept in dtFiltedData; a contains search on a
' clicked column over the whole source; and a filter-by-selection that searches again inside
' whichever table is bound. The source arrives through SourceDataset or from an XML file, and the
' bound view can be written back out as XML. MouseDown stores hit info that every context-menu
' action and the double-click read, so those handlers depend on a prior MouseDown. Handlers work
' out which table is bound by comparing row counts, not references.
#Region " Imports "

Imports DevExpress.XtraTreeList
Imports DevExpress.Data
Imports System.Windows.Forms
Imports DFMcore.DFM_Core.Functions
Imports DFM_Core.Functions.UI

#End Region

Partial Public Class dlgViewDatasetExtended
    Inherits Form

#Region " Member Variables. "

    ''' <summary>
    ''' The form disposes this DataSet in FormClosing and before mnuLoad replaces it. Most code
    ''' reads Tables("Table"), while row counts and field lists read Tables(0), so the two are
    ''' expected to be the same table.
    ''' </summary>
    Dim dsSourceDataset As DataSet
    ''' <summary>
    ''' Stays Nothing until the first MouseDown on the tree. The context-menu handlers and the
    ''' double-click read its HitInfoType without checking for Nothing.
    ''' </summary>
    Private objHitInfo As TreeListHitInfo = Nothing
    ''' <summary>
    ''' Holds the field and value of the latest search. The same pair is overwritten by each search
    ''' and by btnApplyFilter.
    ''' </summary>
    Private strQuickSearchField As String = ""
    ''' <summary>
    ''' cmnuNewSearch passes this value to the input box as its default, so the previous search text
    ''' is offered again.
    ''' </summary>
    Private strQuickSearchValue As String = ""
    ''' <summary>
    ''' Rebuilt by btnApplyFilter as a schema clone of the source with the matching rows imported.
    ''' The old table is disposed on each apply.
    ''' </summary>
    Private dtFiltedData As DataTable
    ''' <summary>
    ''' Rebuilt by each context-menu search. The old table is disposed first, so any handler that
    ''' still needs its rows must take a Copy before the rebuild.
    ''' </summary>
    Private dtQuickSearchResults As DataTable

    Public Enum DatasetType
        Standard
        LANLAREL_Exception
    End Enum

#End Region

#Region " Public Properties. "

    ''' <summary>
    ''' Only the reference is stored. Because FormClosing disposes it, the caller's DataSet can't be
    ''' used after the form closes. Set it before Load so the source row count can be shown.
    ''' </summary>
    Public WriteOnly Property SourceDataset() As DataSet
        Set(ByVal value As DataSet)
            dsSourceDataset = value
        End Set
    End Property

#End Region

#Region " Context Menu Event Handlers "

    Private Sub cmnuClearSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuClearSearch.Click

        ' Unbinds the grid and shows the one-column "Results Cleared" placeholder, the same as
        ' btnClearBinding.
        tvwDataset.DataSource = Nothing
        FormatUI_Not_Supported()

    End Sub

    Private Sub cmnuCopyCell_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuCopyCell.Click

        Dim strFieldName As String = ""
        Dim strFieldValue As String = ""

        Try

            ' Only a cell hit carries both a Column and a Node. Any other hit, such as a header or
            ' empty space, stops here before those members are read.
            If objHitInfo.HitInfoType <> HitInfoType.Cell Then
                ShowAlert("No column selected", "Can Not Search", "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            ' The column caption is used as the field name for GetValue, so this relies on
            ' captions matching the data column names. A DBNull cell leaves strFieldValue as "".
            strFieldName = objHitInfo.Column.Caption
            If objHitInfo.Node.GetValue(strFieldName) IsNot DBNull.Value Then strFieldValue = CStr(objHitInfo.Node.GetValue(strFieldName))

            My.Computer.Clipboard.SetText(strFieldValue)

        Catch ex As Exception
            ShowMessage("Unable to Search", "Unable to Search", ex.Message, ex.ToString, True, 0, False)
        End Try

    End Sub

    Private Sub cmnuCopyRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuCopyRow.Click

        Dim intCol As Integer
        Dim strColCaption As String = ""
        Dim strData As String = ""

        Try

            If objHitInfo.HitInfoType <> HitInfoType.Cell Then
                ShowAlert("No row selected", "Invalid Input", "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            ' Builds one "Caption : value" block per column, each followed by a blank line, and
            ' skips null columns entirely. For example, Id=5, Message=null and User=bob give "Id :
            ' 5", a blank line, "User : bob", then a blank line.
            For intCol = 0 To tvwDataset.Columns.Count - 1

                strColCaption = tvwDataset.Columns(intCol).Caption

                If objHitInfo.Node.GetValue(strColCaption) IsNot DBNull.Value Then strData &= strColCaption & " : " & CStr(objHitInfo.Node.GetValue(strColCaption)) & vbNewLine & vbNewLine

            Next

            My.Computer.Clipboard.SetText(strData)

        Catch ex As Exception

            ShowMessage("Error While Getting Data", "Invalid Row Data", ex.Message, ex.ToString, True, 0, False)

        End Try

    End Sub

    ''' <summary>
    ''' Builds the same text as cmnuCopyRow but shows it in an alert. The tree's double-click also
    ''' reuses this handler.
    ''' </summary>
    Private Sub cmnuDisplayRow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuDisplayRow.Click

        Dim intCol As Integer
        Dim strColCaption As String = ""
        Dim strData As String = ""

        Try

            If objHitInfo.HitInfoType <> HitInfoType.Cell Then
                ShowAlert("No row selected", "Invalid Input", "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            For intCol = 0 To tvwDataset.Columns.Count - 1

                strColCaption = tvwDataset.Columns(intCol).Caption

                If objHitInfo.Node.GetValue(strColCaption) IsNot DBNull.Value Then strData &= strColCaption & " : " & CStr(objHitInfo.Node.GetValue(strColCaption)) & vbNewLine & vbNewLine

            Next

            ShowAlert(strData, "Row Data", "OK", "", "", 1, 0, False)

        Catch ex As Exception

            ShowMessage("Error While Getting Data", "Invalid Row Data", ex.Message, ex.ToString, True, 0, False)

        End Try

    End Sub

    Private Sub cmnuFilterBySelection_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuFilterBySelection.Click

        Dim dtTempResults As DataTable = Nothing
        Dim drFiltered() As DataRow
        Dim strFilterExpression As String = ""

        Try

            If objHitInfo.HitInfoType <> HitInfoType.Cell Then
                ShowAlert("No column selected", "Can Not Search", "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            ' Takes the value of the clicked cell. Convert.ToString turns DBNull into "", so the
            ' Trim check that follows ends the handler for null or blank cells.
            strQuickSearchField = objHitInfo.Column.Caption
            strQuickSearchValue = Convert.ToString(objHitInfo.Node.GetValue(strQuickSearchField))

            If strQuickSearchValue.Trim = "" Then Exit Sub

            ' Doubling single quotes keeps the value inside the filter's quoted literal, e.g.
            ' O'Neil becomes O''Neil, and wildcards and brackets are bracketed to match literally.
            ' Contains match, e.g. [Message] like '*timeout*'.
            strFilterExpression = "[" & strQuickSearchField & "] like '*" & DFM_Functions.EscapeLikeValue(strQuickSearchValue) & "*'"

            Try

                If tvwDataset.DataSource Is Nothing Then Exit Sub

                ' Finds which table is bound by matching its row count against the source, then
                ' the filtered table, then the quick-search results, and the first match wins. For
                ' example, with 500 source rows, 40 filtered and 12 quick-search rows, a bound
                ' count of 40 selects dtFiltedData. If two tables share a count, the earlier case
                ' wins. A Nothing dtFiltedData maps to -1, which no count can equal.
                Select Case CType(tvwDataset.DataSource, DataTable).Rows.Count
                    Case dsSourceDataset.Tables(0).Rows.Count
                        dtTempResults = dsSourceDataset.Tables(0)
                    Case If(dtFiltedData Is Nothing, -1, dtFiltedData.Rows.Count)
                        dtTempResults = dtFiltedData
                    Case dtQuickSearchResults.Rows.Count
                        ' Copy takes the rows as well, because dtQuickSearchResults is disposed below.
                        dtTempResults = dtQuickSearchResults.Copy
                    Case Else
                        MsgBox("Bind the Source or Filtered Data before filtering by selection", MsgBoxStyle.Information, "Error Applying Quick Search")
                        Exit Sub
                End Select

            Catch ex As Exception
                ' Any exception while matching the bound table ends the handler with no message.
                Exit Sub
            End Try

            If dtTempResults IsNot Nothing Then

                ' Unbinds before the dispose below, because dtQuickSearchResults may be the table
                ' currently bound.
                tvwDataset.DataSource = Nothing

                If dtQuickSearchResults IsNot Nothing Then dtQuickSearchResults.Dispose()
                dtQuickSearchResults = Nothing

                ' The clone gives the results table the source schema, so ImportRow keeps every
                ' column's values.
                dtQuickSearchResults = dsSourceDataset.Tables("Table").Clone

                ' Matching rows come back sorted descending on the field named by the first tree
                ' column's caption.
                drFiltered = dtTempResults.Select(strFilterExpression, tvwDataset.Columns(0).Caption & " DESC")

                dtQuickSearchResults.Rows.Clear()

                For Each dr In drFiltered
                    dtQuickSearchResults.ImportRow(dr)
                Next

                ' Zero matches rebinds the full source table instead of leaving an empty view.
                ' dtQuickSearchResults is then empty.
                If dtQuickSearchResults.Rows.Count > 0 Then
                    tvwDataset.DataSource = dtQuickSearchResults
                Else
                    ShowAlert("No matches.  Displaying all records.", "No Match Found", "OK", "", "", 1, 0, False)
                    tvwDataset.DataSource = dsSourceDataset.Tables("Table")
                End If

                ' FormatUI runs after binding because it looks up tree columns by name, and those
                ' columns exist only once a table is bound.
                tvwDataset.ExpandAll()
                FormatUI()


            Else

                FormatUI_Not_Supported()

            End If


        Catch ex As Exception
            ShowMessage("Unable to Search", "Unable to Search", ex.Message, ex.ToString, True, 0, False)
        End Try

    End Sub

    Private Sub cmnuNewSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmnuNewSearch.Click

        Dim drFiltered() As DataRow
        Dim strFilterExpression As String = ""

        Try

            If objHitInfo.HitInfoType <> HitInfoType.Cell Then
                ShowAlert("No column selected", "Can Not Search", "OK", "", "", 1, 0, False)
                Exit Sub
            End If

            strQuickSearchField = objHitInfo.Column.Caption

            ' A blank entry, or an input box returning "", ends the handler before anything is
            ' unbound.
            strQuickSearchValue = ShowInputBox("Enter the value to search within [" & strQuickSearchField & "].", "Field Value", strQuickSearchValue, False, False)

            If strQuickSearchValue.Trim = "" Then Exit Sub

            ' Unlike filter-by-selection, this always searches the full source table, so
            ' successive new searches replace one another instead of narrowing. Only single quotes
            ' are doubled here.
            strFilterExpression = "[" & strQuickSearchField & "] like '*" & strQuickSearchValue.Replace("'", "''") & "*'"

            If dsSourceDataset IsNot Nothing Then

                tvwDataset.DataSource = Nothing

                If dtQuickSearchResults IsNot Nothing Then dtQuickSearchResults.Dispose()
                dtQuickSearchResults = Nothing

                dtQuickSearchResults = dsSourceDataset.Tables("Table").Clone

                drFiltered = dsSourceDataset.Tables("Table").Select(strFilterExpression, tvwDataset.Columns(0).Caption & " DESC")

                dtQuickSearchResults.Rows.Clear()

                For Each dr In drFiltered
                    dtQuickSearchResults.ImportRow(dr)
                Next

                If dtQuickSearchResults.Rows.Count > 0 Then
                    tvwDataset.DataSource = dtQuickSearchResults
                Else
                    ShowAlert("No matches.  Displaying all records.", "No Match Found", "OK", "", "", 1, 0, False)
                    tvwDataset.DataSource = dsSourceDataset.Tables("Table")
                End If

                tvwDataset.ExpandAll()
                FormatUI()


            Else

                FormatUI_Not_Supported()

            End If


        Catch ex As Exception
            ShowMessage("Unable to Search", "Unable to Search", ex.Message, ex.ToString, True, 0, False)
        End Try

    End Sub

#End Region

#Region " Menu Event Handlers "

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

    Private Sub mnuLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLoad.Click

        Dim strFile As String = ""

        Cursor = Cursors.WaitCursor

        Try

            Try

                strFile = GetFile("", "Load Search Results", "(*.xml)|*.xml", False)
                ' Set again after the file dialog returns, so the wait cursor covers the XML read.
                Cursor = Cursors.WaitCursor

                ' A cancelled or nonexistent path exits here. The outer Finally still resets the
                ' cursor.
                If Not IO.File.Exists(strFile) Then Exit Sub

                ' Unbinds and clears the columns before the old DataSet is disposed, so the next
                ' bind starts without the previous file's columns. dtFiltedData and
                ' dtQuickSearchResults are not reset and keep the previous file's rows until they
                ' are rebuilt.
                tvwDataset.DataSource = Nothing
                tvwDataset.Columns.Clear()

                If dsSourceDataset IsNot Nothing Then dsSourceDataset.Dispose()
                dsSourceDataset = Nothing

                dsSourceDataset = New DataSet
                dsSourceDataset.ReadXml(strFile)

                ' The file name becomes the form caption, which mnuSave uses as the output name.
                ' Loading "errors.xml" and then saving writes "errors.xml" into the chosen
                ' directory.
                Me.Text = IO.Path.GetFileNameWithoutExtension(strFile)

                lblSourceRows.Text = dsSourceDataset.Tables(0).Rows.Count.ToString

            Catch ex As Exception
                ShowMessage("Unable to Load Search", "Error while loading search.", ex.Message, ex.ToString, True, 0, False)
            End Try

        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub mnuSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuSave.Click

        Dim dsTemp As DataSet = Nothing
        Dim drTemp As DataRow = Nothing
        Dim strPath As String = ""

        Cursor = Cursors.WaitCursor

        Try

            Try

                strPath = GetDirectory("Select a Directory", "", True)

                If Not IO.Directory.Exists(strPath) Then Exit Sub

                If tvwDataset.DataSource Is Nothing Then Exit Sub

                ' Uses the same row-count matching as filter-by-selection. A bound source writes
                ' the whole DataSet with all its tables. A filtered or quick-search view is
                ' written as a copy placed in a new DataSet.
                Select Case CType(tvwDataset.DataSource, DataTable).Rows.Count
                    Case dsSourceDataset.Tables(0).Rows.Count
                        dsTemp = dsSourceDataset
                    Case If(dtFiltedData Is Nothing, -1, dtFiltedData.Rows.Count)
                        dsTemp = New DataSet
                        ' Copies the table instead of adding dtFiltedData itself, because a
                        ' DataTable can belong to only one DataSet. The form's table therefore
                        ' stays free.
                        dsTemp.Tables.Add(dtFiltedData.Clone)
                        dsTemp.Tables(0).Rows.Clear()
                        For Each drTemp In dtFiltedData.Rows
                            dsTemp.Tables(0).ImportRow(drTemp)
                        Next
                    Case dtQuickSearchResults.Rows.Count
                        dsTemp = New DataSet
                        dsTemp.Tables.Add(dtQuickSearchResults.Clone)
                        dsTemp.Tables(0).Rows.Clear()
                        For Each drTemp In dtQuickSearchResults.Rows
                            dsTemp.Tables(0).ImportRow(drTemp)
                        Next
                    Case Else
                        MsgBox("Unable to Save Current Selection", MsgBoxStyle.Information, "Error While Saving")
                        Exit Sub
                End Select

                ' WriteXml creates or overwrites the caption-named file in the chosen directory.
                dsTemp.WriteXml(System.IO.Path.Combine(strPath, Me.Text & ".xml"))

                ShowAlert("File Saved" & vbNewLine & System.IO.Path.Combine(strPath, Me.Text & ".xml"), "LANLAREL Exception Log", "OK", "", "", 1, 0, False)

            Catch ex As Exception
                ShowMessage("Unable to Save Current Selection", "Unable to Save", ex.Message, ex.ToString, True, 0, False)
            End Try

        Finally
            ' Only the local reference is dropped, not disposed. When the source was saved, dsTemp
            ' is the form's own dsSourceDataset, which must survive.
            dsTemp = Nothing
            Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region " Button Event Handlers "

    Private Sub btnApplyFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnApplyFilter.Click

        Dim drFiltered As DataRow()
        Dim strFilterExpression As String = ""

        Cursor = Cursors.WaitCursor

        Try

            ' Each non-empty box adds a prefix clause, and clauses are joined with AND. For
            ' example, "Smi" on UserName and "10." on IpAddress give "[UserName] like 'Smi*' AND
            ' [IpAddress] like '10.*'". The field comes from the matching label.
            If txtFilter1.Text.Length > 0 Then
                strQuickSearchField = lblFilter1.Text
                strQuickSearchValue = txtFilter1.Text
                If strFilterExpression.Length > 0 Then strFilterExpression &= " AND "
                strFilterExpression &= "[" & strQuickSearchField & "] like '" & strQuickSearchValue.Replace("'", "''") & "*'"
            End If

            If txtFilter2.Text.Length > 0 Then
                strQuickSearchField = lblFilter2.Text
                strQuickSearchValue = txtFilter2.Text
                If strFilterExpression.Length > 0 Then strFilterExpression &= " AND "
                strFilterExpression &= "[" & strQuickSearchField & "] like '" & strQuickSearchValue.Replace("'", "''") & "*'"
            End If


            If txtFilter3.Text.Length > 0 Then
                strQuickSearchField = lblFilter3.Text
                strQuickSearchValue = txtFilter3.Text
                If strFilterExpression.Length > 0 Then strFilterExpression &= " AND "
                strFilterExpression &= "[" & strQuickSearchField & "] like '" & strQuickSearchValue.Replace("'", "''") & "*'"
            End If


            If txtFilter4.Text.Length > 0 Then
                strQuickSearchField = lblFilter4.Text
                strQuickSearchValue = txtFilter4.Text
                If strFilterExpression.Length > 0 Then strFilterExpression &= " AND "
                strFilterExpression &= "[" & strQuickSearchField & "] like '" & strQuickSearchValue.Replace("'", "''") & "*'"
            End If


            If txtFilter5.Text.Length > 0 Then
                strQuickSearchField = lblFilter5.Text
                strQuickSearchValue = txtFilter5.Text
                If strFilterExpression.Length > 0 Then strFilterExpression &= " AND "
                strFilterExpression &= "[" & strQuickSearchField & "] like '" & strQuickSearchValue.Replace("'", "''") & "*'"
            End If

            ' If every box is empty, the expression stays "" and Select("") returns all rows, so
            ' the filtered copy equals the source.
            If dsSourceDataset IsNot Nothing Then

                If dtFiltedData IsNot Nothing Then dtFiltedData.Dispose()
                dtFiltedData = Nothing
                dtFiltedData = dsSourceDataset.Tables("Table").Clone

                ' No sort order is passed, so filtered rows keep the source table's order.
                drFiltered = dsSourceDataset.Tables("Table").Select(strFilterExpression)
                dtFiltedData.Rows.Clear()

                For Each dr In drFiltered
                    dtFiltedData.ImportRow(dr)
                Next


            End If

        Catch ex As Exception
            ShowMessage("Unable to Search", "Unable to Search", ex.Message, ex.ToString, True, 0, False)
        Finally
            Cursor = Cursors.Default
        End Try

        ' Applying filters only refreshes the count and does not bind anything. The user shows the
        ' result with btnBindFilteredData.
        If dtFiltedData IsNot Nothing Then lblFilteredRows.Text = dtFiltedData.Rows.Count.ToString

    End Sub

    Private Sub btnBindSource_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBindSource.Click
        Cursor = Cursors.WaitCursor
        Try
            If dsSourceDataset IsNot Nothing Then
                ' Binds the form's own source table directly rather than a copy.
                tvwDataset.DataSource = dsSourceDataset.Tables("Table")
                tvwDataset.ExpandAll()
                FormatUI()
            Else
                FormatUI_Not_Supported()
            End If
        Catch ex As Exception
            ShowMessage("Unable to Bind Data", "Unable to Bind", ex.Message, ex.ToString, True, 0, False)
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    Private Sub btnBindFilteredData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBindFilteredData.Click
        Cursor = Cursors.WaitCursor
        Try
            ' Shows the placeholder when no filter has been applied yet.
            If dtFiltedData IsNot Nothing Then
                tvwDataset.DataSource = dtFiltedData
                tvwDataset.ExpandAll()
                FormatUI()
            Else
                FormatUI_Not_Supported()
            End If
        Catch ex As Exception
            ShowMessage("Unable to Bind Data", "Unable to Bind", ex.Message, ex.ToString, True, 0, False)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnClearBinding_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClearBinding.Click

        tvwDataset.DataSource = Nothing
        FormatUI_Not_Supported()

    End Sub

    ''' <summary>
    ''' Each button sets the field for its own filter row. Cancelling the chooser returns "", which
    ''' blanks that label.
    ''' </summary>
    Private Sub btnFilter1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilter1.Click
        lblFilter1.Text = GetFieldName()
    End Sub

    Private Sub btnFilter2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilter2.Click
        lblFilter2.Text = GetFieldName()
    End Sub

    Private Sub btnFilter3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilter3.Click
        lblFilter3.Text = GetFieldName()
    End Sub

    Private Sub btnFilter4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilter4.Click
        lblFilter4.Text = GetFieldName()
    End Sub

    Private Sub btnFilter5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnFilter5.Click
        lblFilter5.Text = GetFieldName()
    End Sub

#End Region

#Region " dlgViewDatasetExtended Form Event Handlers "

    ''' <summary>
    ''' Disposes all three data holders, including any DataSet handed in through SourceDataset.
    ''' </summary>
    Private Sub dlgViewDatasetExtended_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If dsSourceDataset IsNot Nothing Then
            dsSourceDataset.Dispose()
            dsSourceDataset = Nothing
        End If

        If dtFiltedData IsNot Nothing Then
            dtFiltedData.Dispose()
            dtFiltedData = Nothing
        End If

        If dtQuickSearchResults IsNot Nothing Then
            dtQuickSearchResults.Dispose()
            dtQuickSearchResults = Nothing
        End If

        GC.Collect()

    End Sub

    ''' <summary>
    ''' Load only configures the tree and shows the source row count with the placeholder. Data
    ''' appears only after the user binds the source or filtered data.
    ''' </summary>
    Private Sub dlgViewDatasetExtended_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Try

            Cursor = Cursors.WaitCursor

            InitializeTreeList(tvwDataset)

            ' These colors are set on the shared DefaultController, so they reach other DevExpress
            ' tooltips that use that default controller.
            DevExpress.Utils.ToolTipController.DefaultController.Appearance.BackColor = Color.WhiteSmoke
            DevExpress.Utils.ToolTipController.DefaultController.Appearance.BackColor2 = Color.Silver
            DevExpress.Utils.ToolTipController.DefaultController.Appearance.GradientMode = Drawing2D.LinearGradientMode.Vertical

            If dsSourceDataset IsNot Nothing Then
                lblSourceRows.Text = dsSourceDataset.Tables(0).Rows.Count.ToString
                FormatUI_Not_Supported()
            End If

        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

#End Region

#Region " TreeList Methods. "

    ''' <summary>
    ''' Each options group is changed between BeginUpdate and EndUpdate, so its settings are applied
    ''' together. Editable = False makes the tree read-only.
    ''' </summary>
    Private Sub InitializeTreeList(ByRef tvwTree As TreeList)

        With tvwTree.OptionsBehavior
            .BeginUpdate()
            .AllowExpandOnDblClick = False
            .AutoChangeParent = True
            .AutoFocusNewNode = False
            .AutoMoveRowFocus = False
            .AutoNodeHeight = False
            .AutoSelectAllInEditor = True
            .CanCloneNodesOnDrop = False
            .CloseEditorOnLostFocus = True
            .DragNodes = False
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
            ' The alternating colors take effect because even and odd row appearances are enabled
            ' in OptionsView above.
            .Appearance.OddRow.BackColor = Color.FromArgb(237, 243, 254)
            .Appearance.Preview.ForeColor = Color.DimGray
            .Appearance.Preview.BackColor = Color.FromArgb(237, 243, 254)
            .Appearance.HeaderPanel.BackColor = ColorTranslator.FromOle(&HE3DFE0)
            .OptionsMenu.EnableColumnMenu = True
            .OptionsMenu.EnableFooterMenu = False
            .OptionsSelection.EnableAppearanceFocusedCell = False
            .OptionsSelection.EnableAppearanceFocusedRow = False
            .Font = New Font("Arial", 8.25!, FontStyle.Bold)
            .TreeLineStyle = LineStyle.None
        End With

    End Sub

    ''' <summary>
    ''' Best-fits the columns, then caps the wide known ones. For example, a Message column fitted
    ''' to 600 becomes 250, while one fitted to 180 stays. Column presence is checked on the source
    ''' table, but widths are set on tree columns looked up by name. Any exception is swallowed,
    ''' which also skips the caps after the failing step.
    ''' </summary>
    Private Sub FormatUI()

        Try

            If dsSourceDataset.Tables("Table").Columns.Contains("Error_DateTime") Then
                tvwDataset.Columns("Error_DateTime").Format.FormatType = DevExpress.Utils.FormatType.DateTime
                tvwDataset.Columns("Error_DateTime").Format.FormatString = "G"
            End If

            tvwDataset.BestFitColumns()

            If dsSourceDataset.Tables("Table").Columns.Contains("Message") AndAlso tvwDataset.Columns("Message").Width > 250 Then tvwDataset.Columns("Message").Width = 250
            If dsSourceDataset.Tables("Table").Columns.Contains("Comment") AndAlso tvwDataset.Columns("Comment").Width > 150 Then tvwDataset.Columns("Comment").Width = 150
            If dsSourceDataset.Tables("Table").Columns.Contains("Stack") AndAlso tvwDataset.Columns("Stack").Width > 200 Then tvwDataset.Columns("Stack").Width = 200
            If dsSourceDataset.Tables("Table").Columns.Contains("LANLAREL_ID") AndAlso tvwDataset.Columns("LANLAREL_ID").Width > 50 Then tvwDataset.Columns("LANLAREL_ID").Width = 50
            If dsSourceDataset.Tables("Table").Columns.Contains("ID") AndAlso tvwDataset.Columns("Id").Width > 50 Then tvwDataset.Columns("Id").Width = 50
            If dsSourceDataset.Tables("Table").Columns.Contains("Entity_Id") AndAlso tvwDataset.Columns("Entity_Id").Width > 75 Then tvwDataset.Columns("Entity_Id").Width = 75
            If dsSourceDataset.Tables("Table").Columns.Contains("Object_Id") AndAlso tvwDataset.Columns("Object_Id").Width > 75 Then tvwDataset.Columns("Object_Id").Width = 75

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Replaces all columns with a single unsortable "Message" column holding one "Results Cleared"
    ''' node. It marks the state where nothing is bound.
    ''' </summary>
    Private Sub FormatUI_Not_Supported()

        tvwDataset.Columns.Clear()
        Dim tlcMessage As DevExpress.XtraTreeList.Columns.TreeListColumn = tvwDataset.Columns.Add

        UI.InitializeTreeListColumn_Shared(tlcMessage, False)
        With tlcMessage
            .Caption = "Message"
            .VisibleIndex = 0
            .OptionsColumn.AllowSort = False
        End With

        ' A parent id of -1 appends the node at root level.
        tvwDataset.AppendNode(New Object() {"Results Cleared"}, -1)
        tvwDataset.BestFitColumns()

    End Sub

    Private Sub tvwDataset_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwDataset.DoubleClick

        Dim dsTemp As DataSet = Nothing

        ' Relies on objHitInfo set by the MouseDown of this same click. Only cell hits show row
        ' details.
        If objHitInfo.HitInfoType <> HitInfoType.Cell Then Exit Sub

        Try
            cmnuDisplayRow_Click(Nothing, Nothing)
        Catch ex As Exception
            ShowAlert("Error getting error details", "Error", "OK", "", "", 1, 0, False)
        Finally
            If dsTemp IsNot Nothing Then dsTemp.Dispose()
            dsTemp = Nothing
        End Try

    End Sub

    Private Sub tvwDataset_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwDataset.MouseDown

        ' Hit info is recorded on every button press, not only right-clicks, because the
        ' double-click and menu handlers read it later.
        objHitInfo = DirectCast(sender, TreeList).CalcHitInfo(New Point(e.X, e.Y))

        If e.Button = System.Windows.Forms.MouseButtons.Right Then

            ' A right-click on a cell shows every menu item. Anywhere else, only Clear Search is
            ' shown.
            If objHitInfo.HitInfoType = HitInfoType.Cell Then
                For Each tool As ToolStripItem In cmnuContext.Items
                    tool.Visible = True
                Next
                tvwDataset.ContextMenuStrip = cmnuContext
            Else
                For Each tool As ToolStripItem In cmnuContext.Items
                    tool.Visible = (tool Is cmnuClearSearch)
                Next
                tvwDataset.ContextMenuStrip = cmnuContext
            End If

        End If


    End Sub

    ''' <summary>
    ''' Fills all five filter labels with preset field names. The filter text boxes are left
    ''' unchanged.
    ''' </summary>
    Private Sub lblDataSummary_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblDataSummary.DoubleClick

        'Set "Most Common" Filters

        lblFilter1.Text = "LANLAREL_Login_Name"
        lblFilter2.Text = "MachineName"
        lblFilter3.Text = "NetworkUserName"
        lblFilter4.Text = "UserName"
        lblFilter5.Text = "IpAddress"

    End Sub

    ''' <summary>
    ''' Lists the column captions of the first source table in a chooser. Returns the selected
    ''' caption on OK and "" on any other result. The chooser is disposed before returning.
    ''' </summary>
    Private Function GetFieldName() As String

        Dim frmList As dlgListChooser = New dlgListChooser
        Dim strFieldName As String
        Dim dcField As DataColumn


        If dsSourceDataset Is Nothing Then

        Else

            With frmList
                .Text = "Fields Available to Filter"
                .lblListTitle.Text = "Choose Field to Filter"
                For Each dcField In dsSourceDataset.Tables(0).Columns
                    .lstList.Items.Add(dcField.Caption)
                Next
                If .ShowDialog = Windows.Forms.DialogResult.OK Then
                    strFieldName = .lstList.SelectedItem.ToString
                Else
                    strFieldName = ""
                End If
            End With

        End If

        frmList.Dispose()
        Return strFieldName

    End Function

#End Region
End Class
