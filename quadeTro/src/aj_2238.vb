Partial Public Class Aj_2238

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Set only by ValidateData, which clears it first on every call and sets it when ProveKey
    ''' accepts the key; SaveData reads it to decide what goes into the aj_2363 part of the
    ''' statement.
    ''' </summary>
    Private bRegistered As Boolean
    ''' <summary>
    ''' Counts rejected keys for the life of this form and is never reset, so the fourth rejection
    ''' in ValidateData ends the application even if earlier attempts were spread over several
    ''' saves.
    ''' </summary>
    Private ErrorCount As Integer = 0

    ''' <summary>
    ''' One piece of text for PrintPage: xPos is an offset from the left margin and yPos a line
    ''' number that PrintPage multiplies by the font height.
    ''' </summary>
    Public Structure PrintStruct
        Dim xPos As Integer
        Dim yPos As Integer
        Dim szText As String
    End Structure
    ''' <summary>
    ''' Public so it can be set from outside this class. ProcessEmail puts it first in the text to
    ''' encrypt, and BuildccMsg splits it on CR LF and reads indexes 0 to 11, so it needs at least
    ''' twelve lines by then.
    ''' </summary>
    Public ccInfo As String = aj_44.aj_227("aj_46")
    ''' <summary>
    ''' Charge amount placed in the plain mail body by ProcessEmail and formatted with aj_2437 in
    ''' BuildccMsg.
    ''' </summary>
    Public ccCharge As String = aj_44.aj_227("aj_46")
    ''' <summary>
    ''' Read right after the Aj_148 dialog closes; when True the e-mail order stops before any
    ''' progress form, encryption or save. Nothing in this class sets it.
    ''' </summary>
    Public ccCancel As Boolean
    ''' <summary>
    ''' Progress form owned by cmdemail_Click. ProcessEmail, BuildMsg and SendMsg all call IncPBar
    ''' on it, so they may only run while cmdemail_Click has it open.
    ''' </summary>
    Private fp As Aj_2234
    ''' <summary>
    ''' Close raises register_Closing, which on a first run may still save the entered data.
    ''' </summary>
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles cmdClose.Click
        Me.Close()
    End Sub
    Private Sub register_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Aj_1921.Prologue(Me)
        ' First run: fill name and company from the registry, hide the key and all order buttons,
        ' and shrink the form. Later runs: load the stored record and serial into the fields.
        If RegTools.bFirstTimeIn = True Then
            Dim myOsVersion As OperatingSystem = System.Environment.OSVersion
            Dim lPath As String

            ' The registry path for the owner details depends on the platform family, so NT-based
            ' systems and others read different keys.
            If myOsVersion.Platform = PlatformID.Win32NT Then
                lPath = aj_44.aj_227("aj_2280")
            Else
                lPath = aj_44.aj_227("aj_2281")
            End If
            ' GetRegValue returns Nothing when the key cannot be opened and the aj_46 default when
            ' only the value is missing, so either way the field can come out blank.
            Me.txtName.Text = Me.GetRegValue(lPath, aj_44.aj_227("aj_2282"))
            Me.txtCompany.Text = Me.GetRegValue(lPath, aj_44.aj_227("aj_2283"))
            ' txtReg gets the aj_2284 text, which makes ValidateData skip the key check, so a
            ' first-run save never needs a key.
            Me.txtReg.Text = aj_44.aj_227("aj_2284")
            Me.txtReg.Enabled = False
            ' Focus goes to the first of name and company that is blank, else to the first address
            ' line.
            If Me.txtName.Text.Trim = aj_44.aj_227("aj_46") Then
                Me.txtName.Focus()
            ElseIf Me.txtCompany.Text.Trim = aj_44.aj_227("aj_46") Then
                Me.txtCompany.Focus()
            Else
                Me.txtAddr1.Focus()
            End If
            Me.cmdemail.Visible = False
            Me.cmdPrint.Visible = False
            Me.cmdInternet.Visible = False
            Me.txtReg.Visible = False
            Me.lblreg.Visible = False
            Me.Text = aj_44.aj_227("aj_2285")
            Me.GroupBox1.Text = aj_44.aj_227("aj_2286")
            ' These sizes are 48 pixels below the designer's 256 and 280, pulling the buttons and
            ' form edge up over the hidden key row.
            Me.GroupBox1.Height = 208
            Me.cmdClose.Top = 232
            Me.cmdSave.Top = 232
            Me.Height = 296
        Else
            Me.txtReg.Focus()
            Me.txtName.Text = RegTools.g.C_Info.Name
            Me.txtemail.Text = RegTools.g.C_Info.email
            Me.txtCompany.Text = RegTools.g.C_Info.CompanyName
            Me.txtAddr1.Text = RegTools.g.C_Info.CompanyAddr1
            Me.txtAddr2.Text = RegTools.g.C_Info.CompanyAddr2
            Me.txtCity.Text = RegTools.g.C_Info.CompanyCity
            Me.txtState.Text = RegTools.g.C_Info.CompanySt
            Me.txtZip.Text = RegTools.g.C_Info.CompanyZip
            ' lblKey shows the machine value that ProveKey folds into the expected key, and
            ' cmdInternet_Click and ProcessEmail send it with the order.
            Me.lblKey.Text = RegTools.g.C_Info.cpuID
            Me.txtReg.Text = RegTools.g.Serial
            ' A record that refuses updates has input turned off by ToggleInput, and SaveData
            ' skips its confirmation prompt for it.
            If RegTools.g.C_Info.RefuseUpdate = True Then
                Me.ToggleInput(False)
            End If
        End If
    End Sub

    Private Sub cmdInternet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles cmdInternet.Click
        Dim vMsg As String
        ' Saving comes first. Because BuildVerMsg is never empty, SaveData takes its update path,
        ' asks the user to confirm and marks the record with aj_2357; declining ends the handler
        ' here.
        If Not Me.SaveData(Me.BuildVerMsg) Then Exit Sub

        vMsg = aj_44.aj_227("aj_2287")
        vMsg = vMsg & aj_44.aj_227("aj_2288") & Me.txtName.Text.Trim
        vMsg = vMsg & aj_44.aj_227("aj_2289") & Me.txtCompany.Text.Trim
        vMsg = vMsg & aj_44.aj_227("aj_2290") & Me.txtAddr1.Text.Trim
        vMsg = vMsg & aj_44.aj_227("aj_2291") & Me.txtAddr2.Text.Trim
        vMsg = vMsg & aj_44.aj_227("aj_2292") & Me.txtCity.Text.Trim
        vMsg = vMsg & aj_44.aj_227("aj_2293") & Me.txtState.Text.Trim
        vMsg = vMsg & aj_44.aj_227("aj_2294") & Me.txtZip.Text.Trim
        vMsg = vMsg & aj_44.aj_227("aj_2295") & Me.txtemail.Text.Trim
        vMsg = vMsg & aj_44.aj_227("aj_2296") & Me.lblKey.Text.Trim
        vMsg = vMsg & aj_44.aj_227("aj_2297")
        ' The program version is sent, not the fields alone, so the receiver gets the same version
        ' value that ProveKey uses for the key.
        vMsg = vMsg & aj_44.aj_227("aj_2298") & RegTools.g.Version
        ' The ckDigit checksum of the same trimmed fields goes last so the receiving side can
        ' check that the fields came through unchanged.
        vMsg = vMsg & aj_44.aj_227("aj_2299") & Me.ckDigit

        Aj_2961.Aj_2986(vMsg)
    End Sub

    Private Sub cmdemail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles cmdemail.Click


        ' Both a configured mail server and the user's own address are required before the payment
        ' dialog opens; each missing item gives its own error and stops.
        If RegTools.g.emServer.Trim = aj_44.aj_227("aj_46") Then
            Dim msg As String
            msg = aj_44.aj_227("aj_2300") & Chr(13) + Chr(10)
            msg &= aj_44.aj_227("aj_2301") & Chr(13) + Chr(10)
            msg &= aj_44.aj_227("aj_2302")

            Call Aj_1921.Aj_1953(msg, RegTools.PutMsgTypes.gblError, 0)
            Exit Sub
        ElseIf Me.txtemail.Text.Trim = aj_44.aj_227("aj_46") Then
            Call Aj_1921.Aj_1953(aj_44.aj_227("aj_2303"), RegTools.PutMsgTypes.gblError, 0)
            Me.txtemail.Focus()
            Exit Sub
        End If

        Dim msg1 As String
        msg1 = aj_44.aj_227("aj_2304") & Chr(13) + Chr(10)
        msg1 &= aj_44.aj_227("aj_2305") & Chr(13) + Chr(10)
        msg1 &= aj_44.aj_227("aj_2306") & Chr(13) + Chr(10)
        msg1 &= aj_44.aj_227("aj_2307")

        ' Aj_1953 returns 1 only for the OK choice of a gblCancelOk prompt; any other answer
        ' abandons the order.
        If Aj_1921.Aj_1953(msg1, RegTools.PutMsgTypes.gblCancelOk, 0) <> 1 Then Exit Sub

        ' The payment dialog gets the already trimmed address fields and is shown modally with
        ' this form as owner; objParent is set before ShowDialog so the dialog has this form from
        ' the start.
        Dim cc As New cc
        cc.cName = Me.txtName.Text.Trim
        cc.cAddr1 = Me.txtAddr1.Text.Trim
        cc.cAddr2 = Me.txtAddr2.Text.Trim
        cc.cCity = Me.txtCity.Text.Trim
        cc.cSt = Me.txtState.Text.Trim
        cc.cZip = Me.txtZip.Text.Trim

        cc.objParent = Me
        cc.ShowDialog(Me)
        If ccCancel Then Exit Sub

        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        ' The progress form must exist before ProcessEmail, which updates it at each stage.
        ' SetRange(100) matches the largest value passed to IncPBar, which is 100.
        fp = New Aj_2234
        fp.SetRange(100)
        fp.Show()
        ' DoEvents lets the progress form paint before the blocking encryption, database and
        ' socket work, all of which runs on the UI thread.
        System.Windows.Forms.Application.DoEvents()


        Call ProcessEmail()

        ' pCloseOK is set before Close, and the DoEvents after it lets the form vanish before the
        ' cursor is restored.
        fp.pCloseOK = True
        fp.Close()
        System.Windows.Forms.Application.DoEvents()

        System.Windows.Forms.Cursor.Current = Cursors.Default

    End Sub

    ''' <summary>
    ''' The card text from ccInfo plus the trimmed form fields is reversed and RSA-encrypted first.
    ''' Only when that succeeds is the record saved with the verification and card summary. A plain
    ''' body naming just the user, version and checksum is then mailed with the encrypted text
    ''' attached. If the mail fails, ReleaseCoFile clears the flag the save set.
    ''' </summary>
    Private Function ProcessEmail() As Boolean
        Dim TmpMsg, eMsg, szCard As String

        TmpMsg = Me.ccInfo
        TmpMsg = TmpMsg & aj_44.aj_227("aj_200") & Me.txtName.Text & Chr(13) + Chr(10)
        TmpMsg = TmpMsg & aj_44.aj_227("aj_2268") & Me.txtCompany.Text & Chr(13) + Chr(10)
        TmpMsg = TmpMsg & aj_44.aj_227("aj_2259") & Me.txtemail.Text & Chr(13) + Chr(10)
        TmpMsg = TmpMsg & aj_44.aj_227("aj_2309") & Me.txtAddr1.Text & Chr(13) + Chr(10)
        TmpMsg = TmpMsg & aj_44.aj_227("aj_2310") & Me.txtAddr2.Text & Chr(13) + Chr(10)
        TmpMsg = TmpMsg & aj_44.aj_227("aj_1069") & Me.txtCity.Text & Chr(13) + Chr(10)
        TmpMsg = TmpMsg & aj_44.aj_227("aj_189") & Me.txtState.Text & Chr(13) + Chr(10)
        TmpMsg = TmpMsg & aj_44.aj_227("aj_1071") & Me.txtZip.Text & Chr(13) + Chr(10)
        TmpMsg = TmpMsg & aj_44.aj_227("aj_2266") & Me.lblKey.Text & Chr(13) + Chr(10)
        TmpMsg = TmpMsg & aj_44.aj_227("aj_2311") & aj_44.aj_227("aj_2312") & Chr(13) + Chr(10)
        TmpMsg = TmpMsg & aj_44.aj_227("aj_2313") & RegTools.g.Version & Chr(13) + Chr(10)
        TmpMsg = TmpMsg & Me.ckDigit

        ' szCard is the same aj_46 text that PutFile compares file names with, so PutFile writes
        ' no file and only returns the encoded bytes.
        szCard = aj_44.aj_227("aj_46")
        ' The whole text is reversed character by character before it is cut into RSA blocks, so
        ' the first block holds the end of the text.
        eMsg = Encrypted(StrReverse(TmpMsg), szCard)
        ' Encrypted returns the aj_46 text here only when every block size tried has failed inside
        ' PutFile.
        If eMsg = aj_44.aj_227("aj_46") Then
            Aj_1921.Aj_1953(aj_44.aj_227("aj_2315") & Chr(13) + Chr(10) & aj_44.aj_227("aj_2316"), RegTools.PutMsgTypes.gblInfo, 0)
        Else
            ' The progress values rise from 30 through 35, 40, 70, 75, 77, 80, 85 and 95 to 100
            ' across ProcessEmail, BuildMsg and SendMsg, each followed by DoEvents so the bar
            ' repaints.
            fp.IncPBar(30)
            System.Windows.Forms.Application.DoEvents()
            TmpMsg = Me.BuildVerMsg
            fp.IncPBar(35)
            System.Windows.Forms.Application.DoEvents()
            ' The text SaveData shows for confirmation is the verification block followed by the
            ' card summary from BuildccMsg, so the user sees both before anything is stored or
            ' sent.
            TmpMsg = TmpMsg & Chr(13) & Chr(10) & Me.BuildccMsg
            fp.IncPBar(40)
            System.Windows.Forms.Application.DoEvents()
            If Me.SaveData(TmpMsg) Then
                fp.IncPBar(70)
                System.Windows.Forms.Application.DoEvents()
                ' The plain body carries only the charge, name, e-mail, version and checksum; the
                ' card details travel only inside eMsg.
                TmpMsg = aj_44.aj_227("aj_46")
                TmpMsg = TmpMsg & aj_44.aj_227("aj_2317") & Chr(13) + Chr(10) & Chr(13) + Chr(10)
                TmpMsg = TmpMsg & aj_44.aj_227("aj_2318") & Me.ccCharge & aj_44.aj_227("aj_851") & Chr(13) + Chr(10) & Chr(13) + Chr(10)
                TmpMsg = TmpMsg & aj_44.aj_227("aj_2319") & Chr(13) & Chr(10)
                TmpMsg = TmpMsg & Chr(13) + Chr(10) & Chr(13) + Chr(10) & Chr(13) + Chr(10) & Chr(13) + Chr(10)
                TmpMsg = TmpMsg & aj_44.aj_227("aj_2320") & Chr(13) & Chr(10)
                TmpMsg = TmpMsg & aj_44.aj_227("aj_200") & Me.txtName.Text & Chr(13) + Chr(10)
                TmpMsg = TmpMsg & aj_44.aj_227("aj_2259") & Me.txtemail.Text & Chr(13) + Chr(10)
                TmpMsg = TmpMsg & aj_44.aj_227("aj_2311") & aj_44.aj_227("aj_2312") & Chr(13) + Chr(10)
                TmpMsg = TmpMsg & aj_44.aj_227("aj_2313") & RegTools.g.Version & Chr(13) + Chr(10)
                TmpMsg = TmpMsg & Me.ckDigit
                ' Any failure to send leads to ReleaseCoFile, which resets the aj_2357 field that
                ' SaveData set to True a few lines earlier, before the error is shown.
                If Not Me.BuildMsg(TmpMsg, eMsg) Then
                    Call ReleaseCoFile()
                    Aj_1921.Aj_1953(aj_44.aj_227("aj_2321") & Chr(13) + Chr(10) & aj_44.aj_227("aj_2322"), RegTools.PutMsgTypes.gblError, 0)
                Else
                    fp.IncPBar(100)
                    System.Windows.Forms.Application.DoEvents()
                    Aj_1921.Aj_1953(aj_44.aj_227("aj_2323"), RegTools.PutMsgTypes.gblInfo, 0)
                End If
            End If
        End If
    End Function

    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles cmdPrint.Click

        'Verify Email Address
        If Me.txtemail.Text.Trim = aj_44.aj_227("aj_46") Then
            ' The printed order form includes the e-mail address, so printing is refused while it
            ' is blank.
            Call Aj_1921.Aj_1953(aj_44.aj_227("aj_2303"), RegTools.PutMsgTypes.gblError, 0)
            Me.txtemail.Focus()
            Exit Sub
        End If

        ' As with the Internet path, the record is saved and marked through SaveData's
        ' confirmation before the print dialog opens.
        If Not Me.SaveData(Me.BuildVerMsg) Then Exit Sub
        Dim prtSetup As New System.Drawing.Printing.PrintDocument

        ' PrintPage draws the whole form at once and sets HasMorePages to False, so every print
        ' produces exactly one page.
        AddHandler prtSetup.PrintPage, AddressOf PrintPage

        'Document load
        Me.PrintDialog1.Document = prtSetup

        'Call print dialogue
        If Me.PrintDialog1.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            prtSetup.Print()
        End If

    End Sub
    ''' <summary>
    ''' Every piece of text is first collected with its column and line number in a Collection, and
    ''' then the list is drawn in one pass inside a border around the margins. Line numbers map to
    ''' page position by font height, so changing the font size moves every row.
    ''' </summary>
    Private Sub PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim I As Object
        Dim y As Single = 0.0
        Dim tHt As Single = 0.0
        Dim x As Single
        Dim mItems As Collection = New Collection
        Dim mInfo As PrintStruct = New PrintStruct
        Dim mCall As PrintStruct
        Dim pHit As Single
        Dim TitleWidth As Integer

        x = e.MarginBounds.Left
        y = e.MarginBounds.Top

        I = New System.Drawing.Font(aj_44.aj_227("aj_2327"), 10)

        tHt = e.MarginBounds.Height / I.GetHeight(e.Graphics)

        mInfo.yPos = 1
        mInfo.szText = aj_44.aj_227("aj_2329")
        ' Centring: half of the margin width left after the measured text width. Example: margin
        ' width 650 and text width 250 give (650 − 250) \ 2 = 200.
        TitleWidth = (e.MarginBounds.Width - e.Graphics.MeasureString(mInfo.szText, I).Width) \ 2
        mInfo.xPos = TitleWidth
        ' Adding a Structure to a Collection boxes a copy, so changing mInfo afterwards leaves
        ' items already added unchanged; that is what lets one variable be reused for every entry.
        mItems.Add(mInfo)

        mInfo.yPos = 4
        mInfo.xPos = 48
        mInfo.szText = aj_44.aj_227("aj_200")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_2268")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_2330")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_199")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_198")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_1069")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_189")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_2331")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_2266")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_2311")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_2332")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = ckDigit()
        mItems.Add(mInfo)

        mInfo.yPos = 4
        mInfo.xPos = 200
        mInfo.szText = Me.txtName.Text
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = Me.txtCompany.Text
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = Me.txtemail.Text
        mItems.Add(mInfo)


        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = Me.txtAddr1.Text
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = Me.txtAddr2.Text
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = Me.txtCity.Text
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = Me.txtState.Text
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = Me.txtZip.Text
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_2333")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = RegTools.g.Version
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 5
        mInfo.xPos = 20
        mInfo.szText = aj_44.aj_227("aj_2334")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 2
        mInfo.xPos = 20
        mInfo.szText = aj_44.aj_227("aj_200")
        mItems.Add(mInfo)

        mInfo.xPos = 80
        mInfo.szText = aj_44.aj_227("aj_2335")
        mItems.Add(mInfo)


        mInfo.yPos = mInfo.yPos + 2
        mInfo.xPos = 20
        mInfo.szText = aj_44.aj_227("aj_2336")
        mItems.Add(mInfo)

        mInfo.xPos = 80
        mInfo.szText = aj_44.aj_227("aj_2335")
        mItems.Add(mInfo)


        mInfo.yPos = mInfo.yPos + 2
        mInfo.xPos = 20
        mInfo.szText = aj_44.aj_227("aj_2336")
        mItems.Add(mInfo)

        mInfo.xPos = 80
        mInfo.szText = aj_44.aj_227("aj_2335")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 2
        mInfo.xPos = 20
        mInfo.szText = aj_44.aj_227("aj_1069")
        mItems.Add(mInfo)

        mInfo.xPos = 80
        mInfo.szText = aj_44.aj_227("aj_2337")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 2
        mInfo.xPos = 20
        mInfo.szText = aj_44.aj_227("aj_2338")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 3
        mInfo.szText = aj_44.aj_227("aj_2339") & RegTools.g.ProdCost & aj_44.aj_227("aj_2340")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 2
        mInfo.szText = aj_44.aj_227("aj_2341")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 2
        mInfo.szText = aj_44.aj_227("aj_2342")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 4
        mInfo.xPos = 20
        mInfo.szText = aj_44.aj_227("aj_2343")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 2
        mInfo.xPos = mInfo.xPos + 25
        mInfo.szText = aj_44.aj_227("aj_2344")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_2345")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_2346")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 1
        mInfo.szText = aj_44.aj_227("aj_2347")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 2
        mInfo.szText = aj_44.aj_227("aj_2348")
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 5
        mInfo.szText = aj_44.aj_227("aj_2349")
        TitleWidth = (e.MarginBounds.Width - e.Graphics.MeasureString(mInfo.szText, I).Width) \ 2
        mInfo.xPos = TitleWidth
        mItems.Add(mInfo)

        mInfo.yPos = mInfo.yPos + 3
        mInfo.xPos = 520
        mInfo.szText = Now.ToShortDateString
        mItems.Add(mInfo)

        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(x, y, e.MarginBounds.Width, e.MarginBounds.Height))

        For Each mCall In mItems
            pHit = y + (mCall.yPos * I.GetHeight(e.Graphics))
            e.Graphics.DrawString(mCall.szText, I, Brushes.Black, mCall.xPos + x, pHit, New StringFormat)
        Next mCall

        ' Nothing checks the page height, so any lines below the bottom margin are drawn there and
        ' are not carried to another page.
        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Opens the LocalMachine subkey read-only and returns the named value as a string, or the
    ''' aj_46 default when the value is absent. If the subkey is missing, OpenSubKey returns
    ''' Nothing, GetValue then throws, the exception is swallowed, and the function returns Nothing.
    ''' </summary>
    Private Function GetRegValue(ByVal hKey As String, ByVal szToken As String) As String
        Dim lHandle As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine
        Dim MyTemp As String
        Try
            lHandle = lHandle.OpenSubKey(hKey, False)
            MyTemp = CStr(lHandle.GetValue(szToken, (aj_44.aj_227("aj_46"))))

        Catch ex As Exception
        Finally
            ' lHandle is the opened subkey when OpenSubKey succeeded, so only that handle is
            ' closed; a missing subkey leaves Nothing and no Close.
            If Not lHandle Is Nothing Then
                lHandle.Close()
            End If
        End Try
        GetRegValue = MyTemp
    End Function

    ''' <summary>
    ''' Weighted character sum of the trimmed fields in a fixed order: odd positions count once and
    ''' even positions twice. Example: "AB" gives 65 + 66 × 2 = 197. Any edit to a field, or to the
    ''' order in which they are joined, changes the result.
    ''' </summary>
    Private Function ckDigit() As String
        Dim wrkStr As String
        Dim ctr As Integer
        Dim iTotal As Long
        wrkStr = Me.txtName.Text.Trim
        wrkStr &= Me.txtCompany.Text.Trim
        wrkStr &= Me.txtAddr1.Text.Trim
        wrkStr &= Me.txtAddr2.Text.Trim
        wrkStr &= Me.txtCity.Text.Trim
        wrkStr &= Me.txtState.Text.Trim
        wrkStr &= Me.txtZip.Text.Trim
        wrkStr &= Me.txtemail.Text.Trim

        ctr = 1
        iTotal = 0
        ' Positions are 1-based for Mid, and an empty string skips the loop and yields "0".
        Do Until ctr > wrkStr.Length
            If ctr Mod 2 = 0 Then
                iTotal += Asc(Mid(wrkStr, ctr, 1)) * 2
            Else
                iTotal += Asc(Mid(wrkStr, ctr, 1))
            End If
            ctr += 1
        Loop

        ckDigit = iTotal.ToString
    End Function

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
                Handles cmdSave.Click
        ' The form closes only when the save succeeds. With no message argument, SaveData shows no
        ' confirmation and leaves the aj_2357 field unset.
        If Me.SaveData() Then Me.Close()
    End Sub
    ''' <summary>
    ''' Validates the fields, optionally asks for confirmation, then writes every field in one
    ''' statement built from aj_44 fragments with each value passed through aj_714.aj_914, and
    ''' requires exactly one affected row. A non-empty szVerMsg marks the save as a registration
    ''' request; an empty one is a plain save.
    ''' </summary>
    Private Function SaveData(Optional ByVal szVerMsg As String = "") As Boolean


        Dim bUpdate As Boolean = False

        If Not Me.ValidateData Then Return False

        If szVerMsg <> aj_44.aj_227("aj_46") Then
            bUpdate = True
        End If


        ' A record with RefuseUpdate set never shows the confirmation, even for a registration
        ' request, and the write goes ahead.
        If Not RegTools.g.C_Info.RefuseUpdate Then
            If bUpdate Then
                Dim msg As String
                msg = aj_44.aj_227("aj_2354")
                msg = msg & Chr(13) + Chr(10) & _
                aj_44.aj_227("aj_2355")
                msg = msg & Chr(13) + Chr(10) & Chr(13) + Chr(10) & _
                 szVerMsg & Chr(13) + Chr(10)
                msg = msg & Chr(13) + Chr(10) & aj_44.aj_227("aj_1967")

                ' GoTo exit_here leaves without assigning a result, so the function returns the
                ' Boolean default, False, and nothing is written.
                If Aj_1921.Aj_1953(msg, RegTools.PutMsgTypes.gblCancelOk, 0) <> 1 Then GoTo exit_here
            End If
        End If

        Dim myConn As New System.Data.OleDb.OleDbConnection
        Dim mySQL As String
        Dim rowsAffected As Long
        Dim myCmd As New System.Data.OleDb.OleDbCommand

        ' Aj_886 opens the connection; if it cannot, the user sees a connection error and nothing
        ' is written.
        If Not RegTools.OpenDB(myConn) Then
            Call Aj_1921.Aj_1953(aj_44.aj_227("aj_881") & Chr(13) + Chr(10) & aj_44.aj_227("aj_882"), RegTools.PutMsgTypes.gblError, 0)
            Return False
        End If

        myCmd.Connection = myConn

        Try
            mySQL = aj_44.aj_227("aj_2356")
            ' The aj_2357 field is written as True only on a registration request; a plain save
            ' leaves its stored value as it was.
            If bUpdate = True Then
                mySQL = mySQL & aj_44.aj_227("aj_2357") & CStr(True) & aj_44.aj_227("aj_335")
            End If

            mySQL = mySQL & aj_44.aj_227("aj_394") & _
            RegTools.QuoteText(Me.txtName.Text.ToString) & aj_44.aj_227("aj_335")

            mySQL = mySQL & aj_44.aj_227("aj_2358") & _
                    RegTools.QuoteText(Me.txtemail.Text.ToString) & aj_44.aj_227("aj_335")

            mySQL = mySQL & aj_44.aj_227("aj_334") & _
            RegTools.QuoteText(Me.txtCompany.Text.ToString) & aj_44.aj_227("aj_335")

            mySQL = mySQL & aj_44.aj_227("aj_2359") & _
            RegTools.QuoteText(Me.txtAddr1.Text.ToString) & aj_44.aj_227("aj_335")

            mySQL = mySQL & aj_44.aj_227("aj_2360") & _
            RegTools.QuoteText(Me.txtAddr2.Text.ToString) & aj_44.aj_227("aj_335")

            mySQL = mySQL & aj_44.aj_227("aj_339") & _
            RegTools.QuoteText(Me.txtCity.Text.ToString) & aj_44.aj_227("aj_335")

            mySQL = mySQL & aj_44.aj_227("aj_340") & _
            RegTools.QuoteText(Me.txtState.Text.ToString) & aj_44.aj_227("aj_335")

            mySQL = mySQL & aj_44.aj_227("aj_341") & _
            RegTools.QuoteText(Me.txtZip.Text.ToString) & aj_44.aj_227("aj_335")

            mySQL = mySQL & aj_44.aj_227("aj_2361") & _
            RegTools.QuoteText(Me.lblKey.Text.ToString) & aj_44.aj_227("aj_335")

            ' The stored version is Application.ProductVersion, while ProveKey and the order texts
            ' use aj_714.g.Version.
            mySQL = mySQL & aj_44.aj_227("aj_2362") & _
            RegTools.QuoteText(Application.ProductVersion) & aj_44.aj_227("aj_335")

            ' aj_2363 gets the aj_847 text plus today's date after a valid key; on a first run it
            ' gets DBVersionID; otherwise it is left out and its stored value stays.
            If Me.bRegistered Then
                mySQL = mySQL & aj_44.aj_227("aj_2363") & _
                RegTools.QuoteText(aj_44.aj_227("aj_847") & Now.ToShortDateString) & aj_44.aj_227("aj_335")
            ElseIf RegTools.bFirstTimeIn Then
                'we need to set the lastversion  value
                mySQL = mySQL & aj_44.aj_227("aj_2363") & _
                RegTools.QuoteText(Me.DBVersionID) & aj_44.aj_227("aj_335")
            End If

            mySQL = mySQL & aj_44.aj_227("aj_2364") & _
            RegTools.QuoteText(Me.txtReg.Text.ToString) & aj_44.aj_227("aj_137")

            mySQL = mySQL & aj_44.aj_227("aj_2365")

            myCmd.CommandText = mySQL
            rowsAffected = myCmd.ExecuteNonQuery

            ' Zero or several affected rows both count as failure, so the statement is expected to
            ' match a single record.
            If rowsAffected <> 1 Then
                Aj_1921.Aj_1953(aj_44.aj_227("aj_2366"), RegTools.PutMsgTypes.gblError, 0)
                Return False
            End If

            ' Only a registration request locks the inputs after saving, through
            ' ToggleInput(False).
            If bUpdate Then
                Call Me.ToggleInput(False)
            End If

            RegTools.g.Refresh()

            ' The shared bDBVersionID is recomputed with Aj_844 after each successful write, so it
            ' follows the just-saved record.
            RegTools.bDBVersionID = RegTools.IsVersionValid("")

            Return True

        Catch e As Exception
            Aj_1921.Aj_1953(aj_44.aj_227("aj_2367") & Chr(13) + Chr(10) & e.Message, RegTools.PutMsgTypes.gblError, 0)

            Return False
        Finally
            ' Finally closes the connection and refreshes aj_714.g on every path out of the Try,
            ' including the Return statements, so a successful save refreshes twice.
            RegTools.CloseDB(myConn)
            RegTools.g.Refresh()
        End Try

exit_here:

    End Function

    Private Function ValidateData() As Boolean
        'Data must be entered
        If Me.txtName.Text.Trim = aj_44.aj_227("aj_46") Then
            Call Aj_1921.Aj_1953(aj_44.aj_227("aj_2368"), RegTools.PutMsgTypes.gblError, 0)
            Me.txtName.Focus()
            Return False
        End If

        ' Cleared on each call so an earlier valid key cannot leave the flag set after the key
        ' text has changed.
        Me.bRegistered = False

        ' The aj_2284 text, used on first runs and when closing, means no key was entered, so the
        ' key check and ErrorCount are skipped.
        If Me.txtReg.Text.Trim <> aj_44.aj_227("aj_2284") Then
            'check validity of the code
            'First, check this Pc's key against name and reg code
            If Me.ProveKey() Then
                Me.bRegistered = True
            Else
                ' Rejections one to three show an error and refocus the name field. The fourth
                ' shows aj_2370 and runs End, which stops the whole application at once.
                Me.ErrorCount += 1
                If ErrorCount <= 3 Then
                    Call Aj_1921.Aj_1953(aj_44.aj_227("aj_2369"), RegTools.PutMsgTypes.gblError, 0)
                    Me.txtName.Focus()
                    Return False
                Else
                    Call Aj_1921.Aj_1953(aj_44.aj_227("aj_2370"), RegTools.PutMsgTypes.gblError, 0)
                    End
                End If
            End If
        End If

        Return True
    End Function
    Private Function ProveKey() As Boolean
        'Link the Name, CPUID and Version Number into the key
        Dim szLink As String
        ' Any change to the address, e-mail or machine value invalidates an issued key. Only the
        ' first two characters of the version count: "3.1.2" and "3.9" both give "3.".
        szLink = Me.txtName.Text.Trim & _
                 Me.txtCompany.Text.Trim & _
                 Me.txtAddr1.Text.Trim & _
                 Me.txtAddr2.Text.Trim & _
                 Me.txtCity.Text.Trim & _
                 Me.txtState.Text.Trim & _
                 Me.txtZip.Text.Trim & _
                 Me.txtemail.Text.Trim & _
                 Me.lblKey.Text.Trim & _
                 Mid(RegTools.g.Version, 1, 2)

        ' The comparison is case-sensitive on the untrimmed key text, so stray spaces or a change
        ' of case fail.
        If Me.txtReg.Text = RegTools.MakeRegCode(szLink) Then
            'this machine OK
            Return True
        Else
            'sorry
            Return False
        End If
    End Function

    ''' <summary>
    ''' Derives a code from the days between the aj_848 date and now. The day count mod 17, plus 65,
    ''' gives a letter code from A (65) to Q (81); the quotient text is changed with two such
    ''' letters, and the last digit of a weighted sum is put in after the third character. Example:
    ''' 100 days gives 100 Mod 17 = 15, so DayCharW is 80 (P), and the quotient text starts as 100 /
    ''' 80 = 1.25 in the current culture's number format.
    ''' </summary>
    Private Function DBVersionID() As String
        Dim dDays As Double
        Dim eTime As String
        Dim DayCharW, DayChAsc, ctr As Integer
        dDays = DateDiff(DateInterval.Day, CDate(aj_44.aj_227("aj_848")), Now)
        DayCharW = (dDays Mod 17) + 65
        eTime = CStr(dDays / DayCharW) & aj_44.aj_227("aj_2371")
        ctr = InStr(eTime, aj_44.aj_227("aj_851"))
        If ctr Then
            ' The Mid$ statement replaces only as many characters as its one-letter value, so just
            ' the first aj_851 match becomes Chr(DayCharW + 1).
            Mid$(eTime, ctr) = Chr(DayCharW + 1)
        End If
        eTime = Mid(eTime, 1, 5) & Chr(DayCharW) & Mid(eTime, 6)
        eTime = eTime.Trim
        DayChAsc = 0
        For ctr = 1 To eTime.Length
            ' A nonzero Mod result counts as True, so odd positions add once and even positions
            ' add twice, the reverse of ckDigit's weighting.
            If ctr Mod 2 Then
                DayChAsc += Asc(Mid(eTime, ctr, 1))
            Else
                DayChAsc += Asc(Mid(eTime, ctr, 1)) * 2
            End If
        Next ctr
        ' Mid from the last position yields only the last digit of the sum; for example 1234 adds
        ' "4" after the third character.
        eTime = Mid(eTime, 1, 3) & Mid(CStr(DayChAsc), CStr(DayChAsc).Length) & Mid(eTime, 4)
        DBVersionID = eTime
    End Function

    Private Function ToggleInput(ByVal bToggle As Boolean)

    End Function

    Private Sub register_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
                Handles MyBase.Closing
        ' On a first run whose stored name is still blank, closing still saves: a blank name is
        ' filled with the aj_2284 text in the box's own background colour, so it cannot be seen,
        ' and txtReg gets the same text so ValidateData skips the key check.
        If RegTools.bFirstTimeIn And RegTools.g.C_Info.Name.Trim = aj_44.aj_227("aj_46") Then
            If Me.txtName.Text.Trim = aj_44.aj_227("aj_46") Then
                Me.txtName.ForeColor = Me.txtName.BackColor
                Me.txtName.Text = aj_44.aj_227("aj_2284")
            End If
            Me.txtReg.Text = aj_44.aj_227("aj_2284")
            Me.SaveData()
        End If
    End Sub
    ''' <summary>
    ''' Reads a public key file (exponent bytes, then modulus bytes) from the application folder and
    ''' encrypts sz with it. Block sizes of 64, 32, 16 and 5 characters are tried in turn, and the
    ''' first non-aj_46 result from PutFile is returned. If the key file cannot be read, the result
    ''' is CStr(False).
    ''' </summary>
    Private Function Encrypted(ByVal sz As String, ByVal szFileName As String) As String


        Dim blklen As Integer
        Dim RS As New System.Security.Cryptography.RSACryptoServiceProvider
        Dim RsP As System.Security.Cryptography.RSAParameters

        ' The arrays come from a newly generated key, and Read fills them in place, so the file
        ' must hold exactly that many exponent bytes and then modulus bytes.
        RsP = RS.ExportParameters(False)

        Dim sPath As String = RegTools.AddSlash(RegTools.g.AppPath) & aj_44.aj_227("aj_2375")

        Try
            Dim aFS As New System.IO.FileStream(sPath, System.IO.FileMode.Open, _
                                                System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
            aFS.Read(RsP.Exponent, 0, RsP.Exponent.Length)
            aFS.Read(RsP.Modulus, 0, RsP.Modulus.Length)
            aFS.Close()
        Catch ex As Exception
            Encrypted = CStr(False)
            Exit Function
        End Try
        RS.ImportParameters(RsP)

        blklen = (32 * 2)
        Encrypted = Me.PutFile(sz, RS, szFileName, blklen)
        If Encrypted <> aj_44.aj_227("aj_46") Then
            Exit Function
        End If

        blklen = 32
        Encrypted = Me.PutFile(sz, RS, szFileName, blklen)
        If Encrypted <> aj_44.aj_227("aj_46") Then Exit Function

        ' Integer division of 32 gives 16 for the third attempt.
        blklen = blklen / 2

        Encrypted = Me.PutFile(sz, RS, szFileName, blklen)
        If Encrypted <> aj_44.aj_227("aj_46") Then Exit Function

        blklen = 5
        Encrypted = Me.PutFile(sz, RS, szFileName, blklen)

    End Function

    ''' <summary>
    ''' Cuts sz into blksize-character pieces and RSA-encrypts each one with PKCS#1 v1.5 padding
    ''' (the False argument). The ciphertexts are joined in order and optionally written to
    ''' szFileName. Example: 150 characters at 64 per block give pieces of 64, 64 and 22, each
    ''' producing one modulus-length block. Any exception is logged and yields the aj_46 text, so
    ''' Encrypted moves on to a smaller size.
    ''' </summary>
    Private Function PutFile(ByVal sz As String, ByVal RS As System.Security.Cryptography.RSACryptoServiceProvider, _
                        ByVal szFileName As String, ByVal blksize As Integer) As String
        Dim SubStr As String
        Dim ctr2 As Integer
        Dim EncrStr() As Byte
        Dim ByteTemp() As Byte
        Dim myStream As System.IO.FileStream
        Dim bSave As Boolean

        ctr2 = 0
        bSave = False
        If szFileName <> aj_44.aj_227("aj_46") Then
            bSave = True
        End If
        If bSave Then
            myStream = New System.IO.FileStream(szFileName, IO.FileMode.Create, _
                                             IO.FileAccess.Write, IO.FileShare.None)
        End If
        Try

            ' The strict greater-than leaves a tail of up to blksize characters, including exactly
            ' blksize, for the final block below.
            Do While sz.Length > blksize

                SubStr = Mid$(sz, 1, blksize)
                sz = Mid$(sz, blksize + 1)

                ' ASCII encoding turns every non-ASCII character into a question mark before
                ' encryption.
                EncrStr = RS.Encrypt(System.Text.Encoding.ASCII.GetBytes(SubStr.ToCharArray), False)
                If bSave Then
                    myStream.Write(EncrStr, 0, EncrStr.Length)
                End If

                ' The byte array grows by each ciphertext, and ctr2 keeps the offset where the
                ' next block is copied.
                ReDim Preserve ByteTemp(ctr2 + EncrStr.Length - 1)
                EncrStr.CopyTo(ByteTemp, ctr2)
                ctr2 = ByteTemp.Length

            Loop

            If sz.Length > 0 Then
                SubStr = sz

                EncrStr = RS.Encrypt(System.Text.Encoding.ASCII.GetBytes(SubStr.ToCharArray), False)
                If bSave Then
                    myStream.Write(EncrStr, 0, EncrStr.Length)
                End If
                ReDim Preserve ByteTemp(ctr2 + EncrStr.Length - 1)

                EncrStr.CopyTo(ByteTemp, ctr2)

            End If

        Catch e As Exception
            RegTools.WriteLog(aj_44.aj_227("aj_2380") & e.Message, aj_44.aj_227("aj_2381"))
            PutFile = aj_44.aj_227("aj_46")
            Exit Function
        Finally
            If bSave Then
                myStream.Close()
            End If
        End Try

        ' Aj_1000 turns the joined ciphertext bytes into the text that ProcessEmail passes to
        ' BuildMsg as eMsg.
        PutFile = RegTools.Base64Encode(ByteTemp)
    End Function
    ''' <summary>
    ''' Builds a two-part body, with sz as the text part and eMsg as the second part, wrapped at 76
    ''' characters per line. It then places the lines built from aj_2407 to aj_2416 and the user's
    ''' address in front of the body, ends with the aj_851 line, and hands the whole text to
    ''' SendMsg. Returns SendMsg's result.
    ''' </summary>
    Private Function BuildMsg(ByVal sz As String, ByVal eMsg As String) As Boolean
        Dim Msg As String
        Dim Attach As String = aj_44.aj_227("aj_46")

        ' Msg starts as Nothing, and string concatenation treats that as an empty string.
        Msg = Msg & aj_44.aj_227("aj_2386") & Chr(13) + Chr(10)
        Msg = Msg & aj_44.aj_227("aj_2387") & Chr(13) + Chr(10)
        Msg = Msg & aj_44.aj_227("aj_2388") & Chr(34) & _
            aj_44.aj_227("aj_2389") & Chr(13) + Chr(10)

        Msg = Msg & aj_44.aj_227("aj_2390") & Chr(13) + Chr(10)
        Msg = Msg & Chr(13) + Chr(10)
        Msg = Msg & aj_44.aj_227("aj_2391") & Chr(13) + Chr(10)
        Msg = Msg & Chr(13) + Chr(10)
        Msg = Msg & aj_44.aj_227("aj_2392") & Chr(13) + Chr(10)
        Msg = Msg & aj_44.aj_227("aj_2393") & Chr(13) + Chr(10)
        Msg = Msg & aj_44.aj_227("aj_2394") & Chr(34) & _
                    aj_44.aj_227("aj_2395") & Chr(34) & Chr(13) + Chr(10)

        Msg = Msg & aj_44.aj_227("aj_2396") & Chr(13) + Chr(10)
        Msg = Msg & Chr(13) + Chr(10)
        Msg = Msg & sz & Chr(13) + Chr(10)
        Msg = Msg & Chr(13) + Chr(10) + Chr(13) + Chr(10)

        Msg = Msg & aj_44.aj_227("aj_2392") & Chr(13) + Chr(10)
        Msg = Msg & aj_44.aj_227("aj_2397") & Chr(13) + Chr(10)
        Msg = Msg & aj_44.aj_227("aj_2398") & Chr(34) & _
                    aj_44.aj_227("aj_2399") & Chr(34) & Chr(13) + Chr(10)
        Msg = Msg & aj_44.aj_227("aj_2400") & Chr(13) + Chr(10)
        Msg = Msg & aj_44.aj_227("aj_2401") & Chr(13) + Chr(10)

        Msg = Msg & aj_44.aj_227("aj_2402") & Chr(34) & _
                    aj_44.aj_227("aj_2399") & Chr(34) & Chr(13) + Chr(10)
        Msg = Msg & Chr(13) + Chr(10)

        ' Example: a 200-character eMsg becomes lines of 76, 76 and 48 characters, each ending in
        ' CR LF.
        Do While eMsg.Length > 76
            Msg = Msg & eMsg.Substring(0, 76) & Chr(13) & Chr(10)
            eMsg = eMsg.Substring(76)
        Loop

        If eMsg.Length > 0 Then
            Msg = Msg & eMsg & Chr(13) & Chr(10)

        End If


        Msg = Msg & Chr(13) + Chr(10)
        Msg = Msg & aj_44.aj_227("aj_2403") & Chr(13) + Chr(10)

        Dim szMailMsg As String

        Select Case Attach
            Case aj_44.aj_227("aj_46")
                szMailMsg = aj_44.aj_227("aj_2404") & Chr(13) + Chr(10)
            Case Else
                szMailMsg = aj_44.aj_227("aj_2405") & Chr(13) + Chr(10) & _
                        aj_44.aj_227("aj_2406") & Chr(13) + Chr(10) & _
                        RegTools.Base64Encode(RegTools.g.emAccount.Trim) & Chr(13) & Chr(10) & _
                       RegTools.Base64Encode(RegTools.g.emPassword.Trim) & Chr(13) + Chr(10)
        End Select

        szMailMsg = szMailMsg & aj_44.aj_227("aj_2407") & Me.txtemail.Text & aj_44.aj_227("aj_1192") & Chr(13) + Chr(10)
        szMailMsg = szMailMsg & aj_44.aj_227("aj_2408") & aj_44.aj_227("aj_2409") & aj_44.aj_227("aj_1192") & Chr(13) + Chr(10)
        ' The user's own address appears both beside aj_2409 and on its own, so the order goes to
        ' aj_2409 and a copy to the user.
        szMailMsg = szMailMsg & aj_44.aj_227("aj_2408") & Me.txtemail.Text & aj_44.aj_227("aj_1192") & Chr(13) + Chr(10)
        szMailMsg = szMailMsg & aj_44.aj_227("aj_2410") & Chr(13) + Chr(10)
        szMailMsg = szMailMsg & aj_44.aj_227("aj_2411") & Format(Now(), aj_44.aj_227("aj_521")) & Chr(13) + Chr(10)
        szMailMsg = szMailMsg & aj_44.aj_227("aj_2412") & Me.txtemail.Text & Chr(13) + Chr(10)
        szMailMsg = szMailMsg & aj_44.aj_227("aj_2413") & aj_44.aj_227("aj_2409") & Chr(13) + Chr(10)
        szMailMsg = szMailMsg & aj_44.aj_227("aj_2414") & Me.txtemail.Text & Chr(13) + Chr(10)
        szMailMsg = szMailMsg & aj_44.aj_227("aj_2415") & aj_44.aj_227("aj_2345") & _
            Chr(13) + Chr(10)
        szMailMsg = szMailMsg & aj_44.aj_227("aj_2390") & Chr(13) + Chr(10)
        szMailMsg = szMailMsg & aj_44.aj_227("aj_2416") & Chr(13) + Chr(10)
        szMailMsg = szMailMsg & Msg & Chr(13) + Chr(10)
        szMailMsg = szMailMsg & aj_44.aj_227("aj_851") & Chr(13) + Chr(10)

        fp.IncPBar(75)
        BuildMsg = SendMsg(szMailMsg)

    End Function

    ''' <summary>
    ''' Resolves the configured server, connects over TCP and checks the first three characters of
    ''' the greeting against aj_1349. The whole prepared conversation is sent in one Send. Replies
    ''' are collected until a one-second pause, and the last complete line must start with aj_2420;
    ''' then aj_1357 is sent. Any failure is logged and returns False, and Finally always closes the
    ''' socket.
    ''' </summary>
    Private Function SendMsg(ByVal szMailMsg As String) As Boolean
        Dim myByte(1536) As Byte
        Dim hostIPEndPoint As System.Net.IPEndPoint
        Dim lenSend, lenReceive As Integer
        Dim IPhost As System.Net.IPHostEntry
        ' emTimeOut is in seconds; for example 30 becomes 30000 ms for both send and receive.
        Dim STIMEOUT As Integer = RegTools.g.emTimeOut * 1000
        Dim smtpSocket As System.Net.Sockets.Socket = Nothing

        '------- Open and Connect to the server
        Try

            ' Find which host we should connect to
            IPhost = System.Net.Dns.Resolve(RegTools.g.emServer)
            ' Only the first address returned by DNS is tried.
            hostIPEndPoint = New System.Net.IPEndPoint(IPhost.AddressList(0), RegTools.g.emPort)

            ' Create socket
            smtpSocket = New System.Net.Sockets.Socket(System.Net.Sockets.AddressFamily.InterNetwork, _
            System.Net.Sockets.SocketType.Stream, System.Net.Sockets.ProtocolType.Tcp)
            smtpSocket.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, _
                        System.Net.Sockets.SocketOptionName.ReceiveTimeout, STIMEOUT)
            smtpSocket.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, _
                        System.Net.Sockets.SocketOptionName.SendTimeout, STIMEOUT)

            ' Connect to host
            smtpSocket.Connect(hostIPEndPoint)

            ' Receive asks for UBound(myByte) = 1536 bytes; Dim myByte(1536) gives 1537 elements,
            ' so the last one is never filled.
            lenReceive = smtpSocket.Receive(myByte, UBound(myByte), System.Net.Sockets.SocketFlags.None)
            If lenReceive > 0 Then
                ' The whole buffer is decoded, and Mid keeps only the first lenReceive characters,
                ' dropping leftovers from earlier reads.
                Dim s As String = Mid(New String(System.Text.ASCIIEncoding.ASCII.GetChars(myByte)), 1, lenReceive)
                If s.Substring(0, 3) <> aj_44.aj_227("aj_1349") Then
                    ' Bad login
                    Err.Raise(-2147221502, aj_44.aj_227("aj_2417") + s)

                End If
            End If

            ' Init SMTP conversations
            Me.fp.IncPBar(77)
            lenSend = System.Text.ASCIIEncoding.ASCII.GetByteCount(szMailMsg)
            ' GetBytes replaces the 1537-byte buffer with one exactly the length of the message,
            ' so later Receive calls read at most that many bytes minus one.
            myByte = System.Text.ASCIIEncoding.ASCII.GetBytes(szMailMsg)
            smtpSocket.Send(myByte, lenSend, System.Net.Sockets.SocketFlags.None)
            Me.fp.IncPBar(80)

            Dim ReplyMsg As String = aj_44.aj_227("aj_46")
            ' With a one-second timeout, the loop below ends when the server stops sending; the
            ' resulting SocketException is caught and ignored on purpose.
            smtpSocket.SetSocketOption(System.Net.Sockets.SocketOptionLevel.Socket, _
                        System.Net.Sockets.SocketOptionName.ReceiveTimeout, 1000)
            Try
                lenReceive = smtpSocket.Receive(myByte, UBound(myByte), System.Net.Sockets.SocketFlags.None)
                Do While lenReceive > 0

                    ReplyMsg = ReplyMsg & Mid(New String(System.Text.ASCIIEncoding.ASCII.GetChars(myByte)), 1, _
                                              lenReceive)
                    ' Receive next response text

                    lenReceive = smtpSocket.Receive(myByte, UBound(myByte), System.Net.Sockets.SocketFlags.None)
                Loop
            Catch se As System.Net.Sockets.SocketException
                'Don't care
            Catch ex As Exception
                Call RegTools.WriteLog(aj_44.aj_227("aj_2419") & ex.Message, "INFO")

                Return False
            End Try
            Me.fp.IncPBar(85)
            ' Splitting on CR LF leaves an empty last element, so UBound(a) − 1 is the last full
            ' line. Example: "L1" CR LF "L2" CR LF splits into "L1", "L2" and an empty string, and
            ' a(1) is "L2".
            Dim a As Object = Split(ReplyMsg, Chr(13) & Chr(10))
            ' With no CR LF in the reply, including an empty reply, UBound is 0, the status check
            ' is skipped and the send counts as successful.
            If UBound(a) > 0 Then
                If Mid(a(UBound(a) - 1), 1, 3) = aj_44.aj_227("aj_2420") Then
                    lenReceive = 0
                Else
                    ' Bad login
                    Call RegTools.WriteLog(aj_44.aj_227("aj_2421") & Mid(New String(System.Text.ASCIIEncoding.ASCII.GetChars(myByte)), 1, lenReceive), "INFO")

                    Return False

                End If

            End If

            ' End Smtp Session
            lenSend = System.Text.ASCIIEncoding.ASCII.GetByteCount(aj_44.aj_227("aj_1357"))
            myByte = System.Text.ASCIIEncoding.ASCII.GetBytes(aj_44.aj_227("aj_1357"))
            smtpSocket.Send(myByte, lenSend, System.Net.Sockets.SocketFlags.None)
            ' The reply to aj_1357 is read only to drain it; a timeout or any other error here is
            ' ignored.
            Try
                lenReceive = smtpSocket.Receive(myByte, UBound(myByte), System.Net.Sockets.SocketFlags.None)
            Catch ex As Exception
            End Try

            ' Close Socket
            smtpSocket.Shutdown(System.Net.Sockets.SocketShutdown.Both)

        Catch ex As Exception
            ' Failures in resolving, connecting, the greeting check or sending land here, are
            ' logged through Aj_953, and return False.
            RegTools.WriteLog(aj_44.aj_227("aj_2422") & ex.Message, aj_44.aj_227("aj_2423"))
            Return False

        Finally
            If Not smtpSocket Is Nothing Then
                smtpSocket.Close()
            End If
        End Try
        'we delayed the pbar to less than 100 while waiting
        Me.fp.IncPBar(95)
        Return True
    End Function
    ''' <summary>
    ''' Builds the readable summary used both as SaveData's confirmation text and as the first part
    ''' of the stored order. It is never empty, so passing it always makes SaveData treat the save
    ''' as a registration request. City, state and zip share one line.
    ''' </summary>
    Private Function BuildVerMsg() As String


        BuildVerMsg = aj_44.aj_227("aj_46")
        BuildVerMsg = aj_44.aj_227("aj_2424") & Me.txtName.Text & Chr(13) & Chr(10)
        BuildVerMsg = BuildVerMsg & aj_44.aj_227("aj_2425") & Me.txtCompany.Text & Chr(13) + Chr(10)
        BuildVerMsg = BuildVerMsg & aj_44.aj_227("aj_2426") & Me.txtAddr1.Text & Chr(13) + Chr(10)
        BuildVerMsg = BuildVerMsg & aj_44.aj_227("aj_2427") & Me.txtAddr2.Text & Chr(13) + Chr(10)
        BuildVerMsg = BuildVerMsg & aj_44.aj_227("aj_2428") & Me.txtCity.Text & aj_44.aj_227("aj_335") & _
                Me.txtState.Text & aj_44.aj_227("aj_137") & Me.txtZip.Text & _
                Chr(13) & Chr(10)
        BuildVerMsg = BuildVerMsg & aj_44.aj_227("aj_2429") & Me.txtemail.Text & Chr(13) + Chr(10)


    End Function
    ''' <summary>
    ''' Splits ccInfo into lines and labels them by position: 0 first, then 1 and 2, then 3, 4 and 6
    ''' on one line, then 5, 7, 8, 9, and 10 with 11. Fewer than twelve lines make an index throw an
    ''' IndexOutOfRangeException.
    ''' </summary>
    Private Function BuildccMsg() As String
        Dim a() As String
        a = Split(Me.ccInfo, Chr(13) + Chr(10))

        BuildccMsg = aj_44.aj_227("aj_46")
        BuildccMsg = aj_44.aj_227("aj_2430") & Chr(13) + Chr(10) & Chr(13) + Chr(10)
        BuildccMsg = BuildccMsg & aj_44.aj_227("aj_2424") & a(0) & Chr(13) & Chr(10)
        BuildccMsg = BuildccMsg & aj_44.aj_227("aj_2426") & a(1) & Chr(13) + Chr(10)
        BuildccMsg = BuildccMsg & aj_44.aj_227("aj_2427") & a(2) & Chr(13) + Chr(10)
        BuildccMsg = BuildccMsg & aj_44.aj_227("aj_2428") & a(3) & aj_44.aj_227("aj_335") & _
                a(4) & aj_44.aj_227("aj_137") & a(6) & Chr(13) + Chr(10)
        BuildccMsg = BuildccMsg & aj_44.aj_227("aj_2431") & a(5) & Chr(13) + Chr(10)
        BuildccMsg = BuildccMsg & aj_44.aj_227("aj_2432") & a(7) & Chr(13) + Chr(10)
        BuildccMsg = BuildccMsg & aj_44.aj_227("aj_2433") & a(8) & Chr(13) + Chr(10)
        BuildccMsg = BuildccMsg & aj_44.aj_227("aj_2434") & a(9) & Chr(13) + Chr(10)
        BuildccMsg = BuildccMsg & aj_44.aj_227("aj_2435") & a(10) & aj_44.aj_227("aj_934") & _
                a(11) & Chr(13) + Chr(10)
        BuildccMsg = BuildccMsg & aj_44.aj_227("aj_2436") & Format(Me.ccCharge, aj_44.aj_227("aj_2437")) & Chr(13) + Chr(10)
    End Function

    ''' <summary>
    ''' Writes aj_2357 as False in a one-field update, so a failed mail leaves the record no longer
    ''' marked; like SaveData, it requires exactly one affected row and always closes its
    ''' connection.
    ''' </summary>
    Private Function ReleaseCoFile() As Boolean
        Dim siteConn As New System.Data.OleDb.OleDbConnection
        Dim mySQL As String
        Dim rowsAffected As Long
        Dim myCmd As New System.Data.OleDb.OleDbCommand

        If Not RegTools.OpenDB(siteConn) Then
            Call Aj_1921.Aj_1953(aj_44.aj_227("aj_881") & Chr(13) + Chr(10) & aj_44.aj_227("aj_882"), RegTools.PutMsgTypes.gblError, 0)
            Return False
        End If

        myCmd.Connection = siteConn

        Try
            mySQL = aj_44.aj_227("aj_2356")

            mySQL = mySQL & aj_44.aj_227("aj_2357") & _
                    CStr(False) & aj_44.aj_227("aj_137")
            mySQL = mySQL & aj_44.aj_227("aj_2365")

            myCmd.CommandText = mySQL
            rowsAffected = myCmd.ExecuteNonQuery

            If rowsAffected <> 1 Then
                Aj_1921.Aj_1953(aj_44.aj_227("aj_2366"), RegTools.PutMsgTypes.gblError, 0)
                Return False
            End If
            Return True
        Catch e As Exception
            Aj_1921.Aj_1953(aj_44.aj_227("aj_2367") & Chr(13) + Chr(10) & e.Message, RegTools.PutMsgTypes.gblError, 0)
            Return False
        Finally
            RegTools.CloseDB(siteConn)
        End Try
    End Function

End Class
