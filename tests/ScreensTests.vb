Imports System.Linq
Imports System.Reflection
Imports Xunit

' Every form and dialog opens with the resx images, icons and embedded images it loads. The one test
' that the screens' resources load; what the screens do is tested through the main window's jobs.
Public Class ScreensTests

    Private ReadOnly lstFailures As New List(Of String)
    Private sScreen As String = ""
    Private WithEvents tmrAnswer As New Timer With {.Interval = 100}

    ' Messages that a screen shows modally (no server stands behind these screens) are cancelled.
    Private Sub tmrAnswer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles tmrAnswer.Tick
        For Each oForm As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If oForm.Modal Then oForm.DialogResult = DialogResult.Cancel
        Next
    End Sub

    ' A missing resource fails in a designer's InitializeComponent (resx), in GetEmbeddedImage or
    ' when a LANLARELButton or LANLARELTabControl paints. Other Load errors come from opening a
    ' screen without what its caller sets up (server, item, settings); the tests of those jobs
    ' cover them.
    Private Sub Record(ByVal ex As Exception)
        Dim sError As String = ex.ToString()
        If {"InitializeComponent", "GetEmbeddedImage", "OnPaint", "DrawItem"}.Any(Function(s) sError.Contains(s)) Then
            lstFailures.Add(sScreen & ": " & sError)
        End If
    End Sub

    Private Sub Application_ThreadException(ByVal sender As Object, ByVal e As Threading.ThreadExceptionEventArgs)
        Record(e.Exception)
    End Sub

    ''' <summary>
    ''' Shows and closes a form holding a LANLARELButton and a LANLARELTabControl, and each form and
    ''' dialog of DFMcore, GarviTo and GarraRio. A constructor gets the plainest value of each
    ''' parameter (a new DFM_Loose where one is asked for).
    ''' </summary>
    <Fact>
    Public Sub EveryScreen_OpensWithItsResources()
        AddHandler Application.ThreadException, AddressOf Application_ThreadException
        tmrAnswer.Start()
        Try
            sScreen = "LANLARELButton and LANLARELTabControl"
            Dim oHost As New Form
            Dim oTabs As New PelnoRa.LANLARELTabControl
            oTabs.DrawMode = TabDrawMode.OwnerDrawFixed
            oTabs.TabPages.Add("Tab")
            oHost.Controls.Add(oTabs)
            oHost.Controls.Add(New PelnoRa.LANLARELButton)
            ShowAndClose(oHost)

            Dim oDFM As New GarviTo.DFM_Loose
            For Each oAssembly As Assembly In {GetType(DFMcore.DFM_Core).Assembly, GetType(GarviTo.DFM_Loose).Assembly, GetType(GarraRio.frmMain).Assembly}
                For Each oType As Type In oAssembly.GetTypes().Where(Function(t) t.IsSubclassOf(GetType(Form)))
                    sScreen = oType.FullName
                    Dim oCtor As ConstructorInfo = oType.GetConstructors(BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance)(0)
                    Dim oArgs As Object() = oCtor.GetParameters().Select(Function(p) If(p.ParameterType Is GetType(GarviTo.DFM_Loose), oDFM, If(p.ParameterType Is GetType(String), "", Activator.CreateInstance(p.ParameterType)))).ToArray()
                    Try
                        ShowAndClose(CType(oCtor.Invoke(oArgs), Form))
                    Catch ex As TargetInvocationException
                        Record(ex.InnerException)
                    End Try
                Next
            Next
        Finally
            tmrAnswer.Stop()
            RemoveHandler Application.ThreadException, AddressOf Application_ThreadException
        End Try
        Assert.True(lstFailures.Count = 0, String.Join(vbLf, lstFailures))
    End Sub

    Private Sub ShowAndClose(ByVal oForm As Form)
        oForm.Show()
        Application.DoEvents()
        oForm.Close()
        oForm.Dispose()
    End Sub

End Class
