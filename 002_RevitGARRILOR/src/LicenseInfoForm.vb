Imports System.IO
Imports System.Windows.Forms


''' <summary>
''' Builds and shows the licensing state for this machine, with every licence call passing the same
''' Yearnum through the Mac2 helpers. On load, the form reads the registration status and, if
''' registered, hides everything except the status label, the documentation link, the site key link
''' and Close. Requesting a user key turns the MAC address into a randomized, bit-shifted hex code,
''' shows it and opens a mail draft. A network request puts the domain name in the same box. The
''' request link resends whatever that box holds. Activation tries an individual key first, then a
''' network key.
''' </summary>
Public Class LicenseInfoForm

    ''' <summary>
    ''' Passed to every Mac2 licence call, written into the request code as the hex digits "0E", and
    ''' added to 2000 to give "2014" in the mail subjects.
    ''' </summary>
    Const Yearnum As Integer = 14

    Private Sub RequestCodeButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RequestCodeButton.Click

        Dim BytesArray() As Byte
        Dim intcount As Integer 'counter
        Dim ShiftNum As Integer
        Dim StrCodeYear As String
        Dim Strtempstr As String
        Dim Request As String
        Dim MACAddress As String

        ' The serial built below depends only on the characters of this string and on Rnd.
        MACAddress = Mac2.GetMAC()

        'convert from mac address to serial number
        Strtempstr = ""
        ' Reads the MAC string backwards from character 22 to character 1 and drops every
        ' character equal to the third one, so input shorter than 22 characters simply contributes
        ' fewer characters.
        For intcount = 1 To 22
            If Mid(MACAddress, 23 - intcount, 1) <> Mid(MACAddress, 3, 1) Then
                ' Int(Rnd() * 15) lies between 0 and 14, giving hex digits 0 to E. Each kept MAC
                ' character is therefore preceded by two random digits, tripling the length.
                Strtempstr = Strtempstr & Hex(Int(Rnd() * 15))
                Strtempstr = Strtempstr & Hex(Int(Rnd() * 15))
                Strtempstr = Strtempstr & Mid(MACAddress, 23 - intcount, 1)
            End If
        Next

        'add year to key
        StrCodeYear = "0" & Hex(Yearnum)
        ' Inserts the year digits after the first character and before the last one. For example,
        ' "ABCDEF" with StrCodeYear "0E" becomes "A" & "0" & "BCDE" & "E" & "F", which is
        ' "A0BCDEEF".
        Strtempstr = Mid(Strtempstr, 1, 1) & Mid(StrCodeYear, 1, 1) & _
                Mid(Strtempstr, 2, Len(Strtempstr) - 2) & Mid(StrCodeYear, 2, 1) & _
                Mid(Strtempstr, Len(Strtempstr), 1)


        'conv code to hex and put in byte array
        BytesArray = Mac2.HexStringToByteArray(Strtempstr)
        ' ShiftNum is 1, 2 or 3. After the shift, 12 is added to it and the result is appended in
        ' hex as one final digit: D, E or F.
        ShiftNum = CInt(Int(Rnd() * 3) + 1)
        BytesArray = Mac2.CircularBitShiftLeft(BytesArray, ShiftNum)

        'append shift code
        Strtempstr = Mac2.ByteArrayToHexString(BytesArray) & Hex(ShiftNum + 12)

        'convert to uppercase
        Strtempstr = Strtempstr.ToUpper()

        'output hex to text box
        RequestCodeLabel.Visible = True
        ' These three controls start hidden in the designer, so the code only appears once a
        ' request has been made.
        RequestLinkLabel.Visible = True
        RequestCodeBox.Visible = True
        RequestCodeBox.Text = Strtempstr

        'send preformatted email
        ' This email does not prevent criminals from running the code again
        ' after the copy is distributed.  However, it does prevent an 
        ' inexperienced user from getting into trouble, which may provent it
        ' from becoming a problem later.

        Request = CStr((2000 + Yearnum))
        ' Opens the default mail handler with the code in the subject. If that fails, the code is
        ' still shown in the box and in the message.
        Try
            System.Diagnostics.Process.Start("mailto:support@toolsvendor.example" & _
                                             "?subject=ZenvaRex Tools for Revit " & Request & " Registration: " & _
                                             Strtempstr)
        Catch ex As Exception
            MsgBox("Unable to start email.  Please send Registration request code: " & _
                Strtempstr & " to support@toolsvendor.example", MsgBoxStyle.OkOnly, "Email error")
        End Try

    End Sub
    Private Sub ActivateRegistrationButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ActivateRegistrationButton.Click
        Dim RegCode As String
        RegCode = Trim(RegCodeEntry.Text)
        Try
            ' An individual key is checked first. Only on success is it stored and
            ' CheckOrCreateProc run, before the form closes.
            If Mac2.IsIndividualLicense(RegCode, Yearnum) = "Success" Then
                Mac2.setREG(RegCode, Yearnum)
                Mac2.CheckOrCreateProc(Yearnum)
                Me.Close()
            ElseIf Mac2.IsNetworkLicense(RegCode, Yearnum) = "Success" Then
                ' A network key is stored without the CheckOrCreateProc step.
                Mac2.setNetKeyREG(RegCode, Yearnum)
                Me.Close()
            Else
                MsgBox("Incorrect registration.  Verify that the Registration Code " & _
                    "entered was created from an activation request code generated from this machine.  " & _
                    "Contact support@toolsvendor.example for more information.", MsgBoxStyle.OkOnly, "RF Tools Licensing")
            End If
        Catch ex As Exception
            ' An exception from any check or store call gets the same message as a rejected key,
            ' so the user cannot tell the two apart.
            MsgBox("Incorrect registration.  Verify that the Registration Code " & _
                "entered was created from an activation request code generated from this machine.  " & _
                "Contact support@toolsvendor.example for more information.", MsgBoxStyle.OkOnly, "RF Tools Licensing")
            Exit Sub
        End Try

    End Sub

    Private Sub CloseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub PurchaseButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PurchaseButton.Click
        Try
            ' Passes a bare host name to the shell. Any failure to open it falls back to a message
            ' naming the site.
            System.Diagnostics.Process.Start("www.toolsvendor.example")
        Catch ex As Exception
            MsgBox("Unable to open web page.  Please go to www.toolsvendor.example", MsgBoxStyle.OkOnly, "Web error")
        End Try
    End Sub

    Private Sub LicenseInfoForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim status As Integer
        ' Only a status of 1 changes the layout. Any other value leaves the unregistered controls
        ' showing.
        status = Mac2.get_status(Yearnum, True)
        If status = 1 Then 'registered
            IsRegisteredLabel.Visible = True
            RegCodeLabel.Visible = False
            Label1.Visible = False
            Label2.Visible = False
            Label3.Visible = False
            Label4.Visible = False
            Label5.Visible = False
            Label7.Visible = False
            PurchaseButton.Visible = False
            RequestCodeButton.Visible = False
            RequestNetworkKeyButton.Visible = False
            RegCodeEntry.Visible = False
            NotRegisteredLabel.Visible = False
            ActivateRegistrationButton.Visible = False
        End If
    End Sub

    Private Sub LinkLabel1_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        Try
            System.Diagnostics.Process.Start("www.toolsvendor.example")
        Catch ex As Exception
            MsgBox("Unable to open web page.  Please go to www.toolsvendor.example", MsgBoxStyle.OkOnly, "Web error")
        End Try
    End Sub

    Private Sub RequestNetworkKeyButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RequestNetworkKeyButton.Click
        Dim Request As String
        RequestCodeLabel.Visible = True
        RequestLinkLabel.Visible = True
        RequestCodeBox.Visible = True
        ' Puts the domain name, not a machine code, in the shared box. The request link will then
        ' mail this text.
        RequestCodeBox.Text = "Domain: '" & System.Environment.UserDomainName.ToString() & "'"
        Request = CStr((2000 + Yearnum))
        Try
            System.Diagnostics.Process.Start("mailto:support@toolsvendor.example" & _
                                             "?subject=ZenvaRex Tools for Revit " & Request & _
                                             " Network Registration for domain: '" & _
                                             System.Environment.UserDomainName.ToString() & "'")
        Catch ex As Exception
            MsgBox("Unable to start email.  Please send Registration request for domain: '" & _
                   System.Environment.UserDomainName.ToString() & _
                   "' to support@toolsvendor.example", MsgBoxStyle.OkOnly, "Email error")
        End Try
    End Sub

    Private Sub RequestLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles RequestLinkLabel.LinkClicked
        Dim Request As String
        Request = CStr((2000 + Yearnum))
        Try
            ' Sends whatever RequestCodeBox currently holds, which is the output of whichever
            ' request button was clicked last, or an empty string if neither was.
            System.Diagnostics.Process.Start("mailto:support@toolsvendor.example" & _
                                             "?subject=ZenvaRex Tools for Revit " & Request & " Registration: " & _
                                             RequestCodeBox.Text)
        Catch ex As Exception
            MsgBox("Unable to start email.  Please send Registration request code: " & _
                RequestCodeBox.Text & " to support@toolsvendor.example", MsgBoxStyle.OkOnly, "Email error")
        End Try
    End Sub

    Private Sub SiteKeyLinkLabel_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SiteKeyLinkLabel.LinkClicked
        Dim dir As String
        Dim fileNameAndPath As String
        dir = System.Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments) & "\RFTools Files\Updates\"
        ' Runs outside the Try, so a failure to create the folder is not caught by the message
        ' below.
        My.Computer.FileSystem.CreateDirectory(dir)
        fileNameAndPath = ""
        Try
            fileNameAndPath = dir & "2014RFToolsSiteKeyRegister.exe"
            ' Writes the embedded installer bytes, replacing any file already at that path.
            File.WriteAllBytes(fileNameAndPath, My.Resources._2014RFToolsSiteKeyRegister)
            Dim psi As System.Diagnostics.ProcessStartInfo = New ProcessStartInfo()
            ' With shell execute on, the written executable is launched as the shell would open
            ' it. The form closes only after the start call returns without error.
            psi.UseShellExecute = True
            psi.FileName = fileNameAndPath
            System.Diagnostics.Process.Start(psi)
            Me.Close()
        Catch ex As Exception
            MsgBox("Unable to start: " & fileNameAndPath & ".  Check that you have the necessary permissions.", MsgBoxStyle.OkOnly, "Unable to start application")
            Exit Sub
        End Try

    End Sub
End Class
