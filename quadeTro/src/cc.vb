' Collects a buyer's address and credit card details for an order, shows a running charge, and
' reports the result back to objParent. The caller sets cName through cZip and objParent before
' the form loads, and loading copies them into the boxes and marks the parent as cancelled. Edits
' to the state or copy count recompute the charge through CalcTotal. OK runs ValidateData, which
' calls ValidateCard, then writes ccInfo, ccCancel and ccCharge to the parent and closes.
Option Strict Off
Option Explicit On

Public Class cc
	Inherits System.Windows.Forms.Form

	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub

    ''' <summary>
    ''' Set by the caller before the form is shown; cc_Load copies them into the matching text
    ''' boxes.
    ''' </summary>
    Public cName As String
    Public cAddr1 As String
    Public cAddr2 As String
    Public cCity As String
    Public cSt As String
    Public cZip As String
    Public objParent As Aj_2238
	''' <summary>
	''' Formatted charge written by CalcTotal and handed to the parent on OK; it stays Nothing until
	''' CalcTotal has run.
	''' </summary>
	Private TotalCharge As String

	Private Sub cc_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Prologue(Me)

        txtName.Text = cName
        txtAddr1.Text = cAddr1
        txtAddr2.Text = cAddr2
        txtCity.Text = cCity
        txtSt.Text = cSt
        txtZip.Text = cZip
        cmbMonth.Text = CStr(cmbMonth.Items.Item(0))
        cmbYear.Text = CStr(cmbYear.Items.Item(0))

        ' Defaults the outcome to cancelled, so closing by Cancel or the window frame reports no
        ' order; only cmdOK_Click clears it.
        objParent.ccCancel = True
    End Sub

    Private Function CalcTotal() As String
        Dim Price As Double
        Dim Total As Double

        Price = Val(txtCopies.Text.Trim)
        ' For 3 copies at a ProdCost of "$10", Mid drops the first character to give 10, so Total
        ' is 30.
        Total = Price * Val(Mid(g.ProdCost, 2))                       'only works with $x format

        lblSub.Text = "Sub Total " & g.ProdCost & " x " & Format(Total, "$#,##0.00")

        ' A Michigan address adds 6 percent, so 30 becomes 31.80 and TotalCharge is "$31.80";
        ' other states pay the subtotal.
        If IsMichigan() Then
            lblSub.Text = lblSub.Text & " Sales Tax " & Format(0.06 * Total, "$#,##0.00")
            Total = Total + (0.06 * Total)
            lblSub.Text = lblSub.Text & " Total " & Format(Total, "$#,##0.00")
        End If

        TotalCharge = Format(Total, "$#,##0.00")
    End Function

    Private Function IsMichigan() As Boolean
        If txtSt.Text.Trim.ToUpper = "MI" Then
            Return True
        End If
        Return False
    End Function

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub

    Private Sub txtSt_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtSt.TextChanged
        CalcTotal()
    End Sub

    Private Sub txtCopies_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtCopies.TextChanged
        CalcTotal()
    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        If Not ValidateData() Then Exit Sub

        '***hard code max copies
        Dim Copies As Double

        Copies = Val(txtCopies.Text.Trim)
        ' More than 10 copies only shows an information message, and the order still goes through.
        If Copies > 10 Then
            Aj_1953("A special order, You want " & Copies & ", please call the possum's to check the availability.", PutMsgTypes.gblInfo, 0)
        End If

        Dim ccInfo As String

        ' Builds thirteen lines in a fixed order, each ending in vbCrLf; the last line is True or
        ' False for the MC radio button.
        ccInfo = txtName.Text & vbCrLf
        ccInfo = ccInfo & txtAddr1.Text & vbCrLf
        ccInfo = ccInfo & txtAddr2.Text & vbCrLf
        ccInfo = ccInfo & txtCity.Text & vbCrLf
        ccInfo = ccInfo & txtSt.Text & vbCrLf
        ccInfo = ccInfo & txtCountry.Text & vbCrLf
        ccInfo = ccInfo & txtZip.Text & vbCrLf
        ccInfo = ccInfo & txtPhone.Text & vbCrLf
        ccInfo = ccInfo & txtCopies.Text & vbCrLf
        ccInfo = ccInfo & txtcc.Text & vbCrLf
        ccInfo = ccInfo & cmbMonth.Text & vbCrLf
        ccInfo = ccInfo & cmbYear.Text & vbCrLf
        ccInfo = ccInfo & radioMC.Checked & vbCrLf

        objParent.ccInfo = ccInfo
        objParent.ccCancel = False
        objParent.ccCharge = TotalCharge

        Close()
    End Sub

    ''' <summary>
    ''' Checks run in the order phone, expiry, card number, checksum; the first failure shows an
    ''' error, focuses that control and returns False.
    ''' </summary>
    Private Function ValidateData() As Boolean
        If txtPhone.Text.Trim = "" Then
            Aj_1953("Enter phone.", PutMsgTypes.gblError, 0)
            txtPhone.Focus()
            Return False
        End If
        ' A card is accepted through its expiry month, so the same year and month as today passes.
        If (Val(cmbYear.Text) < Now.Year) Or (Val(cmbYear.Text) = Now.Year And Val(cmbMonth.Text) < Now.Month) Then
            Aj_1953("Card expired.", PutMsgTypes.gblError, 0)
            cmbMonth.Focus()
            Return False
        End If
        If txtcc.Text.Trim = "" Or Val(txtcc.Text.Trim) = 0 Then
            Aj_1953("Enter card number.", PutMsgTypes.gblError, 0)
            txtcc.Focus()
            Return False
        End If
        If Not ValidateCard(txtcc.Text.Trim) Then
            Aj_1953("Invalid Card number.", PutMsgTypes.gblError, 0)
            txtcc.Focus()
            Return False
        End If

        Return True
    End Function

    Private Function ValidateCard(ByVal ccNum As String) As Boolean
        Dim Total As Integer
        Dim TempStr As String
        TempStr = ""

        ' Strips dashes, spaces and periods so that grouped card numbers can be checked.
        Dim k As Integer
        For k = 1 To Len(ccNum)
            If InStr("- .", Mid(ccNum, k, 1)) = 0 Then
                TempStr = TempStr & Mid(ccNum, k, 1)
            End If
        Next k

        If TempStr = "" Then Return False

        Dim y As Integer
        For y = 1 To Len(ccNum)
            If InStr("0123456789", Mid(TempStr, y, 1)) = 0 Then
                ValidateCard = False
                Exit Function
            End If
        Next y

        If Len(TempStr) > 18 Then
            ValidateCard = False
            Exit Function
        End If

        Dim Digit As Integer
        Digit = 0
        Dim x As Integer
        x = 1

        ' Mod-10 checksum: every second digit counting from the right is doubled, so the last
        ' digit never is, and 9 is taken off doubled values above 9. The parity of the length
        ' decides whether odd or even positions get doubled. For "18" the length is even, so 1
        ' doubles to 2, 8 stays, Total is 10 and the card passes.
        While x <= Len(TempStr)
            If IsEven(Len(TempStr)) Then
                Digit = CInt(Val(Mid(TempStr, x, 1)))
                If Not IsEven(x) Then
                    Digit = Digit * 2
                    If Digit > 9 Then Digit = Digit - 9
                End If
                Total = Total + Digit
                x = x + 1
            Else
                Digit = CInt(Val(Mid(TempStr, x, 1)))
                If IsEven(x) Then
                    Digit = Digit * 2
                    If Digit > 9 Then Digit = Digit - 9
                End If
                Total = Total + Digit
                x = x + 1
            End If
        End While

        Total = Total Mod 10

        If Total = 0 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' ValidateCard uses this both for the length parity and for each digit position.
    ''' </summary>
    Public Function IsEven(ByVal lngNumber As Long) As Boolean
        If lngNumber Mod 2 = 0 Then
            IsEven = True
        Else
            IsEven = False
        End If
    End Function
End Class
