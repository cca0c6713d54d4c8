' Builds fixed 37-byte test replies and queues them on every attached receiver whose Version is
' high enough. Each Send method fills the same frame: bytes 2-7 hold the first six characters of
' DeviceID, byte 8 holds a message code, bytes 9-34 hold the payload, byte 35 is set to 3 and byte
' 36 stays zero. The status replies share a flag byte at index 10 that packs student ID mode,
' results mode, version prompt and high stakes. Every builder ends in SendMessage. The oLock
' semaphore declared here lets only one holder in at a time.
Imports System.Threading
Imports TurningHID
Partial Public Class GarmeNexs
    'Thread Locker
    Private oLock As Semaphore = New Semaphore(1, 1)

    ''' <summary>
    ''' Val reads the leading number of each receiver's Version string, so only receivers reporting
    ''' 4.7 or above get the frame. Returns True if at least one receiver queued it, and False when
    ''' none qualify or the list is empty.
    ''' </summary>
    Public Function SendMessage(ByVal Msg() As Byte) As Object
        Dim bSent As Boolean = False
        Dim thisReceiver As FTDIReceiver
        For Each thisReceiver In _Receivers
            If Val(thisReceiver.Version) >= 4.7 Then
                thisReceiver.AddMessage(Msg)
                bSent = True
            End If
        Next
        Return bSent
    End Function

    ''' <summary>
    ''' Sends reply code 241. DeviceID needs at least six characters, each with a code below 256, or
    ''' Chars or CByte throws. Characters after the sixth are ignored.
    ''' </summary>
    Public Sub SendTestStartResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As HIDDevice.StudentIDMode, ByVal iResultsMode As HIDDevice.ResultsMode, ByVal iTestStartMode As HIDDevice.TestStartMode, ByVal DeviceIndex As Integer)
        Dim idx As Integer
        Dim bMsg(36) As Byte
        bMsg(0) = 2
        bMsg(1) = 84
        For idx = 0 To 5
            bMsg(idx + 2) = CByte(AscW(DeviceID.Chars(idx)))
        Next idx
        bMsg(8) = 241
        ' Test start mode takes the top two bits, so only values 0 to 3 fit; a value of 4 gives
        ' 256, which overflows CByte.
        bMsg(9) = CByte(iTestStartMode * 64)
        ' Student ID mode takes bits 6-7 and results mode bits 2-3, and the two flags add bits 5
        ' and 4. The fields stay separate only for mode values 0 to 3. Example: StudentIDMode 1,
        ' ResultsMode 2, prompt on and high stakes off give 64 + 8 + 32 = 104.
        bMsg(10) = CByte(iStudentIDMode * 64 + iResultsMode * 4)
        If bVersionPrompt Then
            bMsg(10) += 32
        End If
        If bHighStakes Then
            bMsg(10) += 16
        End If
        ' Writes DeviceIndex as six ASCII digits, filling from the right so the number is zero
        ' padded: 42 becomes 000042, and 1234567 loses its top digit to become 234567.
        For idx = 5 To 0 Step -1
            bMsg(11 + idx) = CByte(48 + DeviceIndex Mod 10)
            DeviceIndex = DeviceIndex \ 10
        Next idx
        For idx = 0 To 17
            bMsg(17 + idx) = 32
        Next idx
        bMsg(35) = 3
        SendMessage(bMsg)
    End Sub

    ''' <summary>
    ''' Reply code 242. Byte 9 is 64 when the version is accepted and stays 0 otherwise, so unlike
    ''' the start reply it carries no test start mode.
    ''' </summary>
    Public Sub SendTestVersionResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As HIDDevice.StudentIDMode, ByVal iResultsMode As HIDDevice.ResultsMode, ByVal bVersionAccepted As Boolean, ByVal TotalQuestions As Integer)
        Dim idx As Integer
        Dim bMsg(36) As Byte
        bMsg(0) = 2
        bMsg(1) = 84
        For idx = 0 To 5
            bMsg(idx + 2) = CByte(AscW(DeviceID.Chars(idx)))
        Next idx
        bMsg(8) = 242
        If bVersionAccepted Then
            bMsg(9) = 64
        End If
        bMsg(10) = CByte(iStudentIDMode * 64 + iResultsMode * 4)
        If bVersionPrompt Then
            bMsg(10) += 32
        End If
        If bHighStakes Then
            bMsg(10) += 16
        End If
        ' Writes TotalQuestions as three ASCII digits, so 125 gives '1','2','5'. Only 0 to 999
        ' produce digits, because 1000 gives a hundreds value of 10.
        bMsg(11) = CByte(TotalQuestions \ 100 + 48)
        bMsg(12) = CByte(TotalQuestions \ 10 Mod 10 + 48)
        bMsg(13) = CByte(TotalQuestions Mod 10 + 48)
        For idx = 0 To 21
            bMsg(14 + idx) = 32
        Next idx
        bMsg(35) = 3
        SendMessage(bMsg)
    End Sub

    ''' <summary>
    ''' Uses the same layout as the version reply with code 243, and byte 9 reports whether the user
    ''' ID was accepted.
    ''' </summary>
    Public Sub SendTestUserIDVerifyResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As HIDDevice.StudentIDMode, ByVal iResultsMode As HIDDevice.ResultsMode, ByVal bUserIDAccepted As Boolean, ByVal TotalQuestions As Integer)
        Dim idx As Integer
        Dim bMsg(36) As Byte
        bMsg(0) = 2
        bMsg(1) = 84
        For idx = 0 To 5
            bMsg(idx + 2) = CByte(AscW(DeviceID.Chars(idx)))
        Next idx
        bMsg(8) = 243
        If bUserIDAccepted Then
            bMsg(9) = 64
        End If
        bMsg(10) = CByte(iStudentIDMode * 64 + iResultsMode * 4)
        If bVersionPrompt Then
            bMsg(10) += 32
        End If
        If bHighStakes Then
            bMsg(10) += 16
        End If
        bMsg(11) = CByte(TotalQuestions \ 100 + 48)
        bMsg(12) = CByte(TotalQuestions \ 10 Mod 10 + 48)
        bMsg(13) = CByte(TotalQuestions Mod 10 + 48)
        For idx = 0 To 21
            bMsg(14 + idx) = 32
        Next idx
        bMsg(35) = 3
        SendMessage(bMsg)
    End Sub

    ''' <summary>
    ''' Reply code 245 carries up to 24 description bytes in 11-34. Longer input is cut off and
    ''' shorter input is zero-filled, so a 10-byte description fills 11-20 and zeroes 21-34.
    ''' </summary>
    Public Sub SendTestDescriptionResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As HIDDevice.StudentIDMode, ByVal iResultsMode As HIDDevice.ResultsMode, ByVal iTestStartMode As HIDDevice.TestStartMode, ByVal Description() As Byte)
        Dim idx As Integer
        Dim bMsg(36) As Byte
        bMsg(0) = 2
        bMsg(1) = 84
        For idx = 0 To 5
            bMsg(idx + 2) = CByte(AscW(DeviceID.Chars(idx)))
        Next idx
        bMsg(8) = 245
        bMsg(9) = CByte(iTestStartMode * 64)
        bMsg(10) = CByte(iStudentIDMode * 64 + iResultsMode * 4)
        If bVersionPrompt Then
            bMsg(10) += 32
        End If
        If bHighStakes Then
            bMsg(10) += 16
        End If
        For idx = 0 To Math.Min(Description.Length, 24) - 1
            bMsg(11 + idx) = Description(idx)
        Next idx
        For idx = Description.Length To 23
            bMsg(11 + idx) = 0
        Next idx
        bMsg(35) = 3
        SendMessage(bMsg)
    End Sub

    ''' <summary>
    ''' Reply code 244 pairs the start-mode byte of the start reply with the three-digit question
    ''' count of the version reply.
    ''' </summary>
    Public Sub SendTestInfoResponse(ByVal DeviceID As String, ByVal bVersionPrompt As Boolean, ByVal bHighStakes As Boolean, ByVal iStudentIDMode As HIDDevice.StudentIDMode, ByVal iResultsMode As HIDDevice.ResultsMode, ByVal iTestStartMode As HIDDevice.TestStartMode, ByVal TotalQuestions As Integer)
        Dim idx As Integer
        Dim bMsg(36) As Byte
        bMsg(0) = 2
        bMsg(1) = 84
        For idx = 0 To 5
            bMsg(idx + 2) = CByte(AscW(DeviceID.Chars(idx)))
        Next idx
        bMsg(8) = 244
        bMsg(9) = CByte(iTestStartMode * 64)
        bMsg(10) = CByte(iStudentIDMode * 64 + iResultsMode * 4)
        If bVersionPrompt Then
            bMsg(10) += 32
        End If
        If bHighStakes Then
            bMsg(10) += 16
        End If
        bMsg(11) = CByte(TotalQuestions \ 100 + 48)
        bMsg(12) = CByte(TotalQuestions \ 10 Mod 10 + 48)
        bMsg(13) = CByte(TotalQuestions Mod 10 + 48)
        For idx = 0 To 21
            bMsg(14 + idx) = 32
        Next idx
        bMsg(35) = 3
        SendMessage(bMsg)
    End Sub

    Public Sub SendTestBlock(ByVal DeviceID As String, ByVal iBlock As Integer, ByVal Data() As Byte)
        Dim idx, iLen As Integer
        Dim bMsg(36) As Byte
        bMsg(0) = 2
        bMsg(1) = 84
        For idx = 0 To 5
            bMsg(idx + 2) = CByte(AscW(DeviceID.Chars(idx)))
        Next idx
        bMsg(8) = 135
        ' The block number wraps at 128 and is sent with the high bit set, so block 3 goes out as
        ' 131. The reduced number also selects the slice, so block 130 sends the same bytes as
        ' block 2.
        iBlock = iBlock Mod 128
        bMsg(9) = CByte(iBlock + 128)
        ' Counts the bytes left from the block start, capped at 25. With 60 data bytes, block 2
        ' copies Data(50) to Data(59) into bytes 10-19 and zeroes bytes 20-34.
        iLen = Data.Length - iBlock * 25
        If iLen > 25 Then
            iLen = 25
        End If
        For idx = 0 To iLen - 1
            bMsg(10 + idx) = Data(idx + iBlock * 25)
        Next idx
        For idx = iLen To 24
            bMsg(10 + idx) = 0
        Next idx
        bMsg(35) = 3
        SendMessage(bMsg)
    End Sub

    ''' <summary>
    ''' Code 246 puts up to 16 bytes of the first line in bytes 9-24 and up to 10 bytes of the
    ''' second line in bytes 25-34; longer lines are cut off.
    ''' </summary>
    Public Sub SendTestResults(ByVal DeviceID As String, ByVal sLine1() As Byte, ByVal sLine2() As Byte)
        Dim idx, iLen As Integer
        Dim bMsg(36) As Byte
        bMsg(0) = 2
        bMsg(1) = 84
        For idx = 0 To 5
            bMsg(idx + 2) = CByte(AscW(DeviceID.Chars(idx)))
        Next idx
        bMsg(8) = 246
        iLen = sLine1.Length
        If iLen > 16 Then
            iLen = 16
        End If
        For idx = 0 To iLen - 1
            bMsg(9 + idx) = sLine1(idx)
        Next idx
        ' This fill also zeroes byte 25, which the second line then overwrites. Bytes after a
        ' short second line keep the array's initial zeros.
        For idx = iLen To 16
            bMsg(9 + idx) = 0
        Next idx
        iLen = sLine2.Length
        If iLen > 10 Then
            iLen = 10
        End If
        For idx = 0 To iLen - 1
            bMsg(25 + idx) = sLine2(idx)
        Next idx
        bMsg(35) = 3
        SendMessage(bMsg)
    End Sub

End Class
