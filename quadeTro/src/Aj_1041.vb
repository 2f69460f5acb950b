Imports System.ComponentModel

''' <summary>
''' Form that loads one contact through c into the text boxes, tracks edits in bDataChanged, and
''' writes the fields back through c on Save, Apply or a confirmed close.
''' </summary>
Public Class Aj_1041
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Used for a new contact: an ID of 0 makes Contacts_Load treat the form as an add and leave
    ''' the fields empty.
    ''' </summary>
    Public Sub New(ByVal oContact As Aj_282)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        c = oContact
        iContactID = 0

    End Sub
    ''' <summary>
    ''' Used for an existing contact: a nonzero ID makes Contacts_Load fetch that contact through
    ''' c.Aj_309 and fill the fields.
    ''' </summary>
    Public Sub New(ByVal oContact As Aj_282, ByVal ID As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        c = oContact
        iContactID = ID

    End Sub

#End Region

    ''' <summary>
    ''' Zero means no stored record yet; every successful save replaces it with the ID that c.Aj_325
    ''' finds for the saved name.
    ''' </summary>
    Private iContactID As Integer
    ''' <summary>
    ''' Set to ADD_TYPE or UPD_TYPE on load, and set to UPD_TYPE after each successful save.
    ''' </summary>
    Private iUpdateType As Integer
    Private c As quadeTro.Aj_282
    ''' <summary>
    ''' Set by any text box or combo change, cleared at the end of load and after a successful save,
    ''' and checked when the form closes.
    ''' </summary>
    Private bDataChanged As Boolean

    Private Const ADD_TYPE As Integer = 1
    Private Const UPD_TYPE As Integer = 2

    Private Sub Contacts_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Call Aj_1921.Prologue(Me)
        'put items into the combo box
        With cmbPrefContact
            .BeginUpdate()
            .Items.Add("Home Phone")
            .Items.Add("Work Phone")
            .Items.Add("Cell Phone")
            ' The last five choices take their text from the gblPagerTyp and gblEmailTyp values,
            ' so PrefContact stores whatever those held at save time.
            .Items.Add(gblPagerTyp1)
            .Items.Add(gblPagerTyp2)
            .Items.Add(gblPagerTyp3)
            .Items.Add(gblEmailTyp1)
            .Items.Add(gblEmailTyp2)
            .EndUpdate()
        End With
        If iContactID = 0 Then
            iUpdateType = ADD_TYPE
            Me.Text = "Add Contact"
        Else
            iUpdateType = UPD_TYPE
            'get contact information
            c.GetById(iContactID)
            'if everything is ok then fill the groups
            If c.Status Then
                Me.txtcName.Text = c.cName
                Me.txtOrg.Text = c.Org
                Me.txtAddr1.Text = c.Addr1
                Me.txtAddr2.Text = c.Addr2
                Me.txtCity.Text = c.City
                Me.txtState.Text = c.State
                Me.txtZip.Text = c.Zip
                Me.txtHPhone.Text = c.HomePhone
                Me.txtWPhone.Text = c.WorkPhone
                Me.txtMobile.Text = c.CellPhone
                Me.txtPager1.Text = c.Pager1
                Me.txtPager2.Text = c.Pager2
                Me.txtPager3.Text = c.Pager3
                Me.txtemail1.Text = c.email1
                Me.txtemail2.Text = c.email2
                ' Selecting an entry here fires cmbPrefContact_SelectedIndexChanged and sets
                ' bDataChanged, which the reset after the handlers clears again.
                Me.cmbPrefContact.Text = c.PrefContact
                Me.Text = "Properties of " & c.cName
            End If
        End If
        'setup event handlers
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
        bDataChanged = False
        Cursor.Current = Cursors.Default
    End Sub

    ''' <summary>
    ''' Returns False, leaving c untouched, when validation fails, because Exit Function returns the
    ''' default value; otherwise copies every field into c and saves through c.Aj_327.
    ''' </summary>
    Private Function lclUpdate() As Boolean
        If Not ValidateData() Then Exit Function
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
        If c.Save(iContactID) Then
            Me.Text = "Properties of " & c.cName
            Aj_1921.obnetoMainref.StatusBar1.Panels(0).Text = "Contact properties successfully updated"
            bDataChanged = False
            iUpdateType = UPD_TYPE
            ' The ID is looked up again by name, so a first Apply on a new contact (ID 0) gives a
            ' later Apply or Save the stored record's ID instead of 0.
            iContactID = c.GetByName(c.cName)
            Return True
        Else
            Return False
        End If
    End Function

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        ' The form stays open when validation or the save fails.
        If lclUpdate() Then Me.Close()
    End Sub

    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        Call lclUpdate()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        ' Closing still goes through Contacts_Closing, so unsaved edits are offered for saving
        ' first.
        Me.Close()
    End Sub

#Region " Form Handlers "

    Private Sub Contacts_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If bDataChanged Then
            ' Yes saves and keeps the form open if saving fails, No closes without saving, and
            ' Cancel keeps the form open; a form kept open skips Epilogue.
            Select Case Aj_1921.Aj_1953("Do you want to save your changes?", RegTools.PutMsgTypes.gblCancelOk, 3)
                Case vbYes
                    If Not lclUpdate() Then
                        e.Cancel = True
                        Exit Sub
                    End If
                Case vbNo
                    '--- do nothing
                Case vbCancel
                    e.Cancel = True
                    Exit Sub
            End Select
        End If
        ' Reached only when the form closes.
        Call Aj_1921.Epilogue(Me)
    End Sub

#End Region

    Private Sub TxtChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        bDataChanged = True
    End Sub

    Private Sub cmbPrefContact_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPrefContact.SelectedIndexChanged
        bDataChanged = True
    End Sub

    ''' <summary>
    ''' Only the name is required, and a name of spaces alone counts as empty; the failure path
    ''' returns False through Exit Function.
    ''' </summary>
    Private Function ValidateData() As Boolean
        If txtcName.Text.Trim = "" Then
            Aj_1921.Aj_1953("No name entered", RegTools.PutMsgTypes.gblError, 0)
            txtcName.Focus()
            Exit Function
        End If
        Return True
    End Function

End Class
