Public Class tsDetails

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	''' <summary>
	''' Copies the server's details into fields instead of onto the controls, because the controls
	''' exist only after InitializeComponent; the Load handler later moves them onto the labels.
	''' </summary>
	Public Sub New(ByVal ts As Aj_689)
		MyBase.New()
		szServerName = ts.Server
		szContact = ts.Contact
		szLocation = ts.Location
		szPolicies = ts.Policy
		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

	End Sub

	''' <summary>
	''' These fields hold the values between construction and Load. With the parameterless
	''' constructor they stay Nothing.
	''' </summary>
	Private szServerName As String
	Private szContact As String
	Private szPolicies As String
	Private szLocation As String

	Private Sub tsDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Aj_1921.Prologue(Me)
		lblName.Text = szServerName
		lblContact.Text = szContact
		lblLocation.Text = szLocation
		txtPolicy.Text = szPolicies
		Cursor.Current = Cursors.Default
	End Sub


	Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
		Close()
	End Sub

	Private Sub cmdNotify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNotify.Click
		'gather all relevant information
		'BUT it has to be mailto format
		'so...
		Dim szNotify As String
		' cr & lf = "%0D"
		szNotify = "mailto:" & szContact & "?Subject=Move To OS"
		' Only the first "=" after Body separates the name from the value, so the body text itself
		' begins with the remaining equals signs.
		szNotify = szNotify & "&Body==================Move To OS Form================" & "%0D%0D"
		szNotify = szNotify & "OS Administrator: " & "%0D"
		szNotify = szNotify & "Server Name: " & szServerName & "%0D"
		szNotify = szNotify & "Current Scan Rating: " & "%0D%0D"
		szNotify = szNotify & "Current Machine Specifications (Processor, RAM): " & "%0D"
		' The contact and server name are joined into the link as they are, with no escaping, and
		' the finished link is passed to RegTools.ShellOpen.
		RegTools.ShellOpen(szNotify)
	End Sub
End Class
