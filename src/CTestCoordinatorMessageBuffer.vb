' Packs typed values into a fixed 2048-byte array and unpacks them from it, through one shared
' cursor. BitConverter does the conversion, so multi-byte values follow the machine's byte order.
' Every Add and Get works at bufferIndex and moves it forward by the value's size. Reads and
' writes therefore share one position, and a caller who wants to read back what it wrote must
' first set bufferIndex to where writing began. A value that would not fit before the end of the
' array is neither written nor read, and the cursor stays where it was. GetTypeValue picks the
' reader from a data type tag and hands the value to a CTestCoordinatorResult.
Option Strict On
Option Explicit On
Imports System.BitConverter
Public Class CTestCoordinatorMessageBuffer
    ''' <summary>
    ''' Fixes both the array length, set in New, and the bound that every Get and Add checks
    ''' against.
    ''' </summary>
    Private Const TEST_COORDINATOR_MESSAGE_BUFFER_SIZE As Integer = 2048
    Private messageData() As Byte
    ''' <summary>
    ''' Public cursor holding the next byte to read or write; New sets it to 0, and no Get or Add
    ''' ever moves it back, so callers rewind it themselves.
    ''' </summary>
    Public bufferIndex As Integer

    Public Function Get8BitFromMessageBuffer() As Byte
        Dim value As Byte = 0
        ' At index 2048 or above the read is skipped, 0 is returned and the cursor stays put, so a
        ' stored zero and a read past the end both yield 0.
        If (bufferIndex < TEST_COORDINATOR_MESSAGE_BUFFER_SIZE) Then
            value = messageData(bufferIndex)
            bufferIndex += 1
        End If
        Get8BitFromMessageBuffer = value
    End Function

    Public Function Get16BitFromMessageBuffer() As UShort
        Dim value As UShort = 0
        ' Two bytes must be left: at index 2046 it reads bytes 2046 and 2047 and leaves the cursor
        ' at 2048, while at 2047 it returns 0 without moving.
        If (bufferIndex <= TEST_COORDINATOR_MESSAGE_BUFFER_SIZE - 2) Then
            value = ToUInt16(messageData, bufferIndex)
            bufferIndex += 2
        End If
        Get16BitFromMessageBuffer = value
    End Function

    Public Function Get32BitFromMessageBuffer() As UInteger
        Dim value As UInteger = 0
        ' Same fit rule with four bytes, so 2044 is the last index that still reads.
        If (bufferIndex <= TEST_COORDINATOR_MESSAGE_BUFFER_SIZE - 4) Then
            value = ToUInt32(messageData, bufferIndex)
            bufferIndex += 4
        End If
        Get32BitFromMessageBuffer = value
    End Function

    Public Function GetSingleFromMessageBuffer() As Single
        Dim value As Single = 0
        If (bufferIndex <= TEST_COORDINATOR_MESSAGE_BUFFER_SIZE - 4) Then
            value = ToSingle(messageData, bufferIndex)
            bufferIndex += 4
        End If
        GetSingleFromMessageBuffer = value
    End Function

    Public Function GetDoubleFromMessageBuffer() As Double
        Dim value As Double = 0
        ' Eight bytes must fit, so 2040 is the last index that reads.
        If (bufferIndex <= TEST_COORDINATOR_MESSAGE_BUFFER_SIZE - 8) Then
            value = ToDouble(messageData, bufferIndex)
            bufferIndex += 8
        End If
        GetDoubleFromMessageBuffer = value
    End Function

    ''' <summary>
    ''' The value is only read; the ByRef parameter is never assigned here, so the caller's variable
    ''' is unchanged.
    ''' </summary>
    Public Sub Add8BitToMessageBuffer(ByRef value As Byte)
        If (bufferIndex < TEST_COORDINATOR_MESSAGE_BUFFER_SIZE) Then
            messageData(bufferIndex) = value
            bufferIndex += 1
        End If
    End Sub

    ''' <summary>
    ''' Stores a coil as one raw byte exactly as Add8BitToMessageBuffer does; GetTypeValue reads
    ''' coils back with the same 8-bit reader.
    ''' </summary>
    Public Sub AddCoilsToMessageBuffer(ByRef value As Byte)
        If (bufferIndex < TEST_COORDINATOR_MESSAGE_BUFFER_SIZE) Then
            messageData(bufferIndex) = value
            bufferIndex += 1
        End If
    End Sub

    Public Sub Add16BitToMessageBuffer(ByRef value As UShort)
        Dim data() As Byte
        Dim i As Integer

        ' The bound is checked before anything is written, so a write never goes past index 2047;
        ' when the value does not fit, nothing is stored and the cursor stays.
        If (bufferIndex <= (TEST_COORDINATOR_MESSAGE_BUFFER_SIZE - 2)) Then
            ' GetBytes gives the bytes in the machine's byte order, the same order ToUInt16
            ' expects, so a round trip on one machine keeps the value; on a little-endian machine
            ' 256 becomes 00 01.
            data = GetBytes(value)
            If data IsNot Nothing Then
                For i = 0 To 1
                    messageData(bufferIndex + i) = data(i)
                Next
            End If
            ' The cursor moves by the type's width, so the next Add lands directly after this
            ' value.
            bufferIndex = bufferIndex + 2
        End If
    End Sub
    Public Sub Add32BitToMessageBuffer(ByRef value As UInteger)
        Dim data() As Byte
        Dim i As Integer

        ' Four bytes must fit, so 2044 is the last start index that writes.
        If (bufferIndex <= (TEST_COORDINATOR_MESSAGE_BUFFER_SIZE - 4)) Then
            data = GetBytes(value)
            If data IsNot Nothing Then
                For i = 0 To 3
                    messageData(bufferIndex + i) = data(i)
                Next
            End If
            bufferIndex = bufferIndex + 4
        End If
    End Sub

    Public Sub AddSingleToMessageBuffer(ByRef value As Single)
        Dim data() As Byte
        Dim i As Integer

        If (bufferIndex <= (TEST_COORDINATOR_MESSAGE_BUFFER_SIZE - 4)) Then
            ' Stores the four bytes of the Single unchanged, and GetSingleFromMessageBuffer
            ' reassembles them bit for bit.
            data = GetBytes(value)
            If data IsNot Nothing Then
                For i = 0 To 3
                    messageData(bufferIndex + i) = data(i)
                Next
            End If
            bufferIndex = bufferIndex + 4
        End If
    End Sub

    Public Sub AddDoubleToMessageBuffer(ByRef value As Double)
        Dim data() As Byte
        Dim i As Integer

        If (bufferIndex <= (TEST_COORDINATOR_MESSAGE_BUFFER_SIZE - 8)) Then
            data = GetBytes(value)
            If data IsNot Nothing Then
                For i = 0 To 7
                    messageData(bufferIndex + i) = data(i)
                Next
            End If
            bufferIndex = bufferIndex + 8
        End If
    End Sub

    Public Sub New()
        ' An upper bound of 2047 gives exactly 2048 bytes, all zero.
        ReDim messageData(TEST_COORDINATOR_MESSAGE_BUFFER_SIZE - 1)
        bufferIndex = 0
    End Sub

    ''' <summary>
    ''' Reads one value at the cursor with the reader that matches dataType and stores it through
    ''' the AddResult overload chosen by that reader's return type. A coil is read as one byte and
    ''' so ends up tagged TUSIGN8 in the result. Tags not listed here, such as STRING, read nothing
    ''' and leave both the cursor and the result unchanged.
    ''' </summary>
    Public Sub GetTypeValue(ByVal dataType As TDataDescriptorDataType, ByRef testCoordinatorResult As CTestCoordinatorResult)
        Select Case dataType
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN8, TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_COIL
                testCoordinatorResult.AddResult(Get8BitFromMessageBuffer)
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN16
                testCoordinatorResult.AddResult(Get16BitFromMessageBuffer)
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TUSIGN32
                testCoordinatorResult.AddResult(Get32BitFromMessageBuffer)
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TFLOAT
                testCoordinatorResult.AddResult(GetSingleFromMessageBuffer)
            Case TDataDescriptorDataType.DATA_DESCRIPTOR_DATA_TYPE_TDOUBLE
                testCoordinatorResult.AddResult(GetDoubleFromMessageBuffer)
        End Select
    End Sub

    ''' <summary>
    ''' Self-check that writes ten values and then compares reads against them in the same order.
    ''' It returns the number of the first read that differs, 1 to 10, and 0 when every read
    ''' matched, and leaves the cursor where it found it. The hex constants are the written
    ''' decimals: 25 is &amp;H19 and 67 is &amp;H43.
    ''' </summary>
    Public Function TestMessageBuffer() As Integer

        Dim failedCheckNumber As Integer = 0
        ' Remembered so the readback starts at the first written byte and the cursor can be
        ' restored afterwards; the ten writes take 38 bytes from here.
        Dim startIndex As Integer = bufferIndex

        Add8BitToMessageBuffer(CByte(25))
        Add8BitToMessageBuffer(CByte(67))
        Add16BitToMessageBuffer(CUShort(256))
        Add16BitToMessageBuffer(CUShort(1))
        Add32BitToMessageBuffer(&HFFFF0000UI)
        Add32BitToMessageBuffer(&HFFFF03FCUI)
        AddSingleToMessageBuffer(CSng(75.5))
        AddSingleToMessageBuffer(CSng(6789.741))
        AddDoubleToMessageBuffer(6789.7412)
        AddDoubleToMessageBuffer(9182.942)
        ' Rewinds to the start of the writes; without this the reads would begin after the written
        ' data.
        bufferIndex = startIndex
        ' Each later check is skipped once one fails, so the returned number names the first
        ' mismatch.
        If (failedCheckNumber = 0) Then
            If (Get8BitFromMessageBuffer() <> &H19) Then failedCheckNumber = 1
        End If
        If (failedCheckNumber = 0) Then
            If (Get8BitFromMessageBuffer() <> &H43) Then failedCheckNumber = 2
        End If
        If (failedCheckNumber = 0) Then
            If (Get16BitFromMessageBuffer() <> &H100) Then failedCheckNumber = 3
        End If
        If (failedCheckNumber = 0) Then
            If (Get16BitFromMessageBuffer() <> &H1) Then failedCheckNumber = 4
        End If

        If (failedCheckNumber = 0) Then
            If (Get32BitFromMessageBuffer() <> &HFFFF0000UI) Then failedCheckNumber = 5
        End If
        If (failedCheckNumber = 0) Then
            If (Get32BitFromMessageBuffer() <> &HFFFF03FCUI) Then failedCheckNumber = 6
        End If
        If (failedCheckNumber = 0) Then
            ' 75.5 is exactly representable as a Single, so the value read still equals the Double
            ' literal after widening for the comparison.
            If (GetSingleFromMessageBuffer() <> 75.5) Then failedCheckNumber = 7
        End If
        If (failedCheckNumber = 0) Then
            ' The expected value is rounded to Single first, because 6789.741 is not exact in
            ' binary and the widened Single read would differ from the Double literal.
            If (GetSingleFromMessageBuffer() <> CSng(6789.741)) Then failedCheckNumber = 8
        End If
        If (failedCheckNumber = 0) Then
            If (GetDoubleFromMessageBuffer() <> 6789.7412) Then failedCheckNumber = 9
        End If
        If (failedCheckNumber = 0) Then
            If (GetDoubleFromMessageBuffer() <> 9182.942) Then failedCheckNumber = 10
        End If
        ' The bytes written by the check stay in the array; only the cursor goes back.
        bufferIndex = startIndex

        TestMessageBuffer = failedCheckNumber
    End Function

End Class
