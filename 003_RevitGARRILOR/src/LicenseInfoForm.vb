Public Class LicenseInfoForm
    Const Yearnum = 13

    Private Sub RequestCodeButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RequestCodeButton.Click
        Dim code1 As String = MAC.GetMAC
        Dim code2 As String = ""
        ' Reads characters 22 down to 1 of the MAC.GetMAC string in reverse, skipping any that
        ' equal its third character. Each kept character is preceded by two random hex digits.
        ' Int(15 * Rnd()) ranges over 0–14, so these digits are 0–E and never F. Every kept
        ' character adds three characters to the request code.
        For i = 1 To 22
            If (Mid(code1, 23 - i, 1) <> Mid(code1, 3, 1)) Then
                code2 = code2 & Hex$(Int(15 * Rnd()))
                code2 = code2 & Hex$(Int(15 * Rnd()))

                code2 = code2 & Mid(code1, 23 - i, 1)
            End If
        Next i
        ' Place in e-mail
        Try
            ' Places the request code in the subject of a new e-mail. If no mail handler starts,
            ' the code is shown in a message box so it can be sent by hand.
            Process.Start("mailto:support@parametertools.example?subject=ZenvaRex Revit Tools Registration: " & code2)
        Catch ex As Exception
            MsgBox("Unable to start email.  Please send Registration request code: " & code2 & " to support@parametertools.example", , "Email error")
        End Try
    End Sub

    Private Sub ActivateRegistrationButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivateRegistrationButton.Click
        Dim userregistration As String = RegCodeEntry.Text
        ' The entered number is stored only if MAC.chkMAC accepts it. Success closes the form,
        ' while a rejected number leaves it open for another try.
        If MAC.chkMAC(userregistration) Then
            MAC.setREG(userregistration, Yearnum)
            Me.Close()
        Else
            MsgBox("Incorrect registration.", , "RF Tools Licensing")
        End If
    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click
        Me.Close()
    End Sub

    Private Sub PurchaseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PurchaseButton.Click
        Try
            ' Opens the product site through the shell; on failure the address is shown instead.
            Process.Start("www.parametertools.example")
        Catch ex As Exception
            MsgBox("Unable to open web page.  Please go to www.parametertools.example", , "Web error")
        End Try
    End Sub

    Private Sub LicenseInfoForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub


End Class
