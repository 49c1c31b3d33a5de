' Partial DFM_Loose members for setup and imaging: a document picker, a licensing routine,
' design-index loading with cache recovery, 1bpp bitmap helpers, folder and log helpers, and a
' document-type chooser. SetFunctionality sets m_Best_Functionality, m_Medium_Functionality and
' m_sApplicationName from remote permissions or from encrypted cache files beside the assembly.
' LoadDesignIndexHelper clears m_Medium_Functionality when it fails. ConvertToG4Tiff writes into a
' locked 1bpp bitmap through SetIndexedPixel, MSB first, and leaves unmatched bits as they were.
' ClearBitmap sets every pixel to 1, so it gives a prefilled page for black-on-white painting.
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Runtime.InteropServices
Imports DFMcore
Imports DFMcore.DFM_Core
Imports DFMcore.DFM_Core.Functions
Imports PelnoRa

Partial Public NotInheritable Class DFM_Loose
    Inherits DFMcore.DFM_Core

    ''' <summary>
    ''' Shows a modal dlgLocalSelectByType in "Item" mode with trimmed product and folder IDs. It
    ''' returns whatever the dialog's SelectedItem holds, because the ShowDialog result is not
    ''' checked.
    ''' </summary>
    Public Function SelectLANLARELItem(Optional ByVal sProductID As String = "", Optional ByVal sFolderID As String = "", Optional ByVal sDefaultApplication As String = "DFM_AUTOCAD", Optional ByVal bLimitToProject As Boolean = False) As DFM_TablesDocumentsRow
        Dim dlg As New dlgLocalSelectByType
        dlg.SelectType = "Item"
        dlg.ParentClass = Me
        dlg.ProductID = sProductID.Trim
        dlg.FolderID = sFolderID.Trim
        dlg.LimitToProject = bLimitToProject
        dlg.DefaultApplication = sDefaultApplication
        dlg.Text = "Select LANLAREL Document"

        dlg.ShowDialog()

        ' SelectedItem is read while the dialog still exists, before Dispose on the next line.
        Dim selected_item As DFM_TablesDocumentsRow = dlg.SelectedItem

        If Not dlg Is Nothing Then dlg.Dispose()

        Return selected_item

    End Function

    ''' <summary>
    ''' Recomputes the licence tier in two stages. Stage one (enterprise) may grant both flags.
    ''' Stage two (pro) runs only if no tier is granted yet and may grant the medium flag. In each
    ''' stage the online path refreshes or deletes a cache file, and the offline path trusts that
    ''' file only if DecryptText of its content equals this machine's MachineName.
    ''' </summary>
    Public Sub SetFunctionality()
        Dim sAppDirectory As String = ""
        Dim sAbsFilePath As String = ""
        Dim sRaw As String

        Dim bFileSharingBasic As Boolean
        Dim bFileSharingProjectLibraries As Boolean
        Dim bEnterpriseSystemOnly As Boolean
        Dim bRenamingAndRevisionTracking As Boolean
        Dim bAdvancedFolderManipulation As Boolean
        ' Despite its prefix, this is a string holding "Unknown", "Yes" or "No". It stays
        ' "Unknown" when the network is down, so the final branches that test "Yes" are all false
        ' offline.
        Dim bUseRemote As String = "Unknown"

        ' Both flags are cleared at the start, so a grant from an earlier call never carries over.
        ' m_sApplicationName is not reset here.
        m_Medium_Functionality = False
        m_Best_Functionality = False

        ' The licence cache files are kept in the folder of the executing assembly, not in the
        ' design space.
        sAppDirectory = System.Reflection.Assembly.GetExecutingAssembly().Location
        sAppDirectory = Path.GetDirectoryName(sAppDirectory)

        '### File Sharing 1.0 permissions
        bFileSharingBasic = False
        bFileSharingProjectLibraries = False

        '### PDM permissions (high level)
        bEnterpriseSystemOnly = False

        '### PDM permissions (low level)
        bRenamingAndRevisionTracking = False
        bAdvancedFolderManipulation = False

        '### Enterprise Permission
        Try
            sAbsFilePath = Path.Combine(sAppDirectory, "LicenseType1.ini")

            ' With a network, the cache file is rewritten or removed from the server's answer.
            ' Without one, the cached file is the only source of the grant.
            If My.Computer.Network.IsAvailable Then
                If bUseRemote = "Unknown" Then
                    ' The Remote library is probed by function name, so a Remote without this
                    ' function gives "No". Online, that leaves stage one granting nothing and
                    ' leaves LicenseType1.ini untouched.
                    If Remote.FunctionalityExists("CheckClientAndServerPermissions") Then
                        bUseRemote = "Yes"
                    Else
                        bUseRemote = "No"
                    End If
                End If

                If bUseRemote = "Yes" Then
                    If Remote.FunctionalityExists("GetPromptSettings") Then
                        Dim bAllowCacheOptions As Boolean = False
                        Dim bAllowReauth As Boolean = False
                        ' Both booleans are ByRef outputs. The login prompt appears only if either
                        ' one comes back True.
                        Remote.GetPromptSettings(bAllowCacheOptions, bAllowReauth)
                        If bAllowCacheOptions OrElse bAllowReauth Then
                            Dim appinfo As FileVersionInfo = FileVersionInfo.GetVersionInfo(System.Reflection.Assembly.GetExecutingAssembly().Location)
                            ' If the login is declined, the Sub returns at once. Both flags stay
                            ' False, stage two and the final naming never run, and
                            ' m_sApplicationName keeps its earlier value.
                            If Remote.PromptLogin(bAllowCacheOptions, bAllowReauth, , , _
                                    appinfo.LegalCopyright & vbCrLf & "All rights reserved.", ApplicationName) = False Then
                                Return
                            End If
                            appinfo = Nothing
                        End If
                    End If

                    ' Fills all five permission flags by reference. Stage two later reuses the two
                    ' low-level flags from this call.
                    Remote.CheckClientAndServerPermissions(bFileSharingBasic _
                                                    , bFileSharingProjectLibraries _
                                                    , bEnterpriseSystemOnly _
                                                    , bRenamingAndRevisionTracking, bAdvancedFolderManipulation, "")
                    ' The top tier needs both flags. Setting m_Medium_Functionality as well makes
                    ' stage two skip entirely.
                    If bEnterpriseSystemOnly AndAlso bFileSharingProjectLibraries Then
                        m_Best_Functionality = True
                        m_Medium_Functionality = True
                        m_sApplicationName = "Manage Documents (PDM Enterprise)"
                        ' Overwrites the file (append is False) with the encrypted machine name.
                        ' This is the value the offline branch at the Else later compares against.
                        My.Computer.FileSystem.WriteAllText(sAbsFilePath, EncryptText(ParentSettingsCore.MachineName, sDFMCoreDllHash), False)
                    ElseIf File.Exists(sAbsFilePath) Then
                        ' An online denial removes the stale file, so a later offline start cannot
                        ' grant the tier from it.
                        DeleteROFile(sAbsFilePath)
                    End If
                    GoTo skip_permissions
                End If 'Remote
            Else
                If File.Exists(sAbsFilePath) Then
                    sRaw = My.Computer.FileSystem.ReadAllText(sAbsFilePath)
                    ' The grant holds only when the decrypted content equals MachineName exactly.
                    ' A missing file, or content that decrypts to anything else, leaves the flags
                    ' False.
                    If DecryptText(sRaw, sDFMCoreDllHash) = ParentSettingsCore.MachineName Then
                        m_Best_Functionality = True
                        m_Medium_Functionality = True
                        m_sApplicationName = "Manage Documents (PDM Enterprise)"
                    End If 'decryption
                End If 'File.exists
            End If 'Network
skip_permissions:

        Catch ex As Exception
            ' Any failure in stage one, such as file IO or a Remote call, revokes both flags. The
            ' permission flags already returned still reach stage two.
            m_Best_Functionality = False
            m_Medium_Functionality = False
        End Try

        '### PDM Pro Permission
        Try
            ' Stage two is skipped when stage one already granted, because a granted stage one
            ' also set m_Medium_Functionality.
            If Not m_Medium_Functionality Then

                sAbsFilePath = Path.Combine(sAppDirectory, "LicenseType2.ini")

                If My.Computer.Network.IsAvailable Then
                    ' Uses the flags from the stage-one server call. Without that call both are
                    ' False, so this branch deletes the cache instead.
                    If bAdvancedFolderManipulation AndAlso bRenamingAndRevisionTracking Then
                        m_Medium_Functionality = True
                        m_sApplicationName = "Manage Documents (PDM Pro)"
                        My.Computer.FileSystem.WriteAllText(sAbsFilePath, EncryptText(ParentSettingsCore.MachineName, sDFMCoreDllHash), False)
                    Else
                        If File.Exists(sAbsFilePath) Then
                            DeleteROFile(sAbsFilePath)
                        End If
                    End If
                Else
                    If File.Exists(sAbsFilePath) Then
                        sRaw = My.Computer.FileSystem.ReadAllText(sAbsFilePath)
                        ' Same machine-name check as stage one, but against LicenseType2.ini, and
                        ' only the medium flag is granted.
                        If DecryptText(sRaw, sDFMCoreDllHash) = ParentSettingsCore.MachineName Then
                            m_Medium_Functionality = True
                            m_sApplicationName = "Manage Documents (PDM Pro)"
                        End If 'decryption
                    End If 'File.exists
                End If 'network
            End If
        Catch ex As Exception
            ' A failure here revokes only the medium flag. A top-tier grant from stage one cannot
            ' reach this point, because stage two was skipped.
            m_Medium_Functionality = False
        End Try

        ' Naming order: remote with basic sharing and no tier gets the first name. Any remote
        ' session without basic sharing gets "No License", whatever tier was granted. Otherwise,
        ' having no tier gives the bullet-wrapped name.
        If (Not m_Medium_Functionality) AndAlso bFileSharingBasic AndAlso bUseRemote = "Yes" Then
            m_sApplicationName = "GarraRio"
        ElseIf bUseRemote = "Yes" AndAlso Not bFileSharingBasic Then
            m_sApplicationName = "No License"
        ElseIf Not m_Medium_Functionality Then
            m_sApplicationName = "•GarraRio•"
        End If

    End Sub

    ''' <summary>
    ''' Create the design index if it does not exist.  Loading the DFM_TablesLocal causes 
    ''' automatic creation of blank index upon version mismatch.  Any exceptions are logged
    ''' </summary>
    ''' <returns>Returns "Success" or "Fail"</returns>
    ''' <remarks></remarks>
    Public Function LoadDesignIndexHelper() As String
        ' Besides "Success" and "Fail", this also returns "Cancel" or "Delete" after the cache
        ' prompt. In those two cases the index has not been loaded, so the caller must decide
        ' whether to retry.
        Try
            FileOps.LoadDesignIndexXML()
            Return "Success"
        Catch ex As Exception
            ' Only an exception whose message contains "DFM_071" gets the recovery prompt. Any
            ' other exception is shown to the user and gives "Fail".
            If ex.Message.Contains("DFM_071") Then
                Dim answer As String
                answer = ShowAlert("An old version of the DFM file cache was detected.  Choose Delete to send all the downloaded cache " & _
                                     "files to the Recycle Bin, or choose Cancel to quit.  If you choose Cancel, you can manually go to folder '" _
                                     & Settings.Core.DesignSpacePath & "' and move the content to a backup location.  If you choose Delete, you can " & _
                                     "restore content later using the Recycle Bin.", "Incompatible Cache", "Delete", "Cancel")

                ' ShowAlert returns the chosen button text. Any answer other than "Cancel" takes
                ' the delete branch.
                If answer = "Cancel" Then
                    Try
                        ' Opens the design space folder in the shell so the user can move its
                        ' content, then reports "Cancel".
                        System.Diagnostics.Process.Start(Settings.Core.DesignSpacePath)
                        Return "Cancel"
                    Catch e2 As Exception
                        m_Medium_Functionality = False
                        Return "Fail"
                    End Try
                Else
                    Try
                        ' AllDialogs shows the shell's progress and confirmation dialogs. If the
                        ' user cancels there, the call throws, which lands in the Catch and
                        ' returns "Fail".
                        My.Computer.FileSystem.DeleteDirectory(Settings.Core.DesignSpacePath, Microsoft.VisualBasic.FileIO.UIOption.AllDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                        Return "Delete"
                    Catch e1 As Exception
                        m_Medium_Functionality = False
                        Return "Fail"
                    End Try
                End If
            Else
                DFMex.ShowException(DFMex.FormatMessage(ex.Message), ex.ToString)
                m_Medium_Functionality = False
                Return "Fail"
            End If

        End Try
    End Function

    ''' <summary>
    ''' Copies BitmapIn into the 1bpp BitmapOut at offset (x, y), binarising by brightness. When
    ''' BitmapOut is Nothing, a same-size bitmap with the same resolution is created and handed back
    ''' through ByRef. The method never encodes a file; it only sets or clears bits in the output.
    ''' </summary>
    Public Sub ConvertToG4Tiff(ByRef BitmapIn As Bitmap, ByRef BitmapOut As Bitmap, ByVal PaintBlackOnWhite As Boolean, Optional ByVal x As Integer = 0, Optional ByVal y As Integer = 0)
        Dim bitmap_data0 As BitmapData = Nothing
        Dim bitmap_data1 As BitmapData = Nothing

        Try


            ' Lock bitmap so we can access its bits
            Dim ByteIndex As Integer
            Dim ImageByte As Byte
            Dim ScanLine As Integer
            Dim ScanLinePixel As Integer

            ' Convert to 1bpp
            If Not BitmapOut Is Nothing Then
                If BitmapOut.PixelFormat <> PixelFormat.Format1bppIndexed Then
                    DFMex.ThrowEx(New Exception("Can not convert image to G4Tiff.  Invalid output bitmat pixel format passed " & BitmapOut.PixelFormat.ToString & ". Output must be 1bppIndexed."))
                    Exit Sub
                End If
            Else
                ' A freshly made output is exactly the input's size, so the offset is forced to 0,
                ' 0 to keep every write inside it.
                BitmapOut = New Bitmap(BitmapIn.Width, BitmapIn.Height, PixelFormat.Format1bppIndexed)
                BitmapOut.SetResolution(BitmapIn.HorizontalResolution, BitmapIn.VerticalResolution)
                x = 0
                y = 0
            End If

            ' The input is locked in its own pixel format, so the raw bytes keep that format's
            ' layout, which the Select Case below decodes.
            bitmap_data0 = BitmapIn.LockBits(New Rectangle(0, 0, BitmapIn.Width, BitmapIn.Height), ImageLockMode.ReadOnly, BitmapIn.PixelFormat)
            ' The whole page is locked and x, y are added to each write, since libgdiplus writes
            ' a locked 1bpp sub-rectangle back to the wrong place. The region (x, y, input width,
            ' input height) must still lie fully inside BitmapOut: CreateMultiPageTIF's pages hold
            ' every frame, and the RFI sheet is converted at 0, 0.
            bitmap_data1 = BitmapOut.LockBits(New Rectangle(0, 0, BitmapOut.Width, BitmapOut.Height), ImageLockMode.ReadWrite, BitmapOut.PixelFormat)

            ' A 1bpp input is copied bit for bit. PaintBlackOnWhite and brightness play no part,
            ' so the source bit values pass through unchanged.
            If BitmapIn.PixelFormat = PixelFormat.Format1bppIndexed Then
                ' Shortcut
                If (x <> 0) Then
                    For ScanLinePixel = 0 To BitmapIn.Width - 1
                        SetIndexedPixel(ScanLinePixel, 0, bitmap_data0, False)
                        SetIndexedPixel(ScanLinePixel, BitmapIn.Height - 1, bitmap_data0, False)
                    Next
                End If
                If (y <> 0) Then
                    For ScanLine = 0 To BitmapIn.Height - 1
                        SetIndexedPixel(0, ScanLine, bitmap_data0, False)
                        SetIndexedPixel(BitmapIn.Width - 1, ScanLine, bitmap_data0, False)
                    Next
                End If
                For ScanLine = 0 To BitmapIn.Height - 1
                    For ScanLinePixel = 0 To BitmapIn.Width - 1
                        ' Bit for pixel p of a 1bpp row: byte Stride*row + p>>3, mask &H80 >> (p
                        ' And 7). For example, p = 10 reads byte 1 with mask &H20.
                        ImageByte = Marshal.ReadByte(bitmap_data0.Scan0, ScanLine * bitmap_data0.Stride + (ScanLinePixel >> 3))
                        SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, (ImageByte And (&H80 >> (ScanLinePixel And &H7))) <> 0)
                    Next
                Next
                ' Exit Sub inside the Try still runs the Finally, so both bitmaps are unlocked.
                Exit Sub
            End If

            ' Each pixel writes only in two cases. With PaintBlackOnWhite, brightness < 0.5 clears
            ' the bit; otherwise brightness > 0.5 sets it. All other bits keep their prior value,
            ' so the output must be prefilled. GetBrightness is (max+min)/510, so RGB 128,128,128
            ' gives 0.502 and counts as light, while 127,127,127 gives 0.498 and counts as dark.
            For ScanLine = 0 To BitmapIn.Height - 1
                For ScanLinePixel = 0 To BitmapIn.Width - 1
                    Select Case BitmapIn.PixelFormat
                        ' Memory order is B, G, R, A, so offsets +3, +2, +1, +0 feed FromArgb(A,
                        ' R, G, B). Alpha does not change GetBrightness, so a fully transparent
                        ' black pixel still counts as dark.
                        Case PixelFormat.Format32bppArgb
                            ' Each pixel uses bytes for Blue, Green, Red and Alpha
                            ByteIndex = ScanLine * bitmap_data0.Stride + ScanLinePixel * 4
                            If PaintBlackOnWhite Then
                                ' Set pixel to 0 if white
                                If Color.FromArgb(Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 3), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 2), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 1), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 0)).GetBrightness < 0.5 Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, False)
                                End If
                                ' Set pixel to 0 if transparent
                                If (x <> 0 OrElse y <> 0) AndAlso (ScanLinePixel = 0 OrElse ScanLine = 0 OrElse _
                                        ScanLinePixel = BitmapIn.Width - 1 OrElse ScanLine = BitmapIn.Height - 1) Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, False)
                                End If
                            Else
                                ' Set pixel to 1 if black
                                If Color.FromArgb(Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 3), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 2), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 1), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 0)).GetBrightness > 0.5 Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, True)
                                End If
                                ' Set pixel to 1 if transparent
                                If (x <> 0 OrElse y <> 0) AndAlso (ScanLinePixel = 0 OrElse ScanLine = 0 OrElse _
                                        ScanLinePixel = BitmapIn.Width - 1 OrElse ScanLine = BitmapIn.Height - 1) Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, True)
                                End If
                            End If
                        ' The fourth byte is ignored here. In PArgb the colour bytes are
                        ' premultiplied by alpha, so partly transparent pixels read darker than
                        ' their colour.
                        Case PixelFormat.Format32bppPArgb, PixelFormat.Format32bppRgb
                            ' Each pixel uses bytes for Blue, Green, Red
                            ByteIndex = ScanLine * bitmap_data0.Stride + ScanLinePixel * 4
                            If PaintBlackOnWhite Then
                                ' Set pixel to 0 if white
                                If Color.FromArgb(Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 2), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 1), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 0)).GetBrightness < 0.5 Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, False)
                                End If
                                ' Set pixel to 0 if transparent
                                If (x <> 0 OrElse y <> 0) AndAlso (ScanLinePixel = 0 OrElse ScanLine = 0 OrElse _
                                        ScanLinePixel = BitmapIn.Width - 1 OrElse ScanLine = BitmapIn.Height - 1) Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, False)
                                End If
                            Else
                                ' Set pixel to 1 if black
                                If Color.FromArgb(Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 2), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 1), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 0)).GetBrightness > 0.5 Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, True)
                                End If
                                ' Set pixel to 1 if transparent
                                If (x <> 0 OrElse y <> 0) AndAlso (ScanLinePixel = 0 OrElse ScanLine = 0 OrElse _
                                        ScanLinePixel = BitmapIn.Width - 1 OrElse ScanLine = BitmapIn.Height - 1) Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, True)
                                End If
                            End If
                        Case PixelFormat.Format24bppRgb
                            ' Each pixel uses bytes for Blue, Green, Red
                            ByteIndex = ScanLine * bitmap_data0.Stride + ScanLinePixel * 3
                            If PaintBlackOnWhite Then
                                ' Set pixel to 0 if white
                                If Color.FromArgb(Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 2), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 1), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 0)).GetBrightness < 0.5 Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, False)
                                End If
                                ' Set pixel to 0 if transparent
                                If (x <> 0 OrElse y <> 0) AndAlso (ScanLinePixel = 0 OrElse ScanLine = 0 OrElse _
                                        ScanLinePixel = BitmapIn.Width - 1 OrElse ScanLine = BitmapIn.Height - 1) Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, False)
                                End If
                            Else
                                ' Set pixel to 1 if black
                                If Color.FromArgb(Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 2), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 1), _
                                                  Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex + 0)).GetBrightness > 0.5 Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, True)
                                End If
                                ' Set pixel to 1 if transparent
                                If (x <> 0 OrElse y <> 0) AndAlso (ScanLinePixel = 0 OrElse ScanLine = 0 OrElse _
                                        ScanLinePixel = BitmapIn.Width - 1 OrElse ScanLine = BitmapIn.Height - 1) Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, True)
                                End If
                            End If
                        Case PixelFormat.Format8bppIndexed
                            ' Each pixel uses 1 byte as an index into color table
                            ByteIndex = ScanLine * bitmap_data0.Stride + ScanLinePixel
                            If PaintBlackOnWhite Then
                                ' Set pixel to 0 if white
                                If BitmapIn.Palette.Entries(Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex)).GetBrightness < 0.5 Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, False)
                                End If
                                ' Set pixel to 0 if transparent
                                If (x <> 0 OrElse y <> 0) AndAlso (ScanLinePixel = 0 OrElse ScanLine = 0 OrElse _
                                        ScanLinePixel = BitmapIn.Width - 1 OrElse ScanLine = BitmapIn.Height - 1) Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, False)
                                End If
                            Else
                                ' Set pixel to 1 if black
                                If BitmapIn.Palette.Entries(Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex)).GetBrightness > 0.5 Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, True)
                                End If
                                ' Set pixel to 1 if transparent
                                If (x <> 0 OrElse y <> 0) AndAlso (ScanLinePixel = 0 OrElse ScanLine = 0 OrElse _
                                        ScanLinePixel = BitmapIn.Width - 1 OrElse ScanLine = BitmapIn.Height - 1) Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, True)
                                End If
                            End If
                        Case PixelFormat.Format4bppIndexed
                            ' Each pixel uses half a byte as an index into color table
                            ByteIndex = ScanLine * bitmap_data0.Stride + ScanLinePixel \ 2
                            ' Each byte contains two pixels
                            ImageByte = Marshal.ReadByte(bitmap_data0.Scan0, ByteIndex)

                            If PaintBlackOnWhite Then
                                If (ScanLinePixel And 1) = 1 Then
                                    ' Read low nibble of source byte
                                    If BitmapIn.Palette.Entries(ImageByte And &HF).GetBrightness < 0.5 Then
                                        SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, False)
                                    End If
                                Else
                                    ' Read high nibble of source byte
                                    If BitmapIn.Palette.Entries(ImageByte >> 4).GetBrightness < 0.5 Then
                                        SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, False)
                                    End If
                                End If
                                ' Set pixel to 0 if transparent
                                If (x <> 0 OrElse y <> 0) AndAlso (ScanLinePixel = 0 OrElse ScanLine = 0 OrElse _
                                        ScanLinePixel = BitmapIn.Width - 1 OrElse ScanLine = BitmapIn.Height - 1) Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, False)
                                End If
                            Else
                                If (ScanLinePixel And 1) = 1 Then
                                    ' Read low nibble of source byte
                                    If BitmapIn.Palette.Entries(ImageByte And &HF).GetBrightness > 0.5 Then
                                        SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, True)
                                    End If
                                Else
                                    ' Read high nibble of source byte
                                    If BitmapIn.Palette.Entries(ImageByte >> 4).GetBrightness > 0.5 Then
                                        SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, True)
                                    End If
                                End If
                                ' Set pixel to 1 if transparent
                                If (x <> 0 OrElse y <> 0) AndAlso (ScanLinePixel = 0 OrElse ScanLine = 0 OrElse _
                                        ScanLinePixel = BitmapIn.Width - 1 OrElse ScanLine = BitmapIn.Height - 1) Then
                                    SetIndexedPixel(x + ScanLinePixel, y + ScanLine, bitmap_data1, True)
                                End If
                            End If
                        ' The format is the same for every pixel, so an unsupported one is caught
                        ' at pixel 0, 0, before any output bit is written.
                        Case Else
                            DFMex.ThrowEx(New Exception("Can not convert image to G4Tiff.  Invalid input bitmat pixel format passed " & BitmapIn.PixelFormat.ToString))
                            Exit Sub
                    End Select
                Next
            Next
        Catch ex As Exception
            ' Rethrows with the original stack; the Finally below still unlocks.
            Throw
        Finally
            ' Only what was locked is unlocked, so a failed lock or a format error reaches the
            ' caller unmasked.
            If Not bitmap_data1 Is Nothing Then BitmapOut.UnlockBits(bitmap_data1)
            If Not bitmap_data0 Is Nothing Then BitmapIn.UnlockBits(bitmap_data0)
        End Try
    End Sub
    ''' <summary>
    ''' Sets (pixel True) or clears one bit in a locked 1bpp buffer, MSB first. For x = 13, y = 2
    ''' and Stride 8: the offset is 16 + 1 = 17 and the mask is &amp;H80 &gt;&gt; 5 = &amp;H04, so
    ''' clearing ANDs with &amp;HFB. x and y must lie inside the locked region, because the offset
    ''' is not checked. bmd is only read.
    ''' </summary>
    Public Sub SetIndexedPixel(ByVal x As Integer, ByVal y As Integer, ByRef bmd As BitmapData, ByVal pixel As Boolean)
        ' Set the pixel
        Dim del As Integer = (y * bmd.Stride) + (x >> 3)
        Dim pix As Byte = Marshal.ReadByte(bmd.Scan0, del)
        Dim mask As Byte = CType(&H80 >> (x And &H7), Byte)

        If (pixel) Then
            pix = CType(pix Or mask, Byte)
        Else
            pix = CType(pix And CType(mask Xor &HFF, Byte), Byte)
        End If

        Marshal.WriteByte(bmd.Scan0, del, pix)
    End Sub
    ''' <summary>
    ''' Fills a 1bpp bitmap with 1 bits. Writing whole bytes also sets the unused bits after the
    ''' last pixel of each row, but padding bytes past the last used byte of the Stride are not
    ''' touched.
    ''' </summary>
    Public Sub ClearBitmap(ByRef BitmapIn As Bitmap)
        Dim bitmap_data As New BitmapData
        ' Lock bitmap so we can access its bits
        Dim byte_offset As Integer
        Dim ScanLine As Integer
        Dim x As Integer

        If BitmapIn Is Nothing Then
            DFMex.ThrowEx(New Exception("Can not clear image.  The bitmap passed was Nothing"))
            Exit Sub
        End If

        If BitmapIn.PixelFormat <> PixelFormat.Format1bppIndexed Then
            DFMex.ThrowEx(New Exception("Can not clear image.  Invalid bitmat pixel format passed " & BitmapIn.PixelFormat.ToString))
            Exit Sub
        End If

        bitmap_data = BitmapIn.LockBits(New Rectangle(0, 0, BitmapIn.Width, BitmapIn.Height), ImageLockMode.ReadWrite, BitmapIn.PixelFormat)

        For ScanLine = 0 To BitmapIn.Height - 1
            ' Steps 8 pixels at a time so each row byte is written once. For example, width 10
            ' writes bytes 0 and 1.
            For x = 0 To BitmapIn.Width - 1 Step 8
                ' Pixel 1 stored in bit 7 of first byte, 0 = black, 1 = white
                byte_offset = ScanLine * bitmap_data.Stride + x \ 8
                Marshal.WriteByte(bitmap_data.Scan0, byte_offset, &HFF)
            Next
        Next
        BitmapIn.UnlockBits(bitmap_data)
    End Sub

    ''' <summary>
    ''' Returns the parent of DesignSpacePath. "C:\DFM\Design" gives "C:\DFM". With a trailing
    ''' separator, only that separator is removed, and a path with no folder gives "".
    ''' </summary>
    Public Function DFMStoragePath() As String
        Dim sPath As String = Settings.Core.DesignSpacePath

        Return Path.GetDirectoryName(sPath)
    End Function

    ''' <summary>
    ''' False only when creating the folder fails. With no DORVODOR display name set, nothing is
    ''' checked and True is returned.
    ''' </summary>
    Public Function CheckDFM_XML() As Boolean
        ' The folder is checked or created only when a display name is set.
        ' Directory.CreateDirectory also creates any missing parent folders.
        If Not Settings.Core.DORVODOR_Display_Name.Trim = "" Then
            If Not Directory.Exists(Settings.Core.DesignSpacePath) Then
                Try
                    Directory.CreateDirectory(Settings.Core.DesignSpacePath)
                    Return True
                Catch ex As Exception
                    Return False
                End Try
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Appends a separator line, the local timestamp and the text to DFMLocalLog.txt. It writes
    ''' only if the design space folder already exists and never creates it. Any IO error is
    ''' swallowed, so logging never throws to the caller.
    ''' </summary>
    Public Sub LogLocal(ByVal sLogText As String)
        ' The path comes from FileOps.DesignSpacePath, while the other helpers here read
        ' Settings.Core.DesignSpacePath.
        Dim sLogName As String = Path.Combine(FileOps.DesignSpacePath, "DFMLocalLog.txt")
        Dim sWriteToFile As String = ""

        Try
            If Directory.Exists(FileOps.DesignSpacePath) Then
                sWriteToFile = sWriteToFile & "-------------------------------------------------" & vbCrLf
                sWriteToFile = sWriteToFile & DateTime.Now.ToString & vbCrLf
                sWriteToFile = sWriteToFile & sLogText & vbCrLf
                My.Computer.FileSystem.WriteAllText(sLogName, sWriteToFile, True)
            End If
        Catch ex As Exception
            'Too Bad
        End Try
    End Sub

    ''' <summary>
    ''' When the list is Nothing or empty, or the dialog is cancelled, this returns an empty new
    ''' DORVODOR_LANLAREL_ItemType rather than Nothing. It returns Nothing only if OK is pressed with no
    ''' row selected.
    ''' </summary>
    Public Function SelectDocumentType(ByRef oDocTypeList As DORVODOR_LANLAREL_ItemTypeList, Optional ByVal sDefaultDocTypeID As String = "") As PelnoRa.DORVODOR_LANLAREL_ItemType
        Dim sLogContext As String = ""

        ' Starts as an empty new type, so the Nothing or empty list cases and a cancelled dialog
        ' return this object.
        Dim oType As PelnoRa.DORVODOR_LANLAREL_ItemType = New PelnoRa.DORVODOR_LANLAREL_ItemType
        Dim oInfo As PelnoRa.DORVODOR_LANLAREL_NameValueCollection = Nothing
        Dim dlgList As dlgListChooser = Nothing

        Dim sCurrentProcess As String = ""

        Dim eMessageGUI As String = ""
        Dim sMessageDisplay As String = ""
        Dim sDetail As String = ""
        Dim bAsk As Boolean = False
        Dim sMessageLog As String = ""

        Dim catchEx As Exception = Nothing

        Dim rValue As PelnoRa.DORVODOR_LANLAREL_ItemType

        oType = New PelnoRa.DORVODOR_LANLAREL_ItemType

        Try
            sLogContext = ""
            dlgList = New dlgListChooser()
            With dlgList
                dlgList.Text = "Document Type for New Documents"
                dlgList.lblListTitle.Text = "Select a Document Type for the New Documents"
            End With
            If IsNothing(oDocTypeList) Then
                ShowAlert("There are no document types in the LANLAREL system. Have the LANLAREL administrator create a document type then try again.", "No document type exists")
                Exit Try
            ElseIf oDocTypeList.Count < 1 Then
                ShowAlert("There are no document types in the LANLAREL system. Have the LANLAREL administrator create a document type then try again.", "No document type exists")
                Exit Try
            End If

            Select Case sLogContext.ToUpper
                Case ""
                    ' A single type is taken directly, without showing the dialog.
                    If oDocTypeList.Count = 1 Then
                        oType = oDocTypeList.Row(1)
                    Else
                        For Each doc_type As DORVODOR_LANLAREL_ItemType In oDocTypeList
                            dlgList.lstList.Items.Add(doc_type)
                        Next
                        bAsk = True
                    End If
            End Select

            If bAsk Then
                ' Preselects the row whose ID matches the default. If none matches, nothing is
                ' selected, and pressing OK then yields Nothing.
                If sDefaultDocTypeID <> "" Then
                    For Each doc_type As DORVODOR_LANLAREL_ItemType In dlgList.lstList.Items
                        If doc_type.ID = sDefaultDocTypeID Then
                            dlgList.lstList.SelectedIndex = dlgList.lstList.Items.IndexOf(doc_type)
                            Exit For
                        End If
                    Next
                End If

                If dlgList.ShowDialog() = DialogResult.OK Then
                    oType = CType(dlgList.lstList.SelectedItem, DORVODOR_LANLAREL_ItemType)
                End If
            End If
        Catch ex As Exception
            eMessageGUI = "Error"
            sMessageDisplay = "Error while selecting a document type."
            sDetail = ex.Message
            catchEx = ex
        Finally
            ' rValue must be captured before oType is set to Nothing below; reversing the order
            ' would always return Nothing.
            rValue = oType
            If Not IsNothing(dlgList) Then dlgList.Dispose()
            oType = Nothing
            oInfo = Nothing

        End Try

        ' The error is shown only after the dialog has been disposed, and only when the exception
        ' message is not empty. rValue still holds the value oType had when the exception struck.
        If sDetail <> "" Then
            If IsNothing(catchEx) Then
                ShowMessage(eMessageGUI, sMessageDisplay, DFMex.FormatMessage(sDetail))
            Else
                ShowMessage(eMessageGUI, sMessageDisplay, DFMex.FormatMessage(sDetail), catchEx.ToString)
            End If
        End If

        Return rValue
    End Function
End Class
