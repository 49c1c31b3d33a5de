' An About dialog that closes from its button and, when it loads, has its position checked by the
' shared UI helper.
Imports System.Windows.Forms

Friend Class frmShowAbout
    '''*******************************************************************************************
    '''*******************************************************************************************
    ''' <summary>
    ''' Close form button
    ''' </summary>
    Private Sub btnClose_Click(ByVal sender As System.Object, _
                             ByVal e As System.EventArgs) _
                             Handles btnClose.Click
        Me.Close()

    End Sub

    '''*******************************************************************************************
    ''' <summary>
    ''' Makes sure the form is positioned on screen
    ''' </summary>
    Private Sub frmShowAbout_Load(ByVal sender As System.Object, _
                                  ByVal e As System.EventArgs) _
                                  Handles Me.Load

        ' Load fires before the form is first displayed, so any position change made here happens
        ' before the window appears.
        DFM_Core.Functions.UI.ValidateFormPosition(Me)

    End Sub

End Class
