' Shows one traffic server's name, contact, location and policy, and lets the user close the form
' or send a notice. The TrafficServer constructor copies those values into the fields, and the
' Load handler then copies them into the controls. The parameterless constructor leaves the fields
' as Nothing.
Option Strict Off
Option Explicit On
Public Class tsDetails
	Dim szServerName As String
	Dim szContact As String
	Dim szPolicies As String
	Dim szLocation As String

	Public Sub New()
		MyBase.New()
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
	End Sub
	
	Public Sub New(ByVal ts As TrafficServer)
		MyBase.New()
		
		szServerName = ts.Server
		szContact = ts.Contact
		szLocation = ts.Location
		szPolicies = ts.Policy
		
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		
	End Sub
	
	Private Sub tsDetails_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormStyle.Prologue(Me)

        lblName.Text = szServerName
        lblContact.Text = szContact
        lblLocation.Text = szLocation
        txtPolicy.Text = szPolicies
        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub
	
	Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
		Me.Close()
	End Sub
	
	Private Sub cmdNotify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNotify.Click
		
		Dim msg As String
		' Line breaks are written as %0D, the percent-encoded carriage return, rather than vbCr,
		' so the text keeps its layout only where it is later percent-decoded.
		msg = "Mail the duty consultant " & szContact & " about this server?"
		msg = msg & "%0D%0D"
		msg = msg & "Traffic Report%0D"
		msg = msg & "Server Name " & szServerName & "%0D"
		msg = msg & "-------------------------------------------------------------------------------------------------------------------------%0D%0D"
        msg = msg & "The server in the given location is supposed to be monitored as given in the policy,but no reports/alerts are detected%0D"
        ' The whole message is passed as one string; there is no separate recipient or subject.
        MailHelper.SendMail(msg)
		
	End Sub
End Class
