' Declares the main form's designer-created menu items and DevExpress repository editors, together
' with private state fields for hit-test results, drag tracking, bitmaps and a pending item
' collection. Dispose releases the designer component container before handing off to the base
' form.
Imports System.Threading
Imports System.Web
Imports System.ComponentModel
Imports DevExpress.XtraTreeList.Columns
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports LANLAREL.UITools.Common

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMain

    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Components are released only on an explicit Dispose; a finalizer call passes False and
        ' skips them.
        If disposing Then
            ' The container stays Nothing when the designer created no non-visual components.
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' The base call runs whether or not disposing is True, so the form's own resources are
        ' always released.
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind event handlers to these fields, and assigning a new
    ''' object moves those handlers to it.
    ''' </summary>
    Friend WithEvents cmnuURLDFMFolder As System.Windows.Forms.MenuItem

    Friend WithEvents MenuItem11 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuURLDFMItem As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A DevExpress repository item is an in-place editor definition that grid or tree list columns
    ''' can share.
    ''' </summary>
    Friend WithEvents riThumbnail As DevExpress.XtraEditors.Repository.RepositoryItemPictureEdit
    Friend WithEvents mnuListView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuThumbnailView As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuItem12_SHH As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents riMemoEdit As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit
    Friend WithEvents mnuLogs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGatewayActivity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuGatewayErrors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLANLARELErrors As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuLocalActivity As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmnuClearSort As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem6 As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuTransactionsProject As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuURLDFMItemMail As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuURLDFMFolderMail As System.Windows.Forms.MenuItem
    Friend WithEvents cmnuAddViewableFormat As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSepRFISubmit As System.Windows.Forms.ToolStripSeparator
#End Region

    ''' <summary>
    ''' TreeListHitInfo holds the result of a DevExpress tree list hit test.
    ''' </summary>
    Private oHitInfoItem As DevExpress.XtraTreeList.TreeListHitInfo
    Private oHitInfoFolder As DevExpress.XtraTreeList.TreeListHitInfo
    Private oPendingItemCollection As PelnoRa.DORVODOR_LANLAREL_FolderItemCollection3
    Private bAdministrator As Boolean
    Private m_frmConnecting As GarviTo.dlgConnecting
    ''' <summary>
    ''' As a structure, this Rectangle starts zero-sized at the origin until assigned.
    ''' </summary>
    Private dragBoxFromMouseDown As System.Drawing.Rectangle
    Private bmpMissingThumbnail As System.Drawing.Bitmap
    Private bmpUnknownFile As System.Drawing.Bitmap
    Private bmpEditFile As System.Drawing.Bitmap
    Private oThumbnailSize As System.Drawing.Size
    ''' <summary>
    ''' The array is Nothing until something assigns it.
    ''' </summary>
    Private sDragDropList() As String

End Class
