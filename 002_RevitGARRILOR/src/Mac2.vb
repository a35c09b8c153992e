' Decides whether the program may run on this machine for a given year number and returns 1 to
' run, 2 to run with a days-left warning, or 3 to refuse. get_status is the entry point: it tries
' a network key (readNetREG, then IsNetworkLicense), then a per-machine key (readREG, then
' IsIndividualLicense), then a stored processor ID (MatchProc). If none passes, it creates a
' time-limited key on first run and decodes it to find the expiry. Every key is a hex string whose
' last digit minus 12 gives a bit-rotation count; decoding undoes the rotation with
' CircularBitShiftLeft and keeps every other character. setRegD records the last run date that the
' next get_status call checks, and CheckOrCreateProc stores the processor ID that MatchProc
' accepts later.
Imports System.Net.NetworkInformation
Imports System.Text
Imports System.Management

Public Module Mac2
    ''' <summary>
    ''' Returns one adapter's physical address as six two-character groups separated by two spaces.
    ''' If no interface exists, Mid of the empty string yields only the ten separator spaces.
    ''' </summary>
    Public Function GetMAC() As String
        Dim macAddresses As String = ""

        Dim nic As NetworkInterface
        ' Prefers the first interface reported as Ethernet, in the order the framework lists them.
        For Each nic In NetworkInterface.GetAllNetworkInterfaces()
            If nic.NetworkInterfaceType = NetworkInterfaceType.Ethernet Then
                macAddresses = nic.GetPhysicalAddress().ToString
                Exit For
            End If
        Next

        ' Falls back to the first interface of any type when no Ethernet adapter was found.
        If macAddresses = "" Then
            For Each nic In NetworkInterface.GetAllNetworkInterfaces()
                macAddresses = nic.GetPhysicalAddress().ToString
                Exit For
            Next
        End If

        ' For example, "001A2B3C4D5E" becomes "00  1A  2B  3C  4D  5E".
        macAddresses = Mid(macAddresses, 1, 2) & "  " &
            Mid(macAddresses, 3, 2) & "  " &
            Mid(macAddresses, 5, 2) & "  " &
            Mid(macAddresses, 7, 2) & "  " &
            Mid(macAddresses, 9, 2) & "  " &
            Mid(macAddresses, 11, 2)

        Return macAddresses
    End Function

    ''' <summary>
    ''' The result is held in the function-name variable get_status, so any path that exits without
    ''' assigning it returns 0. A passing network or individual key returns 1 without touching the
    ''' stored run date.
    ''' </summary>
    Public Function get_status(ByVal YearNum As String, ByVal RunSilent As Boolean) As Integer

        ' A user domain name containing this fixed text bypasses every key check.
        If System.Environment.UserDomainName.ToUpper.Contains("GARNETRA") Then
            Return 1
        End If
        Dim teststr, [cdate], io, path As String
        Dim chkint As Integer
        Dim tdate As Date

        If IsNetworkLicense(readNetREG(YearNum), YearNum) = "Success" Then
            get_status = 1
        Else
            Dim idd As Object

            If IsIndividualLicense(readREG(YearNum), YearNum) = "Success" Then
                get_status = 1
            ElseIf MatchProc(YearNum) Then
                get_status = 1
            Else

                'Save Registration Information to Registry
                Dim chstr As String
                Dim imo As Integer
                Dim post As DateTime

                chstr = ""
                ' A key is generated only when none is stored, so the first run fixes the
                ' registration date and later runs decode the same key.
                teststr = readREG(YearNum)
                If teststr = "" Then
                    ' Int(15 * Rnd()) is 0 to 14, so each character is one hex digit from 0 to E;
                    ' only the first 12 of the 36 are used below.
                    For imo = 1 To 36 'rnd registration key (this is so that this reg key is more difficult to pass to other folks).
                        chstr &= Hex(Int(15 * Rnd()))
                    Next imo

                    post = DateTime.Now
                    io = post.ToString("MM/dd/yyyy")
                    ' Month becomes one hex digit, e.g. "03" gives "3" and "12" gives "C".
                    [cdate] = Hex(Mid(io, 1, 2)) 'month
                    'day
                    Dim dayint As Integer
                    dayint = Int(Mid(io, 4, 2))
                    ' Day is padded to two hex digits: 5 gives "05", while 20 already gives "14".
                    If dayint < 16 Then
                        path = "0" & Hex(Mid(io, 4, 2))
                    Else
                        path = Hex(Mid(io, 4, 2))
                    End If

                    Dim yhex, dhex, sid, key As String
                    ' The calendar year in hex, e.g. 2024 gives "7E8"; it stays three digits for
                    ' years 256 to 4095.
                    dhex = Hex(Mid(io, 7, 4))
                    sid = "01E"
                    yhex = Hex(2000 + YearNum)
                    Dim patha, pathb As String
                    patha = chstr.Substring(0, 6)
                    pathb = chstr.Substring(6, 6)
                    ' Builds 24 characters: at 1-based positions, 1 is month, 2/11/21 are yhex,
                    ' 3-8 and 15-20 are the random blocks, 9/23 are the day, 10/13/22 are sid, and
                    ' 12/14/24 are the year. The decoder below reads exactly these positions.
                    key = [cdate] & Mid(yhex, 2, 1) & patha & Mid(path, 1, 1) & Mid(sid, 3, 1) & Mid(yhex, 3, 1) & Mid(dhex, 1, 1) & Mid(sid, 1, 1) & Mid(dhex, 3, 1) & pathb & Mid(yhex, 1, 1) & Mid(sid, 2, 1) & Mid(path, 2, 1) & Mid(dhex, 2, 1)
                    Dim newkey As String
                    newkey = ""
                    Dim ch As Char
                    ' Puts a random hex digit after each character, giving 48 hex digits, i.e. 24
                    ' bytes; the decoder keeps only the even-index characters.
                    For Each ch In key
                        newkey = newkey & ch & Hex(Int(15 * Rnd()))
                    Next
                    key = newkey

                    Dim rnum As Integer
                    ' rnum is 1 to 3, so the digit appended as Hex(rnum + 12) is D, E or F, and
                    ' the decoder recovers it by subtracting 12.
                    rnum = Int(Rnd() * 3) + 1
                    Dim abytes() As Byte
                    abytes = HexStringToByteArray(key)
                    abytes = CircularBitShiftRight(abytes, rnum)
                    key = ByteArrayToHexString(abytes) & Hex(rnum + 12)  ' get hex bytes back (this is screwed up and magically works.
                    key = key.ToUpper

                    idd = key.ToString()
                    SaveSetting("DALTAVEX" & YearNum, "reg_key", "Reg_num", idd)
                End If
            End If

            teststr = readREG(YearNum)
            'Check if registry values have been altered and if license is valid.

            Dim daystr As String = teststr
            ' The last hex digit minus 12 is the rotation count; a digit below D yields 0 or less
            ' and the key is rejected.
            chkint = CInt("&H" & daystr.Substring(Len(daystr) - 1, 1)) - 12
            If chkint < 1 Then
                Return 3
            End If
            daystr = daystr.Substring(0, Len(daystr) - 1)

            Dim btest() As Byte
            btest = HexStringToByteArray(daystr)
            If btest Is Nothing Then
                Return 3
            End If

            Dim encryptedBytes() As Byte
            ' Rotating left by the same count undoes the right rotation applied when the key was
            ' made.
            encryptedBytes = CircularBitShiftLeft(btest, chkint)

            teststr = ByteArrayToHexString(encryptedBytes) & ""
            Dim teststr2 As String
            Dim ichar As Integer
            teststr2 = ""
            ichar = 0
            ' Keeping characters at indexes 0, 2, 4 and so on drops the random filler and restores
            ' the 24-character layout.
            For Each ch As Char In teststr
                If ichar Mod 2 = 0 Then
                    teststr2 = teststr2 & ch
                End If
                ichar = ichar + 1
            Next
            teststr = teststr2

            If Len(teststr) < 24 Then
                Return 3
            End If

            Dim fyearstr As String
            ' Positions 21, 2 and 11 reassemble yhex; the value is unused in this method.
            fyearstr = Mid(teststr, 21, 1) & Mid(teststr, 2, 1) & Mid(teststr, 11, 1)

            Dim fmonthstr As String
            ' Positions 12, 24 and 14 give the calendar year in hex, which goes into year.
            fmonthstr = Mid(teststr, 12, 1) & Mid(teststr, 24, 1) & Mid(teststr, 14, 1)

            Dim fdaystr As String
            ' Position 1 is the month digit, held in the variable day.
            fdaystr = Mid(teststr, 1, 1)

            Dim fmmstr As String
            ' Positions 9 and 23 are the day of month, held in the variable month.
            fmmstr = Mid(teststr, 9, 1) & Mid(teststr, 23, 1)

            Dim fddstr As String
            ' Positions 13, 22 and 10 give sid; for a locally generated key, "01E" parses to 30,
            ' so reg is 30.
            fddstr = Mid(teststr, 13, 1) & Mid(teststr, 22, 1) & Mid(teststr, 10, 1)

            Dim fIDDstr As String
            fIDDstr = Mid(teststr, 15, 6) & Mid(teststr, 3, 6)
            fIDDstr = StrReverse(fIDDstr)

            Dim month, day, year, reg As String
            day = CInt("&H" & fdaystr)
            month = CInt("&H" & fmmstr)
            year = CInt("&H" & fmonthstr)
            reg = CInt("&H" & fddstr)

            Dim reg_date As Date
            ' The Date constructor takes year, month, day, so passing day then month matches the
            ' layout, where day holds the month and month holds the day of month.
            reg_date = New Date(year, day, month)
            Dim date_exp As Date
            ' The key's validity period is reg days from its registration date, e.g. 30 days for a
            ' locally made key.
            date_exp = DateAdd(DateInterval.Day, CInt(reg), reg_date)

            ' The last run date saved by setRegD is read back; with none saved, today is used and
            ' the clock check cannot fail.
            idd = GetSetting("DALTAVEX" & YearNum, "reg_key", "IDD", "")
            If idd = "" Then
                tdate = Today
            Else
                ' Decodes setRegD's format: 1 hex digit for month, 2 for day, 3 for year.
                tdate = New Date(CInt("&H" & Mid(idd, 4, 3)), CInt("&H" & Mid(idd, 1, 1)), CInt("&H" & Mid(idd, 2, 2)))
            End If

            ' A key with a period above 400 on a machine already passed by a check keeps status 1,
            ' refreshes the run date and records the processor ID for MatchProc.
            If reg > 400 And get_status = 1 Then
                setRegD(YearNum)
                CheckOrCreateProc(YearNum)
                Exit Function
            End If

            ' A last run date later than now means the clock moved backwards, so the program is
            ' refused.
            If DateDiff("d", tdate, Date.Now) < 0 Then
                If Not RunSilent Then
                    MsgBox("The date on this computer has been tampered with and this program will be disabled.  Please correct the date or contact David Zenvarex for more information.", , "RF Tools License")
                End If
                get_status = 3
            ElseIf DateDiff("d", Today, date_exp) < 0 And reg < 400 Then
                If Not RunSilent Then
                    MsgBox("Your registration has expired.  Please register this computer.", , "RF Tools License")
                End If
                get_status = 3
                setRegD(YearNum)
                Exit Function
            ElseIf DateDiff("d", Today, date_exp) < 400 And reg < 400 Then
                If Not RunSilent Then
                    MsgBox("You have " & DateDiff("d", Today, date_exp) & " days left in your trial/registration.  Click the 'Licensing/Activation' button on the toolbar to purchase a license or activate a purchased license.", , "RF Tools License")
                End If
                get_status = 2
                setRegD(YearNum)
                Exit Function

            Else

                ' Any other case returns 1 only if an earlier check already passed; otherwise 3.
                If get_status = 1 Then
                    get_status = 1
                    setRegD(YearNum)
                Else
                    get_status = 3
                End If
                Exit Function
            End If

        End If

    End Function

    ''' <summary>
    ''' Checks a network key. It succeeds when the decoded ID equals the user domain name and the
    ''' decoded year equals 2000 + RevitYear. Unlike individual keys, the remaining hex is reversed
    ''' before decoding, and the bytes are read as UTF-8 text rather than hex.
    ''' </summary>
    Public Function IsNetworkLicense(ByVal HexKeyString As String, ByVal RevitYear As Integer) As String
        Try
            Dim NumCode As Integer
            If (HexKeyString Is Nothing) Then
                Return "Network Key Failed."
            End If
            If (HexKeyString.Length < 4) Then
                Return "Network Key Failed."
            End If
            ' The last hex digit minus 12 is the rotation count, as in individual keys.
            NumCode = CInt("&H" & Mid(HexKeyString, Len(HexKeyString), 1)) - 12
            If NumCode < 1 Then
                Return "Network Key Invalid."
            End If

            ' Drops the count digit, then reverses the rest before converting hex to bytes.
            HexKeyString = Reverse(HexKeyString.Substring(0, Len(HexKeyString) - 1))

            Dim btest() As Byte
            btest = HexStringToByteArray(HexKeyString)
            If btest Is Nothing Then
                Return "Invalid Network Entry"
            End If

            Dim encryptedBytes() As Byte
            encryptedBytes = CircularBitShiftLeft(btest, NumCode)

            ' Decodes the rotated bytes as UTF-8 characters.
            HexKeyString = ByteArrayToStr(encryptedBytes) & ""
            Dim teststr2 As String
            Dim ichar As Integer
            teststr2 = ""
            ichar = 0
            ' Keeps the even-index characters, as in the other decoders.
            For Each ch As Char In HexKeyString
                If ichar Mod 2 = 0 Then
                    teststr2 = teststr2 & ch
                End If
                ichar = ichar + 1
            Next
            HexKeyString = teststr2

            ' At least five characters are needed, since four of them carry the year.
            If HexKeyString.Length - 4 <= 0 Then
                Return "Invalid Network Key"
            End If

            Dim netid, year As String
            ' For more than eight characters, the year is at indexes 1, 3, n-4 and n-2, and the ID
            ' is everything else. For example, "ABCDEFGHIJKL" gives ID "ACEFGHJL" and year "BDIK".
            If HexKeyString.Length - 4 > 4 Then
                netid = HexKeyString.Substring(0, 1) & HexKeyString.Substring(2, 1) & HexKeyString.Substring(4, HexKeyString.Length - 8) & HexKeyString.Substring(HexKeyString.Length - 3, 1) & HexKeyString.Substring(HexKeyString.Length - 1, 1)
                year = HexKeyString.Substring(1, 1) & HexKeyString.Substring(3, 1) & HexKeyString.Substring(HexKeyString.Length - 4, 1) & HexKeyString.Substring(HexKeyString.Length - 2, 1)
            Else
                netid = HexKeyString.Substring(0, HexKeyString.Length - 4)
                year = HexKeyString.Substring(HexKeyString.Length - 4)
            End If


            Try
                ' year is a string compared with a number, so non-numeric text throws, and the
                ' catch returns "Failed.".
                If netid.ToUpper = System.Environment.UserDomainName.ToString.ToUpper And year = 2000 + RevitYear Then
                    Return "Success"
                ElseIf netid.ToUpper = System.Environment.UserDomainName.ToString.ToUpper And Not year = 2000 + RevitYear Then
                    MsgBox("This registration code is for Revit " & year & ".  Please request a new network key for Revit " & 2000 + RevitYear & ".", , "Revit Version Conflict")
                    Return "Wrong Version"
                Else
                    Return "Failed."

                End If
            Catch ex As Exception
                Return "Failed."
            End Try

        Catch ex As Exception
            Return "Failed."
        End Try
    End Function

    ''' <summary>
    ''' Rotates the bit sequence by ShiftAmount toward higher BitArray indexes (byte 0's least
    ''' significant bit is index 0), wrapping the last ShiftAmount bits to the front. ShiftAmount
    ''' must lie between 0 and the bit count.
    ''' </summary>
    Function CircularBitShiftRight(ByVal MyBytes() As Byte, ByVal ShiftAmount As Integer) As Byte()
        Dim MyBits As New BitArray(MyBytes)
        Dim ShiftedBits As New BitArray(MyBits.Length)

        For i As Integer = 0 To ShiftAmount - 1
            ' These are the bits that wrap from the end of the sequence to its start.
            ShiftedBits(i) = MyBits(MyBits.Length - ShiftAmount + i)
        Next

        For i As Integer = 0 To MyBits.Length - 1 - ShiftAmount
            ShiftedBits(ShiftAmount + i) = MyBits(i)
        Next

        Return BitArrayToByteArray(ShiftedBits)
    End Function

    ''' <summary>
    ''' Exact inverse of CircularBitShiftRight for the same ShiftAmount: the first ShiftAmount bits
    ''' wrap to the end.
    ''' </summary>
    Function CircularBitShiftLeft(ByVal MyBytes() As Byte, ByVal ShiftAmount As Integer) As Byte()
        Dim MyBits As New BitArray(MyBytes)
        Dim ShiftedBits As New BitArray(MyBits.Length)

        For i As Integer = 0 To ShiftAmount - 1
            ShiftedBits(MyBits.Length - ShiftAmount + i) = MyBits(i)
        Next

        For i As Integer = 0 To MyBits.Length - 1 - ShiftAmount
            ShiftedBits(i) = MyBits(ShiftAmount + i)
        Next

        Return BitArrayToByteArray(ShiftedBits)
    End Function

    Public Function StrToByteArray(ByVal str As String) As Byte()
        Dim encoding As New System.Text.UTF8Encoding()
        Return encoding.GetBytes(str)
    End Function

    Public Function Reverse(ByVal value As String) As String

        'Convert the string into a character array.
        Dim chars() As Char = value.ToCharArray()

        'Reverse the character array.
        Array.Reverse(chars)

        Return New String(chars)

    End Function

    Public Function ByteArrayToStr(ByVal dBytes() As Byte) As String
        Dim strText As String

        Dim enc As New UTF8Encoding()
        strText = enc.GetString(dBytes)
        strText = strText
        Return strText
    End Function

    Function BitArrayToByteArray(ByVal bits As BitArray) As Byte()
        ' The bit count is always a multiple of 8 here because the array was built from whole
        ' bytes.
        Dim bytes(bits.Length / 8 - 1) As Byte
        bits.CopyTo(bytes, 0)
        Return bytes
    End Function

    ''' <summary>
    ''' Emits two lowercase hex digits per byte, so the decoders' positions stay fixed, e.g. byte 10
    ''' gives "0a".
    ''' </summary>
    Function ByteArrayToHexString(ByVal ba As Byte()) As String
        Dim hex As StringBuilder = New StringBuilder(ba.Length * 2)
        For Each b As Byte In ba
            hex.AppendFormat("{0:x2}", b)
        Next
        Return hex.ToString()
    End Function

    ''' <summary>
    ''' Returns Nothing when the length is odd or a pair isn't valid hex, because the exception is
    ''' swallowed and the function ends without a value; callers test for Nothing.
    ''' </summary>
    Function HexStringToByteArray(ByVal hex As String) As Byte()
        Dim strlen As Integer = hex.Length
        Try
            Dim bytes(strlen \ 2 - 1) As Byte
            For i As Integer = 0 To strlen - 1 Step 2
                bytes(i \ 2) = Convert.ToByte(hex.Substring(i, 2), 16)
            Next

            Return bytes
        Catch ex As Exception
        End Try
    End Function


    ''' <summary>
    ''' Stores today as month (1 hex digit), day (2 hex digits) and year (hex) under "IDD", e.g.
    ''' 3/5/2024 gives "3057E8". get_status reads this value back for its clock check.
    ''' </summary>
    Public Function setRegD(ByVal YearNum As String)
        Dim io, [cdate], path As String
        Dim tdate As String
        io = Date.Now.ToString("MM/dd/yyyy")
        [cdate] = Hex(Mid(io, 1, 2))
        'day
        Dim dayint As Integer
        dayint = Int(Mid(io, 4, 2))
        If dayint < 16 Then
            path = "0" & Hex(Mid(io, 4, 2))
        Else
            path = Hex(Mid(io, 4, 2))
        End If

        tdate = Hex(Mid(io, 7, 4))
        Dim idd As Object
        idd = GetSetting("DALTAVEX" & YearNum, "reg_key", "IDD", "")
        idd = [cdate] & path & tdate
        SaveSetting("DALTAVEX" & YearNum, "reg_key", "IDD", idd)


    End Function

    ''' <summary>
    ''' Saves the processor ID only once; an existing value is never replaced, and any WMI failure
    ''' leaves nothing stored.
    ''' </summary>
    Public Sub CheckOrCreateProc(ByVal YearNum As String)
        Try
            Dim idd As Object
            idd = GetSetting("DALTAVEX" & YearNum, "reg_key", "proc", "")
            If idd = "" Then 'if not exist create
                Dim processorId As String = String.Empty

                Dim query As New SelectQuery("Win32_processor")
                Dim search As New ManagementObjectSearcher(query)

                ' With several processors, the ID of the last one returned wins.
                For Each info As ManagementObject In search.Get()
                    processorId = info("processorId").ToString()
                Next
                ' Moves the first four characters to the end. MatchProc applies the same rotation,
                ' so the two values compare equal.
                If processorId.Length > 4 Then
                    processorId = processorId.Substring(4) & processorId.Substring(0, 4)
                End If

                idd = processorId
                SaveSetting("DALTAVEX" & YearNum, "reg_key", "proc", idd)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Returns True only when a stored ID exists and equals the current one after the same
    ''' rotation. An exception falls through to the Boolean default, False.
    ''' </summary>
    Public Function MatchProc(ByVal YearNum As String) As Boolean

        Try
            Dim idd As Object
            idd = GetSetting("DALTAVEX" & YearNum, "reg_key", "proc", "")
            If idd = "" Then
                Return False

            Else 'check if match
                Dim processorId As String = String.Empty

                Dim query As New SelectQuery("Win32_processor")
                Dim search As New ManagementObjectSearcher(query)

                For Each info As ManagementObject In search.Get()
                    processorId = info("processorId").ToString()
                Next
                If processorId.Length > 4 Then
                    processorId = processorId.Substring(4) & processorId.Substring(0, 4)
                End If

                If idd = processorId Then
                    Return True
                Else
                    Return False
                End If

            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Decodes a per-machine key the same way as get_status. It returns "Success" only if the 12 ID
    ''' characters, reversed, equal one adapter's physical address and the key's year digits equal
    ''' 2000 + Yearnum.
    ''' </summary>
    Public Function IsIndividualLicense(ByVal chkstr As String, ByVal Yearnum As Integer) As String

        If (chkstr Is Nothing) Then
            Return "Key Failed."
        End If
        If (chkstr.Length < 4) Then
            Return "Key Failed."
        End If
        Dim listNets As New List(Of String)
        ' Collects the addresses of all interfaces, uppercased, so the key may match any adapter.
        For Each nic As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces()
            listNets.Add(nic.GetPhysicalAddress().ToString.ToUpper)
        Next

        Dim teststr As String
        teststr = chkstr

        Dim daystr As String = teststr
        Dim chkint As Integer = CInt("&H" & daystr.Substring(Len(daystr) - 1, 1)) - 12
        If chkint < 1 Then
            Return "Entry Invalid"
        End If
        daystr = daystr.Substring(0, Len(daystr) - 1)

        Dim btest() As Byte
        btest = HexStringToByteArray(daystr)
        If btest Is Nothing Then
            Return "Invalid Entry"
        End If

        Dim encryptedBytes() As Byte
        encryptedBytes = CircularBitShiftLeft(btest, chkint)

        teststr = ByteArrayToHexString(encryptedBytes) & ""
        Dim teststr2 As String
        Dim ichar As Integer

        teststr2 = ""
        ichar = 0
        For Each ch As Char In teststr
            If ichar Mod 2 = 0 Then
                teststr2 = teststr2 & ch
            End If
            ichar = ichar + 1
        Next
        ' Uppercasing makes the comparison with the uppercased addresses independent of the
        ' lowercase hex output.
        teststr = teststr2.ToUpper
        If Len(teststr) < 24 Then
            Return "Invalid Key"
        End If

        Dim fyearstr As String
        fyearstr = Mid(teststr, 21, 1) & Mid(teststr, 2, 1) & Mid(teststr, 11, 1)

        Dim fmonthstr As String
        fmonthstr = Mid(teststr, 12, 1) & Mid(teststr, 24, 1) & Mid(teststr, 14, 1)

        Dim fdaystr As String
        fdaystr = Mid(teststr, 1, 1)

        Dim fmmstr As String
        fmmstr = Mid(teststr, 9, 1) & Mid(teststr, 23, 1)

        Dim fddstr As String
        fddstr = Mid(teststr, 13, 1) & Mid(teststr, 22, 1) & Mid(teststr, 10, 1)

        Dim fIDDstr As String
        ' The ID is the second random block followed by the first, reversed as a whole.
        fIDDstr = Mid(teststr, 15, 6) & Mid(teststr, 3, 6)
        fIDDstr = Reverse(fIDDstr)

        If listNets.Contains(fIDDstr.ToUpper) And Yearnum = CInt("&H" & fyearstr) - 2000 Then
            Return "Success"
        Else
            Return "Fail"
        End If
    End Function

    ''' <summary>
    ''' Validates a key with the same decoding before storing it; a malformed key exits without
    ''' saving or showing a message.
    ''' </summary>
    Public Sub setREG(ByVal chkstr As String, ByVal YearNum As String)

        Dim teststr As String
        teststr = chkstr

        Dim daystr As String = teststr
        Dim chkint As Integer = CInt("&H" & daystr.Substring(Len(daystr) - 1, 1)) - 12
        If chkint < 1 Then

            Exit Sub
        End If
        daystr = daystr.Substring(0, Len(daystr) - 1)

        Dim btest() As Byte
        btest = HexStringToByteArray(daystr)
        If btest Is Nothing Then
            Exit Sub
        End If

        Dim encryptedBytes() As Byte
        encryptedBytes = CircularBitShiftLeft(btest, chkint)

        teststr = ByteArrayToHexString(encryptedBytes) & ""
        Dim teststr2 As String
        Dim ichar As Integer

        teststr2 = ""
        ichar = 0
        For Each ch As Char In teststr
            If ichar Mod 2 = 0 Then
                teststr2 = teststr2 & ch
            End If
            ichar = ichar + 1
        Next
        teststr = teststr2.ToUpper
        If Len(teststr) < 24 Then
            Exit Sub
        End If

        Dim fyearstr As String
        fyearstr = Mid(teststr, 21, 1) & Mid(teststr, 2, 1) & Mid(teststr, 11, 1)

        Dim fmonthstr As String
        fmonthstr = Mid(teststr, 12, 1) & Mid(teststr, 24, 1) & Mid(teststr, 14, 1)

        Dim fdaystr As String
        fdaystr = Mid(teststr, 1, 1)

        Dim fmmstr As String
        fmmstr = Mid(teststr, 9, 1) & Mid(teststr, 23, 1)

        Dim fddstr As String
        fddstr = Mid(teststr, 13, 1) & Mid(teststr, 22, 1) & Mid(teststr, 10, 1)

        Dim fIDDstr As String
        fIDDstr = Mid(teststr, 15, 6) & Mid(teststr, 3, 6)
        fIDDstr = Reverse(fIDDstr)

        Dim month, day, year, reg As String
        day = CInt("&H" & fdaystr)
        month = CInt("&H" & fmmstr)
        year = CInt("&H" & fmonthstr)
        reg = CInt("&H" & fddstr)

        Dim reg_date As Date
        reg_date = New Date(year, day, month)
        Dim date_exp As Date
        date_exp = DateAdd(DateInterval.Day, CInt(reg), reg_date)

        Dim idd As Object
        ' The stored raw key replaces any earlier one; get_status and readREG read it back.
        idd = GetSetting("DALTAVEX" & YearNum, "reg_key", "Reg_num", "")
        idd = chkstr
        SaveSetting("DALTAVEX" & YearNum, "reg_key", "Reg_num", idd)
        ' The message shows an end date only for periods under 400 days.
        If reg >= 400 Then
            MsgBox("Your computer is now registered.",, "RF Tools Licensing")
        Else
            MsgBox("Your computer is now registered and will run this program until " & date_exp,, "RF Tools Licensing")
        End If


    End Sub

    ''' <summary>
    ''' Stores a network key without any validation.
    ''' </summary>
    Public Sub setNetKeyREG(ByVal chkstr As String, ByVal YearNum As String)
        Dim idd As Object
        idd = GetSetting("DALTAVEX" & YearNum, "Net_reg_key", "Reg_num", "")
        idd = chkstr
        SaveSetting("DALTAVEX" & YearNum, "Net_reg_key", "Reg_num", idd)
        MsgBox("Your computer is now registered.",, "RF Tools Licensing")
    End Sub


    ''' <summary>
    ''' Any error reading the setting returns the empty string.
    ''' </summary>
    Public Function readREG(ByVal YearNum As String) As String
        Dim daystr As Object

        Dim intial As String
        intial = "DALTAVEX"
        On Error GoTo L0
        daystr = GetSetting(intial & YearNum, "reg_key", "Reg_num", "")

        Return daystr
L0:
        Return ""
    End Function

    ''' <summary>
    ''' Reads the per-user network key first. If it is empty or unreadable, it falls back to the
    ''' SiteKey value of a fixed per-year subkey under HKEY_LOCAL_MACHINE, opened read-only.
    ''' </summary>
    Public Function readNetREG(ByVal YearNum As String) As String

        Dim daystr As String
        Try
            Dim obj As Object = GetSetting("DALTAVEX" & YearNum, "Net_reg_key", "Reg_num", "")
            daystr = CStr(obj)
            If daystr <> "" Then
                Return daystr
            End If
        Catch ex As Exception
            daystr = ""
        End Try

        Try
            Dim Key As Microsoft.Win32.RegistryKey = My.Computer.Registry.LocalMachine.OpenSubKey("Software\ZenvaRexProjects\" & YearNum, False)
            If Not Key Is Nothing Then
                Dim val = Key.GetValue("SiteKey")

                If Not val Is Nothing Then
                    daystr = CStr(val)
                End If
            End If
        Catch ex As Exception

        End Try
        Return daystr
    End Function
End Module
