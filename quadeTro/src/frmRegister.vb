' Collects a customer's name, company, address and email, then records them in the program's
' database and optionally sends them on by opening a web page, printing a mail-in form, or
' emailing an encrypted payment record over a raw SMTP-style socket. On first run the form shrinks
' to a plain data-entry dialog; otherwise it reloads stored details from g and shows the
' registration key field. Every outgoing path first calls SaveData, which runs ValidateData (and
' ProveKey when a key was typed) before writing one row. The email path must create the progress
' form fp before ProcessEmail runs, because ProcessEmail, BuildMsg and SendMsg all advance it.
Option Explicit On 

Imports System
Imports System.Data.OleDb
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Security.Cryptography
Imports System.ComponentModel
Imports System.Drawing.Printing
Imports Microsoft.Win32
Imports ADODB
Imports JRO

Public Class frmRegister

    ''' <summary>
    ''' Set only by ValidateData when ProveKey accepts the typed key; SaveData reads it right after
    ''' validation to decide which value goes into the aj_2343 column.
    ''' </summary>
    Dim bRegistered As Boolean
    ''' <summary>
    ''' Counts failed key checks for the life of this form instance; ValidateData ends the whole
    ''' application on the fourth failure.
    ''' </summary>
    Dim ErrorCount As Integer = 0
    ''' <summary>
    ''' Public so the credit-card dialog, which receives this form as objParent, can fill it;
    ''' BuildccMsg splits it on CRLF and reads parts 0 to 11, so it must hold at least twelve lines
    ''' by the time ProcessEmail runs.
    ''' </summary>
    Public ccInfo As String = GetStr("aj_46")
    Public ccCharge As String = GetStr("aj_46")
    ''' <summary>
    ''' Read by cmdemail_Click after the credit-card dialog closes; when True, nothing is sent.
    ''' </summary>
    Public ccCancel As Boolean
    ''' <summary>
    ''' Progress window shared by ProcessEmail, BuildMsg and SendMsg; only cmdemail_Click creates
    ''' it, so those methods must not be called from anywhere else first.
    ''' </summary>
    Dim fp As frmProgress

    ''' <summary>
    ''' One printed text item: xPos is an offset in page units from the left margin, and yPos is a
    ''' line index that PrintPage multiplies by the font height.
    ''' </summary>
    Public Structure pPLine
        Dim xPos As Integer
        Dim yPos As Integer
        Dim szText As String
    End Structure

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Chooses between two layouts: first-run data entry prefilled from the registry, or a full
    ''' registration view filled from g.C_Info and g.Serial.
    ''' </summary>
    Private Sub register_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        FormUtil.Prologue(Me)

        If bFirstTimeIn Then
            Dim fcos As System.OperatingSystem
            Dim strHKey As String
            fcos = System.Environment.OSVersion

            ' NT-family systems and older Windows keep owner details under different registry
            ' paths, so the key path depends on the platform.
            If fcos.Platform = PlatformID.Win32NT Then
                strHKey = GetStr("aj_2260")
            Else
                strHKey = GetStr("aj_2261")
            End If

            Me.txtName.Text = GetRegValue(strHKey, GetStr("aj_2262"))
            Me.txtCompany.Text = GetRegValue(strHKey, GetStr("aj_2263"))
            ' The key box is filled with the aj_2264 marker and disabled, and ValidateData treats
            ' that marker as "no key typed", so first-run saves never call ProveKey.
            Me.txtReg.Text = GetStr("aj_2264")
            Me.txtReg.Enabled = False

            ' Focus goes to the first of name or company that is still blank after the registry
            ' lookup; if both are filled, it goes to the first address line.
            If Me.txtName.Text.Trim = GetStr("aj_46") Then
                Me.txtName.Focus()
            ElseIf Me.txtCompany.Text.Trim = GetStr("aj_46") Then
                Me.txtCompany.Focus()
            Else
                Me.txtAddr1.Focus()
            End If
            ' Send, print and web options and the key field are hidden on first run; the group
            ' box, buttons and form are resized to match the smaller layout.
            Me.cmdemail.Visible = False
            Me.cmdPrint.Visible = False
            Me.cmdInternet.Visible = False
            Me.txtReg.Visible = False
            Me.lblreg.Visible = False
            Me.Text = GetStr("aj_2265")
            Me.GroupBox1.Text = GetStr("aj_2266")
            Me.GroupBox1.Height = 208
            Me.cmdClose.Top = 232
            Me.cmdSave.Top = 232
            Me.Height = 296

        Else
            Me.txtReg.Focus()

            Me.txtName.Text = g.C_Info.Name
            Me.txtemail.Text = g.C_Info.email
            Me.txtCompany.Text = g.C_Info.CompanyName
            Me.txtAddr1.Text = g.C_Info.CompanyAddr1
            Me.txtAddr2.Text = g.C_Info.CompanyAddr2
            Me.txtCity.Text = g.C_Info.CompanyCity
            Me.txtState.Text = g.C_Info.CompanySt
            Me.txtZip.Text = g.C_Info.CompanyZip
            Me.lblKey.Text = g.C_Info.cpuID
            Me.txtReg.Text = g.Serial

            ' When the stored record refuses updates, input is switched off through ToggleInput.
            If g.C_Info.RefuseUpdate Then
                ToggleInput(False)
            End If

        End If

    End Sub
    ''' <summary>
    ''' Saves the record, confirming the version message with the user, then opens a browser on a
    ''' URL built from fixed fragments plus the trimmed form fields, machine key, version and the
    ''' ckDigit checksum.
    ''' </summary>
    Private Sub cmdInternet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdInternet.Click
        Dim connStr As String
        ' SaveData returns False on validation failure, on user cancel or on a database error; in
        ' each case no browser is opened.
        If Not SaveData(BuildVerMsg()) Then
            Exit Sub 'Not SaveData
        End If
        connStr = GetStr("aj_2267")
        connStr = connStr + GetStr("aj_2268") + Me.txtName.Text.Trim
        connStr = connStr + GetStr("aj_2269") + Me.txtCompany.Text.Trim
        connStr = connStr + GetStr("aj_2270") + Me.txtAddr1.Text.Trim
        connStr = connStr + GetStr("aj_2271") + Me.txtAddr2.Text.Trim
        connStr = connStr + GetStr("aj_2272") + Me.txtCity.Text.Trim
        connStr = connStr + GetStr("aj_2273") + Me.txtState.Text.Trim
        connStr = connStr + GetStr("aj_2274") + Me.txtZip.Text.Trim
        connStr = connStr + GetStr("aj_2275") + Me.txtemail.Text.Trim
        connStr = connStr + GetStr("aj_2276") + Me.lblKey.Text.Trim
        connStr = connStr + GetStr("aj_2277")
        connStr = connStr + GetStr("aj_2278") + g.Version
        ' The checksum is computed from the same trimmed fields placed in the URL, so the
        ' receiving side can recompute it from them.
        connStr = connStr + GetStr("aj_2279") + ckDigit()

        WebLink.OpenUrl(connStr)

    End Sub

    ''' <summary>
    ''' The email path needs a configured mail server and a customer email address, and the user
    ''' must confirm the dialog; only then is the credit-card dialog shown and ProcessEmail run
    ''' under a progress window.
    ''' </summary>
    Private Sub cmdemail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdemail.Click
        Dim msg As String
        Dim frmAccount As frmCreditCard
        If g.emServer.Trim = GetStr("aj_46") Then
            msg = GetStr("aj_2280") + vbCrLf
            msg = msg + GetStr("aj_2281") + vbCrLf
            msg += GetStr("aj_2282")

            Call FormUtil.PutMsg(msg, PutMsgTypes.gblError, 0)

        ElseIf Me.txtemail.Text.Trim = GetStr("aj_46") Then
            Call FormUtil.PutMsg(GetStr("aj_2283"), PutMsgTypes.gblError, 0)
            Me.txtemail.Focus()

        Else
            msg = GetStr("aj_2284") + vbCrLf
            msg = msg + GetStr("aj_2285") + vbCrLf
            msg = msg + GetStr("aj_2286") + vbCrLf
            msg += GetStr("aj_2287")
            ' The dialog returns 1 for OK; any other value cancels.
            If FormUtil.PutMsg(msg, PutMsgTypes.gblCancelOk, 0) <> 1 Then
                Exit Sub 'cancel
            End If

            frmAccount = New frmCreditCard()
            frmAccount.cName = Me.txtName.Text.Trim
            frmAccount.cAddr1 = Me.txtAddr1.Text.Trim
            frmAccount.cAddr2 = Me.txtAddr2.Text.Trim
            frmAccount.cCity = Me.txtCity.Text.Trim
            frmAccount.cSt = Me.txtState.Text.Trim
            frmAccount.cZip = Me.txtZip.Text.Trim

            ' Handing the dialog this form lets it write ccInfo, ccCharge and ccCancel back before
            ' ShowDialog returns.
            frmAccount.objParent = Me
            frmAccount.ShowDialog(Me)

            If ccCancel Then
                Exit Sub 'ccCancel
            End If

            Cursor.Current = Cursors.WaitCursor
            ' fp must exist before ProcessEmail, which advances it and passes it on through
            ' BuildMsg and SendMsg; range 100 matches the highest value they pass.
            fp = New frmProgress
            fp.SetRange(100)
            fp.Show()
            System.Windows.Forms.Application.DoEvents()
            ProcessEmail()
            ' pCloseOK is set before Close so the progress form accepts a close requested by code.
            fp.pCloseOK = True
            fp.Close()
            System.Windows.Forms.Application.DoEvents()
            Cursor.Current = Cursors.Default

        End If 'email/cc Info
    End Sub

    ''' <summary>
    ''' Builds a plain-text record from the card data, contact fields, version and checksum,
    ''' reverses it, and RSA-encrypts it; then saves the database row with the verification and card
    ''' summaries, and mails the ciphertext. Its Boolean return value is never set, so callers get
    ''' only the default.
    ''' </summary>
    Private Function ProcessEmail() As Boolean
        Dim sz As String
        Dim szCode As String
        Dim sEncode As String

        sz = ccInfo
        sz = sz + GetStr("aj_200") + Me.txtName.Text + vbCrLf
        sz = sz + GetStr("aj_2248") + Me.txtCompany.Text + vbCrLf
        sz = sz + GetStr("aj_2239") + Me.txtemail.Text + vbCrLf
        sz = sz + GetStr("aj_2289") + Me.txtAddr1.Text + vbCrLf
        sz = sz + GetStr("aj_2290") + Me.txtAddr2.Text + vbCrLf
        sz = sz + GetStr("aj_1053") + Me.txtCity.Text + vbCrLf
        sz = sz + GetStr("aj_189") + Me.txtState.Text + vbCrLf
        sz = sz + GetStr("aj_1055") + Me.txtZip.Text + vbCrLf
        sz = sz + GetStr("aj_2246") + Me.lblKey.Text + vbCrLf
        sz = sz + GetStr("aj_2291") + GetStr("aj_2292") + vbCrLf
        sz = sz + GetStr("aj_2293") + g.Version + vbCrLf
        sz = sz + ckDigit()
        ' The aj_46 value is passed as the output file name, and PutFile writes a file only when
        ' the name differs from aj_46.
        sEncode = GetStr("aj_46")
        szCode = Encrypted(StrReverse(sz), sEncode)
        ' Encrypted returns the aj_46 value when the key file cannot be read or every chunk size
        ' fails; then nothing is saved or sent.
        If szCode = GetStr("aj_46") Then
            Call FormUtil.PutMsg(GetStr("aj_2295") + vbCrLf + GetStr("aj_2296"), PutMsgTypes.gblInfo, 0)
        Else
            fp.IncPBar(30)
            System.Windows.Forms.Application.DoEvents()
            sz = BuildVerMsg()
            fp.IncPBar(35)
            System.Windows.Forms.Application.DoEvents()
            sz = sz & vbCrLf & BuildccMsg()
            fp.IncPBar(40)
            System.Windows.Forms.Application.DoEvents()
            ' Passing a message makes SaveData ask for confirmation and write True to the aj_2337
            ' column; if the user cancels or the write fails, no mail is sent.
            If SaveData(sz) Then
                fp.IncPBar(70)
                System.Windows.Forms.Application.DoEvents()
                ' Second, readable part of the mail: charge amount, contact summary, version and
                ' checksum; the encrypted record travels separately as szCode.
                sz = GetStr("aj_46")
                sz = sz + GetStr("aj_2297") + vbCrLf + vbCrLf
                sz = sz + GetStr("aj_2298") + ccCharge + GetStr("aj_848") + vbCrLf + vbCrLf
                sz = sz + GetStr("aj_2299") + vbCrLf
                sz = sz + vbCrLf + vbCrLf + vbCrLf + vbCrLf
                sz = sz + GetStr("aj_2300") + vbCrLf
                sz = sz + GetStr("aj_200") + Me.txtName.Text + vbCrLf
                sz = sz + GetStr("aj_2239") + Me.txtemail.Text + vbCrLf
                sz = sz + GetStr("aj_2291") + GetStr("aj_2292") + vbCrLf
                sz = sz + GetStr("aj_2293") + g.Version + vbCrLf
                sz = sz + ckDigit()

                If Not BuildMsg(sz, szCode) Then
                    ' The send failed after SaveData had written True to the aj_2337 column, so
                    ' ReleaseCoFile writes False back.
                    ReleaseCoFile()
                    Call FormUtil.PutMsg(GetStr("aj_2301") + vbCrLf + GetStr("aj_2302"), PutMsgTypes.gblError, 0)
                Else
                    fp.IncPBar(100)
                    System.Windows.Forms.Application.DoEvents()
                    Call FormUtil.PutMsg(GetStr("aj_2303"), PutMsgTypes.gblInfo, 0)
                End If
            End If 'SaveData
        End If

    End Function
    ''' <summary>
    ''' Printing needs an email address and a successful save, including the user's confirmation of
    ''' the version message, before the print dialog opens.
    ''' </summary>
    Private Sub cmdPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrint.Click
        If Me.txtemail.Text.Trim = GetStr("aj_46") Then
            Call FormUtil.PutMsg(GetStr("aj_2283"), PutMsgTypes.gblError, 0)
            Me.txtemail.Focus()
            Exit Sub 'email msg
        End If
        If Not SaveData(BuildVerMsg()) Then
            Exit Sub 'Not SaveData
        End If
        Dim pd As Printing.PrintDocument = New Printing.PrintDocument
        ' Each page is drawn by PrintPage; it always sets HasMorePages to False, so one page is
        ' printed.
        AddHandler pd.PrintPage, AddressOf PrintPage
        PrintDialog1.Document = pd
        If PrintDialog1.ShowDialog() = DialogResult.OK Then
            pd.Print()
        End If

    End Sub
    ''' <summary>
    ''' Lays out a one-page mail-in form: labels and the user's values in two columns, then blank
    ''' fields for payment details, a centered footer and the date, and draws everything inside a
    ''' border around the margins.
    ''' </summary>
    Private Sub PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        Dim objFont As Object
        Dim fXstart As Single
        Dim fYstart As Single
        Dim fYpos As Single = 0.0
        Dim lnHeight As Single = 0.0
        Dim colLines As Collection
        Dim pLn As pPLine
        Dim dtTime As DateTime
        Dim nWidth As Single
        Dim sSF As SizeF

        'Font setup
        fXstart = e.MarginBounds.Left
        fYstart = e.MarginBounds.Top
        objFont = New System.Drawing.Font(GetStr("aj_2307"), 10)

        lnHeight = e.MarginBounds.Height / objFont.GetHeight(e.Graphics)

        colLines = New Collection
        ' pPLine is a structure, so each Collection.Add stores a boxed copy; reusing and changing
        ' pLn afterwards does not alter items already added.
        pLn = New pPLine

        pLn.yPos = 1
        pLn.szText = GetStr("aj_2309")
        nWidth = e.MarginBounds.Width
        sSF = e.Graphics.MeasureString(pLn.szText, objFont)
        ' Centers the title in the margin width; for example, a 650-unit-wide margin and a
        ' 250-unit-wide string give xPos 200.
        pLn.xPos = CInt((nWidth - sSF.Width) \ 2)
        colLines.Add(pLn)

        pLn.yPos = 4
        pLn.xPos = 48
        pLn.szText = GetStr("aj_200")
        colLines.Add(pLn)
        pLn.yPos += 1
        pLn.szText = GetStr("aj_2248")
        colLines.Add(pLn)
        pLn.yPos += 1
        pLn.szText = GetStr("aj_2310")
        colLines.Add(pLn)
        pLn.yPos += 1
        pLn.szText = GetStr("aj_199")
        colLines.Add(pLn)
        pLn.yPos += 1
        pLn.szText = GetStr("aj_198")
        colLines.Add(pLn)
        pLn.yPos += 1
        pLn.szText = GetStr("aj_1053")
        colLines.Add(pLn)
        pLn.yPos += 1
        pLn.szText = GetStr("aj_189")
        colLines.Add(pLn)
        pLn.yPos += 1
        pLn.szText = GetStr("aj_2311")
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = GetStr("aj_2246")
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = GetStr("aj_2291")
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = GetStr("aj_2312")
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = ckDigit()
        colLines.Add(pLn)

        pLn.yPos = 4
        pLn.xPos = 200
        pLn.szText = Me.txtName.Text
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = Me.txtCompany.Text
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = Me.txtemail.Text
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = Me.txtAddr1.Text
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = Me.txtAddr2.Text
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = Me.txtCity.Text
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = Me.txtState.Text
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = Me.txtZip.Text
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.yPos += 1
        pLn.szText = GetStr("aj_2313")
        colLines.Add(pLn)
        pLn.yPos += 1
        pLn.szText = g.Version
        colLines.Add(pLn)

        ' Payment section, drawn at 20 units in, with a second column at 80 units in for several
        ' lines.
        pLn.yPos += 5
        pLn.xPos = 20
        pLn.szText = GetStr("aj_2314")
        colLines.Add(pLn)
        pLn.yPos += 2
        pLn.xPos = 20
        pLn.szText = GetStr("aj_200")
        colLines.Add(pLn)
        pLn.xPos = 80
        pLn.szText = GetStr("aj_2315")
        colLines.Add(pLn)

        pLn.yPos += 2
        pLn.xPos = 20
        pLn.szText = GetStr("aj_2316")
        colLines.Add(pLn)
        pLn.xPos = 80
        pLn.szText = GetStr("aj_2315")
        colLines.Add(pLn)

        pLn.yPos += 2
        pLn.xPos = 20
        pLn.szText = GetStr("aj_2316")
        colLines.Add(pLn)
        pLn.xPos = 80
        pLn.szText = GetStr("aj_2315")
        colLines.Add(pLn)

        pLn.yPos += 2
        pLn.xPos = 20
        pLn.szText = GetStr("aj_1053")
        colLines.Add(pLn)
        pLn.xPos = 80
        pLn.szText = GetStr("aj_2317")
        colLines.Add(pLn)

        pLn.yPos += 2
        pLn.xPos = 20
        pLn.szText = GetStr("aj_2318")
        colLines.Add(pLn)

        pLn.yPos += 3
        pLn.szText = GetStr("aj_2319") + g.ProdCost + GetStr("aj_2320")
        colLines.Add(pLn)

        pLn.yPos += 2
        pLn.szText = GetStr("aj_2321")
        colLines.Add(pLn)

        pLn.yPos += 2
        pLn.szText = GetStr("aj_2322")
        colLines.Add(pLn)

        pLn.yPos += 4
        pLn.xPos = 20
        pLn.szText = GetStr("aj_2323")
        colLines.Add(pLn)

        pLn.yPos += 2
        pLn.xPos += 25
        pLn.szText = GetStr("aj_2324")
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = GetStr("aj_2325")
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = GetStr("aj_2326")
        colLines.Add(pLn)

        pLn.yPos += 1
        pLn.szText = GetStr("aj_2327")
        colLines.Add(pLn)

        pLn.yPos += 2
        pLn.szText = GetStr("aj_2328")
        colLines.Add(pLn)

        pLn.yPos += 5
        pLn.szText = GetStr("aj_2329")
        nWidth = e.MarginBounds.Width
        sSF = e.Graphics.MeasureString(pLn.szText, objFont)
        pLn.xPos = CInt((nWidth - sSF.Width) \ 2)
        colLines.Add(pLn)

        pLn.yPos += 3
        pLn.xPos = 520
        dtTime = Now
        pLn.szText = dtTime.ToShortDateString
        colLines.Add(pLn)

        ' Border around the printable margin area.
        e.Graphics.DrawRectangle(Pens.Black, New Rectangle(fXstart, fYstart, e.MarginBounds.Width, e.MarginBounds.Height))
        For Each pLn In colLines
            ' A line's y position is the top margin plus yPos times the font's line height, so
            ' yPos 4 sits four text lines below the top.
            fYpos = fYstart + (pLn.yPos * objFont.GetHeight(e.Graphics))
            e.Graphics.DrawString(pLn.szText, objFont, Brushes.Black, pLn.xPos + fXstart, fYpos, New StringFormat)
        Next
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Reads one value from a subkey of HKEY_LOCAL_MACHINE opened read-only, defaulting to the
    ''' aj_46 value when the name is absent. Any exception, including a missing subkey leaving key
    ''' as Nothing, is swallowed and the function returns Nothing.
    ''' </summary>
    Private Function GetRegValue(ByVal hKey As String, ByVal szToken As String) As String
        Dim key As RegistryKey = Registry.LocalMachine
        Try
            key = key.OpenSubKey(hKey, False)
            GetRegValue = key.GetValue(szToken, GetStr("aj_46"))
        Catch ex As Exception
        Finally
            If Not key Is Nothing Then key.Close()
        End Try
    End Function
    ''' <summary>
    ''' Weighted character checksum over the trimmed contact fields, returned as a decimal string;
    ''' it is sent with the web, email and printed forms so the recipient can check the fields
    ''' arrived intact.
    ''' </summary>
    Private Function ckDigit() As String
        Dim i As Integer
        Dim sz As String
        Dim nCount As Long

        sz = Me.txtName.Text.Trim
        sz = sz + Me.txtCompany.Text.Trim
        sz = sz + Me.txtAddr1.Text.Trim
        sz = sz + Me.txtAddr2.Text.Trim
        sz = sz + Me.txtCity.Text.Trim
        sz = sz + Me.txtState.Text.Trim
        sz = sz + Me.txtZip.Text.Trim
        sz = sz + Me.txtemail.Text.Trim

        nCount = 0
        ' Mid is 1-based; characters at odd positions count once and at even positions twice. For
        ' example, "AB" gives 65 + 66×2 = 197. Blank fields contribute nothing.
        For i = 1 To sz.Length
            If (i Mod 2) = 0 Then
                nCount += Asc(Mid(sz, i, 1)) * 2
            Else
                nCount += Asc(Mid(sz, i, 1))
            End If
        Next
        Return nCount.ToString
    End Function

    ''' <summary>
    ''' Save closes the form only after SaveData succeeds; on failure the form stays open with the
    ''' message already shown.
    ''' </summary>
    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        'Open connection to the database
        If SaveData() Then
            Me.Close()
        End If
    End Sub 'Save/Modify record

    ''' <summary>
    ''' Validates, optionally confirms with the user, and writes the form's values as exactly one
    ''' row through a SQL string built from fragments with each value passed through SqlText. A
    ''' non-default szVerMsg marks the save as a send: the confirmation shows that text, the aj_2337
    ''' column gets True, and input is locked afterwards. Returns False, which is also the default
    ''' when it exits early, on validation failure, cancel, connection failure, a row count other
    ''' than one, or an exception.
    ''' </summary>
    Private Function SaveData(Optional ByVal szVerMsg As String = "") As Boolean
        Dim bSendEmail As Boolean
        Dim msg As String
        Dim nRows As Long
        Dim oleDBConn As OleDbConnection
        Dim cmd As OleDbCommand
        Dim strSQL As String

        bSendEmail = False
        If Not ValidateData() Then
            Exit Function
        End If
        ' Any message that differs from the aj_46 value turns this save into a send.
        If szVerMsg <> GetStr("aj_46") Then
            bSendEmail = True
        End If
        ' Records that refuse updates skip the confirmation and still save.
        If Not g.C_Info.RefuseUpdate Then
            If bSendEmail Then
                msg = GetStr("aj_2334")
                msg = msg + vbCrLf + GetStr("aj_2335")
                msg = msg + vbCrLf + vbCrLf + szVerMsg + vbCrLf
                msg = msg + vbCrLf + GetStr("aj_1951")
                If FormUtil.PutMsg(msg, PutMsgTypes.gblCancelOk, 0) <> 1 Then
                    Exit Function
                End If 'not OK
            End If 'send email
        End If 'not Refuse Update

        oleDBConn = New OleDbConnection
        cmd = New OleDb.OleDbCommand

        ' The connection is opened before the Try, so a failure here shows its own message and
        ' never reaches the Finally that closes it.
        If Not OpenConnection(oleDBConn) Then
            Call FormUtil.PutMsg(GetStr("aj_878") + vbCrLf + GetStr("aj_879"), PutMsgTypes.gblError, 0)
            Return False 'Connect problems
        End If

        cmd.Connection = oleDBConn

        Try

            strSQL = GetStr("aj_2336")
            ' Only sends set the aj_2337 column, always to True; ReleaseCoFile writes False to it
            ' when a mail send fails.
            If bSendEmail Then
                strSQL = strSQL + GetStr("aj_2337") + CStr(True) + GetStr("aj_335")
            End If
            strSQL = strSQL + GetStr("aj_394") + SqlText(Me.txtName.Text.ToString) + GetStr("aj_335")
            strSQL = strSQL + GetStr("aj_2338") + SqlText(Me.txtemail.Text.ToString) + GetStr("aj_335")
            strSQL = strSQL + GetStr("aj_334") + SqlText(Me.txtCompany.Text.ToString) + GetStr("aj_335")
            strSQL = strSQL + GetStr("aj_2339") + SqlText(Me.txtAddr1.Text.ToString) + GetStr("aj_335")
            strSQL = strSQL + GetStr("aj_2340") + SqlText(Me.txtAddr2.Text.ToString) + GetStr("aj_335")
            strSQL = strSQL + GetStr("aj_339") + SqlText(Me.txtCity.Text.ToString) + GetStr("aj_335")
            strSQL = strSQL + GetStr("aj_340") + SqlText(Me.txtState.Text.ToString) + GetStr("aj_335")
            strSQL = strSQL + GetStr("aj_341") + SqlText(Me.txtZip.Text.ToString) + GetStr("aj_335")
            strSQL = strSQL + GetStr("aj_2341") + SqlText(Me.lblKey.Text.ToString) + GetStr("aj_335")
            strSQL = strSQL + GetStr("aj_2342") + SqlText(Application.ProductVersion) + GetStr("aj_335")

            ' A valid key stores the aj_844 prefix plus today's date; a first-run save without a
            ' key stores a DBVersionID code instead; otherwise the aj_2343 column is left out of
            ' the statement.
            If bRegistered Then
                strSQL = strSQL + GetStr("aj_2343") + SqlText(GetStr("aj_844") + Now.ToShortDateString) + GetStr("aj_335")
            ElseIf bFirstTimeIn Then
                strSQL = strSQL + GetStr("aj_2343") + SqlText(DBVersionID()) + GetStr("aj_335")
            End If
            strSQL = strSQL + GetStr("aj_2344") + SqlText(Me.txtReg.Text.ToString) + GetStr("aj_137")
            strSQL = strSQL + GetStr("aj_2345")
            cmd.CommandText = strSQL
            nRows = cmd.ExecuteNonQuery()
            ' Anything other than exactly one affected row is treated as failure, so a missing or
            ' duplicated target row is reported rather than ignored.
            If nRows <> 1 Then
                Call FormUtil.PutMsg(GetStr("aj_2346"), PutMsgTypes.gblError, 0)
                Return False
            End If
            If bSendEmail Then
                ToggleInput(False)
            End If
            g.Refresh()
            ' The global record and the database version flag are refreshed after a successful
            ' write so other code sees the new values.
            bDBVersionID = CheckDBVersion("")

            Return True
        Catch ex As Exception
            Call FormUtil.PutMsg(GetStr("aj_2347") + vbCrLf + ex.Message, PutMsgTypes.gblError, 0)
            Return False
        Finally
            ' Runs on every path after the connection opened, so the connection is closed and g
            ' refreshed even after an error.
            CloseConnection(oleDBConn)
            g.Refresh()
        End Try

    End Function 'Save Data

    ''' <summary>
    ''' Requires a non-blank name; when the key field holds anything but the aj_2264 marker, the key
    ''' must pass ProveKey.
    ''' </summary>
    Private Function ValidateData() As Boolean
        If Me.txtName.Text.Trim = GetStr("aj_46") Then
            Call FormUtil.PutMsg(GetStr("aj_2348"), PutMsgTypes.gblError, 0)
            Me.txtName.Focus()
            Return False 'Name
        End If
        bRegistered = False
        ' The comparison uses the trimmed text, so a key field holding the marker with surrounding
        ' spaces still skips the check.
        If Me.txtReg.Text.Trim <> GetStr("aj_2264") Then
            'this means we must check serial number
            If ProveKey() Then
                bRegistered = True
            Else
                ErrorCount += 1
                ' ErrorCount persists across clicks: failures 1 to 3 show a message and return
                ' False, and focus moves to the name box.
                If ErrorCount <= 3 Then
                    FormUtil.PutMsg(GetStr("aj_2349"), PutMsgTypes.gblError, 0)
                    Me.txtName.Focus()
                    Return False
                Else
                    ' The fourth failure shows a final message and then End stops the whole
                    ' application at once, without closing forms or connections.
                    FormUtil.PutMsg(GetStr("aj_2350"), PutMsgTypes.gblError, 0)
                    End
                End If
            End If
        End If 'Check Key
        Return True
    End Function

    ''' <summary>
    ''' Builds a seed from the trimmed contact fields, the machine key in lblKey and the first two
    ''' characters of g.Version, and accepts the typed key only if it equals MakeKey of that seed.
    ''' Editing any field or moving to a version with different leading characters changes the
    ''' expected key.
    ''' </summary>
    Private Function ProveKey() As Boolean
        Dim sproveme As String
        sproveme = Me.txtName.Text.Trim + Me.txtCompany.Text.Trim + Me.txtAddr1.Text.Trim + _
                   Me.txtAddr2.Text.Trim + Me.txtCity.Text.Trim + Me.txtState.Text.Trim + _
                   Me.txtZip.Text.Trim + Me.txtemail.Text.Trim + Me.lblKey.Text.Trim + _
                       Mid(g.Version, 1, 2)
        ' The typed key is compared exactly as entered, without trimming.
        If Me.txtReg.Text = MakeKey(sproveme) Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Builds a short code from the number of days between the aj_845 value and today, with a check
    ''' digit inserted; SaveData stores it on first-run saves.
    ''' </summary>
    Private Function DBVersionID() As String
        Dim i As Integer
        Dim nNum As Integer
        'Enter adate version identifiers
        'Generate version number from date of compile subtracted from todays date
        Dim DiffDays As Double
        Dim sz As String
        Dim cPos As Integer

        DiffDays = DateDiff(DateInterval.Day, GetStr("aj_845"), Now)
        ' Gives a character code from 65 to 81; for example, 100 days gives 100 Mod 17 = 15, so
        ' cPos = 80.
        cPos = CInt((DiffDays Mod 17) + 65)
        ' The day count divided by cPos is turned into text, for example 100 / 80 = 1.25, and the
        ' aj_2351 fragment is appended.
        sz = CStr(DiffDays / cPos) + GetStr("aj_2351")
        ' When the aj_848 fragment occurs in the text, the Mid statement replaces the single
        ' character at its first position with the character after cPos.
        nNum = InStr(sz, GetStr("aj_848"))

        If nNum <> 0 Then
            Mid(sz, nNum) = Chr(cPos + 1)
        End If
        ' The cPos character is inserted after the fifth character; with fewer than five
        ' characters it lands at the end.
        sz = Mid(sz, 1, 5) + Chr(cPos) + Mid(sz, 6)
        sz = sz.Trim

        'Generate checksum for the registration number
        nNum = 0
        ' Same odd/even weighting as ckDigit: odd positions count once, even positions twice.
        For i = 1 To sz.Length
            If i Mod 2 <> 0 Then
                nNum += Asc(Mid(sz, i, 1))
            Else
                nNum += Asc(Mid(sz, i, 1)) * 2
            End If
        Next
        ' Only the last decimal digit of the checksum is kept and inserted after the third
        ' character; for example, a sum of 1234 turns "ABCDEF" into "ABC4DEF".
        sz = Mid(sz, 1, 3) + Mid(CStr(nNum), CStr(nNum).Length) + Mid(sz, 4)

        Return sz
    End Function

    Private Function ToggleInput(ByVal bToggle As Boolean)

    End Function

    ''' <summary>
    ''' On first run with no stored name, closing still saves a placeholder row. A blank name is
    ''' replaced by the aj_2264 marker so ValidateData accepts it, and the text is hidden by
    ''' matching its colour to the background. The key field is reset to the marker so no key check
    ''' runs. SaveData's result is ignored and the close is never cancelled.
    ''' </summary>
    Private Sub register_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If bFirstTimeIn And g.C_Info.Name.Trim = GetStr("aj_46") Then
            If Me.txtName.Text.Trim = GetStr("aj_46") Then
                Me.txtName.ForeColor = Me.txtName.BackColor
                Me.txtName.Text = GetStr("aj_2264")
            End If
            Me.txtReg.Text = GetStr("aj_2264")
            SaveData()
        End If 'bFirst
    End Sub
    ''' <summary>
    ''' RSA-encrypts sz with a public key read from a file beside the application and returns the
    ''' result as Base64 text, or the aj_46 value on failure. The provider's own exported parameters
    ''' only supply arrays of the right size, which are then overwritten with the file's exponent
    ''' bytes followed by its modulus bytes.
    ''' </summary>
    Private Function Encrypted(ByVal sz As String, ByVal szFileName As String) As String
        Dim RS As RSACryptoServiceProvider
        Dim RSAKeyInfo As RSAParameters
        Dim fs As FileStream
        Dim nRetry As Integer
        Dim sRet As String
        Dim szKeyFile As String

        RS = New RSACryptoServiceProvider
        RSAKeyInfo = RS.ExportParameters(False)
        szKeyFile = AddBackslash(g.AppPath) + GetStr("aj_2355")

        Try
            ' A missing or unreadable key file returns the aj_46 value at once; ProcessEmail
            ' checks for that value.
            fs = New FileStream(szKeyFile, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            fs.Read(RSAKeyInfo.Exponent, 0, RSAKeyInfo.Exponent.Length)
            fs.Read(RSAKeyInfo.Modulus, 0, RSAKeyInfo.Modulus.Length)
            fs.Close()
        Catch ex As Exception
            Encrypted = GetStr("aj_46")
            Exit Function 'Try file
        End Try

        ' Chunk sizes are tried from largest to smallest. PutFile returns the aj_46 value when
        ' Encrypt throws, for example when a chunk is too long for the key with PKCS#1 v1.5
        ' padding, and the next smaller size is tried. The result for size 5 is returned whatever
        ' it is.
        RS.ImportParameters(RSAKeyInfo)
        nRetry = 64
        sRet = PutFile(sz, RS, szFileName, nRetry)
        If sRet <> GetStr("aj_46") Then
            Return sRet
        End If
        nRetry = 32
        sRet = PutFile(sz, RS, szFileName, nRetry)
        If sRet <> GetStr("aj_46") Then
            Return sRet
        End If
        nRetry = 16
        sRet = PutFile(sz, RS, szFileName, nRetry)
        If sRet <> GetStr("aj_46") Then
            Return sRet
        End If
        nRetry = 5
        sRet = PutFile(sz, RS, szFileName, nRetry)
        Return sRet
    End Function
    ''' <summary>
    ''' Splits sz into blksize-character pieces and encrypts each piece separately as ASCII. The
    ''' ciphertext blocks are joined in order, optionally written to szFileName, and returned as one
    ''' Base64 string, or the aj_46 value on any encryption or write error.
    ''' </summary>
    Private Function PutFile(ByVal sz As String, ByVal RS As RSACryptoServiceProvider, ByVal szFileName As String, ByVal blksize As Integer) As String
        Dim FSOut As FileStream
        Dim buffOut() As Byte
        Dim buffWrk() As Byte
        Dim nCount As Integer = 0
        Dim bWriteOut As Boolean
        Dim szWrk As String

        bWriteOut = False
        If szFileName <> GetStr("aj_46") Then
            bWriteOut = True
        End If
        If bWriteOut Then
            FSOut = New System.IO.FileStream(szFileName, System.IO.FileMode.Create, System.IO.FileAccess.Write, System.IO.FileShare.None)
        End If
        Try
            ' A 150-character string at blksize 64 gives pieces of 64, 64 and 22; a string exactly
            ' blksize long skips the loop and is encrypted once by the tail branch below.
            While sz.Length > blksize
                szWrk = Mid(sz, 1, blksize)
                sz = Mid(sz, blksize + 1)
                ' Passing False selects PKCS#1 v1.5 padding; characters outside ASCII become
                ' question marks before encryption.
                buffWrk = RS.Encrypt(System.Text.Encoding.ASCII.GetBytes(szWrk.ToCharArray()), False)
                If bWriteOut Then
                    FSOut.Write(buffWrk, 0, buffWrk.Length)
                End If
                ' buffOut grows by each block's length and nCount holds the bytes written so far,
                ' so the next block is copied right after the previous one.
                ReDim Preserve buffOut(nCount + buffWrk.Length - 1)
                buffWrk.CopyTo(buffOut, nCount)
                nCount = buffOut.Length
            End While
            If sz.Length > 0 Then
                buffWrk = RS.Encrypt(System.Text.Encoding.ASCII.GetBytes(sz.ToCharArray()), False)
                If bWriteOut Then
                    FSOut.Write(buffWrk, 0, buffWrk.Length)
                End If
                ReDim Preserve buffOut(nCount + buffWrk.Length - 1)
                buffWrk.CopyTo(buffOut, nCount)
            End If
        Catch ex As Exception
            LogError(GetStr("aj_2360") + ex.Message, GetStr("aj_2361"))
            Return GetStr("aj_46")
        Finally
            If bWriteOut Then FSOut.Close()
        End Try
        ' Because every block is as long as the key's modulus, the receiver can split the decoded
        ' bytes back into blocks by that length.
        Return ToBase64(buffOut)
    End Function
    ''' <summary>
    ''' Assembles a mail transaction: header lines addressed using the customer's email and a date,
    ''' then a body with the readable summary sz followed by the encrypted eMsg. It passes the whole
    ''' text to SendMsg and returns SendMsg's result.
    ''' </summary>
    Private Function BuildMsg(ByVal sz As String, ByVal eMsg As String) As Boolean
        Dim szSendFrom As String
        Dim szMailMsg As String
        Dim szBody As String

        szSendFrom = GetStr("aj_46")
        szBody = szBody + GetStr("aj_2366") + vbCrLf
        szBody = szBody + GetStr("aj_2367") + vbCrLf
        szBody = szBody + GetStr("aj_2368") + """" + GetStr("aj_2369") + vbCrLf
        szBody = szBody + GetStr("aj_2370") + vbCrLf
        szBody += vbCrLf
        szBody = szBody + GetStr("aj_2371") + vbCrLf
        szBody += vbCrLf
        szBody = szBody + GetStr("aj_2372") + vbCrLf
        szBody = szBody + GetStr("aj_2373") + vbCrLf
        szBody = szBody + GetStr("aj_2374") + """" + GetStr("aj_2375") + """" + vbCrLf
        szBody = szBody + GetStr("aj_2376") + vbCrLf
        szBody += vbCrLf
        szBody = szBody + sz + vbCrLf
        szBody += vbCrLf + vbCrLf
        szBody = szBody + GetStr("aj_2372") + vbCrLf
        szBody = szBody + GetStr("aj_2377") + vbCrLf
        szBody = szBody + GetStr("aj_2378") + """" + GetStr("aj_2379") + """" + vbCrLf
        szBody = szBody + GetStr("aj_2380") + vbCrLf
        szBody = szBody + GetStr("aj_2381") + vbCrLf
        szBody = szBody + GetStr("aj_2382") + """" + GetStr("aj_2379") + """" + vbCrLf
        szBody += vbCrLf
        ' The Base64 ciphertext is broken into lines of at most 76 characters; for example, 200
        ' characters become lines of 76, 76 and 48.
        While eMsg.Length > 76
            szBody = szBody + eMsg.Substring(0, 76) + vbCrLf
            eMsg = eMsg.Substring(76)
        End While
        If eMsg.Length > 0 Then
            szBody = szBody + eMsg + vbCrLf
        End If
        szBody += vbCrLf
        szBody = szBody + GetStr("aj_2383") + vbCrLf

        ' When szSendFrom matches the aj_46 value, the transaction opens with the aj_2384 line;
        ' otherwise it opens with the aj_2385 and aj_2386 lines and the Base64 mail account and
        ' password.
        If szSendFrom = GetStr("aj_46") Then
            szMailMsg = GetStr("aj_2384") + vbCrLf
        Else
            szMailMsg = GetStr("aj_2385") + vbCrLf + GetStr("aj_2386") + vbCrLf + _
                 ToBase64(g.emAccount.Trim) + vbCrLf + ToBase64(g.emPassword.Trim) + _
                 vbCrLf
        End If

        szMailMsg += GetStr("aj_2387") + Me.txtemail.Text + GetStr("aj_1176") + vbCrLf + _
        GetStr("aj_2388") + GetStr("aj_2389") + GetStr("aj_1176") + vbCrLf + _
        GetStr("aj_2388") + Me.txtemail.Text + GetStr("aj_1176") + vbCrLf + _
        GetStr("aj_2390") + vbCrLf + _
        GetStr("aj_2391") + Format(Now(), GetStr("aj_521")) + vbCrLf + _
        GetStr("aj_2392") + Me.txtemail.Text + vbCrLf + _
        GetStr("aj_2393") + GetStr("aj_2389") + vbCrLf + _
        GetStr("aj_2394") + Me.txtemail.Text + vbCrLf + _
        GetStr("aj_2395") + GetStr("aj_2325") + vbCrLf + _
        GetStr("aj_2370") + vbCrLf + _
        GetStr("aj_2396") + vbCrLf + szBody + vbCrLf + _
        GetStr("aj_848") + vbCrLf

        ' fp must already exist; cmdemail_Click creates it.
        fp.IncPBar(75)
        Return SendMsg(szMailMsg)

    End Function
    ''' <summary>
    ''' Connects to g.emServer on g.emPort and checks the server greeting. It sends the whole
    ''' prepared transaction in one write, collects every reply until the server is quiet for a
    ''' second, then checks the reply to the final command. It finishes by sending aj_1341 and
    ''' shutting the socket down. Returns False and logs on any failure.
    ''' </summary>
    Private Function SendMsg(ByVal szMailMsg As String) As Boolean
        Dim nBytesSent As Integer
        Dim SCK As Socket
        Dim MsgByte() As Byte
        Dim ipndPmail As IPEndPoint
        Dim nBytes As Integer
        Dim nTimeOut As Integer

        Dim sResponse As String
        Dim vResponse As Object
        Dim ipHost As IPHostEntry
        Dim emSvr As String

        ' ReDim 1536 gives a 1537-byte buffer; each Receive asks for UBound bytes, so it reads at
        ' most 1536 bytes.
        ReDim MsgByte(1536)
        ' g.emTimeOut is in seconds and the socket options take milliseconds; for example, 30
        ' becomes 30000.
        nTimeOut = g.emTimeOut * 1000

        Try
            Try
                'Mail Server Startup
                ipHost = Dns.Resolve(g.emServer)
                ipndPmail = New IPEndPoint(ipHost.AddressList(0), g.emPort)
                SCK = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)
                SCK.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, nTimeOut)
                SCK.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.SendTimeout, nTimeOut)
                SCK.Connect(ipndPmail)
                nBytes = SCK.Receive(MsgByte, UBound(MsgByte), SocketFlags.None)
                If nBytes > 0 Then
                    emSvr = Mid(System.Text.Encoding.ASCII.GetChars(MsgByte), 1, nBytes)
                    ' The first three characters of the greeting must equal the aj_1333 reply
                    ' code; otherwise Err.Raise throws to the outer Catch, which logs and returns
                    ' False.
                    If emSvr.Substring(0, 3) <> GetStr("aj_1333") Then
                        Err.Raise(vbObjectError + 2, GetStr("aj_2397") + emSvr)
                    End If
                End If
                fp.IncPBar(77)
                'open the send
                nBytesSent = System.Text.Encoding.ASCII.GetByteCount(szMailMsg)
                MsgByte = System.Text.Encoding.ASCII.GetBytes(szMailMsg)
                SCK.Send(MsgByte, nBytesSent, SocketFlags.None)
                fp.IncPBar(80)
                'Is there a response to begin with?
                sResponse = GetStr("aj_46")
                ' A one-second receive timeout ends the read loop: when the server stops replying,
                ' Receive throws a SocketException, which is caught and ignored, leaving sResponse
                ' with everything received.
                SCK.SetSocketOption(SocketOptionLevel.Socket, SocketOptionName.ReceiveTimeout, 1000)
                Try
                    nBytes = SCK.Receive(MsgByte, UBound(MsgByte), SocketFlags.None)
                    While nBytes > 0
                        sResponse = sResponse + Mid(System.Text.Encoding.ASCII.GetChars(MsgByte), 1, nBytes)
                        nBytes = SCK.Receive(MsgByte, UBound(MsgByte), SocketFlags.None)
                    End While
                Catch exs As SocketException
                Catch ex As Exception
                    Call LogError(GetStr("aj_2399") + ex.Message, "INFO")
                    Return False
                End Try
                fp.IncPBar(85)
                ' A reply ending in CRLF leaves an empty final element, so the element before it
                ' is the last complete reply line.
                vResponse = Split(sResponse, vbCrLf, -1, CompareMethod.Binary)

                If UBound(vResponse) > 0 Then
                    ' That line's three-character code must equal aj_2400. If no CRLF arrived at
                    ' all, UBound is 0 and the check is skipped.
                    If Mid(vResponse(UBound(vResponse) - 1), 1, 3) = GetStr("aj_2400") Then
                        nBytes = 0
                    Else
                        Call LogError(GetStr("aj_2401") + Mid(System.Text.Encoding.ASCII.GetChars(MsgByte), 1, nBytes), "INFO")
                        Return False
                    End If
                End If 'there's a response
                ' aj_1341 is sent to end the session, and a failure to read its reply is ignored.
                nBytesSent = System.Text.Encoding.ASCII.GetByteCount(GetStr("aj_1341"))
                MsgByte = System.Text.Encoding.ASCII.GetBytes(GetStr("aj_1341"))
                SCK.Send(MsgByte, nBytesSent, SocketFlags.None)
                Try
                    nBytes = SCK.Receive(MsgByte, UBound(MsgByte), SocketFlags.None)
                Catch ex As Exception
                End Try
                SCK.Shutdown(SocketShutdown.Both)
            Catch ex As Exception
                Call LogError(GetStr("aj_2402") + ex.Message, GetStr("aj_2403"))
                Return False
            End Try
        Finally
            ' The socket is closed on every path, including the early Return False exits inside
            ' the inner Try.
            If Not SCK Is Nothing Then SCK.Close()
        End Try
        fp.IncPBar(95)
        Return True
    End Function
    ''' <summary>
    ''' Plain-text summary of the contact fields, one labelled line each with city, state and zip on
    ''' a single line; SaveData shows it for confirmation and ProcessEmail puts it in the saved
    ''' summary.
    ''' </summary>
    Private Function BuildVerMsg() As String
        Dim sz As String

        sz = GetStr("aj_46")
        sz = GetStr("aj_2404") + Me.txtName.Text + vbCrLf
        sz = sz + GetStr("aj_2405") + Me.txtCompany.Text + vbCrLf
        sz = sz + GetStr("aj_2406") + Me.txtAddr1.Text + vbCrLf
        sz = sz + GetStr("aj_2407") + Me.txtAddr2.Text + vbCrLf
        sz = sz + GetStr("aj_2408") + Me.txtCity.Text + GetStr("aj_335") + _
            Me.txtState.Text + GetStr("aj_137") + Me.txtZip.Text + vbCrLf
        sz = sz + GetStr("aj_2409") + Me.txtemail.Text + vbCrLf
        Return sz

    End Function
    ''' <summary>
    ''' Formats the card dialog's data from ccInfo's CRLF-separated parts 0 to 11 and ccCharge into
    ''' labelled lines; fewer than twelve parts makes the indexing throw.
    ''' </summary>
    Private Function BuildccMsg() As String
        Dim sz As String

        Dim rVal() As String
        rVal = Split(ccInfo, vbCrLf, -1, CompareMethod.Binary)

        sz = GetStr("aj_46")
        sz = GetStr("aj_2410") + vbCrLf + vbCrLf

        sz = sz + GetStr("aj_2404") + rVal(0) + vbCrLf
        sz = sz + GetStr("aj_2406") + rVal(1) + vbCrLf
        sz = sz + GetStr("aj_2407") + rVal(2) + vbCrLf
        ' Part 6 is joined after part 4 on the city line, while part 5 gets its own line below.
        sz = sz + GetStr("aj_2408") + rVal(3) + GetStr("aj_335") + _
            rVal(4) + GetStr("aj_137") + rVal(6) + vbCrLf

        sz = sz + GetStr("aj_2411") + rVal(5) + vbCrLf
        sz = sz + GetStr("aj_2412") + rVal(7) + vbCrLf
        sz = sz + GetStr("aj_2413") + rVal(8) + vbCrLf
        sz = sz + GetStr("aj_2414") + rVal(9) + vbCrLf
        sz = sz + GetStr("aj_2415") + rVal(10) + GetStr("aj_922") + rVal(11) + vbCrLf
        ' ccCharge is formatted with the aj_2417 pattern.
        sz = sz + GetStr("aj_2416") + Format(ccCharge, GetStr("aj_2417")) + vbCrLf
        Return sz

    End Function
    ''' <summary>
    ''' Writes False to the aj_2337 column with the same statement head and tail that SaveData uses,
    ''' undoing the True written by a send whose mail failed. Reports and returns False when it
    ''' cannot connect, when a row count other than one is affected, or on any error.
    ''' </summary>
    Private Function ReleaseCoFile() As Boolean
        Dim strSQL As String
        Dim oleDBConn As OleDbConnection
        Dim cmd As OleDbCommand

        oleDBConn = New OleDbConnection
        cmd = New OleDb.OleDbCommand

        If Not OpenConnection(oleDBConn) Then
            Call FormUtil.PutMsg(GetStr("aj_878") + vbCrLf + GetStr("aj_879"), PutMsgTypes.gblError, 0)
            Return False 'Connect problems
        End If

        cmd.Connection = oleDBConn

        Try

            strSQL = GetStr("aj_2336")
            strSQL = strSQL + GetStr("aj_2337") + CStr(False) + GetStr("aj_137")
            strSQL = strSQL + GetStr("aj_2345")
            cmd.CommandText = strSQL
            Dim nRows As Long

            nRows = cmd.ExecuteNonQuery()
            ' As in SaveData, exactly one row must change for the reset to count.
            If nRows <> 1 Then
                Call FormUtil.PutMsg(GetStr("aj_2346"), PutMsgTypes.gblError, 0)
                Return False
            End If
            Return True
        Catch ex As Exception
            Call FormUtil.PutMsg(GetStr("aj_2347") + vbCrLf + ex.Message, PutMsgTypes.gblError, 0)
            Return False
        Finally
            CloseConnection(oleDBConn)
        End Try
    End Function
End Class
