' A form that adds a new contact or edits an existing one, reading and writing the record through
' the Aj_282 object passed to its constructor. Passing no ID, or an ID of 0, opens it in add mode;
' any other ID makes Load fetch that record with Aj_309 and fill the text boxes from it. Save and
' Apply both go through lclUpdate, which validates the data, copies the controls back onto the
' object and stores them with Aj_327. A dirty flag, set by the change handlers, makes closing ask
' whether to save, discard or stay.
Option Strict Off
Option Explicit On

Partial Public Class Aj_1025

    ''' <summary>
    ''' With no ID given, iContactID is 0, so Load treats the form as a new contact.
    ''' </summary>
    Public Sub New(ByVal Aj_1025 As Aj_282)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        c = Aj_1025
        iContactID = 0
    End Sub

    ''' <summary>
    ''' An ID other than 0 makes Load fetch that record and switch to update mode.
    ''' </summary>
    Public Sub New(ByVal Aj_1025 As Aj_282, ByVal ID As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        c = Aj_1025
        iContactID = ID
    End Sub

    ''' <summary>
    ''' A value of 0 means nothing is stored yet; after a successful save it is replaced by the ID
    ''' that Aj_325 finds for the name.
    ''' </summary>
    Private iContactID As Integer
    Private iUpdateType As Integer
    Private c As Aj_282
    ''' <summary>
    ''' Set by TxtChanged and the combo handler, cleared after loading and after each successful
    ''' save, and checked in Contacts_Closing.
    ''' </summary>
    Private bDataChanged As Boolean

    Private Const ADD_TYPE As Integer = 1
    Private Const UPD_TYPE As Integer = 2

#Region "Contacts window subs"

    Private Sub Contacts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        'Save activation order of windows
        Aj_1905.Prologue(Me)

        cmbPrefContact.BeginUpdate()
        ' The empty first entry lets the preferred contact method be left unset.
        cmbPrefContact.Items.Add("")
        cmbPrefContact.Items.Add("By Telephone")
        cmbPrefContact.Items.Add("By Cell Phone")
        cmbPrefContact.Items.Add("By Pager")
        cmbPrefContact.Items.Add("By Text/Pocket Message")
        cmbPrefContact.Items.Add("By E-mail")
        cmbPrefContact.Items.Add("Mail")
        cmbPrefContact.Items.Add("By Fax")
        cmbPrefContact.EndUpdate()

        If iContactID = 0 Then
            iUpdateType = ADD_TYPE
            Me.Text = "Add contact"
        Else
            iUpdateType = UPD_TYPE

            c.Aj_309(iContactID)
            ' If the fetch reports failure, the controls stay blank but the form remains in update
            ' mode with the same ID.
            If c.Status Then
                ' Fill in the controls with the data from the current record so everything is at it was when the user last left it
                txtcName.Text = c.cName
                txtOrg.Text = c.Org
                txtAddr1.Text = c.Addr1
                txtAddr2.Text = c.Addr2
                txtCity.Text = c.City
                txtState.Text = c.State
                txtZip.Text = c.Zip
                txtHPhone.Text = c.HomePhone
                txtWPhone.Text = c.WorkPhone
                txtMobile.Text = c.CellPhone
                txtPager1.Text = c.Pager1
                txtPager2.Text = c.Pager2
                txtPager3.Text = c.Pager3
                txtemail1.Text = c.email1
                txtemail2.Text = c.email2
                cmbPrefContact.Text = c.PrefContact

                Me.Text = "Contacts - " + c.cName + " [modified]"   ' Change the window text to the name of the contact
            End If
        End If

        ' Add a text changed event to every field so changes are tracked
        AddHandler txtAddr1.TextChanged, AddressOf TxtChanged
        AddHandler txtAddr2.TextChanged, AddressOf TxtChanged
        AddHandler txtCity.TextChanged, AddressOf TxtChanged
        AddHandler txtcName.TextChanged, AddressOf TxtChanged
        AddHandler txtemail1.TextChanged, AddressOf TxtChanged
        AddHandler txtemail2.TextChanged, AddressOf TxtChanged
        AddHandler txtHPhone.TextChanged, AddressOf TxtChanged
        AddHandler txtMobile.TextChanged, AddressOf TxtChanged
        AddHandler txtOrg.TextChanged, AddressOf TxtChanged
        AddHandler txtPager1.TextChanged, AddressOf TxtChanged
        AddHandler txtPager2.TextChanged, AddressOf TxtChanged
        AddHandler txtPager3.TextChanged, AddressOf TxtChanged
        AddHandler txtState.TextChanged, AddressOf TxtChanged
        AddHandler txtWPhone.TextChanged, AddressOf TxtChanged
        AddHandler txtZip.TextChanged, AddressOf TxtChanged
        ' The handlers are attached only after the fields are filled, so loading a record raises
        ' no TxtChanged. Resetting the flag here also discards any change event that the combo
        ' raised while its text was set.
        bDataChanged = False

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
    End Sub

    Private Function lclUpdate() As Boolean
        ' Either a File-Save or an apply was issued

        If Not ValidateData() Then Return False

        ' Every field is copied onto c before Aj_327 runs, so the store sees the values currently
        ' on screen.
        c.cName = txtcName.Text
        c.Org = txtOrg.Text
        c.Addr1 = txtAddr1.Text
        c.Addr2 = txtAddr2.Text
        c.City = txtCity.Text
        c.State = txtState.Text
        c.Zip = txtZip.Text
        c.HomePhone = txtHPhone.Text
        c.WorkPhone = txtWPhone.Text
        c.CellPhone = txtMobile.Text
        c.Pager1 = txtPager1.Text
        c.Pager2 = txtPager2.Text
        c.Pager3 = txtPager3.Text
        c.email1 = txtemail1.Text
        c.email2 = txtemail2.Text
        c.PrefContact = cmbPrefContact.Text

        ' For a new contact iContactID is 0 here. After success the ID is looked up by name, so a
        ' second Apply updates that record instead of passing 0 again.
        If c.Aj_327(iContactID) Then
            Me.Text = "Contacts - " + c.cName + " [modified]"
            Aj_1905.obnetoMainref.StatusBar1.Panels(0).Text = "Record successfully Added/Modified."
            bDataChanged = False

            iUpdateType = UPD_TYPE
            iContactID = c.Aj_325(c.cName)

            Return True
        Else
            Return False
        End If
    End Function

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' only close if the Update is requested
        If lclUpdate() Then Me.Close()
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' The form stays open, and if the save fails the dirty flag stays set.
        lclUpdate()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

#End Region

    Private Sub Contacts_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If bDataChanged Then
            ' Yes saves and keeps the form open if that save fails, No closes without saving, and
            ' Cancel keeps the form open and returns before Epilogue.
            Select Case Aj_1905.Aj_1937(aj_44.aj_227("aj_1087"), Aj_714.PutMsgTypes.gblCancelOk, 3)
                Case DialogResult.Yes
                    If Not lclUpdate() Then e.Cancel = True
                Case DialogResult.No
                Case DialogResult.Cancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If

        Aj_1905.Epilogue(Me)
    End Sub

    Private Sub TxtChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Any text box has changed.
        bDataChanged = True
    End Sub

    Private Sub cmbPrefContact_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbPrefContact.SelectedIndexChanged
        'listbox changes also cause the text changed event to be fired. But if the user
        ' selects a different value from the list, it doesn't. So handle that with this event
        bDataChanged = True
    End Sub

    Private Function ValidateData() As Boolean
        ' Trim means a name of only spaces is also rejected; no other field is checked.
        If txtcName.Text.Trim = "" Then
            Aj_1905.Aj_1937("Contact name is required.", Aj_714.PutMsgTypes.gblError, 0)
            txtcName.Focus()
            Return False
        End If

        Return True
    End Function
End Class
