' A form for creating or editing one server resource through a shared Resources object. The
' constructor used decides the mode: an ID of 0 (or no ID) opens it for creating, optionally with
' a preset name, and any other ID loads that record. Typing in any text box marks the form as
' changed. Save, Apply and the save prompt on closing all go through lclUpdate, which validates
' the input, copies the fields into Resources, saves, and then switches the form to edit mode.
Option Strict Off
Option Explicit On

Imports ADODB
Imports System.Windows.Forms
Imports System.ComponentModel

Public Class ResourcesEdt
    ''' <summary>
    ''' Zero means a new record; it is set only by the constructors and refreshed after each
    ''' successful save.
    ''' </summary>
    Dim iResourceID As Integer
    Dim iUpdateType As Integer
    Dim strResourceName As String
	Private r As Resources
	Private bDataChanged As Boolean
	Const ADD_TYPE As Integer = 1
	Const UPD_TYPE As Integer = 2
	
	Public Sub New(ByVal Resources As Resources)
        MyBase.New()

        'Se llama a la funcion InitializeComponent
        InitializeComponent()

        'Agregue cualquier inicializacion luego de llamar a la funcion InitializeComponent()
        r = Resources
        strResourceName = ""
	End Sub
	
	Public Sub New(ByVal Resources As Resources, ByVal ID As Integer)
        MyBase.New()

        'Se llama a la funcion InitializeComponent
        InitializeComponent()

        'Agregue cualquier inicializacion luego de llamar a la funcion InitializeComponent()
        r = Resources
        iResourceID = ID
        strResourceName = ""
	End Sub
	
	''' <summary>
	''' Opens in create mode with the server box pre-filled with szName.
	''' </summary>
	Public Sub New(ByVal Resources As Resources, ByVal szName As String)
        MyBase.New()

        'Se llama a la funcion InitializeComponent
        InitializeComponent()

        'Agregue cualquier inicializacion luego de llamar a la funcion InitializeComponent()
        r = Resources
        strResourceName = szName
        iResourceID = 0
	End Sub
	
	Private Sub Resources_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Utilities.Prologue(Me)
		
		If iResourceID = 0 Then
			iUpdateType = ADD_TYPE
			Me.Text = "Create Server"
			txtServer.Text = strResourceName
		Else
			iUpdateType = UPD_TYPE
			'fill in screen with resource values.
			r.LoadResource(iResourceID)
			' If loading fails the boxes stay blank, but the form remains in update mode.
			If r.Status = True Then
				txtServer.Text = r.Server
				txtLocation.Text = r.Location
				txtDescription.Text = r.Description
				Me.Text = "Edit Server: " & r.Server
			End If
		End If
		
		' The handlers are attached only after the boxes are filled, so loading the record does
		' not count as a user change.
		AddHandler txtDescription.TextChanged, AddressOf TxtChanged
		AddHandler txtLocation.TextChanged, AddressOf TxtChanged
		AddHandler txtServer.TextChanged, AddressOf TxtChanged
		bDataChanged = False
		System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
	End Sub
	
	Private Sub Resources_Closing(ByVal eventSender As Object, ByVal eventArgs As CancelEventArgs) Handles MyBase.Closing
		
		Dim result As MsgBoxResult
		
		' Yes saves and keeps the form open if the save fails. No closes without saving. Cancel
		' keeps the form open and returns before Epilogue runs.
		If bDataChanged = True Then
			result = Utilities.PutMsg("Save Changes?", Globals.PutMsgTypes.gblCancelOk, MsgBoxStyle.YesNoCancel)
			'save server
			Select Case result
				Case MsgBoxResult.Yes
					
					If lclUpdate() = False Then
                        eventArgs.Cancel = True
					End If
				Case MsgBoxResult.No
				Case MsgBoxResult.Cancel
                    eventArgs.Cancel = True
					Exit Sub
			End Select
		End If
		
		Utilities.Epilogue(Me)
	End Sub
	Private Function lclUpdate() As Boolean
		
		If Me.ValidateData() = False Then
			lclUpdate = False
			Exit Function
		End If
		
		r.Server = txtServer.Text
		r.Location = txtLocation.Text
		r.Description = txtDescription.Text
		
		If r.SaveResource(iResourceID) = True Then
			Me.Text = "Edit Server: " & r.Server
			bDataChanged = False
			Utilities.obnetoMainref.StatusBar1.Panels(0).Text = "server saved"
			iUpdateType = UPD_TYPE
			' The ID is looked up again by server name, so a newly created record gets its real ID
			' and later saves no longer pass 0.
			iResourceID = r.GetResourceID(r.Server)
			lclUpdate = True
		Else
			lclUpdate = False
		End If
		
	End Function
	
	Private Sub cmdSave_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSave.Click
		If lclUpdate() = True Then
			Me.Close()
		End If
	End Sub
	
	Private Sub cmdApply_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdApply.Click
		
		' Apply saves but leaves the form open whether or not the save succeeds.
		lclUpdate()
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub TxtChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		bDataChanged = True
	End Sub
	
	Private Function ValidateData() As Boolean
		ValidateData = True
		
		' A name made only of spaces is rejected the same way as an empty one.
		If txtServer.Text.Trim = "" Then
			Utilities.PutMsg("Server name cannot be null.", Globals.PutMsgTypes.gblError, MsgBoxStyle.OkOnly)
			txtServer.Focus()
			ValidateData = False
			Exit Function
		End If
		
	End Function
End Class
