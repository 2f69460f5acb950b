Option Strict Off
Option Explicit On 
Partial Public Class Aj_2775
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Edits one resource record in a fixed dialog: a zero iResourceID means add, and any other
	''' value makes Load fetch that record through r.Aj_309. Typing in any of the three boxes sets
	''' bDataChanged. OK saves and closes, Apply saves and stays open, and closing with unsaved
	''' edits offers to save first. Every save goes through lclUpdate, which validates, copies the
	''' boxes onto r, calls r.Aj_327 and on success refreshes the id for later saves.
	''' </summary>
	Public Sub New(ByVal Resources As Aj_597)
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		r = Resources
        strResourceName = aj_44.aj_227("aj_46")
	End Sub
	Public Sub New(ByVal Resources As Aj_597, ByVal ID As Integer)
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		r = Resources
        ' A nonzero ID makes Load fetch and show that record instead of starting a new one.
        iResourceID = ID
        strResourceName = aj_44.aj_227("aj_46")
	End Sub
	Public Sub New(ByVal Resources As Aj_597, ByVal szName As String)
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		r = Resources
        strResourceName = szName
        ' Zero selects add mode in Load, which then puts szName into the server box.
        iResourceID = 0
	End Sub
#End Region
	''' <summary>
	''' Zero until a save succeeds; after that it holds whatever r.Aj_325 returned for the saved
	''' server name.
	''' </summary>
	Private iResourceID As Integer
	Private iUpdateType As Integer
	Private strResourceName As String ' Name to use when adding
	Private r As Aj_597 ' parent storage object
	Private bDataChanged As Boolean
	Private Const ADD_TYPE As Integer = 1
	Private Const UPD_TYPE As Integer = 2
	
    Private Sub Resources_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Aj_1921.Prologue(Me)

        If iResourceID = 0 Then
            iUpdateType = ADD_TYPE
            Me.Text = "Add Resource"
            txtServer.Text = strResourceName
        Else
            iUpdateType = UPD_TYPE
            r.Aj_309(iResourceID) ' fetch the specified resource
            ' When r.Status is false, the boxes stay empty and the caption keeps its designer
            ' text.
            If r.Status Then
                txtServer.Text = r.Server
                txtLocation.Text = r.Location
                txtDescription.Text = r.Description
                Me.Text = "Update Resource: " & r.Server & aj_44.aj_227("aj_578")
            End If
        End If
        ' set change detection where fields are changed by the user
        AddHandler txtDescription.TextChanged, AddressOf TxtChanged
        AddHandler txtLocation.TextChanged, AddressOf TxtChanged
        AddHandler txtServer.TextChanged, AddressOf TxtChanged
        ' The handlers were attached only after the boxes were filled, so Load's own text
        ' assignments leave this False.
        bDataChanged = False
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Resources_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Dim returnValue As Integer

        If bDataChanged Then
            returnValue = Aj_1921.Aj_1953("Save your changes?", RegTools.PutMsgTypes.gblCancelOk, 3)

            Select Case returnValue
                ' Cancel keeps the dialog open and skips Epilogue, since the form is not closing.
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
                Case MsgBoxResult.No
                ' Yes saves first; a failed validation or save cancels the close so the edits stay
                ' on screen.
                Case MsgBoxResult.Yes
                    ' save data and exit
                    If Not lclUpdate() Then
                       e.Cancel = True
                       Exit Sub
                    End If
            End Select
        End If
        Aj_1921.Epilogue(Me)
    End Sub

    Private Function lclUpdate() As Boolean
        ' Update the current recordset from the form data and save it
        If Not ValidateData() Then
            lclUpdate = False
            Exit Function
        End If

        r.Server = txtServer.Text
        r.Location = txtLocation.Text
        r.Description = txtDescription.Text

        If r.Aj_327(iResourceID) Then
            Me.Text = "Update Resource: " & r.Server & aj_44.aj_227("aj_578")
            bDataChanged = False
            Aj_1921.obnetoMainref.StatusBar1.Panels(0).Text = "Updated successfully"
            ' 2 is the value of UPD_TYPE.
            iUpdateType = 2
            ' The next Apply or OK then passes this looked-up id to r.Aj_327 instead of zero.
            iResourceID = r.Aj_325(r.Server)
            lclUpdate = True
        Else
            lclUpdate = False
        End If
    End Function

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        If lclUpdate() Then
            Close()
        End If
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        lclUpdate()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    Private Sub TxtChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        bDataChanged = True
    End Sub

    ''' <summary>
    ''' Returns False, the Boolean default reached through Exit Function, when the server name is
    ''' empty or only spaces; location and description may be blank.
    ''' </summary>
    Private Function ValidateData() As Boolean
        If txtServer.Text.Trim = "" Then
            Aj_1921.Aj_1953("Please input a server name", RegTools.PutMsgTypes.gblError, 0)
            txtServer.Focus()
            Exit Function
        End If
        ValidateData = True
    End Function
End Class
