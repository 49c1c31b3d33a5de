''' <summary>
''' Shows a dialog whose backdrop is either plain WhiteSmoke or an embedded texture image, chosen by
''' a flag. The constructor only stores the flag, and the Load handler applies the look; after that,
''' the property setter restyles the form immediately.
''' </summary>
Public Class dlgConnecting

    Public Sub New(ByVal LookLikeContractor As Boolean)

        InitializeComponent()
        ' The field is set directly rather than through the property, so no styling happens until
        ' Load.
        bLookLikeContractor = LookLikeContractor

    End Sub

	Private bLookLikeContractor As Boolean = False

	Public Property LookLikeContractor() As Boolean
		Get
			Return bLookLikeContractor
		End Get
		Set(ByVal oValue As Boolean)
			bLookLikeContractor = oValue
			' Restyling here lets a change made after the form is shown take effect at once.
			If bLookLikeContractor = True Then
				Me.BackColor = System.Drawing.Color.WhiteSmoke
				Me.BackgroundImage = Nothing
			Else
				Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
			End If
		End Set
	End Property

	Private Sub dlgConnecting_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		If bLookLikeContractor = True Then
			Me.BackColor = System.Drawing.Color.WhiteSmoke
		Else
			Me.BackgroundImage = DFMcore.DFM_Core.Functions.UI.GetEmbeddedImage("BackdropTexture.gif")
		End If
	End Sub
End Class
